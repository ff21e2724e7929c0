<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportCertMiddle01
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
        Me.TextBoxFilename = New System.Windows.Forms.TextBox()
        Me.ButtonFile = New System.Windows.Forms.Button()
        Me.ButtonRead = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxPassword = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxKeyfile = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxSerialNumber = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBoxCountryName = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBoxStateOrProvinceName = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBoxLocalityName = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBoxOrganizationName = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBoxOrganizationUnitName = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBoxCommonName = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBoxNotBefore = New System.Windows.Forms.TextBox()
        Me.TextBoxNotAfter = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBoxBasicConstraints = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBoxPathlen = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBoxCertificatePolicies = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBoxPolicyOID = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBoxCRLDistributionPoints = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBoxAuthorityInfoAccess = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBoxKeysize = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBoxSignatureAlgorithm = New System.Windows.Forms.TextBox()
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
        Me.Label1.Size = New System.Drawing.Size(224, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "認証局をインポートします"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(278, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "証明書ファイル (p12／pfx／cer)"
        '
        'TextBoxFilename
        '
        Me.TextBoxFilename.Location = New System.Drawing.Point(300, 44)
        Me.TextBoxFilename.Name = "TextBoxFilename"
        Me.TextBoxFilename.ReadOnly = True
        Me.TextBoxFilename.Size = New System.Drawing.Size(290, 22)
        Me.TextBoxFilename.TabIndex = 2
        '
        'ButtonFile
        '
        Me.ButtonFile.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonFile.Location = New System.Drawing.Point(600, 40)
        Me.ButtonFile.Name = "ButtonFile"
        Me.ButtonFile.Size = New System.Drawing.Size(80, 30)
        Me.ButtonFile.TabIndex = 3
        Me.ButtonFile.Text = "選択"
        Me.ButtonFile.UseVisualStyleBackColor = True
        '
        'ButtonRead
        '
        Me.ButtonRead.Enabled = False
        Me.ButtonRead.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonRead.Location = New System.Drawing.Point(690, 40)
        Me.ButtonRead.Name = "ButtonRead"
        Me.ButtonRead.Size = New System.Drawing.Size(80, 30)
        Me.ButtonRead.TabIndex = 4
        Me.ButtonRead.Text = "読込"
        Me.ButtonRead.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(233, 17)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "パスワード (p12／pfx形式)"
        '
        'TextBoxPassword
        '
        Me.TextBoxPassword.Location = New System.Drawing.Point(300, 72)
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.TextBoxPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxPassword.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxPassword.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(188, 17)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "秘密鍵ファイル (key)"
        '
        'TextBoxKeyfile
        '
        Me.TextBoxKeyfile.Location = New System.Drawing.Point(300, 100)
        Me.TextBoxKeyfile.Name = "TextBoxKeyfile"
        Me.TextBoxKeyfile.ReadOnly = True
        Me.TextBoxKeyfile.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxKeyfile.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(116, 17)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "シリアル番号"
        '
        'TextBoxSerialNumber
        '
        Me.TextBoxSerialNumber.Location = New System.Drawing.Point(300, 128)
        Me.TextBoxSerialNumber.Name = "TextBoxSerialNumber"
        Me.TextBoxSerialNumber.ReadOnly = True
        Me.TextBoxSerialNumber.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxSerialNumber.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(44, 17)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "　国"
        '
        'TextBoxCountryName
        '
        Me.TextBoxCountryName.Location = New System.Drawing.Point(300, 156)
        Me.TextBoxCountryName.Name = "TextBoxCountryName"
        Me.TextBoxCountryName.ReadOnly = True
        Me.TextBoxCountryName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCountryName.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 184)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(98, 17)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "　都道府県"
        '
        'TextBoxStateOrProvinceName
        '
        Me.TextBoxStateOrProvinceName.Location = New System.Drawing.Point(300, 184)
        Me.TextBoxStateOrProvinceName.Name = "TextBoxStateOrProvinceName"
        Me.TextBoxStateOrProvinceName.ReadOnly = True
        Me.TextBoxStateOrProvinceName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxStateOrProvinceName.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 212)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 17)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "　区市町村"
        '
        'TextBoxLocalityName
        '
        Me.TextBoxLocalityName.Location = New System.Drawing.Point(300, 212)
        Me.TextBoxLocalityName.Name = "TextBoxLocalityName"
        Me.TextBoxLocalityName.ReadOnly = True
        Me.TextBoxLocalityName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxLocalityName.TabIndex = 16
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 240)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(170, 17)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "　組織名／正式名称"
        '
        'TextBoxOrganizationName
        '
        Me.TextBoxOrganizationName.Location = New System.Drawing.Point(300, 240)
        Me.TextBoxOrganizationName.Name = "TextBoxOrganizationName"
        Me.TextBoxOrganizationName.ReadOnly = True
        Me.TextBoxOrganizationName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxOrganizationName.TabIndex = 18
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 268)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 17)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "　部署名"
        '
        'TextBoxOrganizationUnitName
        '
        Me.TextBoxOrganizationUnitName.Location = New System.Drawing.Point(300, 268)
        Me.TextBoxOrganizationUnitName.Name = "TextBoxOrganizationUnitName"
        Me.TextBoxOrganizationUnitName.ReadOnly = True
        Me.TextBoxOrganizationUnitName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxOrganizationUnitName.TabIndex = 20
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 296)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(152, 17)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "　一般名称／略称"
        '
        'TextBoxCommonName
        '
        Me.TextBoxCommonName.Location = New System.Drawing.Point(300, 296)
        Me.TextBoxCommonName.Name = "TextBoxCommonName"
        Me.TextBoxCommonName.ReadOnly = True
        Me.TextBoxCommonName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCommonName.TabIndex = 22
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 324)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 17)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "有効期間"
        '
        'TextBoxNotBefore
        '
        Me.TextBoxNotBefore.Location = New System.Drawing.Point(300, 324)
        Me.TextBoxNotBefore.Name = "TextBoxNotBefore"
        Me.TextBoxNotBefore.ReadOnly = True
        Me.TextBoxNotBefore.Size = New System.Drawing.Size(200, 22)
        Me.TextBoxNotBefore.TabIndex = 24
        '
        'TextBoxNotAfter
        '
        Me.TextBoxNotAfter.Location = New System.Drawing.Point(570, 324)
        Me.TextBoxNotAfter.Name = "TextBoxNotAfter"
        Me.TextBoxNotAfter.ReadOnly = True
        Me.TextBoxNotAfter.Size = New System.Drawing.Size(200, 22)
        Me.TextBoxNotAfter.TabIndex = 25
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(525, 324)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(26, 17)
        Me.Label13.TabIndex = 26
        Me.Label13.Text = "～"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(12, 352)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(80, 17)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "基本制約"
        '
        'TextBoxBasicConstraints
        '
        Me.TextBoxBasicConstraints.Location = New System.Drawing.Point(300, 352)
        Me.TextBoxBasicConstraints.Name = "TextBoxBasicConstraints"
        Me.TextBoxBasicConstraints.ReadOnly = True
        Me.TextBoxBasicConstraints.Size = New System.Drawing.Size(200, 22)
        Me.TextBoxBasicConstraints.TabIndex = 28
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(12, 380)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(134, 17)
        Me.Label15.TabIndex = 29
        Me.Label15.Text = "　下位の階層数"
        '
        'TextBoxPathlen
        '
        Me.TextBoxPathlen.Location = New System.Drawing.Point(300, 380)
        Me.TextBoxPathlen.Name = "TextBoxPathlen"
        Me.TextBoxPathlen.ReadOnly = True
        Me.TextBoxPathlen.Size = New System.Drawing.Size(100, 22)
        Me.TextBoxPathlen.TabIndex = 30
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(12, 408)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(242, 17)
        Me.Label16.TabIndex = 31
        Me.Label16.Text = "証明書ポリシー (URI／文言)"
        '
        'TextBoxCertificatePolicies
        '
        Me.TextBoxCertificatePolicies.Location = New System.Drawing.Point(300, 408)
        Me.TextBoxCertificatePolicies.Name = "TextBoxCertificatePolicies"
        Me.TextBoxCertificatePolicies.ReadOnly = True
        Me.TextBoxCertificatePolicies.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCertificatePolicies.TabIndex = 32
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.Location = New System.Drawing.Point(12, 436)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(125, 17)
        Me.Label17.TabIndex = 33
        Me.Label17.Text = "　ポリシーOID"
        '
        'TextBoxPolicyOID
        '
        Me.TextBoxPolicyOID.Location = New System.Drawing.Point(300, 436)
        Me.TextBoxPolicyOID.Name = "TextBoxPolicyOID"
        Me.TextBoxPolicyOID.ReadOnly = True
        Me.TextBoxPolicyOID.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxPolicyOID.TabIndex = 34
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.Location = New System.Drawing.Point(12, 464)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(143, 17)
        Me.Label18.TabIndex = 35
        Me.Label18.Text = "CRL配布ポイント"
        '
        'TextBoxCRLDistributionPoints
        '
        Me.TextBoxCRLDistributionPoints.Location = New System.Drawing.Point(300, 464)
        Me.TextBoxCRLDistributionPoints.Name = "TextBoxCRLDistributionPoints"
        Me.TextBoxCRLDistributionPoints.ReadOnly = True
        Me.TextBoxCRLDistributionPoints.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCRLDistributionPoints.TabIndex = 36
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.Location = New System.Drawing.Point(12, 492)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(170, 17)
        Me.Label19.TabIndex = 37
        Me.Label19.Text = "認証局情報アクセス"
        '
        'TextBoxAuthorityInfoAccess
        '
        Me.TextBoxAuthorityInfoAccess.Location = New System.Drawing.Point(300, 492)
        Me.TextBoxAuthorityInfoAccess.Name = "TextBoxAuthorityInfoAccess"
        Me.TextBoxAuthorityInfoAccess.ReadOnly = True
        Me.TextBoxAuthorityInfoAccess.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxAuthorityInfoAccess.TabIndex = 38
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.Location = New System.Drawing.Point(12, 520)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(44, 17)
        Me.Label20.TabIndex = 39
        Me.Label20.Text = "鍵長"
        '
        'TextBoxKeysize
        '
        Me.TextBoxKeysize.Location = New System.Drawing.Point(300, 520)
        Me.TextBoxKeysize.Name = "TextBoxKeysize"
        Me.TextBoxKeysize.ReadOnly = True
        Me.TextBoxKeysize.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxKeysize.TabIndex = 40
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label21.Location = New System.Drawing.Point(12, 548)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(152, 17)
        Me.Label21.TabIndex = 41
        Me.Label21.Text = "署名アルゴリズム"
        '
        'TextBoxSignatureAlgorithm
        '
        Me.TextBoxSignatureAlgorithm.Location = New System.Drawing.Point(300, 548)
        Me.TextBoxSignatureAlgorithm.Name = "TextBoxSignatureAlgorithm"
        Me.TextBoxSignatureAlgorithm.ReadOnly = True
        Me.TextBoxSignatureAlgorithm.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxSignatureAlgorithm.TabIndex = 42
        '
        'ButtonOK
        '
        Me.ButtonOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonOK.Location = New System.Drawing.Point(500, 590)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(120, 30)
        Me.ButtonOK.TabIndex = 100
        Me.ButtonOK.Text = "実行"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(650, 590)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(120, 30)
        Me.ButtonCancel.TabIndex = 101
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ImportCertMiddle01
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 633)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxFilename)
        Me.Controls.Add(Me.ButtonFile)
        Me.Controls.Add(Me.ButtonRead)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxPassword)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBoxKeyfile)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBoxSerialNumber)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBoxCountryName)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBoxStateOrProvinceName)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBoxLocalityName)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBoxOrganizationName)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBoxOrganizationUnitName)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.TextBoxCommonName)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TextBoxNotBefore)
        Me.Controls.Add(Me.TextBoxNotAfter)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TextBoxBasicConstraints)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TextBoxPathlen)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBoxCertificatePolicies)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TextBoxPolicyOID)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TextBoxCRLDistributionPoints)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.TextBoxAuthorityInfoAccess)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.TextBoxKeysize)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.TextBoxSignatureAlgorithm)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.MaximumSize = New System.Drawing.Size(800, 680)
        Me.MinimumSize = New System.Drawing.Size(800, 680)
        Me.Name = "ImportCertMiddle01"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "認証局のインポート"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxFilename As System.Windows.Forms.TextBox
    Friend WithEvents ButtonFile As System.Windows.Forms.Button
    Friend WithEvents ButtonRead As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxKeyfile As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCountryName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBoxStateOrProvinceName As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBoxLocalityName As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxOrganizationName As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBoxOrganizationUnitName As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCommonName As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBoxNotBefore As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxNotAfter As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBoxBasicConstraints As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPathlen As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCertificatePolicies As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPolicyOID As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCRLDistributionPoints As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAuthorityInfoAccess As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBoxKeysize As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBoxSignatureAlgorithm As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
