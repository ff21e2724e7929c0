''' <summary>
''' Input screen of the root authority. The caller reads CheckOk and the controls after it closes.
''' CheckOk is True only when OK passed its checks.
''' </summary>
Public Class CreateCertRoot01

    '主要パブリック変数

    Public CheckOk As Boolean                       '確認完了ならTrue

    'ロード時の処理
    Private Sub CreateCertRoot01_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug ルート認証局構築の入力画面クラスが作成されました。")
        CheckOk = False
        ' The screen is loaded again each time the confirm screen is cancelled, so the values
        ' already typed are kept and only a first load sets the defaults.
        If ComboBoxKeysize.SelectedIndex >= 0 Then
            Exit Sub
        End If

        '有効期間は本日から10年間
        DateTimePickerNotBefore.Value = DateTime.Today
        DateTimePickerNotAfter.Value = DateTime.Today.AddYears(10)

        '鍵長, 署名アルゴリズム, 暗号プロバイダ
        ComboBoxKeysize.SelectedIndex = 1                   '2048
        ComboBoxSignAlgo.SelectedIndex = 1                  'SHA-256
        ComboBoxCSP.SelectedIndex = 0                       'Microsoft Base Cryptographic Provider v1.0
    End Sub

    '取り消しボタンを押したときの処理
    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug ルート認証局構築の入力画面を閉じます。")
        CheckOk = False
        Me.Close()
    End Sub

    '確認ボタンを押したときの処理
    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 入力内容を確認します。")
        Dim ErrorMessage As String = ""

        ' 発行局が必須とする項目（countryName, organizationName, commonName）と有効期間
        If String.IsNullOrEmpty(TextBoxCountryName.Text) Then
            ErrorMessage = "国を入力してください。"
        ElseIf String.IsNullOrEmpty(TextBoxOrganizationName.Text) Then
            ErrorMessage = "組織名を入力してください。"
        ElseIf String.IsNullOrEmpty(TextBoxCommonName.Text) Then
            ErrorMessage = "一般名称を入力してください。"
        ElseIf DateTimePickerNotBefore.Value.Date >= DateTimePickerNotAfter.Value.Date Then
            ErrorMessage = "有効期間の終了日は開始日より後にしてください。"
        End If

        If ErrorMessage <> "" Then
            MessageBox.Show(ErrorMessage, "入力値エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Exit Sub
        End If

        Debug.WriteLine("debug 入力は正しく行われています。")
        CheckOk = True
        Me.Close()
    End Sub

End Class
