Option Strict On
Option Explicit On

Public Class CreateCertServer02
    ''' <summary>
    ''' True only after OK; closing by Cancel or the title bar leaves it False.
    ''' </summary>
    Public CheckOk As Boolean

    Private Sub CreateCertServer02_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load

        Debug.WriteLine("debug サーバー証明書の入力確認画面クラスが作成されました。")

        ' Reset on every load, so even a reused instance reports False unless OK is pressed during
        ' this showing.
        CheckOk = False
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles ButtonCancel.Click

        Debug.WriteLine("debug サーバー証明書の入力確認画面を閉じます。")

        CheckOk = False

        ' Closing hands control back to the code that showed this screen, which then reads
        ' CheckOk.
        Me.Close()

    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles ButtonOK.Click

        Debug.WriteLine("debug サーバー証明書の入力確認画面を閉じます。")

        ' Set before Close so the value is in place when the caller resumes.
        CheckOk = True

        Me.Close()

    End Sub
End Class
