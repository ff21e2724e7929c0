<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateCertServer02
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
        Me.TextBoxAuthority = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxFilename = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxCountryName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxStateOrProvinceName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBoxLocalityName = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBoxStreet = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBoxPostalCode = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBoxOrganizationName = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBoxOrganizationUnitName = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBoxCommonName = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBoxJICountryName = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBoxJIStateOrProvinceName = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBoxJILocalityName = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBoxJINumber = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBoxNotBefore = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBoxNotAfter = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBoxCertificatePolicies = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.LabelAnyPolicy = New System.Windows.Forms.Label()
        Me.LabelPolicyOID = New System.Windows.Forms.Label()
        Me.TextBoxPolicyOID = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBoxCRLDistributionPoints = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBoxAuthorityInfoAccess = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBoxServerType = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBoxPassword = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBoxCSP = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TextBoxKeysize = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TextBoxSignAlgo = New System.Windows.Forms.TextBox()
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
        Me.Label1.Size = New System.Drawing.Size(242, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "サーバー証明書を作成します"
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
        'TextBoxAuthority
        '
        Me.TextBoxAuthority.Location = New System.Drawing.Point(300, 44)
        Me.TextBoxAuthority.Name = "TextBoxAuthority"
        Me.TextBoxAuthority.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxAuthority.TabIndex = 2
        Me.TextBoxAuthority.ReadOnly = True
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
        Me.TextBoxFilename.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxFilename.TabIndex = 4
        Me.TextBoxFilename.ReadOnly = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 17)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "　国"
        '
        'TextBoxCountryName
        '
        Me.TextBoxCountryName.Location = New System.Drawing.Point(300, 100)
        Me.TextBoxCountryName.Name = "TextBoxCountryName"
        Me.TextBoxCountryName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCountryName.TabIndex = 6
        Me.TextBoxCountryName.ReadOnly = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 17)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "　都道府県"
        '
        'TextBoxStateOrProvinceName
        '
        Me.TextBoxStateOrProvinceName.Location = New System.Drawing.Point(300, 128)
        Me.TextBoxStateOrProvinceName.Name = "TextBoxStateOrProvinceName"
        Me.TextBoxStateOrProvinceName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxStateOrProvinceName.TabIndex = 8
        Me.TextBoxStateOrProvinceName.ReadOnly = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 17)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "　区市町村"
        '
        'TextBoxLocalityName
        '
        Me.TextBoxLocalityName.Location = New System.Drawing.Point(300, 156)
        Me.TextBoxLocalityName.Name = "TextBoxLocalityName"
        Me.TextBoxLocalityName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxLocalityName.TabIndex = 10
        Me.TextBoxLocalityName.ReadOnly = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 184)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 17)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "　番地"
        '
        'TextBoxStreet
        '
        Me.TextBoxStreet.Location = New System.Drawing.Point(300, 184)
        Me.TextBoxStreet.Name = "TextBoxStreet"
        Me.TextBoxStreet.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxStreet.TabIndex = 12
        Me.TextBoxStreet.ReadOnly = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 212)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 17)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "　郵便番号"
        '
        'TextBoxPostalCode
        '
        Me.TextBoxPostalCode.Location = New System.Drawing.Point(300, 212)
        Me.TextBoxPostalCode.Name = "TextBoxPostalCode"
        Me.TextBoxPostalCode.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxPostalCode.TabIndex = 14
        Me.TextBoxPostalCode.ReadOnly = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 240)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(170, 17)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "　組織名／正式名称"
        '
        'TextBoxOrganizationName
        '
        Me.TextBoxOrganizationName.Location = New System.Drawing.Point(300, 240)
        Me.TextBoxOrganizationName.Name = "TextBoxOrganizationName"
        Me.TextBoxOrganizationName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxOrganizationName.TabIndex = 16
        Me.TextBoxOrganizationName.ReadOnly = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 268)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 17)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "　部署名"
        '
        'TextBoxOrganizationUnitName
        '
        Me.TextBoxOrganizationUnitName.Location = New System.Drawing.Point(300, 268)
        Me.TextBoxOrganizationUnitName.Name = "TextBoxOrganizationUnitName"
        Me.TextBoxOrganizationUnitName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxOrganizationUnitName.TabIndex = 18
        Me.TextBoxOrganizationUnitName.ReadOnly = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 296)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(224, 17)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "　ドメイン名（一般名称）"
        '
        'TextBoxCommonName
        '
        Me.TextBoxCommonName.Location = New System.Drawing.Point(300, 296)
        Me.TextBoxCommonName.Name = "TextBoxCommonName"
        Me.TextBoxCommonName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCommonName.TabIndex = 20
        Me.TextBoxCommonName.ReadOnly = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 324)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(206, 17)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "　国（法人設立管轄地）"
        '
        'TextBoxJICountryName
        '
        Me.TextBoxJICountryName.Location = New System.Drawing.Point(300, 324)
        Me.TextBoxJICountryName.Name = "TextBoxJICountryName"
        Me.TextBoxJICountryName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxJICountryName.TabIndex = 22
        Me.TextBoxJICountryName.ReadOnly = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(12, 352)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(260, 17)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "　都道府県（法人設立管轄地）"
        '
        'TextBoxJIStateOrProvinceName
        '
        Me.TextBoxJIStateOrProvinceName.Location = New System.Drawing.Point(300, 352)
        Me.TextBoxJIStateOrProvinceName.Name = "TextBoxJIStateOrProvinceName"
        Me.TextBoxJIStateOrProvinceName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxJIStateOrProvinceName.TabIndex = 24
        Me.TextBoxJIStateOrProvinceName.ReadOnly = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(12, 380)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(260, 17)
        Me.Label14.TabIndex = 25
        Me.Label14.Text = "　区市町村（法人設立管轄地）"
        '
        'TextBoxJILocalityName
        '
        Me.TextBoxJILocalityName.Location = New System.Drawing.Point(300, 380)
        Me.TextBoxJILocalityName.Name = "TextBoxJILocalityName"
        Me.TextBoxJILocalityName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxJILocalityName.TabIndex = 26
        Me.TextBoxJILocalityName.ReadOnly = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(12, 408)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(98, 17)
        Me.Label15.TabIndex = 27
        Me.Label15.Text = "　法人番号"
        '
        'TextBoxJINumber
        '
        Me.TextBoxJINumber.Location = New System.Drawing.Point(300, 408)
        Me.TextBoxJINumber.Name = "TextBoxJINumber"
        Me.TextBoxJINumber.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxJINumber.TabIndex = 28
        Me.TextBoxJINumber.ReadOnly = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(12, 436)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(80, 17)
        Me.Label16.TabIndex = 29
        Me.Label16.Text = "有効期間"
        '
        'TextBoxNotBefore
        '
        Me.TextBoxNotBefore.Location = New System.Drawing.Point(300, 436)
        Me.TextBoxNotBefore.Name = "TextBoxNotBefore"
        Me.TextBoxNotBefore.Size = New System.Drawing.Size(200, 22)
        Me.TextBoxNotBefore.TabIndex = 30
        Me.TextBoxNotBefore.ReadOnly = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.Location = New System.Drawing.Point(525, 436)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(26, 17)
        Me.Label17.TabIndex = 31
        Me.Label17.Text = "～"
        '
        'TextBoxNotAfter
        '
        Me.TextBoxNotAfter.Location = New System.Drawing.Point(570, 436)
        Me.TextBoxNotAfter.Name = "TextBoxNotAfter"
        Me.TextBoxNotAfter.Size = New System.Drawing.Size(200, 22)
        Me.TextBoxNotAfter.TabIndex = 32
        Me.TextBoxNotAfter.ReadOnly = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.Location = New System.Drawing.Point(12, 464)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(242, 17)
        Me.Label18.TabIndex = 33
        Me.Label18.Text = "証明書ポリシー (URI／文言)"
        '
        'TextBoxCertificatePolicies
        '
        Me.TextBoxCertificatePolicies.Location = New System.Drawing.Point(300, 464)
        Me.TextBoxCertificatePolicies.Name = "TextBoxCertificatePolicies"
        Me.TextBoxCertificatePolicies.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCertificatePolicies.TabIndex = 34
        Me.TextBoxCertificatePolicies.ReadOnly = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.Location = New System.Drawing.Point(12, 492)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(125, 17)
        Me.Label19.TabIndex = 35
        Me.Label19.Text = "　ポリシーOID"
        '
        'LabelAnyPolicy
        '
        Me.LabelAnyPolicy.AutoSize = True
        Me.LabelAnyPolicy.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelAnyPolicy.Location = New System.Drawing.Point(300, 492)
        Me.LabelAnyPolicy.Name = "LabelAnyPolicy"
        Me.LabelAnyPolicy.Size = New System.Drawing.Size(116, 17)
        Me.LabelAnyPolicy.TabIndex = 36
        Me.LabelAnyPolicy.Text = "● AnyPolicy"
        '
        'LabelPolicyOID
        '
        Me.LabelPolicyOID.AutoSize = True
        Me.LabelPolicyOID.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPolicyOID.Location = New System.Drawing.Point(420, 492)
        Me.LabelPolicyOID.Name = "LabelPolicyOID"
        Me.LabelPolicyOID.Size = New System.Drawing.Size(26, 17)
        Me.LabelPolicyOID.TabIndex = 37
        Me.LabelPolicyOID.Text = "○"
        '
        'TextBoxPolicyOID
        '
        Me.TextBoxPolicyOID.Location = New System.Drawing.Point(450, 492)
        Me.TextBoxPolicyOID.Name = "TextBoxPolicyOID"
        Me.TextBoxPolicyOID.Size = New System.Drawing.Size(320, 22)
        Me.TextBoxPolicyOID.TabIndex = 38
        Me.TextBoxPolicyOID.ReadOnly = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.Location = New System.Drawing.Point(12, 520)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(143, 17)
        Me.Label20.TabIndex = 39
        Me.Label20.Text = "CRL配布ポイント"
        '
        'TextBoxCRLDistributionPoints
        '
        Me.TextBoxCRLDistributionPoints.Location = New System.Drawing.Point(300, 520)
        Me.TextBoxCRLDistributionPoints.Name = "TextBoxCRLDistributionPoints"
        Me.TextBoxCRLDistributionPoints.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCRLDistributionPoints.TabIndex = 40
        Me.TextBoxCRLDistributionPoints.ReadOnly = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label21.Location = New System.Drawing.Point(12, 548)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(170, 17)
        Me.Label21.TabIndex = 41
        Me.Label21.Text = "認証局情報アクセス"
        '
        'TextBoxAuthorityInfoAccess
        '
        Me.TextBoxAuthorityInfoAccess.Location = New System.Drawing.Point(300, 548)
        Me.TextBoxAuthorityInfoAccess.Name = "TextBoxAuthorityInfoAccess"
        Me.TextBoxAuthorityInfoAccess.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxAuthorityInfoAccess.TabIndex = 42
        Me.TextBoxAuthorityInfoAccess.ReadOnly = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label22.Location = New System.Drawing.Point(12, 576)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(242, 17)
        Me.Label22.TabIndex = 43
        Me.Label22.Text = "サーバーの種類（出力形式）"
        '
        'TextBoxServerType
        '
        Me.TextBoxServerType.Location = New System.Drawing.Point(300, 576)
        Me.TextBoxServerType.Name = "TextBoxServerType"
        Me.TextBoxServerType.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxServerType.TabIndex = 44
        Me.TextBoxServerType.ReadOnly = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label23.Location = New System.Drawing.Point(12, 604)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(188, 17)
        Me.Label23.TabIndex = 45
        Me.Label23.Text = "パスワード (pfx形式)"
        '
        'TextBoxPassword
        '
        Me.TextBoxPassword.Location = New System.Drawing.Point(300, 604)
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.TextBoxPassword.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxPassword.TabIndex = 46
        Me.TextBoxPassword.ReadOnly = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label24.Location = New System.Drawing.Point(12, 632)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(134, 17)
        Me.Label24.TabIndex = 47
        Me.Label24.Text = "暗号プロバイダ"
        '
        'TextBoxCSP
        '
        Me.TextBoxCSP.Location = New System.Drawing.Point(300, 632)
        Me.TextBoxCSP.Name = "TextBoxCSP"
        Me.TextBoxCSP.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCSP.TabIndex = 48
        Me.TextBoxCSP.ReadOnly = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label25.Location = New System.Drawing.Point(12, 660)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(44, 17)
        Me.Label25.TabIndex = 49
        Me.Label25.Text = "鍵長"
        '
        'TextBoxKeysize
        '
        Me.TextBoxKeysize.Location = New System.Drawing.Point(300, 660)
        Me.TextBoxKeysize.Name = "TextBoxKeysize"
        Me.TextBoxKeysize.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxKeysize.TabIndex = 50
        Me.TextBoxKeysize.ReadOnly = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label26.Location = New System.Drawing.Point(12, 688)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(152, 17)
        Me.Label26.TabIndex = 51
        Me.Label26.Text = "署名アルゴリズム"
        '
        'TextBoxSignAlgo
        '
        Me.TextBoxSignAlgo.Location = New System.Drawing.Point(300, 688)
        Me.TextBoxSignAlgo.Name = "TextBoxSignAlgo"
        Me.TextBoxSignAlgo.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxSignAlgo.TabIndex = 52
        Me.TextBoxSignAlgo.ReadOnly = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonOK.Location = New System.Drawing.Point(500, 730)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(120, 30)
        Me.ButtonOK.TabIndex = 100
        Me.ButtonOK.Text = "実行"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(650, 730)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(120, 30)
        Me.ButtonCancel.TabIndex = 101
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'CreateCertServer02
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 773)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxAuthority)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxFilename)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBoxCountryName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBoxStateOrProvinceName)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBoxLocalityName)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBoxStreet)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBoxPostalCode)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBoxOrganizationName)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBoxOrganizationUnitName)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.TextBoxCommonName)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TextBoxJICountryName)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBoxJIStateOrProvinceName)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TextBoxJILocalityName)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TextBoxJINumber)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBoxNotBefore)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TextBoxNotAfter)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TextBoxCertificatePolicies)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.LabelAnyPolicy)
        Me.Controls.Add(Me.LabelPolicyOID)
        Me.Controls.Add(Me.TextBoxPolicyOID)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.TextBoxCRLDistributionPoints)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.TextBoxAuthorityInfoAccess)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.TextBoxServerType)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.TextBoxPassword)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.TextBoxCSP)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.TextBoxKeysize)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.TextBoxSignAlgo)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.MaximumSize = New System.Drawing.Size(800, 820)
        Me.MinimumSize = New System.Drawing.Size(800, 820)
        Me.Name = "CreateCertServer02"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "サーバー証明書の作成"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAuthority As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxFilename As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCountryName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxStateOrProvinceName As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxLocalityName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBoxStreet As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPostalCode As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxOrganizationName As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBoxOrganizationUnitName As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCommonName As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBoxJICountryName As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBoxJIStateOrProvinceName As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBoxJILocalityName As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBoxJINumber As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBoxNotBefore As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBoxNotAfter As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCertificatePolicies As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents LabelAnyPolicy As System.Windows.Forms.Label
    Friend WithEvents LabelPolicyOID As System.Windows.Forms.Label
    Friend WithEvents TextBoxPolicyOID As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCRLDistributionPoints As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAuthorityInfoAccess As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBoxServerType As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCSP As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TextBoxKeysize As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TextBoxSignAlgo As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
