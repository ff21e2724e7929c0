''' <summary>
''' Confirmation dialog that sets CheckOk to True on OK or False on Cancel, then closes, so the
''' caller reads CheckOk after it returns.
''' </summary>
Public Class RevocateCert02

    ''' <summary>
    ''' Closing by any other route leaves this at its previous value, False on a new form.
    ''' </summary>
    Public CheckOk As Boolean

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 証明書の失効の入力確認画面を閉じます。")
        CheckOk = False
        Me.Close()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 証明書の失効の入力確認画面を閉じます。")
        CheckOk = True
        Me.Close()
    End Sub
End Class
