' Builds the main window's start-up state and keeps the certificate tree in step with the
' registration data. On load it calls DataReady on the base information: if that returns 0 it
' opens the log and registration data, rebuilds the tree and enables the menus; otherwise it shows
' the terms dialog and then the setup dialog, writes the base information, sends an initialisation
' command through pelrelixInitialSetup and enables only the first three menus. TreeViewDisplay
' rebuilds the whole tree: one top-level node per authority, with child nodes for lower
' authorities, user certificates, server certificates and CRLs, each coloured and given an icon
' from its rc value and its nb/na dates. TreeViewAddAuthority and TreeViewAddMiddle each append
' one node without a rebuild. TreeMax is shared by all of these: it counts top-level authority
' nodes and is also the index of the next one, so it must stay equal to the number of authority
' nodes in TreeView1.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SerialAuthorityList As Long()           ' 認証局のシリアル番号リスト
        Dim WizCond As FirstCond
        Dim WizFrst As FirstSetup
        Dim INPdata As pelrelixInitialSetup
        Dim Ret As Integer

        Debug.WriteLine("debug プログラムを開始します。")
        ' TreeMax starts at zero because TreeViewDisplay adds one per authority it lists, and the
        ' menu block below reads the result.
        TreeMax = 0
        CertType = -1

        BIdata = New BaseInfoData()

        ' A return value of 0 chooses the normal start. Any other value runs the first-run wizard,
        ' and in that case nothing is read from the registration data.
        If BIdata.DataReady() = 0 Then                              ' 基本情報の設定について準備できている

            Debug.WriteLine("debug 基本情報ファイルが準備できました。")

            ' Both branches set LogDirectory and LogName just before creating LogFile, and they
            ' build the directory the same way: BaseDirectory followed by the relative
            ' LogDirectory.
            LogDirectory = BIdata.BaseDirectory + BIdata.LogDirectory
            LogName = BIdata.LogName

            LOGdata = New LogFile

            RGdata = New RegistData(BIdata.BaseDirectory + BIdata.RegistDirectory, BIdata.RegistName)

            Debug.WriteLine("debug 登録情報ファイルが準備できました。")

            ' This runs before the authority list is read here, so TreeMax already holds the
            ' authority count when the menus are enabled.
            Call TreeViewDisplay()                                  ' ツリー表示を更新する

            ' GetAuthorityList gives Nothing when there is no authority. Otherwise only its first
            ' element is used for the table, so for a list {1001, 1002} the table shows 1001 while
            ' the tree shows both.
            SerialAuthorityList = RGdata.GetAuthorityList()         ' 認証局一覧を読み出す

            If SerialAuthorityList IsNot Nothing Then              ' 認証局がある

                Call CertTableDisplay(SerialAuthorityList(0))       ' テーブルの表示をを更新する

                Debug.WriteLine("debug ツリーを表示しました。")

            Else                                                    ' 認証局がない

                Call CertTableClear()                               ' テーブルをクリアする

                Debug.WriteLine("debug ツリーに表示するものがありません。")
            End If

            ルート認証局の構築BToolStripMenuItem.Enabled = True
            認証局のインポートIToolStripMenuItem.Enabled = True

            ' TreeMax is above zero only if TreeViewDisplay added at least one authority node.
            ' With an empty registry, only root construction, import and log display get enabled,
            ' and the issuing, revocation and CRL menus stay as they were.
            If TreeMax > 0 Then
                中間認証局の構築NToolStripMenuItem.Enabled = True
                個人証明書の作成UToolStripMenuItem.Enabled = True

                サーバー証明書の作成SToolStripMenuItem.Enabled = True

                証明書の失効RToolStripMenuItem.Enabled = True
                失効リストの作成LToolStripMenuItem.Enabled = True
            End If

            ログ表示LToolStripMenuItem.Enabled = True

            Debug.WriteLine("debug メニューを有効にしました。")

            ' The start-up entries are written only on this path, after the menus are set. On the
            ' first-run path they are written only when initialisation succeeds.
            LOGdata.Logout("認証局を開始します。 プログラム名 [torderex Ver2.0]")
            LOGdata.Logout("マシン名 [" + System.Environment.MachineName + "]")

        Else

            Debug.WriteLine("debug 基本情報ファイルが準備できていません。")

            ' Both wizard dialogs open at the form's position and are modal, so the code below
            ' waits until each one closes.
            WizCond = New FirstCond
            WizCond.Location = Me.Location
            WizCond.ShowDialog()

            ' Only an explicit agreement continues. Any other outcome ends the load with no file
            ' written, no log opened and no menu enabled.
            If WizCond.Agreement = True Then                    ' 使用条件の確認で「同意する」がおされた

                WizFrst = New FirstSetup                            ' セットアップダイアログを表示して設定画面を開く
                WizFrst.Location = Me.Location
                WizFrst.ShowDialog()

                ' A CrlCycle of Nothing is treated as a cancel of the setup dialog. Any other
                ' value counts as completed, and the serial numbers are then read from the dialog.
                If WizFrst.CrlCycle IsNot Nothing Then          ' セットアップがキャンセルされなかった

                    Debug.WriteLine("debug 基本情報の設定：ルートのシリアル番号 [" + WizFrst.SerialNumberRoot.ToString() + "]")
                    Debug.WriteLine("debug 基本情報の設定：中間のシリアル番号 　[" + WizFrst.SerialNumberMiddle.ToString() + "]")
                    Debug.WriteLine("debug 基本情報の設定：個人のシリアル番号　 [" + WizFrst.SerialNumberUser.ToString() + "]")
                    Debug.WriteLine("debug 基本情報の設定：サーバのシリアル番号 [" + WizFrst.SerialNumberServer.ToString() + "]")
                    Debug.WriteLine("debug 基本情報の設定：ＣＲＬのシリアル番号 [" + WizFrst.SerialNumberCrl.ToString() + "]")
                    Debug.WriteLine("debug 基本情報の設定：ＣＲＬのサイクル　　 [" + WizFrst.CrlCycle + "]")

                    ' All six wizard values are copied into BIdata before WriteFile, so the file
                    ' is written with the values just entered.
                    BIdata.SerialNumberRoot = WizFrst.SerialNumberRoot
                    BIdata.SerialNumberMiddle = WizFrst.SerialNumberMiddle
                    BIdata.SerialNumberUser = WizFrst.SerialNumberUser
                    BIdata.SerialNumberServer = WizFrst.SerialNumberServer
                    BIdata.SerialNumberCrl = WizFrst.SerialNumberCrl
                    BIdata.CrlCycle = WizFrst.CrlCycle

                    BIdata.WriteFile()

                    Debug.WriteLine("debug 基本情報ファイルを作成しました。")

                    LogDirectory = BIdata.BaseDirectory + BIdata.LogDirectory
                    LogName = BIdata.LogName

                    ' The log can only be opened after the base file exists, so the first log
                    ' entry here records that file's creation.
                    LOGdata = New LogFile()                                 ' ログ情報を開く
                    LOGdata.Logout("基本情報ファイルを作成しました。")

                    ' The registration data is opened from the directory and name in BIdata.
                    ' TreeViewDisplay is not called on this path, so the tree is not rebuilt
                    ' during first-run setup.
                    RGdata = New RegistData(BIdata.BaseDirectory + BIdata.RegistDirectory, BIdata.RegistName)   ' 登録情報を開く

                    Call CertTableClear()                                   ' 詳細表示をクリアする

                    Debug.WriteLine("debug 登録情報ファイルを作成しました。")

                    LOGdata.Logout("登録情報ファイルを作成しました。")

                    ' The issuing program's folder and name come from the base information. The
                    ' database and log folders are fixed relative strings, and the log name reuses
                    ' LogName.
                    INPdata = New pelrelixInitialSetup

                    INPdata.PelrelixExecDirectory = BIdata.BaseDirectory + BIdata.PelrelixDirectory      ' 発行局プログラムのフォルダー
                    INPdata.PelrelixExecName = BIdata.PelrelixName                                       ' 発行局プログラムの名前

                    INPdata.PelrelixManageDirectory = "/files/"                                        ' データベースファイルのフォルダー
                    INPdata.PelrelixManageName = "Serial.db"                                           ' データベースの名前
                    INPdata.PelrelixLogDirectory = "/log/"                                             ' ログファイルのフォルダー
                    INPdata.PelrelixLogName = LogName                                                  ' ログファイルの名前

                    ' The value returned is tested below. Only 0 counts as success.
                    Ret = INPdata.sendCommand()                                                     ' 発行局に初期化コマンドを転送する

                    ' These two entries are written whatever Ret holds, before it is tested.
                    Debug.WriteLine("debug 発行局を初期化しました。")

                    LOGdata.Logout("発行局を初期化しました。")

                    ' On success only root construction, import and log display are enabled. On
                    ' failure a log entry is written and every menu is left untouched.
                    If Ret = 0 Then                                                                  ' 初期化が成功した

                        ルート認証局の構築BToolStripMenuItem.Enabled = True            ' ルート証明書の作成ができるようにする
                        認証局のインポートIToolStripMenuItem.Enabled = True            ' 既存の証明書をインポートできようにする
                        ログ表示LToolStripMenuItem.Enabled = True            ' ログ表示を作成できるようにする

                        Debug.WriteLine("debug 初期メニューを有効にしました。")

                        Call CertTableClear()                                       ' テーブル表示をクリアする

                        LOGdata.Logout("認証局を開始します。 プログラム名 [torderex Ver2.0]")
                        LOGdata.Logout("マシン名 [" + System.Environment.MachineName + "]")

                    Else                                                             ' 初期化で異常が発生した

                        Debug.WriteLine("debug 認証局の初期化が失敗しました。")

                        LOGdata.Logout("認証局の初期化が失敗しました。")

                    End If

                Else

                    Debug.WriteLine("debug 基本情報の設定で〔キャンセル〕が押されました。")

                End If

            Else

                Debug.WriteLine("debug 使用条件の確認で〔キャンセル〕または「同意しない」が選択されました。")

            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch from the registration data. For each authority serial it adds
    ''' a top-level node and then its children, taken from four lists in a fixed order: lower
    ''' authorities, users, servers, CRLs. A child's colour and icon come from its rc value and from
    ''' whether the current time lies within nb..na.
    ''' </summary>
    Private Sub TreeViewDisplay()
        Dim Ls1 As Long()
        Dim Ls2 As Long()
        Dim Ls3 As Long()
        Dim Ls4 As Long()
        Dim Ls5 As Long()
        Dim Sx As Integer
        Dim Mx As Integer
        Dim Ux As Integer
        Dim Vx As Integer
        Dim Cx As Integer
        Dim SerialAuth As Long
        Dim SerialLower As Long
        Dim SerialOrder As Long
        Dim CS5 As String                               ' パラメータ２
        Dim CS6 As String                               ' 認証局の識別名
        Dim CS7 As String
        Dim NumNode As Integer                          ' ノード番号

        Dim NB As DateTime
        Dim NA As DateTime
        Dim RC As Integer

        Dim name As String
        Dim nodeMsg As String

        ' When this returns Nothing, the Else branch shows a single red placeholder node instead.
        Ls1 = RGdata.GetAuthorityList()                             ' 一番上位の認証局をすべて抽出する　最も上流の証明書

        If Ls1 IsNot Nothing Then

            TreeView1.Nodes.Clear()                                     ' ノードをクリアする

            TreeMax = 0                                                 ' 認証局の数を０に初期化する

            SerialAuth = Ls1(0)                                         ' 最初の認証局のシリアル番号を取得する

            ' TreeMax is reset to 0 above and goes up once at the end of each pass, so it always
            ' equals Sx here. Nodes(TreeMax) is therefore the authority node added in this pass.
            For Sx = 0 To Ls1.Length - 1
                SerialAuth = Ls1(Sx)                                    ' 認証局のシリアル番号

                Debug.WriteLine("debug 認証局シリアル番号 [" + SerialAuth.ToString() + "]")

                ' A top-level label is the serial, a space and the O_ string. For example, serial
                ' 1001 with O_ "Example CA" gives "1001 Example CA", and TreeViewAddMiddle later
                ' searches for exactly this text.
                CS6 = RGdata.GetString(SerialAuth, "O_")                 ' 認証局の名前を抽出する 
                nodeMsg = String.Format("{0} {1}", SerialAuth.ToString(), CS6)
                Call TreeView1.Nodes.Add(New TreeNode(nodeMsg))     ' ツリーに加える

                ' The rc value is read as a number. The nb and na strings are read through
                ' DateTime.Parse with the current culture, so a string that cannot be parsed
                ' throws and stops the rebuild.
                RC = RGdata.GetLong(SerialAuth, "rc")               ' 認証局の失効状態を取得する
                NB = DateTime.Parse(RGdata.GetString(SerialAuth, "nb")) ' 有効期限開始
                NA = DateTime.Parse(RGdata.GetString(SerialAuth, "na")) ' 有効期限終了

                Debug.WriteLine("debug 失効理由 [" + RC.ToString() + "]")

                ' For an authority, rc = 0 with the current time in range gives black with image
                ' 1. A nonzero rc, or a time out of range, gives silver with image 2, so an
                ' expired authority and a revoked one look the same.
                If RC = 0 Then                                          ' 正常な証明書

                    Debug.WriteLine("debug 有効期間 [" + NB.ToString() + "] [" + NA.ToString() + "]")

                    ' Both bounds are inclusive. And evaluates both comparisons, so a certificate
                    ' whose na has already passed fails the second test and goes to silver.
                    If (NB <= DateTime.Now) And (DateTime.Now <= NA) Then   ' 有効期限内

                        TreeView1.Nodes(TreeMax).ForeColor = Color.Black
                        TreeView1.Nodes(TreeMax).ImageIndex = 1
                        TreeView1.Nodes(TreeMax).SelectedImageIndex = 1
                    Else                                                    ' 有効期限外

                        TreeView1.Nodes(TreeMax).ForeColor = Color.Silver
                        TreeView1.Nodes(TreeMax).ImageIndex = 2
                        TreeView1.Nodes(TreeMax).SelectedImageIndex = 2
                    End If

                Else                                                    ' 失効した

                    TreeView1.Nodes(TreeMax).ForeColor = Color.Silver
                    TreeView1.Nodes(TreeMax).ImageIndex = 2
                    TreeView1.Nodes(TreeMax).SelectedImageIndex = 2
                End If

                ' NumNode is reset for each authority and carries on across all four child lists.
                ' For example, two lower authorities and one user give the user node index 2. It
                ' therefore always points at the child just added.
                NumNode = 0
                Ls2 = RGdata.GetMiddleList(SerialAuth)                  ' 下位の形規とシリアルの一覧を取得する

                If Ls2 IsNot Nothing Then

                    For Mx = 0 To Ls2.Length - 1

                        SerialLower = Ls2(Mx)

                        Debug.WriteLine("debug 認証局シリアル番号 [" + SerialAuth.ToString() + "]" + "  子証明書 [" + SerialLower.ToString() + "]")

                        ' Serials of zero or below add no node and do not advance NumNode, which
                        ' keeps NumNode in line with the real child count.
                        If SerialLower > 0 Then

                            CS7 = RGdata.GetString(SerialLower, "O_")               ' 認証局の名前を抽出する 
                            nodeMsg = String.Format("{0} {1}", SerialLower.ToString(), CS7)
                            Call TreeView1.Nodes(TreeMax).Nodes.Add(New TreeNode(nodeMsg)) ' ツリーに加える

                            RC = RGdata.GetLong(SerialLower, "rc")               ' 認証局の失効状態を取得する
                            NB = DateTime.Parse(RGdata.GetString(SerialLower, "nb")) ' 有効期限開始
                            NA = DateTime.Parse(RGdata.GetString(SerialLower, "na")) ' 有効期限終了

                            Debug.WriteLine("debug 失効理由 [" + RC.ToString() + "]")

                            ' Lower authorities use image 3 in gray when valid and image 4 in
                            ' silver otherwise. These differ from the colours and icons used for
                            ' authorities and for end certificates.
                            If RC = 0 Then                  ' 失効していない

                                Debug.WriteLine("debug 有効期間 [" + NB.ToString() + "] [" + NA.ToString() + "]")

                                If (NB <= DateTime.Now) And (DateTime.Now <= NA) Then   ' 有効期限内

                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ForeColor = Color.Gray
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ImageIndex = 3
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).SelectedImageIndex = 3
                                Else                            ' 有効期限より外

                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ForeColor = Color.Silver
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ImageIndex = 4
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).SelectedImageIndex = 4
                                End If

                            Else                            ' 失効している

                                TreeView1.Nodes(TreeMax).Nodes(NumNode).ForeColor = Color.Silver
                                TreeView1.Nodes(TreeMax).Nodes(NumNode).ImageIndex = 4
                                TreeView1.Nodes(TreeMax).Nodes(NumNode).SelectedImageIndex = 4

                            End If                                                ' End of 有効期限内

                            NumNode = NumNode + 1
                        End If

                    Next

                    Ls2 = Nothing

                End If

                '  ユーザーの証明書を表示する

                Ls4 = RGdata.GetUserList(SerialAuth)                 ' ユーザー

                ' User certificates are labelled with their CN instead of O_. They use image 5 in
                ' black when valid and image 6 in silver when revoked or out of range.
                If Ls4 IsNot Nothing Then

                    For Ux = 0 To Ls4.Length - 1

                        SerialOrder = Ls4(Ux)

                        Debug.WriteLine("debug 認証局シリアル番号 [" + SerialAuth.ToString() + "]" + "  子証明書 [" + SerialOrder.ToString() + "]")

                        If SerialOrder > 0 Then

                            CS5 = RGdata.GetString(SerialOrder, "CN")               ' 証明書の名前を抽出する 
                            nodeMsg = String.Format("{0} {1}", SerialOrder.ToString(), CS5)
                            Call TreeView1.Nodes(TreeMax).Nodes.Add(New TreeNode(nodeMsg)) ' ツリーに加える

                            RC = RGdata.GetLong(SerialOrder, "rc")               ' 証明書の失効状態を取得する
                            NB = DateTime.Parse(RGdata.GetString(SerialOrder, "nb")) ' 有効期限開始
                            NA = DateTime.Parse(RGdata.GetString(SerialOrder, "na")) ' 有効期限終了

                            Debug.WriteLine("debug 失効理由 [" + RC.ToString() + "]")

                            If RC = 0 Then                  ' 失効していない

                                Debug.WriteLine("debug 有効期間 [" + NB.ToString() + "] [" + NA.ToString() + "]")

                                If (NB <= DateTime.Now) And (DateTime.Now <= NA) Then   ' 有効期限内

                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ForeColor = Color.Black
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ImageIndex = 5
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).SelectedImageIndex = 5
                                Else                            ' 有効期限より外

                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ForeColor = Color.Silver
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ImageIndex = 6
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).SelectedImageIndex = 6
                                End If

                            Else                            ' 失効している

                                TreeView1.Nodes(TreeMax).Nodes(NumNode).ForeColor = Color.Silver
                                TreeView1.Nodes(TreeMax).Nodes(NumNode).ImageIndex = 6
                                TreeView1.Nodes(TreeMax).Nodes(NumNode).SelectedImageIndex = 6

                            End If                                                ' End of 有効期限内

                            NumNode = NumNode + 1
                        End If

                    Next

                    Ls4 = Nothing

                End If

                ' サーバー証明書の表示

                Ls5 = RGdata.GetServerList(SerialAuth)                 ' サーバー

                ' Server certificates follow the same rule as users but use images 7 and 8.
                If Ls5 IsNot Nothing Then

                    For Vx = 0 To Ls5.Length - 1

                        SerialOrder = Ls5(Vx)

                        Debug.WriteLine("debug 認証局シリアル番号 [" + SerialAuth.ToString() + "]" + "  子証明書 [" + SerialOrder.ToString() + "]")

                        If SerialOrder > 0 Then

                            CS5 = RGdata.GetString(SerialOrder, "CN")               ' 証明書の名前を抽出する 
                            nodeMsg = String.Format("{0} {1}", SerialOrder.ToString(), CS5)
                            Call TreeView1.Nodes(TreeMax).Nodes.Add(New TreeNode(nodeMsg)) ' ツリーに加える

                            RC = RGdata.GetLong(SerialOrder, "rc")               ' 証明書の失効状態を取得する
                            NB = DateTime.Parse(RGdata.GetString(SerialOrder, "nb")) ' 有効期限開始
                            NA = DateTime.Parse(RGdata.GetString(SerialOrder, "na")) ' 有効期限終了

                            Debug.WriteLine("debug 失効理由 [" + RC.ToString() + "]")

                            If RC = 0 Then                  ' 失効していない

                                Debug.WriteLine("debug 有効期間 [" + NB.ToString() + "] [" + NA.ToString() + "]")

                                If (NB <= DateTime.Now) And (DateTime.Now <= NA) Then   ' 有効期限内

                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ForeColor = Color.Black
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ImageIndex = 7
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).SelectedImageIndex = 7
                                Else                            ' 有効期限より外

                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ForeColor = Color.Silver
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).ImageIndex = 8
                                    TreeView1.Nodes(TreeMax).Nodes(NumNode).SelectedImageIndex = 8
                                End If

                            Else                            ' 失効している

                                TreeView1.Nodes(TreeMax).Nodes(NumNode).ForeColor = Color.Silver
                                TreeView1.Nodes(TreeMax).Nodes(NumNode).ImageIndex = 8
                                TreeView1.Nodes(TreeMax).Nodes(NumNode).SelectedImageIndex = 8

                            End If                                                ' End of 有効期限内

                            NumNode = NumNode + 1
                        End If

                    Next

                    Ls5 = Nothing

                End If

                '  ＣＲＬの表示

                Ls3 = RGdata.GetCRLlist(SerialAuth)                 ' ＣＲＬ

                ' CRL entries get no rc or date check. Each one added is black with image 9.
                If Ls3 IsNot Nothing Then

                    For Cx = 0 To Ls3.Length - 1

                        SerialOrder = Ls3(Cx)

                        Debug.WriteLine("debug 認証局シリアル番号 [" + SerialAuth.ToString() + "]" + "  子証明書 [" + SerialOrder.ToString() + "]")

                        If SerialOrder > 0 Then

                            ' The label puts the rt string inside CRL[...], so serial 5 with rt
                            ' "x" shows as "5 CRL[x]".
                            CS5 = RGdata.GetString(SerialOrder, "rt")
                            nodeMsg = String.Format("{0} CRL[{1}]", SerialOrder.ToString(), CS5)
                            Call TreeView1.Nodes(TreeMax).Nodes.Add(New TreeNode(nodeMsg)) ' ツリーに加える

                            TreeView1.Nodes(TreeMax).Nodes(NumNode).ForeColor = Color.Black
                            TreeView1.Nodes(TreeMax).Nodes(NumNode).ImageIndex = 9
                            TreeView1.Nodes(TreeMax).Nodes(NumNode).SelectedImageIndex = 9

                            NumNode = NumNode + 1
                        End If

                    Next

                    Ls3 = Nothing

                End If

                ' The increment comes after all children are added, so Nodes(TreeMax) refers to
                ' the same authority throughout the pass.
                TreeMax = TreeMax + 1                           ' 認証局の数をカウントする

            Next

            ' The expand buttons and branch lines are switched on only in this branch. The
            ' placeholder branch does not set them.
            TreeView1.ShowPlusMinus = True                  ' 展開ボタン表示を設定する
            TreeView1.ShowLines = True                      ' 枝線を表示する

        Else

            ' TreeMax is not changed in this branch. The red placeholder becomes Nodes(0), and
            ' TreeViewAddAuthority relabels it when TreeMax is 0.
            Debug.WriteLine("debug シリアル番号がありません。。")

            TreeView1.Nodes.Clear()
            name = "認証局が構築されていません"
            TreeView1.Nodes.Add(New TreeNode(name))
            TreeView1.Nodes.Item(0).ForeColor = Color.Red

        End If

    End Sub

    ' 認証局の追加を永続領域とツリーに書く

    Private Sub TreeViewAddAuthority(ByVal SerialNumber As Long)
        Dim CS5 As String
        Dim CS4 As String

        ' Adds one newly created authority to the tree without a rebuild. It uses the same "serial
        ' O_" label format as TreeViewDisplay.
        Debug.WriteLine("debug 認証局シリアル番号 [" + SerialNumber.ToString() + "]")

        CS5 = RGdata.GetString(SerialNumber, "O_")                  ' 局名を取り出す
        CS4 = String.Format("{0} {1}", SerialNumber.ToString(), CS5)

        ' When TreeMax is 0 the tree holds only the placeholder node, so its text is replaced
        ' instead of a node being added. Otherwise the node is appended at index TreeMax.
        If TreeMax = 0 Then                                         ' 一番最初の認証局

            TreeView1.Nodes(0).Text = CS4
            TreeView1.ShowPlusMinus = True                          ' 展開ボタン表示を設定する
            TreeView1.ShowLines = True                              ' 枝線を表示する

        Else

            Call TreeView1.Nodes.Add(New TreeNode(CS4))              ' ツリーに加える

        End If

        ' The node is always made black with image 1, with no rc or date check. This also clears
        ' the placeholder's red colour.
        TreeView1.Nodes(TreeMax).ForeColor = Color.Black
        TreeView1.Nodes(TreeMax).ImageIndex = 1
        TreeView1.Nodes(TreeMax).SelectedImageIndex = 1

        ' The increment keeps TreeMax equal to the number of authority nodes, which is also the
        ' index the next call will use.
        TreeMax = TreeMax + 1

    End Sub

    ' 中間認証局の追加ツリーに書く

    Private Sub TreeViewAddMiddle(ByVal SerialNumber As Long, ByVal Issuer As Long)
        Dim CS5 As String
        Dim CS4 As String
        Dim CS6 As String
        Dim CS7 As String
        Dim Lp As Integer
        Dim Nn As Integer
        Dim Ln1 As Integer

        ' The parent is found by rebuilding its label from Issuer in the "serial O_" format and
        ' comparing it with each top-level node's text. If the O_ value no longer matches the
        ' displayed text, no parent is found and nothing is added.
        Debug.WriteLine("debug 認証局（親）シリアル番号 [" + Issuer.ToString() + "]")
        Debug.WriteLine("debug 認証局（子）シリアル番号 [" + SerialNumber.ToString() + "]")

        CS4 = RGdata.GetString(Issuer, "O_")                  ' 局名を取り出す
        CS5 = String.Format("{0} {1}", Issuer.ToString(), CS4)

        ' Nn = -1 marks "not found". The loop does not stop at the first match, so if two
        ' top-level nodes have identical text the last one is used.
        Nn = -1

        ' GetNodeCount(False) counts only top-level nodes, so only authority nodes are searched
        ' and their children are not.
        For Lp = 0 To TreeView1.GetNodeCount(False) - 1

            If TreeView1.Nodes(Lp).Text = CS5 Then

                Nn = Lp

            End If

        Next

        If Nn >= 0 Then

            ' The child count is read before the Add, so Ln1 is the index the new child will take.
            ' The child is appended after any existing user, server or CRL nodes, whereas
            ' TreeViewDisplay lists lower authorities first.
            Ln1 = TreeView1.Nodes(Nn).GetNodeCount(False)

            CS6 = RGdata.GetString(SerialNumber, "O_")                  ' 局名を取り出す
            CS7 = String.Format("{0} {1}", SerialNumber.ToString(), CS6)

            Call TreeView1.Nodes(Nn).Nodes.Add(New TreeNode(CS7))        ' ツリーに加える

            ' The new lower authority is shown in black with image 3. TreeViewDisplay shows a
            ' valid one in gray, so the colour changes after the next full rebuild.
            TreeView1.Nodes(Nn).Nodes(Ln1).ForeColor = Color.Black
            TreeView1.Nodes(Nn).Nodes(Ln1).ImageIndex = 3
            TreeView1.Nodes(Nn).Nodes(Ln1).SelectedImageIndex = 3

            ' Expanding the parent makes the new child visible straight away.
            TreeView1.Nodes(Nn).Expand()
        End If

    End Sub

End Class
