<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectCSR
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
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButtonCSR = New System.Windows.Forms.Button
        Me.TextBoxFilename = New System.Windows.Forms.TextBox
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LabelString4 = New System.Windows.Forms.Label
        Me.LabelString3 = New System.Windows.Forms.Label
        Me.LabelString2 = New System.Windows.Forms.Label
        Me.LabelString1 = New System.Windows.Forms.Label
        Me.LabelString0 = New System.Windows.Forms.Label
        Me.LabelOther4 = New System.Windows.Forms.Label
        Me.LabelOther3 = New System.Windows.Forms.Label
        Me.LabelOther2 = New System.Windows.Forms.Label
        Me.LabelOther1 = New System.Windows.Forms.Label
        Me.LabelOther0 = New System.Windows.Forms.Label
        Me.LabelJINumber = New System.Windows.Forms.Label
        Me.CheckBoxJINumber = New System.Windows.Forms.CheckBox
        Me.LabelJILocalityName = New System.Windows.Forms.Label
        Me.CheckBoxJILocalityName = New System.Windows.Forms.CheckBox
        Me.LabelJIStateOrProvinceName = New System.Windows.Forms.Label
        Me.CheckBoxJIStateOrProvinceName = New System.Windows.Forms.CheckBox
        Me.LabelJICountryName = New System.Windows.Forms.Label
        Me.CheckBoxJICountryName = New System.Windows.Forms.CheckBox
        Me.LabelPostalCode = New System.Windows.Forms.Label
        Me.CheckBoxPostalCode = New System.Windows.Forms.CheckBox
        Me.LabelStreet = New System.Windows.Forms.Label
        Me.CheckBoxStreet = New System.Windows.Forms.CheckBox
        Me.LabelEmail = New System.Windows.Forms.Label
        Me.CheckBoxEmail = New System.Windows.Forms.CheckBox
        Me.LabelCommonName = New System.Windows.Forms.Label
        Me.CheckBoxCommonName = New System.Windows.Forms.CheckBox
        Me.LabelOrganizationUnitName = New System.Windows.Forms.Label
        Me.CheckBoxOrganizationUnitName = New System.Windows.Forms.CheckBox
        Me.LabelOrganizationName = New System.Windows.Forms.Label
        Me.CheckBoxOrganizationName = New System.Windows.Forms.CheckBox
        Me.LabelLocalityName = New System.Windows.Forms.Label
        Me.CheckBoxLocalityName = New System.Windows.Forms.CheckBox
        Me.LabelStateOrProvinceName = New System.Windows.Forms.Label
        Me.CheckBoxStateOrProvinceName = New System.Windows.Forms.CheckBox
        Me.LabelCountryName = New System.Windows.Forms.Label
        Me.CheckBoxCountryName = New System.Windows.Forms.CheckBox
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(377, 17)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(22, 15)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "？"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(359, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "CSR（証明書作成要求）を読み込みます"
        '
        'ButtonCSR
        '
        Me.ButtonCSR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCSR.Font = New System.Drawing.Font("ＭＳ ゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCSR.Location = New System.Drawing.Point(700, 44)
        Me.ButtonCSR.Name = "ButtonCSR"
        Me.ButtonCSR.Size = New System.Drawing.Size(70, 23)
        Me.ButtonCSR.TabIndex = 5
        Me.ButtonCSR.Text = "選択"
        Me.ButtonCSR.UseVisualStyleBackColor = True
        '
        'TextBoxFilename
        '
        Me.TextBoxFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxFilename.BackColor = System.Drawing.SystemColors.Control
        Me.TextBoxFilename.Location = New System.Drawing.Point(300, 44)
        Me.TextBoxFilename.Name = "TextBoxFilename"
        Me.TextBoxFilename.ReadOnly = True
        Me.TextBoxFilename.Size = New System.Drawing.Size(394, 22)
        Me.TextBoxFilename.TabIndex = 4
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(116, 46)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(22, 15)
        Me.LinkLabel2.TabIndex = 3
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "？"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "ファイル名"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.AutoScrollMinSize = New System.Drawing.Size(0, 600)
        Me.Panel1.Controls.Add(Me.LabelString4)
        Me.Panel1.Controls.Add(Me.LabelString3)
        Me.Panel1.Controls.Add(Me.LabelString2)
        Me.Panel1.Controls.Add(Me.LabelString1)
        Me.Panel1.Controls.Add(Me.LabelString0)
        Me.Panel1.Controls.Add(Me.LabelOther4)
        Me.Panel1.Controls.Add(Me.LabelOther3)
        Me.Panel1.Controls.Add(Me.LabelOther2)
        Me.Panel1.Controls.Add(Me.LabelOther1)
        Me.Panel1.Controls.Add(Me.LabelOther0)
        Me.Panel1.Controls.Add(Me.LabelJINumber)
        Me.Panel1.Controls.Add(Me.CheckBoxJINumber)
        Me.Panel1.Controls.Add(Me.LabelJILocalityName)
        Me.Panel1.Controls.Add(Me.CheckBoxJILocalityName)
        Me.Panel1.Controls.Add(Me.LabelJIStateOrProvinceName)
        Me.Panel1.Controls.Add(Me.CheckBoxJIStateOrProvinceName)
        Me.Panel1.Controls.Add(Me.LabelJICountryName)
        Me.Panel1.Controls.Add(Me.CheckBoxJICountryName)
        Me.Panel1.Controls.Add(Me.LabelPostalCode)
        Me.Panel1.Controls.Add(Me.CheckBoxPostalCode)
        Me.Panel1.Controls.Add(Me.LabelStreet)
        Me.Panel1.Controls.Add(Me.CheckBoxStreet)
        Me.Panel1.Controls.Add(Me.LabelEmail)
        Me.Panel1.Controls.Add(Me.CheckBoxEmail)
        Me.Panel1.Controls.Add(Me.LabelCommonName)
        Me.Panel1.Controls.Add(Me.CheckBoxCommonName)
        Me.Panel1.Controls.Add(Me.LabelOrganizationUnitName)
        Me.Panel1.Controls.Add(Me.CheckBoxOrganizationUnitName)
        Me.Panel1.Controls.Add(Me.LabelOrganizationName)
        Me.Panel1.Controls.Add(Me.CheckBoxOrganizationName)
        Me.Panel1.Controls.Add(Me.LabelLocalityName)
        Me.Panel1.Controls.Add(Me.CheckBoxLocalityName)
        Me.Panel1.Controls.Add(Me.LabelStateOrProvinceName)
        Me.Panel1.Controls.Add(Me.CheckBoxStateOrProvinceName)
        Me.Panel1.Controls.Add(Me.LabelCountryName)
        Me.Panel1.Controls.Add(Me.CheckBoxCountryName)
        Me.Panel1.Location = New System.Drawing.Point(12, 76)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(758, 428)
        Me.Panel1.TabIndex = 6
        '
        'LabelString4
        '
        Me.LabelString4.AutoSize = True
        Me.LabelString4.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelString4.Location = New System.Drawing.Point(288, 556)
        Me.LabelString4.Name = "LabelString4"
        Me.LabelString4.Size = New System.Drawing.Size(80, 17)
        Me.LabelString4.TabIndex = 45
        Me.LabelString4.Text = "String 4"
        '
        'LabelString3
        '
        Me.LabelString3.AutoSize = True
        Me.LabelString3.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelString3.Location = New System.Drawing.Point(288, 524)
        Me.LabelString3.Name = "LabelString3"
        Me.LabelString3.Size = New System.Drawing.Size(80, 17)
        Me.LabelString3.TabIndex = 43
        Me.LabelString3.Text = "String 3"
        '
        'LabelString2
        '
        Me.LabelString2.AutoSize = True
        Me.LabelString2.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelString2.Location = New System.Drawing.Point(288, 492)
        Me.LabelString2.Name = "LabelString2"
        Me.LabelString2.Size = New System.Drawing.Size(80, 17)
        Me.LabelString2.TabIndex = 41
        Me.LabelString2.Text = "String 2"
        '
        'LabelString1
        '
        Me.LabelString1.AutoSize = True
        Me.LabelString1.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelString1.Location = New System.Drawing.Point(288, 460)
        Me.LabelString1.Name = "LabelString1"
        Me.LabelString1.Size = New System.Drawing.Size(80, 17)
        Me.LabelString1.TabIndex = 39
        Me.LabelString1.Text = "String 1"
        '
        'LabelString0
        '
        Me.LabelString0.AutoSize = True
        Me.LabelString0.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelString0.Location = New System.Drawing.Point(288, 428)
        Me.LabelString0.Name = "LabelString0"
        Me.LabelString0.Size = New System.Drawing.Size(80, 17)
        Me.LabelString0.TabIndex = 37
        Me.LabelString0.Text = "String 0"
        '
        'LabelOther4
        '
        Me.LabelOther4.AutoSize = True
        Me.LabelOther4.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelOther4.Location = New System.Drawing.Point(12, 556)
        Me.LabelOther4.Name = "LabelOther4"
        Me.LabelOther4.Size = New System.Drawing.Size(71, 17)
        Me.LabelOther4.TabIndex = 44
        Me.LabelOther4.Text = "Other 4"
        '
        'LabelOther3
        '
        Me.LabelOther3.AutoSize = True
        Me.LabelOther3.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelOther3.Location = New System.Drawing.Point(12, 524)
        Me.LabelOther3.Name = "LabelOther3"
        Me.LabelOther3.Size = New System.Drawing.Size(71, 17)
        Me.LabelOther3.TabIndex = 42
        Me.LabelOther3.Text = "Other 3"
        '
        'LabelOther2
        '
        Me.LabelOther2.AutoSize = True
        Me.LabelOther2.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelOther2.Location = New System.Drawing.Point(12, 492)
        Me.LabelOther2.Name = "LabelOther2"
        Me.LabelOther2.Size = New System.Drawing.Size(71, 17)
        Me.LabelOther2.TabIndex = 40
        Me.LabelOther2.Text = "Other 2"
        '
        'LabelOther1
        '
        Me.LabelOther1.AutoSize = True
        Me.LabelOther1.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelOther1.Location = New System.Drawing.Point(12, 460)
        Me.LabelOther1.Name = "LabelOther1"
        Me.LabelOther1.Size = New System.Drawing.Size(71, 17)
        Me.LabelOther1.TabIndex = 38
        Me.LabelOther1.Text = "Other 1"
        '
        'LabelOther0
        '
        Me.LabelOther0.AutoSize = True
        Me.LabelOther0.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelOther0.Location = New System.Drawing.Point(12, 428)
        Me.LabelOther0.Name = "LabelOther0"
        Me.LabelOther0.Size = New System.Drawing.Size(71, 17)
        Me.LabelOther0.TabIndex = 36
        Me.LabelOther0.Text = "Other 0"
        '
        'LabelJINumber
        '
        Me.LabelJINumber.AutoSize = True
        Me.LabelJINumber.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelJINumber.Location = New System.Drawing.Point(288, 396)
        Me.LabelJINumber.Name = "LabelJINumber"
        Me.LabelJINumber.Size = New System.Drawing.Size(80, 17)
        Me.LabelJINumber.TabIndex = 35
        Me.LabelJINumber.Text = "K1234567"
        '
        'CheckBoxJINumber
        '
        Me.CheckBoxJINumber.AutoSize = True
        Me.CheckBoxJINumber.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxJINumber.Location = New System.Drawing.Point(12, 396)
        Me.CheckBoxJINumber.Name = "CheckBoxJINumber"
        Me.CheckBoxJINumber.Size = New System.Drawing.Size(102, 21)
        Me.CheckBoxJINumber.TabIndex = 34
        Me.CheckBoxJINumber.Text = "法人番号"
        Me.CheckBoxJINumber.UseVisualStyleBackColor = True
        '
        'LabelJILocalityName
        '
        Me.LabelJILocalityName.AutoSize = True
        Me.LabelJILocalityName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelJILocalityName.Location = New System.Drawing.Point(288, 364)
        Me.LabelJILocalityName.Name = "LabelJILocalityName"
        Me.LabelJILocalityName.Size = New System.Drawing.Size(98, 17)
        Me.LabelJILocalityName.TabIndex = 33
        Me.LabelJILocalityName.Text = "Chiyoda-ku"
        '
        'CheckBoxJILocalityName
        '
        Me.CheckBoxJILocalityName.AutoSize = True
        Me.CheckBoxJILocalityName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxJILocalityName.Location = New System.Drawing.Point(12, 364)
        Me.CheckBoxJILocalityName.Name = "CheckBoxJILocalityName"
        Me.CheckBoxJILocalityName.Size = New System.Drawing.Size(264, 21)
        Me.CheckBoxJILocalityName.TabIndex = 32
        Me.CheckBoxJILocalityName.Text = "区市町村（法人設立管轄地）"
        Me.CheckBoxJILocalityName.UseVisualStyleBackColor = True
        '
        'LabelJIStateOrProvinceName
        '
        Me.LabelJIStateOrProvinceName.AutoSize = True
        Me.LabelJIStateOrProvinceName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelJIStateOrProvinceName.Location = New System.Drawing.Point(288, 332)
        Me.LabelJIStateOrProvinceName.Name = "LabelJIStateOrProvinceName"
        Me.LabelJIStateOrProvinceName.Size = New System.Drawing.Size(80, 17)
        Me.LabelJIStateOrProvinceName.TabIndex = 31
        Me.LabelJIStateOrProvinceName.Text = "Tokyo-to"
        '
        'CheckBoxJIStateOrProvinceName
        '
        Me.CheckBoxJIStateOrProvinceName.AutoSize = True
        Me.CheckBoxJIStateOrProvinceName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxJIStateOrProvinceName.Location = New System.Drawing.Point(12, 332)
        Me.CheckBoxJIStateOrProvinceName.Name = "CheckBoxJIStateOrProvinceName"
        Me.CheckBoxJIStateOrProvinceName.Size = New System.Drawing.Size(264, 21)
        Me.CheckBoxJIStateOrProvinceName.TabIndex = 30
        Me.CheckBoxJIStateOrProvinceName.Text = "都道府県（法人設立管轄地）"
        Me.CheckBoxJIStateOrProvinceName.UseVisualStyleBackColor = True
        '
        'LabelJICountryName
        '
        Me.LabelJICountryName.AutoSize = True
        Me.LabelJICountryName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelJICountryName.Location = New System.Drawing.Point(288, 300)
        Me.LabelJICountryName.Name = "LabelJICountryName"
        Me.LabelJICountryName.Size = New System.Drawing.Size(26, 17)
        Me.LabelJICountryName.TabIndex = 29
        Me.LabelJICountryName.Text = "JP"
        '
        'CheckBoxJICountryName
        '
        Me.CheckBoxJICountryName.AutoSize = True
        Me.CheckBoxJICountryName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxJICountryName.Location = New System.Drawing.Point(12, 300)
        Me.CheckBoxJICountryName.Name = "CheckBoxJICountryName"
        Me.CheckBoxJICountryName.Size = New System.Drawing.Size(210, 21)
        Me.CheckBoxJICountryName.TabIndex = 28
        Me.CheckBoxJICountryName.Text = "国（法人設立管轄地）"
        Me.CheckBoxJICountryName.UseVisualStyleBackColor = True
        '
        'LabelPostalCode
        '
        Me.LabelPostalCode.AutoSize = True
        Me.LabelPostalCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPostalCode.Location = New System.Drawing.Point(288, 268)
        Me.LabelPostalCode.Name = "LabelPostalCode"
        Me.LabelPostalCode.Size = New System.Drawing.Size(80, 17)
        Me.LabelPostalCode.TabIndex = 27
        Me.LabelPostalCode.Text = "001-0001"
        '
        'CheckBoxPostalCode
        '
        Me.CheckBoxPostalCode.AutoSize = True
        Me.CheckBoxPostalCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxPostalCode.Location = New System.Drawing.Point(12, 268)
        Me.CheckBoxPostalCode.Name = "CheckBoxPostalCode"
        Me.CheckBoxPostalCode.Size = New System.Drawing.Size(102, 21)
        Me.CheckBoxPostalCode.TabIndex = 26
        Me.CheckBoxPostalCode.Text = "郵便番号"
        Me.CheckBoxPostalCode.UseVisualStyleBackColor = True
        '
        'LabelStreet
        '
        Me.LabelStreet.AutoSize = True
        Me.LabelStreet.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelStreet.Location = New System.Drawing.Point(288, 236)
        Me.LabelStreet.Name = "LabelStreet"
        Me.LabelStreet.Size = New System.Drawing.Size(35, 17)
        Me.LabelStreet.TabIndex = 25
        Me.LabelStreet.Text = "1-1"
        '
        'CheckBoxStreet
        '
        Me.CheckBoxStreet.AutoSize = True
        Me.CheckBoxStreet.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxStreet.Location = New System.Drawing.Point(12, 236)
        Me.CheckBoxStreet.Name = "CheckBoxStreet"
        Me.CheckBoxStreet.Size = New System.Drawing.Size(66, 21)
        Me.CheckBoxStreet.TabIndex = 24
        Me.CheckBoxStreet.Text = "番地"
        Me.CheckBoxStreet.UseVisualStyleBackColor = True
        '
        'LabelEmail
        '
        Me.LabelEmail.AutoSize = True
        Me.LabelEmail.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelEmail.Location = New System.Drawing.Point(288, 204)
        Me.LabelEmail.Name = "LabelEmail"
        Me.LabelEmail.Size = New System.Drawing.Size(215, 17)
        Me.LabelEmail.TabIndex = 23
        Me.LabelEmail.Text = "yamada-t@exsample.example"
        '
        'CheckBoxEmail
        '
        Me.CheckBoxEmail.AutoSize = True
        Me.CheckBoxEmail.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxEmail.Location = New System.Drawing.Point(12, 204)
        Me.CheckBoxEmail.Name = "CheckBoxEmail"
        Me.CheckBoxEmail.Size = New System.Drawing.Size(156, 21)
        Me.CheckBoxEmail.TabIndex = 22
        Me.CheckBoxEmail.Text = "メールアドレス"
        Me.CheckBoxEmail.UseVisualStyleBackColor = True
        '
        'LabelCommonName
        '
        Me.LabelCommonName.AutoSize = True
        Me.LabelCommonName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCommonName.Location = New System.Drawing.Point(288, 172)
        Me.LabelCommonName.Name = "LabelCommonName"
        Me.LabelCommonName.Size = New System.Drawing.Size(116, 17)
        Me.LabelCommonName.TabIndex = 21
        Me.LabelCommonName.Text = "Tarou Yamada"
        '
        'CheckBoxCommonName
        '
        Me.CheckBoxCommonName.AutoSize = True
        Me.CheckBoxCommonName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxCommonName.Location = New System.Drawing.Point(12, 172)
        Me.CheckBoxCommonName.Name = "CheckBoxCommonName"
        Me.CheckBoxCommonName.Size = New System.Drawing.Size(245, 19)
        Me.CheckBoxCommonName.TabIndex = 20
        Me.CheckBoxCommonName.Text = "一般名称/略称/氏名/ドメイン"
        Me.CheckBoxCommonName.UseVisualStyleBackColor = True
        '
        'LabelOrganizationUnitName
        '
        Me.LabelOrganizationUnitName.AutoSize = True
        Me.LabelOrganizationUnitName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelOrganizationUnitName.Location = New System.Drawing.Point(288, 140)
        Me.LabelOrganizationUnitName.Name = "LabelOrganizationUnitName"
        Me.LabelOrganizationUnitName.Size = New System.Drawing.Size(53, 17)
        Me.LabelOrganizationUnitName.TabIndex = 19
        Me.LabelOrganizationUnitName.Text = "sales"
        '
        'CheckBoxOrganizationUnitName
        '
        Me.CheckBoxOrganizationUnitName.AutoSize = True
        Me.CheckBoxOrganizationUnitName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxOrganizationUnitName.Location = New System.Drawing.Point(12, 140)
        Me.CheckBoxOrganizationUnitName.Name = "CheckBoxOrganizationUnitName"
        Me.CheckBoxOrganizationUnitName.Size = New System.Drawing.Size(84, 21)
        Me.CheckBoxOrganizationUnitName.TabIndex = 18
        Me.CheckBoxOrganizationUnitName.Text = "部署名"
        Me.CheckBoxOrganizationUnitName.UseVisualStyleBackColor = True
        '
        'LabelOrganizationName
        '
        Me.LabelOrganizationName.AutoSize = True
        Me.LabelOrganizationName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelOrganizationName.Location = New System.Drawing.Point(288, 108)
        Me.LabelOrganizationName.Name = "LabelOrganizationName"
        Me.LabelOrganizationName.Size = New System.Drawing.Size(170, 17)
        Me.LabelOrganizationName.TabIndex = 17
        Me.LabelOrganizationName.Text = "Exsample co., ltd."
        '
        'CheckBoxOrganizationName
        '
        Me.CheckBoxOrganizationName.AutoSize = True
        Me.CheckBoxOrganizationName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxOrganizationName.Location = New System.Drawing.Point(12, 108)
        Me.CheckBoxOrganizationName.Name = "CheckBoxOrganizationName"
        Me.CheckBoxOrganizationName.Size = New System.Drawing.Size(174, 21)
        Me.CheckBoxOrganizationName.TabIndex = 16
        Me.CheckBoxOrganizationName.Text = "組織名／正式名称"
        Me.CheckBoxOrganizationName.UseVisualStyleBackColor = True
        '
        'LabelLocalityName
        '
        Me.LabelLocalityName.AutoSize = True
        Me.LabelLocalityName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelLocalityName.Location = New System.Drawing.Point(288, 76)
        Me.LabelLocalityName.Name = "LabelLocalityName"
        Me.LabelLocalityName.Size = New System.Drawing.Size(98, 17)
        Me.LabelLocalityName.TabIndex = 15
        Me.LabelLocalityName.Text = "Chiyoda-ku"
        '
        'CheckBoxLocalityName
        '
        Me.CheckBoxLocalityName.AutoSize = True
        Me.CheckBoxLocalityName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxLocalityName.Location = New System.Drawing.Point(12, 76)
        Me.CheckBoxLocalityName.Name = "CheckBoxLocalityName"
        Me.CheckBoxLocalityName.Size = New System.Drawing.Size(102, 21)
        Me.CheckBoxLocalityName.TabIndex = 14
        Me.CheckBoxLocalityName.Text = "区市町村"
        Me.CheckBoxLocalityName.UseVisualStyleBackColor = True
        '
        'LabelStateOrProvinceName
        '
        Me.LabelStateOrProvinceName.AutoSize = True
        Me.LabelStateOrProvinceName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelStateOrProvinceName.Location = New System.Drawing.Point(288, 44)
        Me.LabelStateOrProvinceName.Name = "LabelStateOrProvinceName"
        Me.LabelStateOrProvinceName.Size = New System.Drawing.Size(80, 17)
        Me.LabelStateOrProvinceName.TabIndex = 13
        Me.LabelStateOrProvinceName.Text = "Tokyo-to"
        '
        'CheckBoxStateOrProvinceName
        '
        Me.CheckBoxStateOrProvinceName.AutoSize = True
        Me.CheckBoxStateOrProvinceName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxStateOrProvinceName.Location = New System.Drawing.Point(12, 44)
        Me.CheckBoxStateOrProvinceName.Name = "CheckBoxStateOrProvinceName"
        Me.CheckBoxStateOrProvinceName.Size = New System.Drawing.Size(102, 21)
        Me.CheckBoxStateOrProvinceName.TabIndex = 12
        Me.CheckBoxStateOrProvinceName.Text = "都道府県"
        Me.CheckBoxStateOrProvinceName.UseVisualStyleBackColor = True
        '
        'LabelCountryName
        '
        Me.LabelCountryName.AutoSize = True
        Me.LabelCountryName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCountryName.Location = New System.Drawing.Point(288, 12)
        Me.LabelCountryName.Name = "LabelCountryName"
        Me.LabelCountryName.Size = New System.Drawing.Size(26, 17)
        Me.LabelCountryName.TabIndex = 11
        Me.LabelCountryName.Text = "JP"
        '
        'CheckBoxCountryName
        '
        Me.CheckBoxCountryName.AutoSize = True
        Me.CheckBoxCountryName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxCountryName.Location = New System.Drawing.Point(12, 12)
        Me.CheckBoxCountryName.Name = "CheckBoxCountryName"
        Me.CheckBoxCountryName.Size = New System.Drawing.Size(48, 21)
        Me.CheckBoxCountryName.TabIndex = 10
        Me.CheckBoxCountryName.Text = "国"
        Me.CheckBoxCountryName.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(650, 510)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(120, 30)
        Me.ButtonCancel.TabIndex = 101
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Enabled = False
        Me.ButtonOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonOK.Location = New System.Drawing.Point(500, 510)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(120, 30)
        Me.ButtonOK.TabIndex = 100
        Me.ButtonOK.Text = "確認"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'SelectCSR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 553)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonCSR)
        Me.Controls.Add(Me.TextBoxFilename)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.Label3)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "SelectCSR"
        Me.Text = "CSR読み込み"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonCSR As System.Windows.Forms.Button
    Friend WithEvents TextBoxFilename As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents LabelString4 As System.Windows.Forms.Label
    Friend WithEvents LabelString3 As System.Windows.Forms.Label
    Friend WithEvents LabelString2 As System.Windows.Forms.Label
    Friend WithEvents LabelString1 As System.Windows.Forms.Label
    Friend WithEvents LabelString0 As System.Windows.Forms.Label
    Friend WithEvents LabelOther4 As System.Windows.Forms.Label
    Friend WithEvents LabelOther3 As System.Windows.Forms.Label
    Friend WithEvents LabelOther2 As System.Windows.Forms.Label
    Friend WithEvents LabelOther1 As System.Windows.Forms.Label
    Friend WithEvents LabelOther0 As System.Windows.Forms.Label
    Friend WithEvents LabelJINumber As System.Windows.Forms.Label
    Friend WithEvents CheckBoxJINumber As System.Windows.Forms.CheckBox
    Friend WithEvents LabelJILocalityName As System.Windows.Forms.Label
    Friend WithEvents CheckBoxJILocalityName As System.Windows.Forms.CheckBox
    Friend WithEvents LabelJIStateOrProvinceName As System.Windows.Forms.Label
    Friend WithEvents CheckBoxJIStateOrProvinceName As System.Windows.Forms.CheckBox
    Friend WithEvents LabelJICountryName As System.Windows.Forms.Label
    Friend WithEvents CheckBoxJICountryName As System.Windows.Forms.CheckBox
    Friend WithEvents LabelPostalCode As System.Windows.Forms.Label
    Friend WithEvents CheckBoxPostalCode As System.Windows.Forms.CheckBox
    Friend WithEvents LabelStreet As System.Windows.Forms.Label
    Friend WithEvents CheckBoxStreet As System.Windows.Forms.CheckBox
    Friend WithEvents LabelEmail As System.Windows.Forms.Label
    Friend WithEvents CheckBoxEmail As System.Windows.Forms.CheckBox
    Friend WithEvents LabelCommonName As System.Windows.Forms.Label
    Friend WithEvents CheckBoxCommonName As System.Windows.Forms.CheckBox
    Friend WithEvents LabelOrganizationUnitName As System.Windows.Forms.Label
    Friend WithEvents CheckBoxOrganizationUnitName As System.Windows.Forms.CheckBox
    Friend WithEvents LabelOrganizationName As System.Windows.Forms.Label
    Friend WithEvents CheckBoxOrganizationName As System.Windows.Forms.CheckBox
    Friend WithEvents LabelLocalityName As System.Windows.Forms.Label
    Friend WithEvents CheckBoxLocalityName As System.Windows.Forms.CheckBox
    Friend WithEvents LabelStateOrProvinceName As System.Windows.Forms.Label
    Friend WithEvents CheckBoxStateOrProvinceName As System.Windows.Forms.CheckBox
    Friend WithEvents LabelCountryName As System.Windows.Forms.Label
    Friend WithEvents CheckBoxCountryName As System.Windows.Forms.CheckBox
End Class
