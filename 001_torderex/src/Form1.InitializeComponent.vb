Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim TreeNode69 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("認証局が構築されていません")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.認証局業務AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ルート認証局の構築BToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.中間認証局の構築NToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.認証局のインポートIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.個人証明書の作成UToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.サーバー証明書の作成SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.証明書の失効RToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.失効リストの作成LToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.終了EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.その他HToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ログ表示LToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ドキュメントDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.バージョン情報AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.お問い合わせCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.TextBoxVersion = New System.Windows.Forms.TextBox
        Me.LabelVersion = New System.Windows.Forms.Label
        Me.TextBoxSerialNumber = New System.Windows.Forms.TextBox
        Me.LabelSerialNumber = New System.Windows.Forms.Label
        Me.TextBoxSignatureAlgorithm = New System.Windows.Forms.TextBox
        Me.TextBoxNotBefore = New System.Windows.Forms.TextBox
        Me.TextBoxNotAfter = New System.Windows.Forms.TextBox
        Me.LabelNotAfter = New System.Windows.Forms.Label
        Me.LabelSubject = New System.Windows.Forms.Label
        Me.TextBoxCountryName = New System.Windows.Forms.TextBox
        Me.LabelCountryName = New System.Windows.Forms.Label
        Me.TextBoxStateOrProvinceName = New System.Windows.Forms.TextBox
        Me.LabelStateOrProvinceName = New System.Windows.Forms.Label
        Me.TextBoxLocalityName = New System.Windows.Forms.TextBox
        Me.LabelLocalityName = New System.Windows.Forms.Label
        Me.TextBoxOrganizationName = New System.Windows.Forms.TextBox
        Me.LabelOrganizationName = New System.Windows.Forms.Label
        Me.TextBoxOrganizationUnitName = New System.Windows.Forms.TextBox
        Me.LabelOrganizationUnitName = New System.Windows.Forms.Label
        Me.TextBoxCommonName = New System.Windows.Forms.TextBox
        Me.LabelCommonName = New System.Windows.Forms.Label
        Me.TextBoxEmail = New System.Windows.Forms.TextBox
        Me.LabelEmail = New System.Windows.Forms.Label
        Me.TextBoxStreetAddress = New System.Windows.Forms.TextBox
        Me.LabelStreetAddress = New System.Windows.Forms.Label
        Me.TextBoxPostalCode = New System.Windows.Forms.TextBox
        Me.LabelPostalCode = New System.Windows.Forms.Label
        Me.TextBoxJICountryName = New System.Windows.Forms.TextBox
        Me.LabelJICountryName = New System.Windows.Forms.Label
        Me.TextBoxJIStateOrProvinceName = New System.Windows.Forms.TextBox
        Me.LabelJIStateOrProvinceName = New System.Windows.Forms.Label
        Me.TextBoxJILocalityName = New System.Windows.Forms.TextBox
        Me.LabelJILocalityName = New System.Windows.Forms.Label
        Me.TextBoxJINumber = New System.Windows.Forms.TextBox
        Me.LabelJINumber = New System.Windows.Forms.Label
        Me.TextBoxBasicConstraints = New System.Windows.Forms.TextBox
        Me.LabelBasicConstraints = New System.Windows.Forms.Label
        Me.TextBoxCertificatePolicies = New System.Windows.Forms.TextBox
        Me.LabelCertificatePolicies = New System.Windows.Forms.Label
        Me.TextBoxPolicyOID = New System.Windows.Forms.TextBox
        Me.LabelPolicyOID = New System.Windows.Forms.Label
        Me.TextBoxCRLDistributionPoints = New System.Windows.Forms.TextBox
        Me.LabelCRLDistributionPointos = New System.Windows.Forms.Label
        Me.TextBoxAuthorityInfoAccess = New System.Windows.Forms.TextBox
        Me.LabelAuthorityInfoAccess = New System.Windows.Forms.Label
        Me.TextBoxCryptographicProviderNames = New System.Windows.Forms.TextBox
        Me.LabelCryptgraphicProviderNames = New System.Windows.Forms.Label
        Me.TextBoxKeySize = New System.Windows.Forms.TextBox
        Me.LabelKeySize = New System.Windows.Forms.Label
        Me.LabelCertificateRevocationList = New System.Windows.Forms.Label
        Me.TextBoxRevocateDate = New System.Windows.Forms.TextBox
        Me.LabelRevocateDate = New System.Windows.Forms.Label
        Me.TextBoxReasonCode = New System.Windows.Forms.TextBox
        Me.LabelReasonCode = New System.Windows.Forms.Label
        Me.TextBoxThisUpdate = New System.Windows.Forms.TextBox
        Me.LabelThisUpdate = New System.Windows.Forms.Label
        Me.TextBoxNextUpdate = New System.Windows.Forms.TextBox
        Me.LabelNextUpdate = New System.Windows.Forms.Label
        Me.LabelNotBefore = New System.Windows.Forms.Label
        Me.LabelSignatureAlgorithm = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.LabelLast = New System.Windows.Forms.Label
        Me.MenuStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.認証局業務AToolStripMenuItem, Me.その他HToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(782, 28)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        '認証局業務AToolStripMenuItem
        '
        Me.認証局業務AToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ルート認証局の構築BToolStripMenuItem, Me.中間認証局の構築NToolStripMenuItem, Me.認証局のインポートIToolStripMenuItem, Me.ToolStripSeparator1, Me.個人証明書の作成UToolStripMenuItem, Me.サーバー証明書の作成SToolStripMenuItem, Me.ToolStripSeparator2, Me.証明書の失効RToolStripMenuItem, Me.失効リストの作成LToolStripMenuItem, Me.ToolStripSeparator3, Me.終了EToolStripMenuItem})
        Me.認証局業務AToolStripMenuItem.Name = "認証局業務AToolStripMenuItem"
        Me.認証局業務AToolStripMenuItem.Size = New System.Drawing.Size(125, 24)
        Me.認証局業務AToolStripMenuItem.Text = "認証局業務 (&A)"
        '
        'ルート認証局の構築BToolStripMenuItem
        '
        Me.ルート認証局の構築BToolStripMenuItem.Enabled = False
        Me.ルート認証局の構築BToolStripMenuItem.Name = "ルート認証局の構築BToolStripMenuItem"
        Me.ルート認証局の構築BToolStripMenuItem.Size = New System.Drawing.Size(243, 24)
        Me.ルート認証局の構築BToolStripMenuItem.Text = "ルート認証局の構築 (&B)"
        '
        '中間認証局の構築NToolStripMenuItem
        '
        Me.中間認証局の構築NToolStripMenuItem.Enabled = False
        Me.中間認証局の構築NToolStripMenuItem.Name = "中間認証局の構築NToolStripMenuItem"
        Me.中間認証局の構築NToolStripMenuItem.Size = New System.Drawing.Size(243, 24)
        Me.中間認証局の構築NToolStripMenuItem.Text = "中間認証局の構築 (&N)"
        '
        '認証局のインポートIToolStripMenuItem
        '
        Me.認証局のインポートIToolStripMenuItem.Enabled = False
        Me.認証局のインポートIToolStripMenuItem.Name = "認証局のインポートIToolStripMenuItem"
        Me.認証局のインポートIToolStripMenuItem.Size = New System.Drawing.Size(243, 24)
        Me.認証局のインポートIToolStripMenuItem.Text = "認証局のインポート (&I)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(240, 6)
        '
        '個人証明書の作成UToolStripMenuItem
        '
        Me.個人証明書の作成UToolStripMenuItem.Enabled = False
        Me.個人証明書の作成UToolStripMenuItem.Name = "個人証明書の作成UToolStripMenuItem"
        Me.個人証明書の作成UToolStripMenuItem.Size = New System.Drawing.Size(243, 24)
        Me.個人証明書の作成UToolStripMenuItem.Text = "個人証明書の作成 (&U)"
        '
        'サーバー証明書の作成SToolStripMenuItem
        '
        Me.サーバー証明書の作成SToolStripMenuItem.Enabled = False
        Me.サーバー証明書の作成SToolStripMenuItem.Name = "サーバー証明書の作成SToolStripMenuItem"
        Me.サーバー証明書の作成SToolStripMenuItem.Size = New System.Drawing.Size(243, 24)
        Me.サーバー証明書の作成SToolStripMenuItem.Text = "サーバー証明書の作成 (&S)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(240, 6)
        '
        '証明書の失効RToolStripMenuItem
        '
        Me.証明書の失効RToolStripMenuItem.Enabled = False
        Me.証明書の失効RToolStripMenuItem.Name = "証明書の失効RToolStripMenuItem"
        Me.証明書の失効RToolStripMenuItem.Size = New System.Drawing.Size(243, 24)
        Me.証明書の失効RToolStripMenuItem.Text = "証明書の失効 (&R)"
        '
        '失効リストの作成LToolStripMenuItem
        '
        Me.失効リストの作成LToolStripMenuItem.Enabled = False
        Me.失効リストの作成LToolStripMenuItem.Name = "失効リストの作成LToolStripMenuItem"
        Me.失効リストの作成LToolStripMenuItem.Size = New System.Drawing.Size(243, 24)
        Me.失効リストの作成LToolStripMenuItem.Text = "失効リストの作成 (&L)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(240, 6)
        '
        '終了EToolStripMenuItem
        '
        Me.終了EToolStripMenuItem.Name = "終了EToolStripMenuItem"
        Me.終了EToolStripMenuItem.Size = New System.Drawing.Size(243, 24)
        Me.終了EToolStripMenuItem.Text = "終了 (&E)"
        '
        'その他HToolStripMenuItem
        '
        Me.その他HToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ログ表示LToolStripMenuItem, Me.ドキュメントDToolStripMenuItem, Me.バージョン情報AToolStripMenuItem, Me.お問い合わせCToolStripMenuItem})
        Me.その他HToolStripMenuItem.Name = "その他HToolStripMenuItem"
        Me.その他HToolStripMenuItem.Size = New System.Drawing.Size(89, 24)
        Me.その他HToolStripMenuItem.Text = "その他 (&H)"
        '
        'ログ表示LToolStripMenuItem
        '
        Me.ログ表示LToolStripMenuItem.Enabled = False
        Me.ログ表示LToolStripMenuItem.Name = "ログ表示LToolStripMenuItem"
        Me.ログ表示LToolStripMenuItem.Size = New System.Drawing.Size(193, 24)
        Me.ログ表示LToolStripMenuItem.Text = "ログ表示 (&L)"
        '
        'ドキュメントDToolStripMenuItem
        '
        Me.ドキュメントDToolStripMenuItem.Name = "ドキュメントDToolStripMenuItem"
        Me.ドキュメントDToolStripMenuItem.Size = New System.Drawing.Size(193, 24)
        Me.ドキュメントDToolStripMenuItem.Text = "ドキュメント (&D)"
        '
        'バージョン情報AToolStripMenuItem
        '
        Me.バージョン情報AToolStripMenuItem.Name = "バージョン情報AToolStripMenuItem"
        Me.バージョン情報AToolStripMenuItem.Size = New System.Drawing.Size(193, 24)
        Me.バージョン情報AToolStripMenuItem.Text = "バージョン情報 (&A)"
        '
        'お問い合わせCToolStripMenuItem
        '
        Me.お問い合わせCToolStripMenuItem.Name = "お問い合わせCToolStripMenuItem"
        Me.お問い合わせCToolStripMenuItem.Size = New System.Drawing.Size(193, 24)
        Me.お問い合わせCToolStripMenuItem.Text = "お問い合わせ (&C)"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 27)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(782, 526)
        Me.SplitContainer1.SplitterDistance = 260
        Me.SplitContainer1.TabIndex = 1
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(4, 4)
        Me.TreeView1.Name = "TreeView1"
        TreeNode69.Name = "ノード0"
        TreeNode69.Text = "認証局が構築されていません"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode69})
        Me.TreeView1.Size = New System.Drawing.Size(253, 519)
        Me.TreeView1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.AutoScrollMargin = New System.Drawing.Size(20, 10)
        Me.Panel1.AutoScrollMinSize = New System.Drawing.Size(0, 1020)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(511, 519)
        Me.Panel1.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 280.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.LabelLast, 0, 31)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxVersion, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelVersion, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxSerialNumber, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelSerialNumber, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxSignatureAlgorithm, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxNotBefore, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxNotAfter, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelNotAfter, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelSubject, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxCountryName, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelCountryName, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxStateOrProvinceName, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelStateOrProvinceName, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxLocalityName, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelLocalityName, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxOrganizationName, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelOrganizationName, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxOrganizationUnitName, 1, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelOrganizationUnitName, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxCommonName, 1, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelCommonName, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxEmail, 1, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelEmail, 0, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxStreetAddress, 1, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelStreetAddress, 0, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxPostalCode, 1, 14)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelPostalCode, 0, 14)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxJICountryName, 1, 15)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelJICountryName, 0, 15)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxJIStateOrProvinceName, 1, 16)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelJIStateOrProvinceName, 0, 16)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxJILocalityName, 1, 17)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelJILocalityName, 0, 17)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxJINumber, 1, 18)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelJINumber, 0, 18)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxBasicConstraints, 1, 19)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelBasicConstraints, 0, 19)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxCertificatePolicies, 1, 20)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelCertificatePolicies, 0, 20)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxPolicyOID, 1, 21)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelPolicyOID, 0, 21)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxCRLDistributionPoints, 1, 22)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelCRLDistributionPointos, 0, 22)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxAuthorityInfoAccess, 1, 23)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelAuthorityInfoAccess, 0, 23)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxCryptographicProviderNames, 1, 24)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelCryptgraphicProviderNames, 0, 24)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxKeySize, 1, 25)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelKeySize, 0, 25)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelCertificateRevocationList, 0, 26)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxRevocateDate, 1, 27)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelRevocateDate, 0, 27)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxReasonCode, 1, 28)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelReasonCode, 0, 28)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxThisUpdate, 1, 29)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelThisUpdate, 0, 29)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxNextUpdate, 1, 30)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelNextUpdate, 0, 30)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelNotBefore, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelSignatureAlgorithm, 0, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 32
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(483, 1546)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'TextBoxVersion
        '
        Me.TextBoxVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxVersion.Location = New System.Drawing.Point(283, 3)
        Me.TextBoxVersion.Name = "TextBoxVersion"
        Me.TextBoxVersion.ReadOnly = True
        Me.TextBoxVersion.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxVersion.TabIndex = 1
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelVersion.Location = New System.Drawing.Point(3, 0)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(98, 17)
        Me.LabelVersion.TabIndex = 0
        Me.LabelVersion.Text = "バージョン"
        '
        'TextBoxSerialNumber
        '
        Me.TextBoxSerialNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSerialNumber.Location = New System.Drawing.Point(283, 35)
        Me.TextBoxSerialNumber.Name = "TextBoxSerialNumber"
        Me.TextBoxSerialNumber.ReadOnly = True
        Me.TextBoxSerialNumber.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxSerialNumber.TabIndex = 3
        '
        'LabelSerialNumber
        '
        Me.LabelSerialNumber.AutoSize = True
        Me.LabelSerialNumber.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSerialNumber.Location = New System.Drawing.Point(3, 32)
        Me.LabelSerialNumber.Name = "LabelSerialNumber"
        Me.LabelSerialNumber.Size = New System.Drawing.Size(116, 17)
        Me.LabelSerialNumber.TabIndex = 2
        Me.LabelSerialNumber.Text = "シリアル番号"
        '
        'TextBoxSignatureAlgorithm
        '
        Me.TextBoxSignatureAlgorithm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSignatureAlgorithm.Location = New System.Drawing.Point(283, 67)
        Me.TextBoxSignatureAlgorithm.Name = "TextBoxSignatureAlgorithm"
        Me.TextBoxSignatureAlgorithm.ReadOnly = True
        Me.TextBoxSignatureAlgorithm.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxSignatureAlgorithm.TabIndex = 5
        '
        'TextBoxNotBefore
        '
        Me.TextBoxNotBefore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxNotBefore.Location = New System.Drawing.Point(283, 99)
        Me.TextBoxNotBefore.Name = "TextBoxNotBefore"
        Me.TextBoxNotBefore.ReadOnly = True
        Me.TextBoxNotBefore.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxNotBefore.TabIndex = 7
        '
        'TextBoxNotAfter
        '
        Me.TextBoxNotAfter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxNotAfter.Location = New System.Drawing.Point(283, 131)
        Me.TextBoxNotAfter.Name = "TextBoxNotAfter"
        Me.TextBoxNotAfter.ReadOnly = True
        Me.TextBoxNotAfter.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxNotAfter.TabIndex = 9
        '
        'LabelNotAfter
        '
        Me.LabelNotAfter.AutoSize = True
        Me.LabelNotAfter.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNotAfter.Location = New System.Drawing.Point(3, 128)
        Me.LabelNotAfter.Name = "LabelNotAfter"
        Me.LabelNotAfter.Size = New System.Drawing.Size(134, 17)
        Me.LabelNotAfter.TabIndex = 8
        Me.LabelNotAfter.Text = "有効期間の終了"
        '
        'LabelSubject
        '
        Me.LabelSubject.AutoSize = True
        Me.LabelSubject.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSubject.Location = New System.Drawing.Point(3, 160)
        Me.LabelSubject.Name = "LabelSubject"
        Me.LabelSubject.Size = New System.Drawing.Size(197, 17)
        Me.LabelSubject.TabIndex = 10
        Me.LabelSubject.Text = "所有者 (サブジェクト)"
        '
        'TextBoxCountryName
        '
        Me.TextBoxCountryName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCountryName.Location = New System.Drawing.Point(283, 195)
        Me.TextBoxCountryName.Name = "TextBoxCountryName"
        Me.TextBoxCountryName.ReadOnly = True
        Me.TextBoxCountryName.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxCountryName.TabIndex = 13
        '
        'LabelCountryName
        '
        Me.LabelCountryName.AutoSize = True
        Me.LabelCountryName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCountryName.Location = New System.Drawing.Point(3, 192)
        Me.LabelCountryName.Name = "LabelCountryName"
        Me.LabelCountryName.Size = New System.Drawing.Size(80, 17)
        Me.LabelCountryName.TabIndex = 12
        Me.LabelCountryName.Text = "　国 (C)"
        '
        'TextBoxStateOrProvinceName
        '
        Me.TextBoxStateOrProvinceName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxStateOrProvinceName.Location = New System.Drawing.Point(283, 227)
        Me.TextBoxStateOrProvinceName.Name = "TextBoxStateOrProvinceName"
        Me.TextBoxStateOrProvinceName.ReadOnly = True
        Me.TextBoxStateOrProvinceName.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxStateOrProvinceName.TabIndex = 15
        '
        'LabelStateOrProvinceName
        '
        Me.LabelStateOrProvinceName.AutoSize = True
        Me.LabelStateOrProvinceName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelStateOrProvinceName.Location = New System.Drawing.Point(3, 224)
        Me.LabelStateOrProvinceName.Name = "LabelStateOrProvinceName"
        Me.LabelStateOrProvinceName.Size = New System.Drawing.Size(134, 17)
        Me.LabelStateOrProvinceName.TabIndex = 14
        Me.LabelStateOrProvinceName.Text = "　都道府県 (S)"
        '
        'TextBoxLocalityName
        '
        Me.TextBoxLocalityName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxLocalityName.Location = New System.Drawing.Point(283, 259)
        Me.TextBoxLocalityName.Name = "TextBoxLocalityName"
        Me.TextBoxLocalityName.ReadOnly = True
        Me.TextBoxLocalityName.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxLocalityName.TabIndex = 17
        '
        'LabelLocalityName
        '
        Me.LabelLocalityName.AutoSize = True
        Me.LabelLocalityName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelLocalityName.Location = New System.Drawing.Point(3, 256)
        Me.LabelLocalityName.Name = "LabelLocalityName"
        Me.LabelLocalityName.Size = New System.Drawing.Size(134, 17)
        Me.LabelLocalityName.TabIndex = 16
        Me.LabelLocalityName.Text = "　区市町村 (L)"
        '
        'TextBoxOrganizationName
        '
        Me.TextBoxOrganizationName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxOrganizationName.Location = New System.Drawing.Point(283, 291)
        Me.TextBoxOrganizationName.Name = "TextBoxOrganizationName"
        Me.TextBoxOrganizationName.ReadOnly = True
        Me.TextBoxOrganizationName.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxOrganizationName.TabIndex = 19
        '
        'LabelOrganizationName
        '
        Me.LabelOrganizationName.AutoSize = True
        Me.LabelOrganizationName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelOrganizationName.Location = New System.Drawing.Point(3, 288)
        Me.LabelOrganizationName.Name = "LabelOrganizationName"
        Me.LabelOrganizationName.Size = New System.Drawing.Size(206, 17)
        Me.LabelOrganizationName.TabIndex = 18
        Me.LabelOrganizationName.Text = "　組織名／正式名称 (O)"
        '
        'TextBoxOrganizationUnitName
        '
        Me.TextBoxOrganizationUnitName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxOrganizationUnitName.Location = New System.Drawing.Point(283, 323)
        Me.TextBoxOrganizationUnitName.Name = "TextBoxOrganizationUnitName"
        Me.TextBoxOrganizationUnitName.ReadOnly = True
        Me.TextBoxOrganizationUnitName.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxOrganizationUnitName.TabIndex = 21
        '
        'LabelOrganizationUnitName
        '
        Me.LabelOrganizationUnitName.AutoSize = True
        Me.LabelOrganizationUnitName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelOrganizationUnitName.Location = New System.Drawing.Point(3, 320)
        Me.LabelOrganizationUnitName.Name = "LabelOrganizationUnitName"
        Me.LabelOrganizationUnitName.Size = New System.Drawing.Size(107, 17)
        Me.LabelOrganizationUnitName.TabIndex = 20
        Me.LabelOrganizationUnitName.Text = "　部署 (OU)"
        '
        'TextBoxCommonName
        '
        Me.TextBoxCommonName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCommonName.Location = New System.Drawing.Point(283, 355)
        Me.TextBoxCommonName.Name = "TextBoxCommonName"
        Me.TextBoxCommonName.ReadOnly = True
        Me.TextBoxCommonName.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxCommonName.TabIndex = 23
        '
        'LabelCommonName
        '
        Me.LabelCommonName.AutoSize = True
        Me.LabelCommonName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCommonName.Location = New System.Drawing.Point(3, 352)
        Me.LabelCommonName.Name = "LabelCommonName"
        Me.LabelCommonName.Size = New System.Drawing.Size(197, 17)
        Me.LabelCommonName.TabIndex = 22
        Me.LabelCommonName.Text = "　一般名称／略称 (CN)"
        '
        'TextBoxEmail
        '
        Me.TextBoxEmail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxEmail.Location = New System.Drawing.Point(283, 387)
        Me.TextBoxEmail.Name = "TextBoxEmail"
        Me.TextBoxEmail.ReadOnly = True
        Me.TextBoxEmail.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxEmail.TabIndex = 25
        '
        'LabelEmail
        '
        Me.LabelEmail.AutoSize = True
        Me.LabelEmail.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelEmail.Location = New System.Drawing.Point(3, 384)
        Me.LabelEmail.Name = "LabelEmail"
        Me.LabelEmail.Size = New System.Drawing.Size(224, 17)
        Me.LabelEmail.TabIndex = 24
        Me.LabelEmail.Text = "　メールアドレス (Email)"
        '
        'TextBoxStreetAddress
        '
        Me.TextBoxStreetAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxStreetAddress.Location = New System.Drawing.Point(283, 419)
        Me.TextBoxStreetAddress.Name = "TextBoxStreetAddress"
        Me.TextBoxStreetAddress.ReadOnly = True
        Me.TextBoxStreetAddress.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxStreetAddress.TabIndex = 27
        '
        'LabelStreetAddress
        '
        Me.LabelStreetAddress.AutoSize = True
        Me.LabelStreetAddress.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelStreetAddress.Location = New System.Drawing.Point(3, 416)
        Me.LabelStreetAddress.Name = "LabelStreetAddress"
        Me.LabelStreetAddress.Size = New System.Drawing.Size(143, 17)
        Me.LabelStreetAddress.TabIndex = 26
        Me.LabelStreetAddress.Text = "　番地 (STREET)"
        '
        'TextBoxPostalCode
        '
        Me.TextBoxPostalCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPostalCode.Location = New System.Drawing.Point(283, 451)
        Me.TextBoxPostalCode.Name = "TextBoxPostalCode"
        Me.TextBoxPostalCode.ReadOnly = True
        Me.TextBoxPostalCode.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxPostalCode.TabIndex = 29
        '
        'LabelPostalCode
        '
        Me.LabelPostalCode.AutoSize = True
        Me.LabelPostalCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPostalCode.Location = New System.Drawing.Point(3, 448)
        Me.LabelPostalCode.Name = "LabelPostalCode"
        Me.LabelPostalCode.Size = New System.Drawing.Size(215, 17)
        Me.LabelPostalCode.TabIndex = 28
        Me.LabelPostalCode.Text = "　郵便番号 (PostalCode)"
        '
        'TextBoxJICountryName
        '
        Me.TextBoxJICountryName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxJICountryName.Location = New System.Drawing.Point(283, 483)
        Me.TextBoxJICountryName.Name = "TextBoxJICountryName"
        Me.TextBoxJICountryName.ReadOnly = True
        Me.TextBoxJICountryName.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxJICountryName.TabIndex = 31
        '
        'LabelJICountryName
        '
        Me.LabelJICountryName.AutoSize = True
        Me.LabelJICountryName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelJICountryName.Location = New System.Drawing.Point(3, 480)
        Me.LabelJICountryName.Name = "LabelJICountryName"
        Me.LabelJICountryName.Size = New System.Drawing.Size(188, 17)
        Me.LabelJICountryName.TabIndex = 30
        Me.LabelJICountryName.Text = "　法人設立管轄地：国"
        '
        'TextBoxJIStateOrProvinceName
        '
        Me.TextBoxJIStateOrProvinceName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxJIStateOrProvinceName.Location = New System.Drawing.Point(283, 515)
        Me.TextBoxJIStateOrProvinceName.Name = "TextBoxJIStateOrProvinceName"
        Me.TextBoxJIStateOrProvinceName.ReadOnly = True
        Me.TextBoxJIStateOrProvinceName.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxJIStateOrProvinceName.TabIndex = 33
        '
        'LabelJIStateOrProvinceName
        '
        Me.LabelJIStateOrProvinceName.AutoSize = True
        Me.LabelJIStateOrProvinceName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelJIStateOrProvinceName.Location = New System.Drawing.Point(3, 512)
        Me.LabelJIStateOrProvinceName.Name = "LabelJIStateOrProvinceName"
        Me.LabelJIStateOrProvinceName.Size = New System.Drawing.Size(242, 17)
        Me.LabelJIStateOrProvinceName.TabIndex = 32
        Me.LabelJIStateOrProvinceName.Text = "　法人設立管轄地：都道府県"
        '
        'TextBoxJILocalityName
        '
        Me.TextBoxJILocalityName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxJILocalityName.Location = New System.Drawing.Point(283, 547)
        Me.TextBoxJILocalityName.Name = "TextBoxJILocalityName"
        Me.TextBoxJILocalityName.ReadOnly = True
        Me.TextBoxJILocalityName.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxJILocalityName.TabIndex = 35
        '
        'LabelJILocalityName
        '
        Me.LabelJILocalityName.AutoSize = True
        Me.LabelJILocalityName.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelJILocalityName.Location = New System.Drawing.Point(3, 544)
        Me.LabelJILocalityName.Name = "LabelJILocalityName"
        Me.LabelJILocalityName.Size = New System.Drawing.Size(242, 17)
        Me.LabelJILocalityName.TabIndex = 34
        Me.LabelJILocalityName.Text = "　法人設立管轄地：区市町村"
        '
        'TextBoxJINumber
        '
        Me.TextBoxJINumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxJINumber.Location = New System.Drawing.Point(283, 579)
        Me.TextBoxJINumber.Name = "TextBoxJINumber"
        Me.TextBoxJINumber.ReadOnly = True
        Me.TextBoxJINumber.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxJINumber.TabIndex = 37
        '
        'LabelJINumber
        '
        Me.LabelJINumber.AutoSize = True
        Me.LabelJINumber.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelJINumber.Location = New System.Drawing.Point(3, 576)
        Me.LabelJINumber.Name = "LabelJINumber"
        Me.LabelJINumber.Size = New System.Drawing.Size(98, 17)
        Me.LabelJINumber.TabIndex = 36
        Me.LabelJINumber.Text = "　法人番号"
        '
        'TextBoxBasicConstraints
        '
        Me.TextBoxBasicConstraints.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxBasicConstraints.Location = New System.Drawing.Point(283, 611)
        Me.TextBoxBasicConstraints.Name = "TextBoxBasicConstraints"
        Me.TextBoxBasicConstraints.ReadOnly = True
        Me.TextBoxBasicConstraints.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxBasicConstraints.TabIndex = 39
        '
        'LabelBasicConstraints
        '
        Me.LabelBasicConstraints.AutoSize = True
        Me.LabelBasicConstraints.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelBasicConstraints.Location = New System.Drawing.Point(3, 608)
        Me.LabelBasicConstraints.Name = "LabelBasicConstraints"
        Me.LabelBasicConstraints.Size = New System.Drawing.Size(80, 17)
        Me.LabelBasicConstraints.TabIndex = 38
        Me.LabelBasicConstraints.Text = "基本制限"
        '
        'TextBoxCertificatePolicies
        '
        Me.TextBoxCertificatePolicies.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCertificatePolicies.Location = New System.Drawing.Point(283, 643)
        Me.TextBoxCertificatePolicies.Name = "TextBoxCertificatePolicies"
        Me.TextBoxCertificatePolicies.ReadOnly = True
        Me.TextBoxCertificatePolicies.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxCertificatePolicies.TabIndex = 41
        '
        'LabelCertificatePolicies
        '
        Me.LabelCertificatePolicies.AutoSize = True
        Me.LabelCertificatePolicies.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCertificatePolicies.Location = New System.Drawing.Point(3, 640)
        Me.LabelCertificatePolicies.Name = "LabelCertificatePolicies"
        Me.LabelCertificatePolicies.Size = New System.Drawing.Size(206, 17)
        Me.LabelCertificatePolicies.TabIndex = 40
        Me.LabelCertificatePolicies.Text = "発行者のステートメント"
        '
        'TextBoxPolicyOID
        '
        Me.TextBoxPolicyOID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPolicyOID.Location = New System.Drawing.Point(283, 675)
        Me.TextBoxPolicyOID.Name = "TextBoxPolicyOID"
        Me.TextBoxPolicyOID.ReadOnly = True
        Me.TextBoxPolicyOID.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxPolicyOID.TabIndex = 43
        '
        'LabelPolicyOID
        '
        Me.LabelPolicyOID.AutoSize = True
        Me.LabelPolicyOID.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPolicyOID.Location = New System.Drawing.Point(3, 672)
        Me.LabelPolicyOID.Name = "LabelPolicyOID"
        Me.LabelPolicyOID.Size = New System.Drawing.Size(152, 17)
        Me.LabelPolicyOID.TabIndex = 42
        Me.LabelPolicyOID.Text = "　ポリシー識別子"
        '
        'TextBoxCRLDistributionPoints
        '
        Me.TextBoxCRLDistributionPoints.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCRLDistributionPoints.Location = New System.Drawing.Point(283, 707)
        Me.TextBoxCRLDistributionPoints.Name = "TextBoxCRLDistributionPoints"
        Me.TextBoxCRLDistributionPoints.ReadOnly = True
        Me.TextBoxCRLDistributionPoints.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxCRLDistributionPoints.TabIndex = 45
        '
        'LabelCRLDistributionPointos
        '
        Me.LabelCRLDistributionPointos.AutoSize = True
        Me.LabelCRLDistributionPointos.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCRLDistributionPointos.Location = New System.Drawing.Point(3, 704)
        Me.LabelCRLDistributionPointos.Name = "LabelCRLDistributionPointos"
        Me.LabelCRLDistributionPointos.Size = New System.Drawing.Size(143, 17)
        Me.LabelCRLDistributionPointos.TabIndex = 44
        Me.LabelCRLDistributionPointos.Text = "CRL配布ポイント"
        '
        'TextBoxAuthorityInfoAccess
        '
        Me.TextBoxAuthorityInfoAccess.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxAuthorityInfoAccess.Location = New System.Drawing.Point(283, 739)
        Me.TextBoxAuthorityInfoAccess.Name = "TextBoxAuthorityInfoAccess"
        Me.TextBoxAuthorityInfoAccess.ReadOnly = True
        Me.TextBoxAuthorityInfoAccess.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxAuthorityInfoAccess.TabIndex = 47
        '
        'LabelAuthorityInfoAccess
        '
        Me.LabelAuthorityInfoAccess.AutoSize = True
        Me.LabelAuthorityInfoAccess.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelAuthorityInfoAccess.Location = New System.Drawing.Point(3, 736)
        Me.LabelAuthorityInfoAccess.Name = "LabelAuthorityInfoAccess"
        Me.LabelAuthorityInfoAccess.Size = New System.Drawing.Size(152, 17)
        Me.LabelAuthorityInfoAccess.TabIndex = 46
        Me.LabelAuthorityInfoAccess.Text = "機関情報アクセス"
        '
        'TextBoxCryptographicProviderNames
        '
        Me.TextBoxCryptographicProviderNames.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCryptographicProviderNames.Location = New System.Drawing.Point(283, 771)
        Me.TextBoxCryptographicProviderNames.Name = "TextBoxCryptographicProviderNames"
        Me.TextBoxCryptographicProviderNames.ReadOnly = True
        Me.TextBoxCryptographicProviderNames.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxCryptographicProviderNames.TabIndex = 49
        '
        'LabelCryptgraphicProviderNames
        '
        Me.LabelCryptgraphicProviderNames.AutoSize = True
        Me.LabelCryptgraphicProviderNames.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCryptgraphicProviderNames.Location = New System.Drawing.Point(3, 768)
        Me.LabelCryptgraphicProviderNames.Name = "LabelCryptgraphicProviderNames"
        Me.LabelCryptgraphicProviderNames.Size = New System.Drawing.Size(134, 17)
        Me.LabelCryptgraphicProviderNames.TabIndex = 48
        Me.LabelCryptgraphicProviderNames.Text = "暗号プロバイダ"
        '
        'TextBoxKeySize
        '
        Me.TextBoxKeySize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxKeySize.Location = New System.Drawing.Point(283, 803)
        Me.TextBoxKeySize.Name = "TextBoxKeySize"
        Me.TextBoxKeySize.ReadOnly = True
        Me.TextBoxKeySize.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxKeySize.TabIndex = 51
        '
        'LabelKeySize
        '
        Me.LabelKeySize.AutoSize = True
        Me.LabelKeySize.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelKeySize.Location = New System.Drawing.Point(3, 800)
        Me.LabelKeySize.Name = "LabelKeySize"
        Me.LabelKeySize.Size = New System.Drawing.Size(44, 17)
        Me.LabelKeySize.TabIndex = 50
        Me.LabelKeySize.Text = "鍵長"
        '
        'LabelCertificateRevocationList
        '
        Me.LabelCertificateRevocationList.AutoSize = True
        Me.LabelCertificateRevocationList.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCertificateRevocationList.Location = New System.Drawing.Point(3, 832)
        Me.LabelCertificateRevocationList.Name = "LabelCertificateRevocationList"
        Me.LabelCertificateRevocationList.Size = New System.Drawing.Size(80, 17)
        Me.LabelCertificateRevocationList.TabIndex = 52
        Me.LabelCertificateRevocationList.Text = "失効情報"
        '
        'TextBoxRevocateDate
        '
        Me.TextBoxRevocateDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxRevocateDate.Location = New System.Drawing.Point(283, 867)
        Me.TextBoxRevocateDate.Name = "TextBoxRevocateDate"
        Me.TextBoxRevocateDate.ReadOnly = True
        Me.TextBoxRevocateDate.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxRevocateDate.TabIndex = 55
        '
        'LabelRevocateDate
        '
        Me.LabelRevocateDate.AutoSize = True
        Me.LabelRevocateDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelRevocateDate.Location = New System.Drawing.Point(3, 864)
        Me.LabelRevocateDate.Name = "LabelRevocateDate"
        Me.LabelRevocateDate.Size = New System.Drawing.Size(98, 17)
        Me.LabelRevocateDate.TabIndex = 54
        Me.LabelRevocateDate.Text = "　失効日付"
        '
        'TextBoxReasonCode
        '
        Me.TextBoxReasonCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxReasonCode.Location = New System.Drawing.Point(283, 899)
        Me.TextBoxReasonCode.Name = "TextBoxReasonCode"
        Me.TextBoxReasonCode.ReadOnly = True
        Me.TextBoxReasonCode.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxReasonCode.TabIndex = 57
        '
        'LabelReasonCode
        '
        Me.LabelReasonCode.AutoSize = True
        Me.LabelReasonCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelReasonCode.Location = New System.Drawing.Point(3, 896)
        Me.LabelReasonCode.Name = "LabelReasonCode"
        Me.LabelReasonCode.Size = New System.Drawing.Size(98, 17)
        Me.LabelReasonCode.TabIndex = 56
        Me.LabelReasonCode.Text = "　失効理由"
        '
        'TextBoxThisUpdate
        '
        Me.TextBoxThisUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxThisUpdate.Location = New System.Drawing.Point(283, 931)
        Me.TextBoxThisUpdate.Name = "TextBoxThisUpdate"
        Me.TextBoxThisUpdate.ReadOnly = True
        Me.TextBoxThisUpdate.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxThisUpdate.TabIndex = 59
        '
        'LabelThisUpdate
        '
        Me.LabelThisUpdate.AutoSize = True
        Me.LabelThisUpdate.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelThisUpdate.Location = New System.Drawing.Point(3, 928)
        Me.LabelThisUpdate.Name = "LabelThisUpdate"
        Me.LabelThisUpdate.Size = New System.Drawing.Size(62, 17)
        Me.LabelThisUpdate.TabIndex = 58
        Me.LabelThisUpdate.Text = "更新日"
        '
        'TextBoxNextUpdate
        '
        Me.TextBoxNextUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxNextUpdate.Location = New System.Drawing.Point(283, 963)
        Me.TextBoxNextUpdate.Name = "TextBoxNextUpdate"
        Me.TextBoxNextUpdate.ReadOnly = True
        Me.TextBoxNextUpdate.Size = New System.Drawing.Size(197, 22)
        Me.TextBoxNextUpdate.TabIndex = 61
        '
        'LabelNextUpdate
        '
        Me.LabelNextUpdate.AutoSize = True
        Me.LabelNextUpdate.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNextUpdate.Location = New System.Drawing.Point(3, 960)
        Me.LabelNextUpdate.Name = "LabelNextUpdate"
        Me.LabelNextUpdate.Size = New System.Drawing.Size(98, 17)
        Me.LabelNextUpdate.TabIndex = 60
        Me.LabelNextUpdate.Text = "次回更新日"
        '
        'LabelNotBefore
        '
        Me.LabelNotBefore.AutoSize = True
        Me.LabelNotBefore.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNotBefore.Location = New System.Drawing.Point(3, 96)
        Me.LabelNotBefore.Name = "LabelNotBefore"
        Me.LabelNotBefore.Size = New System.Drawing.Size(134, 17)
        Me.LabelNotBefore.TabIndex = 6
        Me.LabelNotBefore.Text = "有効期間の開始"
        '
        'LabelSignatureAlgorithm
        '
        Me.LabelSignatureAlgorithm.AutoSize = True
        Me.LabelSignatureAlgorithm.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSignatureAlgorithm.Location = New System.Drawing.Point(3, 64)
        Me.LabelSignatureAlgorithm.Name = "LabelSignatureAlgorithm"
        Me.LabelSignatureAlgorithm.Size = New System.Drawing.Size(152, 17)
        Me.LabelSignatureAlgorithm.TabIndex = 4
        Me.LabelSignatureAlgorithm.Text = "署名アルゴリズム"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "none_16.bmp")
        Me.ImageList1.Images.SetKeyName(1, "root_16.bmp")
        Me.ImageList1.Images.SetKeyName(2, "root_16_del.bmp")
        Me.ImageList1.Images.SetKeyName(3, "middle_16.bmp")
        Me.ImageList1.Images.SetKeyName(4, "middle_16_del.bmp")
        Me.ImageList1.Images.SetKeyName(5, "user_16.bmp")
        Me.ImageList1.Images.SetKeyName(6, "user_16_del.bmp")
        Me.ImageList1.Images.SetKeyName(7, "ssl_16.bmp")
        Me.ImageList1.Images.SetKeyName(8, "ssl_16_del.bmp")
        Me.ImageList1.Images.SetKeyName(9, "crl_16.bmp")
        '
        'LabelLast
        '
        Me.LabelLast.AutoSize = True
        Me.LabelLast.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelLast.Location = New System.Drawing.Point(3, 992)
        Me.LabelLast.Name = "LabelLast"
        Me.LabelLast.Size = New System.Drawing.Size(53, 17)
        Me.LabelLast.TabIndex = 62
        Me.LabelLast.Text = "dummy"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 553)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "Form1"
        Me.Text = "電子証明書作成ソフトウェア torderex"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
