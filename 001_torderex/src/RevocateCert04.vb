''' <summary>
''' Confirms a finished revocation: OK sets CheckOk to True and closes the form.
''' </summary>
Public Class RevocateCert04

    '------------------------------------------------------------------------
    '   証明書失効を作成する
    '
    Public CheckOk As Boolean

    ' OKボタン押下処理 （ 失効を成功のフォームを閉じる処理 ）
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' ログ出力
        Debug.WriteLine("debug 証明書の失効の終了確認画面を閉じます。")
        ' Closing the form any other way leaves CheckOk at False.
        CheckOk = True
        Close()
    End Sub
End Class
