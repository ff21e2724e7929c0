<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateCertRoot01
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.TextBoxCommonName = New System.Windows.Forms.TextBox
        Me.TextBoxOrganizationName = New System.Windows.Forms.TextBox
        Me.TextBoxLocalityName = New System.Windows.Forms.TextBox
        Me.TextBoxStateOrProvinceName = New System.Windows.Forms.TextBox
        Me.TextBoxCountryName = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.DateTimePickerNotBefore = New System.Windows.Forms.DateTimePicker
        Me.DateTimePickerNotAfter = New System.Windows.Forms.DateTimePicker
        Me.ComboBoxCSP = New System.Windows.Forms.ComboBox
        Me.ComboBoxKeysize = New System.Windows.Forms.ComboBox
        Me.ComboBoxSignAlgo = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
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
        Me.ButtonOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonOK.Location = New System.Drawing.Point(500, 510)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(120, 30)
        Me.ButtonOK.TabIndex = 100
        Me.ButtonOK.Text = "確認"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(525, 240)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(26, 17)
        Me.Label16.TabIndex = 28
        Me.Label16.Text = "～"
        '
        'TextBoxCommonName
        '
        Me.TextBoxCommonName.Location = New System.Drawing.Point(300, 204)
        Me.TextBoxCommonName.Name = "TextBoxCommonName"
        Me.TextBoxCommonName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCommonName.TabIndex = 25
        '
        'TextBoxOrganizationName
        '
        Me.TextBoxOrganizationName.Location = New System.Drawing.Point(300, 172)
        Me.TextBoxOrganizationName.Name = "TextBoxOrganizationName"
        Me.TextBoxOrganizationName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxOrganizationName.TabIndex = 23
        '
        'TextBoxLocalityName
        '
        Me.TextBoxLocalityName.Location = New System.Drawing.Point(300, 140)
        Me.TextBoxLocalityName.Name = "TextBoxLocalityName"
        Me.TextBoxLocalityName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxLocalityName.TabIndex = 21
        '
        'TextBoxStateOrProvinceName
        '
        Me.TextBoxStateOrProvinceName.Location = New System.Drawing.Point(300, 108)
        Me.TextBoxStateOrProvinceName.Name = "TextBoxStateOrProvinceName"
        Me.TextBoxStateOrProvinceName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxStateOrProvinceName.TabIndex = 19
        '
        'TextBoxCountryName
        '
        Me.TextBoxCountryName.Location = New System.Drawing.Point(300, 76)
        Me.TextBoxCountryName.Name = "TextBoxCountryName"
        Me.TextBoxCountryName.Size = New System.Drawing.Size(470, 22)
        Me.TextBoxCountryName.TabIndex = 17
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 332)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(152, 17)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "署名アルゴリズム"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 300)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 17)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "鍵長"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 268)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(134, 17)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "暗号プロバイダ"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 236)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 17)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "有効期間"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 204)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(152, 17)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "　一般名称／略称"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 172)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(170, 17)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "　組織名／正式名称"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 140)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 17)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "　区市町村"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 17)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "　都道府県"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 17)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "　国"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(249, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ルート認証局を構築します"
        '
        'DateTimePickerNotBefore
        '
        Me.DateTimePickerNotBefore.Location = New System.Drawing.Point(300, 236)
        Me.DateTimePickerNotBefore.Name = "DateTimePickerNotBefore"
        Me.DateTimePickerNotBefore.Size = New System.Drawing.Size(200, 22)
        Me.DateTimePickerNotBefore.TabIndex = 27
        '
        'DateTimePickerNotAfter
        '
        Me.DateTimePickerNotAfter.Location = New System.Drawing.Point(570, 236)
        Me.DateTimePickerNotAfter.Name = "DateTimePickerNotAfter"
        Me.DateTimePickerNotAfter.Size = New System.Drawing.Size(200, 22)
        Me.DateTimePickerNotAfter.TabIndex = 29
        '
        'ComboBoxCSP
        '
        Me.ComboBoxCSP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxCSP.FormattingEnabled = True
        Me.ComboBoxCSP.Items.AddRange(New Object() {"Microsoft Base Cryptographic Provider v1.0", "Microsoft Enhanced RSA and AES Cryptographic Provider", "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)", "JPKI Crypto Service Provider"})
        Me.ComboBoxCSP.Location = New System.Drawing.Point(300, 268)
        Me.ComboBoxCSP.Name = "ComboBoxCSP"
        Me.ComboBoxCSP.Size = New System.Drawing.Size(470, 23)
        Me.ComboBoxCSP.TabIndex = 31
        '
        'ComboBoxKeysize
        '
        Me.ComboBoxKeysize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxKeysize.FormattingEnabled = True
        Me.ComboBoxKeysize.Items.AddRange(New Object() {"1024", "2048", "4096"})
        Me.ComboBoxKeysize.Location = New System.Drawing.Point(300, 300)
        Me.ComboBoxKeysize.Name = "ComboBoxKeysize"
        Me.ComboBoxKeysize.Size = New System.Drawing.Size(470, 23)
        Me.ComboBoxKeysize.TabIndex = 32
        '
        'ComboBoxSignAlgo
        '
        Me.ComboBoxSignAlgo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSignAlgo.FormattingEnabled = True
        Me.ComboBoxSignAlgo.Items.AddRange(New Object() {"SHA-1", "SHA-256"})
        Me.ComboBoxSignAlgo.Location = New System.Drawing.Point(300, 332)
        Me.ComboBoxSignAlgo.Name = "ComboBoxSignAlgo"
        Me.ComboBoxSignAlgo.Size = New System.Drawing.Size(470, 23)
        Me.ComboBoxSignAlgo.TabIndex = 33
        '
        'CreateCertRoot01
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 553)
        Me.Controls.Add(Me.ComboBoxSignAlgo)
        Me.Controls.Add(Me.ComboBoxKeysize)
        Me.Controls.Add(Me.ComboBoxCSP)
        Me.Controls.Add(Me.DateTimePickerNotAfter)
        Me.Controls.Add(Me.DateTimePickerNotBefore)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBoxCommonName)
        Me.Controls.Add(Me.TextBoxOrganizationName)
        Me.Controls.Add(Me.TextBoxLocalityName)
        Me.Controls.Add(Me.TextBoxStateOrProvinceName)
        Me.Controls.Add(Me.TextBoxCountryName)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "CreateCertRoot01"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "ルート認証局の構築"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCommonName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxOrganizationName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLocalityName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxStateOrProvinceName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCountryName As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DateTimePickerNotBefore As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerNotAfter As System.Windows.Forms.DateTimePicker
    Friend WithEvents ComboBoxCSP As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxKeysize As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxSignAlgo As System.Windows.Forms.ComboBox
End Class
