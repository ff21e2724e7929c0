''' <summary>
''' Input screen of the personal certificate. The caller sets RGdata before showing it and reads
''' CheckOk, AuthList and the controls after it closes. CheckOk is True only when OK passed its
''' checks.
''' </summary>
Public Class CreateCertUser01

    '主要パブリック変数

    Public CheckOk As Boolean                       '確認完了ならTrue
    Public RGdata As RegistData                     'RegistDataオブジェクトの変数
    ''' <summary>
    ''' Built once in Shown; the authority combo's SelectedIndex is used directly as a position in
    ''' its arrays.
    ''' </summary>
    Public AuthList As AuthorityListBlock           '認証局の一覧表

    'ロード時の処理
    Private Sub CreateCertUser01_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug 個人証明書の入力画面クラスが作成されました。")
        ' Reset on every load, including a reload after the confirm screen is cancelled, so only a
        ' fresh OK leaves it True.
        CheckOk = False
        ' The screen is loaded again each time the confirm screen is cancelled, so the values
        ' already typed are kept and only a first load sets the defaults.
        If ComboBoxAuthority.Items.Count > 0 Then
            Exit Sub
        End If

        '有効期間は本日から1年間
        DateTimePickerNotBefore.Value = DateTime.Today
        ' A one-year span means the OK check, which needs the end day to come after the start day,
        ' passes by default.
        DateTimePickerNotAfter.Value = DateTime.Today.AddYears(1)

        '鍵長, 暗号プロバイダ, SSLクライアント認証
        ComboBoxKeysize.SelectedIndex = 1                   '2048
        ComboBoxCSP.SelectedIndex = 0                       'Microsoft Base Cryptographic Provider v1.0
        ComboBoxSSLclient.SelectedIndex = 0                 'SSLクライアント認証を行わない
        RadioButtonAnyPolicy.Checked = True

        ' Until Shown finds at least one authority, this red warning stays and OK remains
        ' disabled, so the form cannot be confirmed without an issuer.
        ComboBoxAuthority.Text = "選択できる認証局がありません"
        ComboBoxAuthority.ForeColor = Color.Red
        ButtonOK.Enabled = False
    End Sub

    'フォームを表示するときの処理
    Private Sub CreateCertUser01_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Debug.WriteLine("debug 個人証明書の入力画面クラスが表示されました。")
        ' The list is built only once, so the authority chosen before stays selected.
        If ComboBoxAuthority.Items.Count > 0 Then
            Exit Sub
        End If
        AuthList = New AuthorityListBlock
        ' GetArray is given RGdata; when the list ends up with length 0, the warning and the
        ' disabled OK set in Load remain.
        AuthList.GetArray(RGdata)
        If AuthList.Length > 0 Then
            ComboBoxAuthority.ForeColor = SystemColors.ControlText
            ' Items are added in AuthList order, so each item index matches the AuthList index.
            For i As Integer = 0 To AuthList.Length - 1
                Dim item As String
                item = String.Format("{0} {1}", AuthList.SerialNumber(i), AuthList.Organization(i))
                ComboBoxAuthority.Items.Add(item)
            Next
            ' Selecting item 0 raises SelectedIndexChanged, which copies the first authority's
            ' algorithm, policy, CRL and access values into the fields.
            ComboBoxAuthority.SelectedIndex = 0
            ButtonOK.Enabled = True
        End If
    End Sub

    '取り消しボタンを押したときの処理
    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 個人証明書の入力画面を閉じます。")
        CheckOk = False
        Me.Close()
    End Sub

    '確認ボタンを押したときの処理
    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 入力内容を確認します。")
        Dim ErrorMessage As String = ""
        Dim Keyin As New KeyinCheck

        ' Only the first failing check is reported; later fields are examined once earlier ones
        ' pass.
        If ComboBoxAuthority.SelectedIndex < 0 Then
            ErrorMessage = "認証局を選択してください。"
        ElseIf String.IsNullOrEmpty(TextBoxCountryName.Text) Then
            ErrorMessage = "国を入力してください。"
        ElseIf String.IsNullOrEmpty(TextBoxOrganizationName.Text) Then
            ErrorMessage = "組織名を入力してください。"
        ElseIf String.IsNullOrEmpty(TextBoxCommonName.Text) Then
            ErrorMessage = "氏名（一般名称）を入力してください。"
        ElseIf Not String.IsNullOrEmpty(TextBoxEmail.Text) And Not Keyin.Check4Email(TextBoxEmail.Text) Then
            ErrorMessage = "電子メールに間違いがあります。"
        ElseIf DateTimePickerNotBefore.Value.Date >= DateTimePickerNotAfter.Value.Date Then
            ErrorMessage = "有効期間の終了日は開始日より後にしてください。"
        ElseIf Not String.IsNullOrEmpty(TextBoxCertificatePolicies.Text) And _
            RadioButtonPolicyOID.Checked And Not Keyin.Check4oid(TextBoxPolicyOID.Text) Then
            ErrorMessage = "ポリシーOIDに間違いがあります。"
        ElseIf TextBoxPassword.Enabled And Not Keyin.Check4Password(TextBoxPassword.Text) Then
            ' 新しい鍵は p12形式で出力するので, パスワードが必要
            ErrorMessage = "パスワードを英数字で入力してください。"
        End If

        ' The form stays open with CheckOk False so the user can correct the reported field.
        If ErrorMessage <> "" Then
            MessageBox.Show(ErrorMessage, "入力値エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Exit Sub
        End If

        Debug.WriteLine("debug 入力は正しく行われています。")
        CheckOk = True
        Me.Close()
    End Sub

    '認証局の値を選択した時の処理
    Private Sub ComboBoxAuthority_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxAuthority.SelectedIndexChanged
        Dim serial As Integer
        serial = ComboBoxAuthority.SelectedIndex
        ' -1 arises when the selection is cleared; the fields then keep their current values.
        If serial < 0 Then
            Exit Sub
        End If

        ' エンドエンティティ証明書は認証局と同じ署名アルゴリズムで作成する
        TextBoxSignAlgo.Text = AuthList.SignatureAlgorithm(serial)

        '認証局のポリシー, 配布ポイント, 機関情報を初期値とする
        TextBoxCertificatePolicies.Text = AuthList.CertificatePolicies(serial)
        ' An empty OID or K9anyP both select the anyPolicy option and clear the OID box; any other
        ' OID is shown for editing.
        If String.IsNullOrEmpty(AuthList.PolicyOID(serial)) Or AuthList.PolicyOID(serial) = K9anyP Then
            RadioButtonAnyPolicy.Checked = True
            TextBoxPolicyOID.Text = ""
        Else
            RadioButtonPolicyOID.Checked = True
            TextBoxPolicyOID.Text = AuthList.PolicyOID(serial)
        End If
        TextBoxCRLDistributionPoints.Text = AuthList.CRLDistributionPoints(serial)
        TextBoxAuthorityInfoAccess.Text = AuthList.AuthorityInfoAccess(serial)
    End Sub

    'ポリシーの選択
    Private Sub RadioButtonPolicyOID_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonPolicyOID.CheckedChanged
        ' The OID box is editable only while the explicit OID option is checked, including when
        ' the authority handler checks it.
        TextBoxPolicyOID.Enabled = RadioButtonPolicyOID.Checked
    End Sub

    '暗号プロバイダの選択 (ICカードの鍵は cer形式で出力するので, パスワードは不要)
    Private Sub ComboBoxCSP_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxCSP.SelectedIndexChanged
        SetKeyControls()
    End Sub

    'CSRを読み込む
    Private Sub ButtonCSR_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCSR.Click
        Using form As New SelectCSR
        ' The picker opens over this form; Using disposes it even when Exit Sub leaves after a
        ' cancel.
        form.Location = Me.Location
        form.ShowDialog()
        If form.CheckOk = False Then
            Exit Sub
        End If

        Debug.WriteLine("debug CSRが選択されました。")
        ' A non-empty file name is what marks a CSR as in use; SetKeyControls reads it to disable
        ' key size, provider and password.
        TextBoxFilename.Text = form.TextBoxFilename.Text

        'チェックされた項目をサブジェクトに反映する
        If form.CheckBoxCountryName.Checked Then TextBoxCountryName.Text = form.LabelCountryName.Text
        If form.CheckBoxStateOrProvinceName.Checked Then TextBoxStateOrProvinceName.Text = form.LabelStateOrProvinceName.Text
        If form.CheckBoxLocalityName.Checked Then TextBoxLocalityName.Text = form.LabelLocalityName.Text
        If form.CheckBoxOrganizationName.Checked Then TextBoxOrganizationName.Text = form.LabelOrganizationName.Text
        If form.CheckBoxOrganizationUnitName.Checked Then TextBoxOrganizationUnitName.Text = form.LabelOrganizationUnitName.Text
        If form.CheckBoxCommonName.Checked Then TextBoxCommonName.Text = form.LabelCommonName.Text
        If form.CheckBoxEmail.Checked Then TextBoxEmail.Text = form.LabelEmail.Text

        ' CSRの公開鍵を使うので, 鍵の作成とパスワードは不要
        SetKeyControls()
        End Using
    End Sub

    'CSRの指定を取り消す
    Private Sub ButtonCSRClear_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCSRClear.Click
        TextBoxFilename.Text = ""
        SetKeyControls()
    End Sub

    '画像を読み込む
    Private Sub ButtonPicture_Click(sender As System.Object, e As System.EventArgs) Handles ButtonPicture.Click
        Using form As New SelectPicture
        form.Location = Me.Location
        form.ShowDialog()
        If form.CheckOk = False Then
            Exit Sub
        End If

        Debug.WriteLine("debug 画像が選択されました。")
        TextBoxPicture.Text = form.TextBoxFilename.Text
        ' The clear button is offered only while a picture is set.
        ButtonPictureClear.Enabled = True
        End Using
    End Sub

    '画像の指定を取り消す
    Private Sub ButtonPictureClear_Click(sender As System.Object, e As System.EventArgs) Handles ButtonPictureClear.Click
        TextBoxPicture.Text = ""
        ButtonPictureClear.Enabled = False
    End Sub

    '鍵とパスワードの入力欄を CSR の有無と暗号プロバイダにあわせる
    Private Sub SetKeyControls()
        ' Example: no CSR with provider K9cspJpk leaves key size and provider enabled but the
        ' password disabled; with a CSR all three are disabled and the CSR clear button is
        ' enabled.
        Dim KeyCreate As Boolean = String.IsNullOrEmpty(TextBoxFilename.Text)
        ComboBoxKeysize.Enabled = KeyCreate
        ComboBoxCSP.Enabled = KeyCreate
        TextBoxPassword.Enabled = (KeyCreate And ComboBoxCSP.Text <> K9cspJpk)
        ButtonCSRClear.Enabled = Not KeyCreate
    End Sub

End Class
