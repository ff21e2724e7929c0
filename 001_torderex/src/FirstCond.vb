''' <summary>
''' Terms of use shown on the first start. The caller reads Agreement after it closes; it is True
''' only when 同意する was chosen and 次へ was pressed.
''' </summary>
Public Class FirstCond

    Public Agreement As Boolean                     '使用条件に同意したならTrue

    'ロード時の処理
    Private Sub FirstCond_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug 使用条件の確認画面クラスが作成されました。")
        Agreement = False
        RadioButtonDisagree.Checked = True
    End Sub

    '同意の選択
    Private Sub RadioButtonAgree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAgree.CheckedChanged
        ButtonOK.Enabled = RadioButtonAgree.Checked
    End Sub

    '取り消しボタンを押したときの処理
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 使用条件の確認画面を閉じます。")
        Agreement = False
        Me.Close()
    End Sub

    '次へボタンを押したときの処理
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 使用条件に同意しました。")
        Agreement = RadioButtonAgree.Checked
        Me.Close()
    End Sub

End Class
