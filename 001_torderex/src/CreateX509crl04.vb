''' <summary>
''' Final screen of revocation list creation. It shows the file name the caller put in CrlFilename
''' and closes when OK is pressed.
''' </summary>
Public Class CreateX509crl04

    '------------------------------------------------------------------------
    '   失効リストの作成を終了する
    '
    ''' <summary>
    ''' 作成した失効リストのファイル名（呼び出し側が設定する）
    ''' </summary>
    Public CrlFilename As String

    ' 表示時の処理
    Private Sub CreateX509crl04_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug 失効リストの終了画面クラスが作成されました。")
        ' Load runs when the form is first shown, so CrlFilename must be set before then.
        TextBoxFilename.Text = CrlFilename
    End Sub

    ' OKボタン押下処理 （ 失効リストの終了画面を閉じる処理 ）
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 失効リストの終了画面を閉じます。")
        Close()
    End Sub
End Class
