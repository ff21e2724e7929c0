<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FirstCond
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
        Me.TextBoxCondition = New System.Windows.Forms.TextBox
        Me.RadioButtonAgree = New System.Windows.Forms.RadioButton
        Me.RadioButtonDisagree = New System.Windows.Forms.RadioButton
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(189, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "使用条件の確認"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(548, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "次の使用条件をお読みになり、同意される場合は「同意する」を選んでください。"
        '
        'TextBoxCondition
        '
        Me.TextBoxCondition.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBoxCondition.Location = New System.Drawing.Point(12, 76)
        Me.TextBoxCondition.Multiline = True
        Me.TextBoxCondition.Name = "TextBoxCondition"
        Me.TextBoxCondition.ReadOnly = True
        Me.TextBoxCondition.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxCondition.Size = New System.Drawing.Size(758, 340)
        Me.TextBoxCondition.TabIndex = 2
        Me.TextBoxCondition.TabStop = False
        Me.TextBoxCondition.Text = "使用条件" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "１．本ソフトウェアは、電子証明書と失効リストを作成し、その記録を管理するためのものです。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "２．作成した証明書、秘密鍵およびパスワードの管理は、利用者の責任で行ってください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "３．本ソフトウェアは現状のまま提供され、特定の目的への適合性を含め、いかなる保証もありません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "４．本ソフトウェアの使用または使用できないことにより生じた損害について、作成者は責任を負いません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "５．同意されない場合は、本ソフトウェアを使用しないでください。"
        '
        'RadioButtonAgree
        '
        Me.RadioButtonAgree.AutoSize = True
        Me.RadioButtonAgree.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButtonAgree.Location = New System.Drawing.Point(30, 432)
        Me.RadioButtonAgree.Name = "RadioButtonAgree"
        Me.RadioButtonAgree.Size = New System.Drawing.Size(93, 21)
        Me.RadioButtonAgree.TabIndex = 3
        Me.RadioButtonAgree.Text = "同意する"
        Me.RadioButtonAgree.UseVisualStyleBackColor = True
        '
        'RadioButtonDisagree
        '
        Me.RadioButtonDisagree.AutoSize = True
        Me.RadioButtonDisagree.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButtonDisagree.Location = New System.Drawing.Point(30, 464)
        Me.RadioButtonDisagree.Name = "RadioButtonDisagree"
        Me.RadioButtonDisagree.Size = New System.Drawing.Size(111, 21)
        Me.RadioButtonDisagree.TabIndex = 4
        Me.RadioButtonDisagree.Text = "同意しない"
        Me.RadioButtonDisagree.UseVisualStyleBackColor = True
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
        Me.ButtonOK.Text = "次へ"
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
        'FirstCond
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 553)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.RadioButtonDisagree)
        Me.Controls.Add(Me.RadioButtonAgree)
        Me.Controls.Add(Me.TextBoxCondition)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FirstCond"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "torderex のセットアップ"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCondition As System.Windows.Forms.TextBox
    Friend WithEvents RadioButtonAgree As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDisagree As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
