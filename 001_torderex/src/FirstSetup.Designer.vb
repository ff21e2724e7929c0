<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FirstSetup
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.NumericUpDownRoot = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDownMiddle = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDownUser = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDownServer = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDownCrl = New System.Windows.Forms.NumericUpDown
        Me.ComboBoxCrlCycle = New System.Windows.Forms.ComboBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        CType(Me.NumericUpDownRoot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownMiddle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownCrl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(229, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "基本情報の設定"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(512, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "作成する証明書と失効リストの最初のシリアル番号を設定してください。"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(278, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "ルート認証局証明書"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(278, 17)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "中間認証局証明書"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 140)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(278, 17)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "個人証明書"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 172)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(278, 17)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "サーバー証明書"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 204)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(278, 17)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "失効リスト"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 268)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(278, 17)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "失効リストの更新周期"
        '
        'NumericUpDownRoot
        '
        Me.NumericUpDownRoot.Location = New System.Drawing.Point(300, 76)
        Me.NumericUpDownRoot.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.NumericUpDownRoot.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownRoot.Name = "NumericUpDownRoot"
        Me.NumericUpDownRoot.Size = New System.Drawing.Size(200, 22)
        Me.NumericUpDownRoot.TabIndex = 10
        Me.NumericUpDownRoot.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDownMiddle
        '
        Me.NumericUpDownMiddle.Location = New System.Drawing.Point(300, 108)
        Me.NumericUpDownMiddle.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.NumericUpDownMiddle.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownMiddle.Name = "NumericUpDownMiddle"
        Me.NumericUpDownMiddle.Size = New System.Drawing.Size(200, 22)
        Me.NumericUpDownMiddle.TabIndex = 11
        Me.NumericUpDownMiddle.Value = New Decimal(New Integer() {101, 0, 0, 0})
        '
        'NumericUpDownUser
        '
        Me.NumericUpDownUser.Location = New System.Drawing.Point(300, 140)
        Me.NumericUpDownUser.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.NumericUpDownUser.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownUser.Name = "NumericUpDownUser"
        Me.NumericUpDownUser.Size = New System.Drawing.Size(200, 22)
        Me.NumericUpDownUser.TabIndex = 12
        Me.NumericUpDownUser.Value = New Decimal(New Integer() {10001, 0, 0, 0})
        '
        'NumericUpDownServer
        '
        Me.NumericUpDownServer.Location = New System.Drawing.Point(300, 172)
        Me.NumericUpDownServer.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.NumericUpDownServer.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownServer.Name = "NumericUpDownServer"
        Me.NumericUpDownServer.Size = New System.Drawing.Size(200, 22)
        Me.NumericUpDownServer.TabIndex = 13
        Me.NumericUpDownServer.Value = New Decimal(New Integer() {50001, 0, 0, 0})
        '
        'NumericUpDownCrl
        '
        Me.NumericUpDownCrl.Location = New System.Drawing.Point(300, 204)
        Me.NumericUpDownCrl.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.NumericUpDownCrl.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownCrl.Name = "NumericUpDownCrl"
        Me.NumericUpDownCrl.Size = New System.Drawing.Size(200, 22)
        Me.NumericUpDownCrl.TabIndex = 14
        Me.NumericUpDownCrl.Value = New Decimal(New Integer() {90001, 0, 0, 0})
        '
        'ComboBoxCrlCycle
        '
        Me.ComboBoxCrlCycle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxCrlCycle.FormattingEnabled = True
        Me.ComboBoxCrlCycle.Items.AddRange(New Object() {"毎月 (翌月1日)", "四半期ごと (1月・4月・7月・10月の1日)", "半年ごと (1月・7月の1日)", "毎年 (4月1日)", "毎年 (10月1日)"})
        Me.ComboBoxCrlCycle.Location = New System.Drawing.Point(300, 268)
        Me.ComboBoxCrlCycle.Name = "ComboBoxCrlCycle"
        Me.ComboBoxCrlCycle.Size = New System.Drawing.Size(470, 23)
        Me.ComboBoxCrlCycle.TabIndex = 20
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonOK.Location = New System.Drawing.Point(500, 510)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(120, 30)
        Me.ButtonOK.TabIndex = 100
        Me.ButtonOK.Text = "設定"
        Me.ButtonOK.UseVisualStyleBackColor = True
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
        'FirstSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 553)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ComboBoxCrlCycle)
        Me.Controls.Add(Me.NumericUpDownCrl)
        Me.Controls.Add(Me.NumericUpDownServer)
        Me.Controls.Add(Me.NumericUpDownUser)
        Me.Controls.Add(Me.NumericUpDownMiddle)
        Me.Controls.Add(Me.NumericUpDownRoot)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FirstSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "torderex のセットアップ"
        CType(Me.NumericUpDownRoot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownMiddle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownCrl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownRoot As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDownMiddle As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDownUser As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDownServer As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDownCrl As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBoxCrlCycle As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
