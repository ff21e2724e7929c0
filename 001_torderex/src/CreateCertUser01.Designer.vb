<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateCertUser01
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBoxAuthority = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxFilename = New System.Windows.Forms.TextBox()
        Me.ButtonCSR = New System.Windows.Forms.Button()
        Me.ButtonCSRClear = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxCountryName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxStateOrProvinceName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBoxLocalityName = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBoxOrganizationName = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBoxOrganizationUnitName = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBoxCommonName = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBoxEmail = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.DateTimePickerNotBefore = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePickerNotAfter = New System.Windows.Forms.DateTimePicker()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBoxCertificatePolicies = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.RadioButtonAnyPolicy = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPolicyOID = New System.Windows.Forms.RadioButton()
        Me.TextBoxPolicyOID = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBoxCRLDistributionPoints = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBoxAuthorityInfoAccess = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBoxPicture = New System.Windows.Forms.TextBox()
        Me.ButtonPicture = New System.Windows.Forms.Button()
        Me.ButtonPictureClear = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBoxPassword = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ComboBoxCSP = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ComboBoxKeysize = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBoxSignAlgo = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.CheckBoxWithCert = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.ComboBoxSSLclient = New System.Windows.Forms.ComboBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(206, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "個人証明書を作成します"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(215, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "認証局 (証明書の発行者)"
        '
        'ComboBoxAuthority
        '
        Me.ComboBoxAuthority.FormattingEnabled = True
        Me.ComboBoxAuthority.Location = New System.Drawing.Point(300, 44)
        Me.ComboBoxAuthority.Name = "ComboBoxAuthority"
        Me.ComboBoxAuthority.Size = New System.Drawing.Size(470, 23)
        Me.ComboBoxAuthority.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(197, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "CSR（証明書作成要求）"
        '
        'TextBoxFilename
        '
        Me.TextBoxFilename.Location = New System.Drawing.Point(300, 72)
        Me.TextBoxFilename.Name = "TextBoxFilename"
        Me.TextBoxFilename.ReadOnly = True
        Me.TextBoxFilename.Size = New System.Drawing.Size(290, 22)
        Me.TextBoxFilename.TabIndex = 4
        '
        'ButtonCSR
        '
        Me.ButtonCSR.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCSR.Location = New System.Drawing.Point(600, 68)
        Me.ButtonCSR.Name = "ButtonCSR"
        Me.ButtonCSR.Size = New System.Drawing.Size(80, 30)
        Me.ButtonCSR.TabIndex = 5
        Me.ButtonCSR.Text = "選択"
        Me.ButtonCSR.UseVisualStyleBackColor = True
        '
        'ButtonCSRClear
        '
        Me.ButtonCSRClear.Enabled = False
        Me.ButtonCSRClear.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCSRClear.Location = New System.Drawing.Point(690, 68)
        Me.ButtonCSRClear.Name = "ButtonCSRClear"
        Me.ButtonCSRClear.Size = New System.Drawing.Size(80, 30)
        Me.ButtonCSRClear.TabIndex = 6
        Me.ButtonCSRClear.Text = "解除"
        Me.ButtonCSRClear.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 17)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "　国"
        '
        'TextBoxCountryName
        '
        Me.TextBoxCountryName.Location = New System.Drawing.Point(300, 100)
        Me.TextBoxCountryName.Name = "TextBoxCountryName"
        Me.TextBoxCountryName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCountryName.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 17)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "　都道府県"
        '
        'TextBoxStateOrProvinceName
        '
        Me.TextBoxStateOrProvinceName.Location = New System.Drawing.Point(300, 128)
        Me.TextBoxStateOrProvinceName.Name = "TextBoxStateOrProvinceName"
        Me.TextBoxStateOrProvinceName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxStateOrProvinceName.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 17)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "　区市町村"
        '
        'TextBoxLocalityName
        '
        Me.TextBoxLocalityName.Location = New System.Drawing.Point(300, 156)
        Me.TextBoxLocalityName.Name = "TextBoxLocalityName"
        Me.TextBoxLocalityName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxLocalityName.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 184)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(170, 17)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "　組織名／正式名称"
        '
        'TextBoxOrganizationName
        '
        Me.TextBoxOrganizationName.Location = New System.Drawing.Point(300, 184)
        Me.TextBoxOrganizationName.Name = "TextBoxOrganizationName"
        Me.TextBoxOrganizationName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxOrganizationName.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 212)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 17)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "　部署名"
        '
        'TextBoxOrganizationUnitName
        '
        Me.TextBoxOrganizationUnitName.Location = New System.Drawing.Point(300, 212)
        Me.TextBoxOrganizationUnitName.Name = "TextBoxOrganizationUnitName"
        Me.TextBoxOrganizationUnitName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxOrganizationUnitName.TabIndex = 16
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 240)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(170, 17)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "　氏名（一般名称）"
        '
        'TextBoxCommonName
        '
        Me.TextBoxCommonName.Location = New System.Drawing.Point(300, 240)
        Me.TextBoxCommonName.Name = "TextBoxCommonName"
        Me.TextBoxCommonName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCommonName.TabIndex = 18
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 268)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(116, 17)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "　電子メール"
        '
        'TextBoxEmail
        '
        Me.TextBoxEmail.Location = New System.Drawing.Point(300, 268)
        Me.TextBoxEmail.Name = "TextBoxEmail"
        Me.TextBoxEmail.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxEmail.TabIndex = 20
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 296)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 17)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "有効期間"
        '
        'DateTimePickerNotBefore
        '
        Me.DateTimePickerNotBefore.Location = New System.Drawing.Point(300, 296)
        Me.DateTimePickerNotBefore.Name = "DateTimePickerNotBefore"
        Me.DateTimePickerNotBefore.Size = New System.Drawing.Size(200, 22)
        Me.DateTimePickerNotBefore.TabIndex = 22
        '
        'DateTimePickerNotAfter
        '
        Me.DateTimePickerNotAfter.Location = New System.Drawing.Point(570, 296)
        Me.DateTimePickerNotAfter.Name = "DateTimePickerNotAfter"
        Me.DateTimePickerNotAfter.Size = New System.Drawing.Size(200, 22)
        Me.DateTimePickerNotAfter.TabIndex = 23
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(525, 296)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(26, 17)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "～"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(12, 324)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(242, 17)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "証明書ポリシー (URI／文言)"
        '
        'TextBoxCertificatePolicies
        '
        Me.TextBoxCertificatePolicies.Location = New System.Drawing.Point(300, 324)
        Me.TextBoxCertificatePolicies.Name = "TextBoxCertificatePolicies"
        Me.TextBoxCertificatePolicies.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCertificatePolicies.TabIndex = 26
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(12, 352)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(125, 17)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "　ポリシーOID"
        '
        'RadioButtonAnyPolicy
        '
        Me.RadioButtonAnyPolicy.AutoSize = True
        Me.RadioButtonAnyPolicy.Checked = True
        Me.RadioButtonAnyPolicy.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButtonAnyPolicy.Location = New System.Drawing.Point(300, 352)
        Me.RadioButtonAnyPolicy.Name = "RadioButtonAnyPolicy"
        Me.RadioButtonAnyPolicy.Size = New System.Drawing.Size(109, 21)
        Me.RadioButtonAnyPolicy.TabIndex = 28
        Me.RadioButtonAnyPolicy.TabStop = True
        Me.RadioButtonAnyPolicy.Text = "AnyPolicy"
        Me.RadioButtonAnyPolicy.UseVisualStyleBackColor = True
        '
        'RadioButtonPolicyOID
        '
        Me.RadioButtonPolicyOID.AutoSize = True
        Me.RadioButtonPolicyOID.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButtonPolicyOID.Location = New System.Drawing.Point(420, 352)
        Me.RadioButtonPolicyOID.Name = "RadioButtonPolicyOID"
        Me.RadioButtonPolicyOID.Size = New System.Drawing.Size(28, 21)
        Me.RadioButtonPolicyOID.TabIndex = 29
        Me.RadioButtonPolicyOID.Text = ""
        Me.RadioButtonPolicyOID.UseVisualStyleBackColor = True
        '
        'TextBoxPolicyOID
        '
        Me.TextBoxPolicyOID.Location = New System.Drawing.Point(450, 352)
        Me.TextBoxPolicyOID.Name = "TextBoxPolicyOID"
        Me.TextBoxPolicyOID.Size = New System.Drawing.Size(320, 22)
        Me.TextBoxPolicyOID.TabIndex = 30
        Me.TextBoxPolicyOID.Enabled = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(12, 380)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(143, 17)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "CRL配布ポイント"
        '
        'TextBoxCRLDistributionPoints
        '
        Me.TextBoxCRLDistributionPoints.Location = New System.Drawing.Point(300, 380)
        Me.TextBoxCRLDistributionPoints.Name = "TextBoxCRLDistributionPoints"
        Me.TextBoxCRLDistributionPoints.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCRLDistributionPoints.TabIndex = 32
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(12, 408)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(170, 17)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = "認証局情報アクセス"
        '
        'TextBoxAuthorityInfoAccess
        '
        Me.TextBoxAuthorityInfoAccess.Location = New System.Drawing.Point(300, 408)
        Me.TextBoxAuthorityInfoAccess.Name = "TextBoxAuthorityInfoAccess"
        Me.TextBoxAuthorityInfoAccess.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxAuthorityInfoAccess.TabIndex = 34
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.Location = New System.Drawing.Point(12, 436)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(197, 17)
        Me.Label17.TabIndex = 35
        Me.Label17.Text = "画像 (2048バイト以下)"
        '
        'TextBoxPicture
        '
        Me.TextBoxPicture.Location = New System.Drawing.Point(300, 436)
        Me.TextBoxPicture.Name = "TextBoxPicture"
        Me.TextBoxPicture.ReadOnly = True
        Me.TextBoxPicture.Size = New System.Drawing.Size(290, 22)
        Me.TextBoxPicture.TabIndex = 36
        '
        'ButtonPicture
        '
        Me.ButtonPicture.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonPicture.Location = New System.Drawing.Point(600, 432)
        Me.ButtonPicture.Name = "ButtonPicture"
        Me.ButtonPicture.Size = New System.Drawing.Size(80, 30)
        Me.ButtonPicture.TabIndex = 37
        Me.ButtonPicture.Text = "選択"
        Me.ButtonPicture.UseVisualStyleBackColor = True
        '
        'ButtonPictureClear
        '
        Me.ButtonPictureClear.Enabled = False
        Me.ButtonPictureClear.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonPictureClear.Location = New System.Drawing.Point(690, 432)
        Me.ButtonPictureClear.Name = "ButtonPictureClear"
        Me.ButtonPictureClear.Size = New System.Drawing.Size(80, 30)
        Me.ButtonPictureClear.TabIndex = 38
        Me.ButtonPictureClear.Text = "解除"
        Me.ButtonPictureClear.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.Location = New System.Drawing.Point(12, 464)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(188, 17)
        Me.Label18.TabIndex = 39
        Me.Label18.Text = "パスワード (p12形式)"
        '
        'TextBoxPassword
        '
        Me.TextBoxPassword.Location = New System.Drawing.Point(300, 464)
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.TextBoxPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxPassword.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxPassword.TabIndex = 40
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.Location = New System.Drawing.Point(12, 492)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(134, 17)
        Me.Label19.TabIndex = 41
        Me.Label19.Text = "暗号プロバイダ"
        '
        'ComboBoxCSP
        '
        Me.ComboBoxCSP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxCSP.FormattingEnabled = True
        Me.ComboBoxCSP.Items.AddRange(New Object() {"Microsoft Base Cryptographic Provider v1.0", "Microsoft Enhanced RSA and AES Cryptographic Provider", "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)", "JPKI Crypto Service Provider"})
        Me.ComboBoxCSP.Location = New System.Drawing.Point(300, 492)
        Me.ComboBoxCSP.Name = "ComboBoxCSP"
        Me.ComboBoxCSP.Size = New System.Drawing.Size(470, 23)
        Me.ComboBoxCSP.TabIndex = 42
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.Location = New System.Drawing.Point(12, 520)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(44, 17)
        Me.Label20.TabIndex = 43
        Me.Label20.Text = "鍵長"
        '
        'ComboBoxKeysize
        '
        Me.ComboBoxKeysize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxKeysize.FormattingEnabled = True
        Me.ComboBoxKeysize.Items.AddRange(New Object() {"1024", "2048", "4096"})
        Me.ComboBoxKeysize.Location = New System.Drawing.Point(300, 520)
        Me.ComboBoxKeysize.Name = "ComboBoxKeysize"
        Me.ComboBoxKeysize.Size = New System.Drawing.Size(470, 23)
        Me.ComboBoxKeysize.TabIndex = 44
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label21.Location = New System.Drawing.Point(12, 548)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(152, 17)
        Me.Label21.TabIndex = 45
        Me.Label21.Text = "署名アルゴリズム"
        '
        'TextBoxSignAlgo
        '
        Me.TextBoxSignAlgo.Location = New System.Drawing.Point(300, 548)
        Me.TextBoxSignAlgo.Name = "TextBoxSignAlgo"
        Me.TextBoxSignAlgo.ReadOnly = True
        Me.TextBoxSignAlgo.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxSignAlgo.TabIndex = 46
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label22.Location = New System.Drawing.Point(12, 576)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(134, 17)
        Me.Label22.TabIndex = 47
        Me.Label22.Text = "認証局の証明書"
        '
        'CheckBoxWithCert
        '
        Me.CheckBoxWithCert.AutoSize = True
        Me.CheckBoxWithCert.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxWithCert.Location = New System.Drawing.Point(300, 576)
        Me.CheckBoxWithCert.Name = "CheckBoxWithCert"
        Me.CheckBoxWithCert.Size = New System.Drawing.Size(100, 21)
        Me.CheckBoxWithCert.TabIndex = 48
        Me.CheckBoxWithCert.Text = "同梱する"
        Me.CheckBoxWithCert.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label23.Location = New System.Drawing.Point(12, 604)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(179, 17)
        Me.Label23.TabIndex = 49
        Me.Label23.Text = "SSLクライアント認証"
        '
        'ComboBoxSSLclient
        '
        Me.ComboBoxSSLclient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSSLclient.FormattingEnabled = True
        Me.ComboBoxSSLclient.Items.AddRange(New Object() {"SSLクライアント認証を行わない", "SSLrequireファイルを作成する (Apache用)", "マッピング内容を出力する (IIS7用)"})
        Me.ComboBoxSSLclient.Location = New System.Drawing.Point(300, 604)
        Me.ComboBoxSSLclient.Name = "ComboBoxSSLclient"
        Me.ComboBoxSSLclient.Size = New System.Drawing.Size(470, 23)
        Me.ComboBoxSSLclient.TabIndex = 50
        '
        'ButtonOK
        '
        Me.ButtonOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonOK.Location = New System.Drawing.Point(500, 646)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(120, 30)
        Me.ButtonOK.TabIndex = 100
        Me.ButtonOK.Text = "確認"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(650, 646)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(120, 30)
        Me.ButtonCancel.TabIndex = 101
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'CreateCertUser01
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 689)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBoxAuthority)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxFilename)
        Me.Controls.Add(Me.ButtonCSR)
        Me.Controls.Add(Me.ButtonCSRClear)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBoxCountryName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBoxStateOrProvinceName)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBoxLocalityName)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBoxOrganizationName)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBoxOrganizationUnitName)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBoxCommonName)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBoxEmail)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.DateTimePickerNotBefore)
        Me.Controls.Add(Me.DateTimePickerNotAfter)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBoxCertificatePolicies)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.RadioButtonAnyPolicy)
        Me.Controls.Add(Me.RadioButtonPolicyOID)
        Me.Controls.Add(Me.TextBoxPolicyOID)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TextBoxCRLDistributionPoints)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBoxAuthorityInfoAccess)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TextBoxPicture)
        Me.Controls.Add(Me.ButtonPicture)
        Me.Controls.Add(Me.ButtonPictureClear)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TextBoxPassword)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.ComboBoxCSP)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.ComboBoxKeysize)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.TextBoxSignAlgo)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.CheckBoxWithCert)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.ComboBoxSSLclient)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.MaximumSize = New System.Drawing.Size(800, 736)
        Me.MinimumSize = New System.Drawing.Size(800, 736)
        Me.Name = "CreateCertUser01"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "個人証明書の作成"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAuthority As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxFilename As System.Windows.Forms.TextBox
    Friend WithEvents ButtonCSR As System.Windows.Forms.Button
    Friend WithEvents ButtonCSRClear As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCountryName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxStateOrProvinceName As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxLocalityName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBoxOrganizationName As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBoxOrganizationUnitName As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCommonName As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBoxEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DateTimePickerNotBefore As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerNotAfter As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCertificatePolicies As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents RadioButtonAnyPolicy As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPolicyOID As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxPolicyOID As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCRLDistributionPoints As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAuthorityInfoAccess As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPicture As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPicture As System.Windows.Forms.Button
    Friend WithEvents ButtonPictureClear As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxCSP As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxKeysize As System.Windows.Forms.ComboBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBoxSignAlgo As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxWithCert As System.Windows.Forms.CheckBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSSLclient As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
