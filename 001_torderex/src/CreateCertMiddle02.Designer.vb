<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateCertMiddle02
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
        Me.TextBoxCountryName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxStateOrProvinceName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxLocalityName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBoxOrganizationName = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBoxOrganizationUnitName = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBoxCommonName = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBoxNotBefore = New System.Windows.Forms.TextBox()
        Me.TextBoxNotAfter = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBoxCertificatePolicies = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LabelAnyPolicy = New System.Windows.Forms.Label()
        Me.LabelPolicyOID = New System.Windows.Forms.Label()
        Me.TextBoxPolicyOID = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBoxCRLDistributionPoints = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBoxAuthorityInfoAccess = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.LabelPathlen = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBoxPathlen = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBoxCSP = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBoxKeysize = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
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
        Me.Label1.Size = New System.Drawing.Size(206, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "中間認証局を構築します"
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
        Me.TextBoxAuthority.ReadOnly = True
        Me.TextBoxAuthority.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxAuthority.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "　国"
        '
        'TextBoxCountryName
        '
        Me.TextBoxCountryName.Location = New System.Drawing.Point(300, 72)
        Me.TextBoxCountryName.Name = "TextBoxCountryName"
        Me.TextBoxCountryName.ReadOnly = True
        Me.TextBoxCountryName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCountryName.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 17)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "　都道府県"
        '
        'TextBoxStateOrProvinceName
        '
        Me.TextBoxStateOrProvinceName.Location = New System.Drawing.Point(300, 100)
        Me.TextBoxStateOrProvinceName.Name = "TextBoxStateOrProvinceName"
        Me.TextBoxStateOrProvinceName.ReadOnly = True
        Me.TextBoxStateOrProvinceName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxStateOrProvinceName.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 17)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "　区市町村"
        '
        'TextBoxLocalityName
        '
        Me.TextBoxLocalityName.Location = New System.Drawing.Point(300, 128)
        Me.TextBoxLocalityName.Name = "TextBoxLocalityName"
        Me.TextBoxLocalityName.ReadOnly = True
        Me.TextBoxLocalityName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxLocalityName.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(170, 17)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "　組織名／正式名称"
        '
        'TextBoxOrganizationName
        '
        Me.TextBoxOrganizationName.Location = New System.Drawing.Point(300, 156)
        Me.TextBoxOrganizationName.Name = "TextBoxOrganizationName"
        Me.TextBoxOrganizationName.ReadOnly = True
        Me.TextBoxOrganizationName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxOrganizationName.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 184)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 17)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "　部署名"
        '
        'TextBoxOrganizationUnitName
        '
        Me.TextBoxOrganizationUnitName.Location = New System.Drawing.Point(300, 184)
        Me.TextBoxOrganizationUnitName.Name = "TextBoxOrganizationUnitName"
        Me.TextBoxOrganizationUnitName.ReadOnly = True
        Me.TextBoxOrganizationUnitName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxOrganizationUnitName.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 212)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(152, 17)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "　一般名称／略称"
        '
        'TextBoxCommonName
        '
        Me.TextBoxCommonName.Location = New System.Drawing.Point(300, 212)
        Me.TextBoxCommonName.Name = "TextBoxCommonName"
        Me.TextBoxCommonName.ReadOnly = True
        Me.TextBoxCommonName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCommonName.TabIndex = 14
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 240)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 17)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "有効期間"
        '
        'TextBoxNotBefore
        '
        Me.TextBoxNotBefore.Location = New System.Drawing.Point(300, 240)
        Me.TextBoxNotBefore.Name = "TextBoxNotBefore"
        Me.TextBoxNotBefore.ReadOnly = True
        Me.TextBoxNotBefore.Size = New System.Drawing.Size(200, 22)
        Me.TextBoxNotBefore.TabIndex = 16
        '
        'TextBoxNotAfter
        '
        Me.TextBoxNotAfter.Location = New System.Drawing.Point(570, 240)
        Me.TextBoxNotAfter.Name = "TextBoxNotAfter"
        Me.TextBoxNotAfter.ReadOnly = True
        Me.TextBoxNotAfter.Size = New System.Drawing.Size(200, 22)
        Me.TextBoxNotAfter.TabIndex = 17
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(525, 240)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(26, 17)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "～"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 268)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(242, 17)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "証明書ポリシー (URI／文言)"
        '
        'TextBoxCertificatePolicies
        '
        Me.TextBoxCertificatePolicies.Location = New System.Drawing.Point(300, 268)
        Me.TextBoxCertificatePolicies.Name = "TextBoxCertificatePolicies"
        Me.TextBoxCertificatePolicies.ReadOnly = True
        Me.TextBoxCertificatePolicies.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCertificatePolicies.TabIndex = 20
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 296)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(125, 17)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "　ポリシーOID"
        '
        'LabelAnyPolicy
        '
        Me.LabelAnyPolicy.AutoSize = True
        Me.LabelAnyPolicy.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelAnyPolicy.Location = New System.Drawing.Point(300, 296)
        Me.LabelAnyPolicy.Name = "LabelAnyPolicy"
        Me.LabelAnyPolicy.Size = New System.Drawing.Size(116, 17)
        Me.LabelAnyPolicy.TabIndex = 22
        Me.LabelAnyPolicy.Text = "● AnyPolicy"
        '
        'LabelPolicyOID
        '
        Me.LabelPolicyOID.AutoSize = True
        Me.LabelPolicyOID.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPolicyOID.Location = New System.Drawing.Point(420, 296)
        Me.LabelPolicyOID.Name = "LabelPolicyOID"
        Me.LabelPolicyOID.Size = New System.Drawing.Size(26, 17)
        Me.LabelPolicyOID.TabIndex = 23
        Me.LabelPolicyOID.Text = "○"
        '
        'TextBoxPolicyOID
        '
        Me.TextBoxPolicyOID.Location = New System.Drawing.Point(450, 296)
        Me.TextBoxPolicyOID.Name = "TextBoxPolicyOID"
        Me.TextBoxPolicyOID.ReadOnly = True
        Me.TextBoxPolicyOID.Size = New System.Drawing.Size(320, 22)
        Me.TextBoxPolicyOID.TabIndex = 24
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(12, 324)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(143, 17)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "CRL配布ポイント"
        '
        'TextBoxCRLDistributionPoints
        '
        Me.TextBoxCRLDistributionPoints.Location = New System.Drawing.Point(300, 324)
        Me.TextBoxCRLDistributionPoints.Name = "TextBoxCRLDistributionPoints"
        Me.TextBoxCRLDistributionPoints.ReadOnly = True
        Me.TextBoxCRLDistributionPoints.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCRLDistributionPoints.TabIndex = 26
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(12, 352)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(170, 17)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "認証局情報アクセス"
        '
        'TextBoxAuthorityInfoAccess
        '
        Me.TextBoxAuthorityInfoAccess.Location = New System.Drawing.Point(300, 352)
        Me.TextBoxAuthorityInfoAccess.Name = "TextBoxAuthorityInfoAccess"
        Me.TextBoxAuthorityInfoAccess.ReadOnly = True
        Me.TextBoxAuthorityInfoAccess.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxAuthorityInfoAccess.TabIndex = 28
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(12, 380)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(80, 17)
        Me.Label15.TabIndex = 29
        Me.Label15.Text = "基本制約"
        '
        'LabelPathlen
        '
        Me.LabelPathlen.AutoSize = True
        Me.LabelPathlen.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPathlen.Location = New System.Drawing.Point(300, 380)
        Me.LabelPathlen.Name = "LabelPathlen"
        Me.LabelPathlen.Size = New System.Drawing.Size(377, 17)
        Me.LabelPathlen.TabIndex = 30
        Me.LabelPathlen.Text = "□ この認証局に下位の認証局構築を許可する"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(12, 408)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(134, 17)
        Me.Label16.TabIndex = 31
        Me.Label16.Text = "　下位の階層数"
        '
        'TextBoxPathlen
        '
        Me.TextBoxPathlen.Location = New System.Drawing.Point(300, 408)
        Me.TextBoxPathlen.Name = "TextBoxPathlen"
        Me.TextBoxPathlen.ReadOnly = True
        Me.TextBoxPathlen.Size = New System.Drawing.Size(100, 22)
        Me.TextBoxPathlen.TabIndex = 32
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.Location = New System.Drawing.Point(12, 436)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(134, 17)
        Me.Label17.TabIndex = 33
        Me.Label17.Text = "暗号プロバイダ"
        '
        'TextBoxCSP
        '
        Me.TextBoxCSP.Location = New System.Drawing.Point(300, 436)
        Me.TextBoxCSP.Name = "TextBoxCSP"
        Me.TextBoxCSP.ReadOnly = True
        Me.TextBoxCSP.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCSP.TabIndex = 34
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.Location = New System.Drawing.Point(12, 464)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(44, 17)
        Me.Label18.TabIndex = 35
        Me.Label18.Text = "鍵長"
        '
        'TextBoxKeysize
        '
        Me.TextBoxKeysize.Location = New System.Drawing.Point(300, 464)
        Me.TextBoxKeysize.Name = "TextBoxKeysize"
        Me.TextBoxKeysize.ReadOnly = True
        Me.TextBoxKeysize.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxKeysize.TabIndex = 36
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.Location = New System.Drawing.Point(12, 492)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(152, 17)
        Me.Label19.TabIndex = 37
        Me.Label19.Text = "署名アルゴリズム"
        '
        'TextBoxSignAlgo
        '
        Me.TextBoxSignAlgo.Location = New System.Drawing.Point(300, 492)
        Me.TextBoxSignAlgo.Name = "TextBoxSignAlgo"
        Me.TextBoxSignAlgo.ReadOnly = True
        Me.TextBoxSignAlgo.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxSignAlgo.TabIndex = 38
        '
        'ButtonOK
        '
        Me.ButtonOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonOK.Location = New System.Drawing.Point(500, 534)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(120, 30)
        Me.ButtonOK.TabIndex = 100
        Me.ButtonOK.Text = "実行"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(650, 534)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(120, 30)
        Me.ButtonCancel.TabIndex = 101
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'CreateCertMiddle02
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 577)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxAuthority)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxCountryName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBoxStateOrProvinceName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBoxLocalityName)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBoxOrganizationName)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBoxOrganizationUnitName)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBoxCommonName)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBoxNotBefore)
        Me.Controls.Add(Me.TextBoxNotAfter)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.TextBoxCertificatePolicies)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.LabelAnyPolicy)
        Me.Controls.Add(Me.LabelPolicyOID)
        Me.Controls.Add(Me.TextBoxPolicyOID)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBoxCRLDistributionPoints)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TextBoxAuthorityInfoAccess)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.LabelPathlen)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBoxPathlen)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TextBoxCSP)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TextBoxKeysize)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.TextBoxSignAlgo)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.MaximumSize = New System.Drawing.Size(800, 624)
        Me.MinimumSize = New System.Drawing.Size(800, 624)
        Me.Name = "CreateCertMiddle02"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "中間認証局の構築"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAuthority As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCountryName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxStateOrProvinceName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxLocalityName As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxOrganizationName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBoxOrganizationUnitName As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCommonName As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxNotBefore As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxNotAfter As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCertificatePolicies As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LabelAnyPolicy As System.Windows.Forms.Label
    Friend WithEvents LabelPolicyOID As System.Windows.Forms.Label
    Friend WithEvents TextBoxPolicyOID As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCRLDistributionPoints As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAuthorityInfoAccess As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents LabelPathlen As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPathlen As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCSP As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBoxKeysize As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TextBoxSignAlgo As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
