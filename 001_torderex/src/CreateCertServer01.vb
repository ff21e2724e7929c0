''' <summary>
''' Input screen of the server certificate. The caller sets RGdata before showing it and reads
''' CheckOk, AuthList and the controls after it closes. CheckOk is True only when OK passed its
''' checks.
''' </summary>
Public Class CreateCertServer01

    '主要パブリック変数

    Public CheckOk As Boolean                       '確認完了ならTrue
    ''' <summary>
    ''' RGdata must be set before the form is shown, because the first Shown passes it to
    ''' AuthList.GetArray to build the authority list.
    ''' </summary>
    Public RGdata As RegistData                     'RegistDataオブジェクトの変数
    ''' <summary>
    ''' Stays Nothing until the first Shown, and Load and Shown both use that to tell a first
    ''' display from a redisplay. Index i here matches item i of ComboBoxAuthority.
    ''' </summary>
    Public AuthList As AuthorityListBlock           '認証局の一覧表

    'ロード時の処理
    Private Sub CreateCertServer01_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug サーバー証明書の入力画面クラスが作成されました。")
        ' Reset on every Load, so a redisplay after a cancelled confirm starts from False until OK
        ' passes again.
        CheckOk = False

        ' The screen is shown again when the confirm screen is cancelled, and Load runs again. The
        ' inputs are set up only the first time (AuthList is made on the first Shown), so the
        ' values typed before are kept.
        If AuthList IsNot Nothing Then
            Exit Sub
        End If

        '有効期間は本日から1年間
        DateTimePickerNotBefore.Value = DateTime.Today
        ' Example: with today as the start date, the end date is the same month and day one year
        ' later. From 29 February, AddYears gives 28 February.
        DateTimePickerNotAfter.Value = DateTime.Today.AddYears(1)

        'サーバーの種類, 鍵長, 暗号プロバイダ
        ComboBoxServerType.SelectedIndex = 0
        ComboBoxKeysize.SelectedIndex = 1                   '2048
        ComboBoxCSP.SelectedIndex = 0                       'Microsoft Base Cryptographic Provider v1.0
        ' Any-policy starts selected, so the OID check in ButtonOK_Click is skipped unless the
        ' user switches to a specific OID.
        RadioButtonAnyPolicy.Checked = True

        ' Red placeholder text and a disabled OK stay in place unless Shown finds at least one
        ' authority. With an empty list the user can only cancel.
        ComboBoxAuthority.Text = "選択できる認証局がありません"
        ComboBoxAuthority.ForeColor = Color.Red
        ButtonOK.Enabled = False
    End Sub

    'フォームを表示するときの処理
    Private Sub CreateCertServer01_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Debug.WriteLine("debug サーバー証明書の入力画面クラスが表示されました。")
        ' The list is built only once, so the authority chosen before stays selected.
        If AuthList IsNot Nothing Then
            Exit Sub
        End If
        AuthList = New AuthorityListBlock
        AuthList.GetArray(RGdata)
        ' Length 0 leaves the placeholder and the disabled OK button that Load set.
        If AuthList.Length > 0 Then
            ComboBoxAuthority.ForeColor = SystemColors.ControlText
            ' Items are added in AuthList order, so each item index matches the AuthList index.
            For i As Integer = 0 To AuthList.Length - 1
                Dim item As String
                ' Example: serial 3 with organization "ABC" gives the item "3 ABC".
                item = String.Format("{0} {1}", AuthList.SerialNumber(i), AuthList.Organization(i))
                ComboBoxAuthority.Items.Add(item)
            Next
            ' Selecting index 0 raises SelectedIndexChanged, which fills the signature, policy,
            ' CRL and authority-info boxes from the first authority.
            ComboBoxAuthority.SelectedIndex = 0
            ButtonOK.Enabled = True
        End If
    End Sub

    '取り消しボタンを押したときの処理
    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug サーバー証明書の入力画面を閉じます。")
        CheckOk = False
        Me.Close()
    End Sub

    '確認ボタンを押したときの処理
    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 入力内容を確認します。")
        Dim ErrorMessage As String = ""
        Dim Keyin As New KeyinCheck

        ' The checks run in order and only the first failure is reported. Unlike the intermediate
        ' screen, state or province is not required here.
        If ComboBoxAuthority.SelectedIndex < 0 Then
            ErrorMessage = "認証局を選択してください。"
        ElseIf String.IsNullOrEmpty(TextBoxCountryName.Text) Then
            ErrorMessage = "国を入力してください。"
        ElseIf String.IsNullOrEmpty(TextBoxOrganizationName.Text) Then
            ErrorMessage = "組織名を入力してください。"
        ElseIf String.IsNullOrEmpty(TextBoxCommonName.Text) Then
            ErrorMessage = "ドメイン名（一般名称）を入力してください。"
        ElseIf DateTimePickerNotBefore.Value.Date >= DateTimePickerNotAfter.Value.Date Then
            ErrorMessage = "有効期間の終了日は開始日より後にしてください。"
        ElseIf Not String.IsNullOrEmpty(TextBoxCertificatePolicies.Text) And _
            RadioButtonPolicyOID.Checked And Not Keyin.Check4oid(TextBoxPolicyOID.Text) Then
            ErrorMessage = "ポリシーOIDに間違いがあります。"
        ElseIf String.IsNullOrEmpty(TextBoxFilename.Text) And ComboBoxServerType.SelectedIndex = 1 And _
            Not Keyin.Check4Password(TextBoxPassword.Text) Then
            ' IIS7用は pfx形式で出力するので, パスワードが必要
            ErrorMessage = "パスワードを英数字で入力してください。"
        End If

        ' On an error the form stays open with CheckOk still False, so the user can correct the
        ' input and press OK again.
        If ErrorMessage <> "" Then
            MessageBox.Show(ErrorMessage, "入力値エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Exit Sub
        End If

        Debug.WriteLine("debug 入力は正しく行われています。")
        ' The caller reads this flag and the control values after Close.
        CheckOk = True
        Me.Close()
    End Sub

    '認証局の値を選択した時の処理
    Private Sub ComboBoxAuthority_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxAuthority.SelectedIndexChanged
        Dim serial As Integer
        ' This is an index into AuthList, valid because the combo items were added in AuthList
        ' order.
        serial = ComboBoxAuthority.SelectedIndex
        ' -1 means nothing is selected, and then no box is changed.
        If serial < 0 Then
            Exit Sub
        End If

        ' エンドエンティティ証明書は認証局と同じ署名アルゴリズムで作成する
        TextBoxSignAlgo.Text = AuthList.SignatureAlgorithm(serial)

        '認証局のポリシー, 配布ポイント, 機関情報を初期値とする
        TextBoxCertificatePolicies.Text = AuthList.CertificatePolicies(serial)
        ' An empty OID or K9anyP selects any-policy and clears the OID box. Any other value
        ' selects the specific-OID button and copies that OID in as the default.
        If String.IsNullOrEmpty(AuthList.PolicyOID(serial)) Or AuthList.PolicyOID(serial) = K9anyP Then
            RadioButtonAnyPolicy.Checked = True
            TextBoxPolicyOID.Text = ""
        Else
            RadioButtonPolicyOID.Checked = True
            TextBoxPolicyOID.Text = AuthList.PolicyOID(serial)
        End If
        ' Each new selection overwrites whatever was typed in these boxes before.
        TextBoxCRLDistributionPoints.Text = AuthList.CRLDistributionPoints(serial)
        TextBoxAuthorityInfoAccess.Text = AuthList.AuthorityInfoAccess(serial)
    End Sub

    'ポリシーの選択
    Private Sub RadioButtonPolicyOID_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonPolicyOID.CheckedChanged
        ' The OID box can be edited only while the specific-OID option is chosen.
        TextBoxPolicyOID.Enabled = RadioButtonPolicyOID.Checked
    End Sub

    'サーバーの種類の選択 (パスワードは IIS7用 の pfx形式のみ)
    Private Sub ComboBoxServerType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxServerType.SelectedIndexChanged
        ' Example: type index 1 with no CSR enables the password box. Index 0, or any loaded CSR,
        ' disables it. This matches the rule SetKeyControls and ButtonOK_Click apply.
        TextBoxPassword.Enabled = (ComboBoxServerType.SelectedIndex = 1 And String.IsNullOrEmpty(TextBoxFilename.Text))
    End Sub

    'CSRを読み込む
    Private Sub ButtonCSR_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCSR.Click
        Using form As New SelectCSR
        form.Location = Me.Location
        ' The dialog is modal. If its CheckOk is False, none of this form's fields change.
        form.ShowDialog()
        If form.CheckOk = False Then
            Exit Sub
        End If

        Debug.WriteLine("debug CSRが選択されました。")
        ' A non-empty file name is what SetKeyControls and the password rules treat as meaning a
        ' CSR is in use.
        TextBoxFilename.Text = form.TextBoxFilename.Text

        'チェックされた項目をサブジェクトに反映する
        If form.CheckBoxCountryName.Checked Then TextBoxCountryName.Text = form.LabelCountryName.Text
        If form.CheckBoxStateOrProvinceName.Checked Then TextBoxStateOrProvinceName.Text = form.LabelStateOrProvinceName.Text
        If form.CheckBoxLocalityName.Checked Then TextBoxLocalityName.Text = form.LabelLocalityName.Text
        If form.CheckBoxOrganizationName.Checked Then TextBoxOrganizationName.Text = form.LabelOrganizationName.Text
        If form.CheckBoxOrganizationUnitName.Checked Then TextBoxOrganizationUnitName.Text = form.LabelOrganizationUnitName.Text
        If form.CheckBoxCommonName.Checked Then TextBoxCommonName.Text = form.LabelCommonName.Text
        If form.CheckBoxStreet.Checked Then TextBoxStreet.Text = form.LabelStreet.Text
        If form.CheckBoxPostalCode.Checked Then TextBoxPostalCode.Text = form.LabelPostalCode.Text
        If form.CheckBoxJICountryName.Checked Then TextBoxJICountryName.Text = form.LabelJICountryName.Text
        If form.CheckBoxJIStateOrProvinceName.Checked Then TextBoxJIStateOrProvinceName.Text = form.LabelJIStateOrProvinceName.Text
        If form.CheckBoxJILocalityName.Checked Then TextBoxJILocalityName.Text = form.LabelJILocalityName.Text
        If form.CheckBoxJINumber.Checked Then TextBoxJINumber.Text = form.LabelJINumber.Text

        ' CSRの公開鍵を使うので, 鍵の作成と出力形式の指定は不要
        SetKeyControls()
        End Using
    End Sub

    'CSRの指定を取り消す
    Private Sub ButtonCSRClear_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCSRClear.Click
        TextBoxFilename.Text = ""
        SetKeyControls()
    End Sub

    '鍵と出力形式の入力欄を CSR の有無にあわせる
    Private Sub SetKeyControls()
        ' An empty file name means a key will be generated, so the type, key size and provider are
        ' enabled and the clear button is disabled. A CSR file name reverses these.
        Dim KeyCreate As Boolean = String.IsNullOrEmpty(TextBoxFilename.Text)
        ComboBoxServerType.Enabled = KeyCreate
        ' The password box also needs type index 1. Example: clearing the CSR with type index 0
        ' still leaves the password box disabled.
        TextBoxPassword.Enabled = (KeyCreate And ComboBoxServerType.SelectedIndex = 1)
        ComboBoxKeysize.Enabled = KeyCreate
        ComboBoxCSP.Enabled = KeyCreate
        ButtonCSRClear.Enabled = Not KeyCreate
    End Sub

End Class
