Public Class DispContact

    ''' <summary>
    ''' OKボタンを押されたときに自画面を閉じます。
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント</param>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Close()
    End Sub

    ''' <summary>
    ''' E-Mailアドレスを押されたときに既定のメールアプリケーションを起動します。
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント</param>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelEmail.LinkClicked
        Debug.WriteLine("debug 連絡先を表示します。")
        ' The mailto: prefix makes the shell open the default mail program, and the recipient is
        ' the label's text, so changing the label changes the address.
        Process.Start("mailto:" + LinkLabelEmail.Text)
    End Sub
End Class
