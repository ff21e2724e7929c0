Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '
    Private Sub TreeViewAddUser(ByVal SerialNumber As Long, ByVal Issuer As Long)

        ' The issuer and certificate serials go to the debug output, which the Debug class writes
        ' only when DEBUG is defined.
        Debug.WriteLine("debug 認証局シリアル番号 [" + Issuer.ToString + "]")
        Debug.WriteLine("debug 証明書シリアル番号 [" + SerialNumber.ToString + "]")

        ' The field code "O_" fetches the organization value stored under the issuer serial.
        ' CertTableDisplay shows the same code in its organization row. The authority node text is
        ' rebuilt from the serial and that value, so any change to how authority nodes are
        ' labelled must be matched here.
        Dim AuthorityNode As String = RGdata.GetString(Issuer, "O_")
        Dim AuthorityKey As String = String.Format("{0} {1}", Issuer.ToString, AuthorityNode)
        Dim AuthorityIndex As Integer = -1
        ' Authority nodes are matched by their exact text "{issuer serial} {O}". If the
        ' organization name stored under the issuer no longer matches that text, nothing is added
        ' and no error is raised. If several top-level nodes match, the last one is used.
        For index As Integer = 0 To TreeView1.GetNodeCount(False) - 1
            If TreeView1.Nodes(index).Text = AuthorityKey Then
                AuthorityIndex = index
            End If
        Next
        If AuthorityIndex >= 0 Then
            ' Read before Add, so it equals the index of the new child. For example, 3 existing
            ' children put the new node at Nodes(3).
            Dim NodeCount As Integer = TreeView1.Nodes(AuthorityIndex).GetNodeCount(False)
            Dim ClientNode As String = RGdata.GetString(SerialNumber, "CN")
            ' The leading serial and space are what AfterSelect parses back out.
            Dim ClientKey As String = String.Format("{0} {1}", SerialNumber.ToString, ClientNode)
            TreeView1.Nodes(AuthorityIndex).Nodes.Add(New TreeNode(ClientKey))
            ' The new child is styled through its index, not through the TreeNode passed to Add.
            ' This works only because Add puts the node at position NodeCount, which was read just
            ' before.
            TreeView1.Nodes(AuthorityIndex).Nodes(NodeCount).ForeColor = Color.Black
            ' The image index sets the kind of child shown: 5 for personal certificates here, 7 in
            ' TreeViewAddServer and 9 in TreeViewAddCrl.
            TreeView1.Nodes(AuthorityIndex).Nodes(NodeCount).ImageIndex = 5
            ' ImageIndex and SelectedImageIndex are kept equal so the icon stays the same when the
            ' node is selected.
            TreeView1.Nodes(AuthorityIndex).Nodes(NodeCount).SelectedImageIndex = 5
            ' The authority is expanded after each add, so the new child is visible even if that
            ' branch was collapsed.
            TreeView1.Nodes(AuthorityIndex).Expand()
        End If

    End Sub
    '
    Private Sub TreeViewAddServer(ByVal SerialNumber As Long, ByVal Issuer As Long)

        Debug.WriteLine("debug 認証局シリアル番号 [" + Issuer.ToString + "]")
        Debug.WriteLine("debug 証明書シリアル番号 [" + SerialNumber.ToString + "]")

        ' This runs the same authority lookup and child insertion as TreeViewAddUser, and only the
        ' image index differs. A change to the "{serial} {text}" node format has to be made in all
        ' three add routines and in the parsing in TreeView1_AfterSelect.
        Dim AuthorityNode As String = RGdata.GetString(Issuer, "O_")
        Dim AuthorityKey As String = String.Format("{0} {1}", Issuer.ToString, AuthorityNode)
        Dim AuthorityIndex As Integer = -1
        ' The whole top level is scanned without an early exit, so when several nodes have
        ' identical text the last one receives the child.
        For index As Integer = 0 To TreeView1.GetNodeCount(False) - 1
            If TreeView1.Nodes(index).Text = AuthorityKey Then
                AuthorityIndex = index
            End If
        Next
        If AuthorityIndex >= 0 Then
            ' The count is taken before Add, so it is the position of the server node appended
            ' below.
            Dim NodeCount As Integer = TreeView1.Nodes(AuthorityIndex).GetNodeCount(False)
            Dim ServerNode As String = RGdata.GetString(SerialNumber, "CN")
            Dim ServerKey As String = String.Format("{0} {1}", SerialNumber.ToString, ServerNode)
            TreeView1.Nodes(AuthorityIndex).Nodes.Add(New TreeNode(ServerKey))
            TreeView1.Nodes(AuthorityIndex).Nodes(NodeCount).ForeColor = Color.Black
            TreeView1.Nodes(AuthorityIndex).Nodes(NodeCount).ImageIndex = 7
            TreeView1.Nodes(AuthorityIndex).Nodes(NodeCount).SelectedImageIndex = 7
            TreeView1.Nodes(AuthorityIndex).Expand()
        End If

    End Sub
    '
    Private Sub TreeViewAddCrl(ByVal SerialNumber As Long, ByVal Issuer As Long)

        Debug.WriteLine("debug 認証局シリアル番号 [" + Issuer.ToString + "]")
        Debug.WriteLine("debug 証明書シリアル番号 [" + SerialNumber.ToString + "]")

        ' CRL children hang under the authority whose serial is given in Issuer. The authority is
        ' found by the same exact-text match as the other add routines, so an unmatched issuer
        ' adds no node.
        Dim AuthorityNode As String = RGdata.GetString(Issuer, "O_")
        Dim AuthorityKey As String = String.Format("{0} {1}", Issuer.ToString, AuthorityNode)
        Dim AuthorityIndex As Integer = -1
        For index As Integer = 0 To TreeView1.GetNodeCount(False) - 1
            If TreeView1.Nodes(index).Text = AuthorityKey Then
                AuthorityIndex = index
            End If
        Next
        If AuthorityIndex >= 0 Then
            Dim NodeCount As Integer = TreeView1.Nodes(AuthorityIndex).GetNodeCount(False)
            ' The "rt" value goes into the node text as stored and is not parsed. RevoTableDisplay
            ' does parse it with DateTime.Parse. For serial 12, the text becomes "12 CRL["
            ' followed by that value and "]". Splitting on a space still yields "12" first.
            Dim RevoDate = RGdata.GetString(SerialNumber, "rt")
            ' CRL nodes carry no CN. Their text is the serial followed by the "rt" value in
            ' brackets.
            Dim RevoNode As String = String.Format("{0} CRL[{1}]", SerialNumber.ToString, RevoDate)
            TreeView1.Nodes(AuthorityIndex).Nodes.Add(New TreeNode(RevoNode))
            ' The colour and image are set through Nodes(NodeCount), which is the node just
            ' appended.
            TreeView1.Nodes(AuthorityIndex).Nodes(NodeCount).ForeColor = Color.Black
            TreeView1.Nodes(AuthorityIndex).Nodes(NodeCount).ImageIndex = 9
            TreeView1.Nodes(AuthorityIndex).Nodes(NodeCount).SelectedImageIndex = 9
            TreeView1.Nodes(AuthorityIndex).Expand()
        End If

    End Sub
    '
    Private Sub CertTableClear()

        ' This clears every value text box in the detail panel, for both the certificate layout
        ' and the CRL layout.
        Debug.WriteLine("debug 証明書の内容を消去します。")

        ' The panel is hidden first and stays hidden. The display routines set Visible back to
        ' True only after filling it.
        TableLayoutPanel1.Visible = False

        '証明書の内容を消去する
        TextBoxVersion.Text = ""
        ' Each certificate row is emptied, so no earlier selection stays in the panel while it is
        ' hidden.
        TextBoxSerialNumber.Text = ""
        TextBoxSignatureAlgorithm.Text = ""
        TextBoxNotBefore.Text = ""
        TextBoxNotAfter.Text = ""
        TextBoxCountryName.Text = ""
        TextBoxStateOrProvinceName.Text = ""
        TextBoxLocalityName.Text = ""
        TextBoxOrganizationName.Text = ""
        TextBoxOrganizationUnitName.Text = ""
        TextBoxCommonName.Text = ""
        TextBoxEmail.Text = ""
        TextBoxJICountryName.Text = ""
        TextBoxJIStateOrProvinceName.Text = ""
        TextBoxJILocalityName.Text = ""
        TextBoxJINumber.Text = ""
        TextBoxStreetAddress.Text = ""
        TextBoxPostalCode.Text = ""
        TextBoxBasicConstraints.Text = ""
        TextBoxCertificatePolicies.Text = ""
        TextBoxPolicyOID.Text = ""
        TextBoxCRLDistributionPoints.Text = ""
        TextBoxAuthorityInfoAccess.Text = ""
        TextBoxCryptographicProviderNames.Text = ""
        TextBoxKeySize.Text = ""
        TextBoxRevocateDate.Text = ""
        TextBoxReasonCode.Text = ""
        '
        TextBoxThisUpdate.Text = ""
        TextBoxNextUpdate.Text = ""
        '
        LabelLast.ForeColor = SystemColors.Control

    End Sub
    '
    Private Sub CertTableDisplay(ByVal SerialNumber As Long)

        ' The panel is filled from the store by serial number and then shown. Each field is read
        ' with a two-letter code through RGdata.GetString or GetLong.
        Debug.WriteLine("debug 証明書シリアル番号 [" + SerialNumber.ToString + "]")

        '
        TextBoxVersion.Text = RGdata.GetString(SerialNumber, "vs")
        ' The serial shown is the parameter itself, not a value read from the store.
        TextBoxSerialNumber.Text = SerialNumber.ToString
        ' Version and signature algorithm are copied as stored, with no "-" placeholder. An empty
        ' value leaves the row blank.
        TextBoxSignatureAlgorithm.Text = RGdata.GetString(SerialNumber, "sg")
        '
        Dim DateStr = RGdata.GetString(SerialNumber, "nb")
        ' DateTime.Parse throws if the stored "nb" or "na" value is empty or not a date in a
        ' format the current culture accepts.
        Dim NotBefore As DateTime = DateTime.Parse(DateStr)
        DateStr = RGdata.GetString(SerialNumber, "na")
        Dim NotAfter = DateTime.Parse(DateStr)
        ' The custom format writes year, month, day, hour, minute and second, and the Japanese
        ' unit characters between the specifiers appear as literal text. HH gives a 24-hour clock.
        TextBoxNotBefore.Text = NotBefore.ToString("yyyy年 MM月 dd日 HH時 mm分 ss秒")
        TextBoxNotAfter.Text = NotAfter.ToString("yyyy年 MM月 dd日 HH時 mm分 ss秒")
        '
        TextBoxCountryName.Text = RGdata.GetString(SerialNumber, "C_")
        '
        Dim NameData As String
        ' NameData is reused as a scratch string for each optional field in turn. Every field
        ' follows the same empty-or-value test.
        NameData = RGdata.GetString(SerialNumber, "S_")
        ' Optional name parts show "-" when they are empty or missing, so no row is left blank.
        If String.IsNullOrEmpty(NameData) Then
            TextBoxStateOrProvinceName.Text = "-"
        Else
            TextBoxStateOrProvinceName.Text = NameData
        End If
        NameData = RGdata.GetString(SerialNumber, "L_")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxLocalityName.Text = "-"
        Else
            TextBoxLocalityName.Text = NameData
        End If
        TextBoxOrganizationName.Text = RGdata.GetString(SerialNumber, "O_")
        NameData = RGdata.GetString(SerialNumber, "OU")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxOrganizationUnitName.Text = "-"
        Else
            TextBoxOrganizationUnitName.Text = NameData
        End If
        '
        TextBoxCommonName.Text = RGdata.GetString(SerialNumber, "CN")
        NameData = RGdata.GetString(SerialNumber, "EM")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxEmail.Text = "-"
        Else
            TextBoxEmail.Text = NameData
        End If
        NameData = RGdata.GetString(SerialNumber, "JC")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxJICountryName.Text = "-"
        Else
            TextBoxJICountryName.Text = NameData
        End If
        NameData = RGdata.GetString(SerialNumber, "JS")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxJIStateOrProvinceName.Text = "-"
        Else
            TextBoxJIStateOrProvinceName.Text = NameData
        End If
        NameData = RGdata.GetString(SerialNumber, "JA")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxJILocalityName.Text = "-"
        Else
            TextBoxJILocalityName.Text = NameData
        End If
        NameData = RGdata.GetString(SerialNumber, "JN")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxJINumber.Text = "-"
        Else
            TextBoxJINumber.Text = NameData
        End If
        NameData = RGdata.GetString(SerialNumber, "JN")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxJINumber.Text = "-"
        Else
            TextBoxJINumber.Text = NameData
        End If
        NameData = RGdata.GetString(SerialNumber, "ST")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxStreetAddress.Text = "-"
        Else
            TextBoxStreetAddress.Text = NameData
        End If
        NameData = RGdata.GetString(SerialNumber, "PO")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxPostalCode.Text = "-"
        Else
            TextBoxPostalCode.Text = NameData
        End If
        '
        Dim CertType As String = RGdata.GetCertType(SerialNumber)
        Dim LongValue As Long
        '証明書の種別 (End Entity は BasicConstraints = 0)
        LongValue = RGdata.GetLong(SerialNumber, "be")
        ' A nonzero "be" marks an authority and zero marks an end-entity certificate. The CN label
        ' is reworded to match the certificate type.
        If LongValue <> 0 Then
            ' A root authority with "RT" gets fixed text, and "bp" is not read for it.
            If CertType = "RT" Then
                TextBoxBasicConstraints.Text = "ルート認証局 / 下位認証局無制限"
            ElseIf CertType = "MD" Then
                TextBoxBasicConstraints.Text = "中間認証局"
                ' When "bp" is empty, no generation limit is appended.
                Dim ConsStr As String = RGdata.GetString(SerialNumber, "bp")
                If Not String.IsNullOrEmpty(ConsStr) Then
                    TextBoxBasicConstraints.Text += " / 下位認証局 " + ConsStr + "世代まで"
                End If
            Else
                ' Any nonzero "be" whose type is neither RT nor MD takes this generic authority
                ' wording, with the same optional "bp" suffix.
                TextBoxBasicConstraints.Text = "認証局"
                Dim ConsStr As String = RGdata.GetString(SerialNumber, "bp")
                If Not String.IsNullOrEmpty(ConsStr) Then
                    TextBoxBasicConstraints.Text += " / 下位認証局 " + ConsStr + "世代まで"
                End If
            End If
            ' All authority types share the same CN label.
            LabelCommonName.Text = "　一般名称／略称 (CN)"
        Else
            ' For end entities the label follows the type: US labels the CN as a person's name, SS
            ' as a domain, and anything else gets a generic label.
            TextBoxBasicConstraints.Text = "エンドエンティティ証明書"
            If CertType = "US" Then
                LabelCommonName.Text = "　氏名 (CN)"
            ElseIf CertType = "SS" Then
                LabelCommonName.Text = "　ドメイン (CN)"
            Else
                LabelCommonName.Text = "　固有名称 (CN)"
            End If
        End If
        '証明書の使用目的
        NameData = RGdata.GetString(SerialNumber, "cu")
        ' The policy OID "co" is read only when "cu" is present. Otherwise both rows show "-".
        If String.IsNullOrEmpty(NameData) Then
            TextBoxCertificatePolicies.Text = "-"
            TextBoxPolicyOID.Text = "-"
        Else
            TextBoxCertificatePolicies.Text = NameData
            NameData = RGdata.GetString(SerialNumber, "co")
            If String.IsNullOrEmpty(NameData) Then
                TextBoxPolicyOID.Text = "-"
            Else
                TextBoxPolicyOID.Text = NameData
            End If
        End If
        '
        NameData = RGdata.GetString(SerialNumber, "lu")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxCRLDistributionPoints.Text = "-"
        Else
            TextBoxCRLDistributionPoints.Text = NameData
        End If
        NameData = RGdata.GetString(SerialNumber, "Ac")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxAuthorityInfoAccess.Text = "-"
        Else
            TextBoxAuthorityInfoAccess.Text = NameData
        End If
        '
        NameData = RGdata.GetString(SerialNumber, "Pn")
        If String.IsNullOrEmpty(NameData) Then
            TextBoxCryptographicProviderNames.Text = "-"
        Else
            TextBoxCryptographicProviderNames.Text = NameData
        End If
        '
        LongValue = RGdata.GetLong(SerialNumber, "Ks")
        TextBoxKeySize.Text = LongValue.ToString
        '失効に関するデータ
        NameData = RGdata.GetString(SerialNumber, "rd")
        ' The reason code is read only when a revocation date exists. Without one, both rows show
        ' "-".
        If String.IsNullOrEmpty(NameData) Then
            TextBoxRevocateDate.Text = "-"
            TextBoxReasonCode.Text = "-"
        Else
            TextBoxRevocateDate.Text = NameData
            ' The reason code is compared as a string. A stored value such as "01" therefore does
            ' not match "1" and shows その他.
            NameData = RGdata.GetString(SerialNumber, "rc")
            If Not String.IsNullOrEmpty(NameData) Then
                ' Only "1" to "5" have their own wording. Any other nonempty code shows その他.
                If NameData = "1" Then
                    TextBoxReasonCode.Text = "所有者・サーバーの秘密鍵が紛失・盗難などにより信頼性が失墜したため"
                ElseIf NameData = "2" Then
                    TextBoxReasonCode.Text = "認証局の秘密鍵が紛失・盗難などにより信頼性が失墜したため"
                ElseIf NameData = "3" Then
                    TextBoxReasonCode.Text = "所有者・サーバーの内容（部署・名前など）に変更があったため"
                ElseIf NameData = "4" Then
                    TextBoxReasonCode.Text = "内容の変更をともなわない証明書の交換"
                ElseIf NameData = "5" Then
                    TextBoxReasonCode.Text = "所有者の退職・サービスの終了などにより証明書が不要となった"
                Else
                    TextBoxReasonCode.Text = "その他"
                End If
            Else
                TextBoxReasonCode.Text = "-"
            End If
        End If
        '証明書でない部分をマスク
        For NotCert As Integer = 3 To 28
            TableLayoutPanel1.RowStyles(NotCert).Height = 32
        Next
        For iCrl As Integer = 29 To 30
            TableLayoutPanel1.RowStyles(iCrl).Height = 0
        Next
        ' Row 31 is set to 16 in both layouts.
        TableLayoutPanel1.RowStyles(31).Height = 16
        '証明書の表示部分を表示し、CRLの表示部分を隠す
        TextBoxVersion.Visible = True
        TextBoxSerialNumber.Visible = True
        TextBoxSignatureAlgorithm.Visible = True
        TextBoxNotBefore.Visible = True
        TextBoxNotAfter.Visible = True
        TextBoxCountryName.Visible = True
        TextBoxStateOrProvinceName.Visible = True
        TextBoxLocalityName.Visible = True
        TextBoxOrganizationName.Visible = True
        TextBoxOrganizationUnitName.Visible = True
        TextBoxCommonName.Visible = True
        TextBoxEmail.Visible = True
        TextBoxJICountryName.Visible = True
        TextBoxJIStateOrProvinceName.Visible = True
        TextBoxJILocalityName.Visible = True
        TextBoxJINumber.Visible = True
        TextBoxStreetAddress.Visible = True
        TextBoxPostalCode.Visible = True
        TextBoxBasicConstraints.Visible = True
        TextBoxCertificatePolicies.Visible = True
        TextBoxPolicyOID.Visible = True
        TextBoxCRLDistributionPoints.Visible = True
        TextBoxAuthorityInfoAccess.Visible = True
        TextBoxCryptographicProviderNames.Visible = True
        TextBoxKeySize.Visible = True
        TextBoxRevocateDate.Visible = True
        TextBoxReasonCode.Visible = True
        ' The CRL date boxes are hidden because rows 29 and 30 were just collapsed to zero height.
        TextBoxThisUpdate.Visible = False
        TextBoxNextUpdate.Visible = False
        '
        LabelLast.ForeColor = SystemColors.Control
        '
        TableLayoutPanel1.AutoScroll = True
        TableLayoutPanel1.Visible = True

    End Sub
    '
    Private Sub RevoTableDisplay(ByVal SerialNumber As Long)

        ' This fills the panel for a revocation list: version, serial, algorithm and the "rt" and
        ' "rn" update dates.
        Debug.WriteLine("debug 失効リスト番号 [" + SerialNumber.ToString + "]")

        '
        TextBoxVersion.Text = RGdata.GetString(SerialNumber, "vs")
        TextBoxSerialNumber.Text = SerialNumber.ToString
        TextBoxSignatureAlgorithm.Text = RGdata.GetString(SerialNumber, "sg")
        '
        Dim RevoThisDate As String = RGdata.GetString(SerialNumber, "rt")
        Dim RevoNextDate As String = RGdata.GetString(SerialNumber, "rn")
        ' Parse throws if "rt" or "rn" is empty or not a date. That happens before any row height
        ' or visibility changes.
        Dim RevoThis As DateTime = DateTime.Parse(RevoThisDate)
        Dim RevoNext As DateTime = DateTime.Parse(RevoNextDate)
        ' The dates use the same Japanese-labelled format as the validity dates in
        ' CertTableDisplay.
        TextBoxThisUpdate.Text = RevoThis.ToString("yyyy年 MM月 dd日 HH時 mm分 ss秒")
        TextBoxNextUpdate.Text = RevoNext.ToString("yyyy年 MM月 dd日 HH時 mm分 ss秒")
        '証明書でない部分をマスク
        For NotCert As Integer = 3 To 28
            ' Collapse the certificate rows and open the two CRL date rows, the reverse of
            ' CertTableDisplay.
            TableLayoutPanel1.RowStyles(NotCert).Height = 0
        Next
        For iCrl As Integer = 29 To 30
            TableLayoutPanel1.RowStyles(iCrl).Height = 32
        Next
        ' Row 31 keeps height 16, the same as in the certificate layout.
        TableLayoutPanel1.RowStyles(31).Height = 16
        '証明書の表示部分を隠し、CRLの表示部分を表示する
        TextBoxVersion.Visible = True
        TextBoxSerialNumber.Visible = True
        TextBoxSignatureAlgorithm.Visible = True
        TextBoxNotBefore.Visible = False
        TextBoxNotAfter.Visible = False
        TextBoxCountryName.Visible = False
        TextBoxStateOrProvinceName.Visible = False
        TextBoxLocalityName.Visible = False
        TextBoxOrganizationName.Visible = False
        TextBoxOrganizationUnitName.Visible = False
        TextBoxCommonName.Visible = False
        TextBoxEmail.Visible = False
        TextBoxJICountryName.Visible = False
        TextBoxJIStateOrProvinceName.Visible = False
        TextBoxJILocalityName.Visible = False
        TextBoxJINumber.Visible = False
        TextBoxStreetAddress.Visible = False
        TextBoxPostalCode.Visible = False
        TextBoxBasicConstraints.Visible = False
        TextBoxCertificatePolicies.Visible = False
        TextBoxPolicyOID.Visible = False
        TextBoxCRLDistributionPoints.Visible = False
        TextBoxAuthorityInfoAccess.Visible = False
        TextBoxCryptographicProviderNames.Visible = False
        TextBoxKeySize.Visible = False
        TextBoxRevocateDate.Visible = False
        TextBoxReasonCode.Visible = False
        TextBoxThisUpdate.Visible = True
        TextBoxNextUpdate.Visible = True
        '
        LabelLast.ForeColor = SystemColors.Control
        '
        TableLayoutPanel1.AutoScroll = False
        TableLayoutPanel1.Visible = True

    End Sub
    '
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck, TreeView1.AfterSelect

        ' This handler runs for both AfterCheck and AfterSelect. A TreeMax of zero means the tree
        ' holds nothing to show, so the node text is not parsed at all.
        If (Not TreeMax = 0) Then
            Dim CertType As String
            Dim Node() As String
            ' The node text is split on spaces and its first token is taken as the serial. An
            ' authority node labelled "5 " plus its organization gives 5, so selecting an
            ' authority shows that authority's own certificate. A CRL node "12 CRL[...]" gives 12.
            Dim SerialNumberString As String = e.Node.Text
            Dim Delimiter() As Char = {" "c}
            Node = SerialNumberString.Split(Delimiter)
            ' The node text must start with the decimal serial followed by a space, as the
            ' TreeViewAdd routines build it. Convert.ToInt64 throws on any node whose first token
            ' is not a number.
            Dim SerialNumber As Long = Convert.ToInt64(Node(0))
            ' Type codes handled here are RT for a root authority, MD for an intermediate
            ' authority, US for a personal certificate, SS for a server certificate and CR for a
            ' revocation list.
            CertType = RGdata.GetCertType(SerialNumber)
            ' Ticking a node's check box runs this same path as selecting it, because AfterCheck
            ' is also handled here.
            If CertType = "RT" Then
                Debug.WriteLine("debug ルート認証局証明書が選択されました。")
                CertTableDisplay(SerialNumber)
            ElseIf CertType = "MD" Then
                Debug.WriteLine("debug 中間認証局証明書が選択されました。")
                CertTableDisplay(SerialNumber)
            ElseIf CertType = "US" Then
                Debug.WriteLine("debug 個人証明書が選択されました。")
                CertTableDisplay(SerialNumber)
            ElseIf CertType = "SS" Then
                Debug.WriteLine("debug サーバー証明書が選択されました。")
                CertTableDisplay(SerialNumber)
            ElseIf CertType = "CR" Then
                Debug.WriteLine("debug 失効リストが選択されました。")
                ' Only the CR type switches to the CRL layout.
                RevoTableDisplay(SerialNumber)
            Else
                Debug.WriteLine("debug それ以外の証明書が選択されました。")
                ' Any other type is shown with the certificate layout.
                CertTableDisplay(SerialNumber)
            End If
        Else
            Debug.WriteLine("debug 表示できる証明書がありません。")
        End If

    End Sub
    '
    Private Sub 終了EToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 終了EToolStripMenuItem.Click

        Debug.WriteLine("debug プログラムを終了します。")

        ' LOGdata can be Nothing, in which case the program closes without writing to the log.
        If Not IsNothing(LOGdata) Then
            ' The closing message is followed by a separator line, which marks the end of this run
            ' in the log.
            LOGdata.Logout("認証局を終了します。")
            LOGdata.Logout("================================================================================")
        End If
        '
        Close()

    End Sub
    '
    Private Sub ルート認証局の構築BToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ルート認証局の構築BToolStripMenuItem.Click

        ' Both dialogs are created once and reused across loop rounds. A dialog closed after
        ' ShowDialog is hidden, not disposed, so the values already entered are still there when
        ' the input dialog is shown again.
        Using form01 As New CreateCertRoot01
        Using form02 As New CreateCertRoot02
        '
        Do
            '
            form01.Location = Location
            form01.ShowDialog()
            ' Only the input dialog's CheckOk decides between continuing and leaving the loop. If
            ' the confirmation dialog is closed without CheckOk, the loop reopens the input dialog
            ' for editing.
            If form01.CheckOk Then
                Debug.WriteLine("debug 入力画面で〔確認〕が押されました。")
                '
                form02.TextBoxCountryName.Text = form01.TextBoxCountryName.Text
                form02.TextBoxStateOrProvinceName.Text = form01.TextBoxStateOrProvinceName.Text
                form02.TextBoxLocalityName.Text = form01.TextBoxLocalityName.Text
                form02.TextBoxOrganizationName.Text = form01.TextBoxOrganizationName.Text
                form02.TextBoxCommonName.Text = form01.TextBoxCommonName.Text
                ' The confirmation dialog shows both dates with the time set to 00:00:00. form03
                ' below receives the picker values themselves.
                form02.TextBoxNotBefore.Text = DateTime.Parse(form01.DateTimePickerNotBefore.Value.ToString("yyyy/MM/dd 00:00:00"))
                form02.TextBoxNotAfter.Text = DateTime.Parse(form01.DateTimePickerNotAfter.Value.ToString("yyyy/MM/dd 00:00:00"))
                ' Key size, algorithm and provider are passed on as the combo box text.
                form02.TextBoxKeysize.Text = form01.ComboBoxKeysize.Text
                form02.TextBoxSignAlgo.Text = form01.ComboBoxSignAlgo.Text
                form02.TextBoxCSP.Text = form01.ComboBoxCSP.Text
                '
                form02.Location = Location
                ' form02.CheckOk, set inside this dialog, ends the loop.
                form02.ShowDialog()
            Else
                Debug.WriteLine("debug 入力画面で〔キャンセル〕が押されました。")
                Exit Do
            End If
            '
        Loop Until form02.CheckOk

        '
        If form02.CheckOk Then
            ' Reached with form02.CheckOk False only when the input dialog was cancelled.
            Debug.WriteLine("debug 入力確認画面で〔実行〕が押されました。")

            Using form03 As New CreateCertRoot03
            '
            form03.PelrelixExecDirectory = BIdata.BaseDirectory + BIdata.PelrelixDirectory
            form03.PelrelixExecName = BIdata.PelrelixName
            form03.PelrelixCertDirectoryBase = BIdata.BaseDirectory + BIdata.CertDirectory
            '
            Dim SerialNumberUnused As Boolean
            Dim SerialNumberString As String
            Dim rCount As Integer = 0
            ' Look for a free root serial. A serial counts as free when its "sn" entry is empty.
            ' At most 11 candidates are tried, because rCount reaches 11 on the eleventh used
            ' serial. After that SerialNumberUnused stays False and the error message below is
            ' shown.
            Do
                SerialNumberString = RGdata.GetString(BIdata.SerialNumberRoot, "sn")
                If String.IsNullOrEmpty(SerialNumberString) Then
                    SerialNumberUnused = True
                    form03.SerialNumber = BIdata.SerialNumberRoot
                    Exit Do
                Else
                    SerialNumberUnused = False
                    ' NextSerialNumberRoot advances the root counter in BIdata, and the next pass
                    ' probes the new value. If no free serial is found, this method does not write
                    ' the advanced counter to the file.
                    BIdata.NextSerialNumberRoot()
                End If
                rCount += 1
                If rCount > 10 Then Exit Do
            Loop
            '
            If SerialNumberUnused Then
                '
                form03.CountryName = form01.TextBoxCountryName.Text
                form03.StateOrProvinceName = form01.TextBoxStateOrProvinceName.Text
                form03.LocalityName = form01.TextBoxLocalityName.Text
                form03.OrganizationName = form01.TextBoxOrganizationName.Text
                form03.CommonName = form01.TextBoxCommonName.Text
                form03.NotBefore = form01.DateTimePickerNotBefore.Value
                form03.NotAfter = form01.DateTimePickerNotAfter.Value
                ' Integer.Parse throws if the key size text is not a plain integer.
                form03.Keysize = Integer.Parse(form01.ComboBoxKeysize.Text)
                form03.SignAlgo = form01.ComboBoxSignAlgo.Text
                form03.ProviderName = form01.ComboBoxCSP.Text
                ' form03 gets the same RGdata instance that the probe above read to choose the
                ' serial.
                form03.RGdata = RGdata
                '
                form03.Location = New Point(Location.X + 200, Location.Y + 100)
                form03.ShowDialog()
                '
                If form03.CheckOk Then
                    Debug.WriteLine("debug 実行画面が終了しました。")
                    Using form04 As New CreateCertRoot04
                    ' The result dialog receives the issued serial and the certificate directory.
                    form04.SerialNumber = form03.SerialNumber
                    form04.PelrelixCertDirectoryBase = form03.PelrelixCertDirectoryBase
                    form04.Location = New Point(Location.X + 200, Location.Y + 100)
                    form04.ShowDialog()
                    '
                    BIdata.NextSerialNumberRoot()
                    BIdata.WriteFile()
                    Debug.WriteLine("debug 基本情報ファイルを更新しました。")

                    '証明書を再表示
                    TreeViewAddAuthority(form04.SerialNumber)
                    CertTableDisplay(form03.SerialNumber)
                    中間認証局の構築NToolStripMenuItem.Enabled = True
                    個人証明書の作成UToolStripMenuItem.Enabled = True
                    サーバー証明書の作成SToolStripMenuItem.Enabled = True
                    証明書の失効RToolStripMenuItem.Enabled = True
                    失効リストの作成LToolStripMenuItem.Enabled = True
                    Debug.WriteLine("debug すべてのメニューを有効にしました。")
                    End Using
                Else
                    Debug.WriteLine("debug 実行画面で〔キャンセル〕が押されました。")
                    ' A cancelled issue also advances and saves the root serial, the same as a
                    ' successful one.
                    BIdata.NextSerialNumberRoot()
                    BIdata.WriteFile()
                    Debug.WriteLine("debug 基本情報ファイルを更新しました。")
                End If
            Else
                ' The error message is shown when all probed serials were taken.
                Dim MessageStr As String = "シリアル番号に空きが見つかりませんでした。"
                MessageStr += "処理を中止します。"
                MessageBox.Show(MessageStr, "システムエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            End Using

        End If
        End Using
        End Using
        '
    End Sub

    '
    Private Sub 証明書の失効RToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 証明書の失効RToolStripMenuItem.Click

        Using form01 As New RevocateCert01
        Using form02 As New RevocateCert02
        '
        form01.RGdata = RGdata
        Do
            '
            form01.Location = Location
            form01.ShowDialog()
            If form01.CheckOk Then
                Debug.WriteLine("debug 入力画面で〔確認〕が押されました。")
                '
                form02.TextBoxAuthority.Text = form01.ComboBoxAuthority.Text
                ' The revocation date keeps its time of day, unlike the root dates in the
                ' confirmation dialog, which are set to midnight.
                form02.TextBoxRevocateDate.Text = form01.DateTimePickerRevocateDate.Value.ToString("yyyy/MM/dd HH:mm:ss")
                form02.TextBoxReasonCode.Text = form01.ComboBoxReasonCode.Text
                ' The ticked rows are shown with the reason and date that all of them receive.
                form02.ListView1.Items.Clear()
                ' Each ticked row is cloned, so the rows in form01 are left as they are. The
                ' reason is added before the date, so the subitem order is fixed.
                For Each item As ListViewItem In form01.ListView1.CheckedItems
                    Dim row As ListViewItem = CType(item.Clone(), ListViewItem)
                    ' The copies are unticked so the confirmation list shows no check marks.
                    row.Checked = False
                    row.SubItems.Add(form02.TextBoxReasonCode.Text)
                    row.SubItems.Add(form02.TextBoxRevocateDate.Text)
                    form02.ListView1.Items.Add(row)
                Next
                '
                form02.Location = Location
                form02.ShowDialog()
            Else
                Debug.WriteLine("debug 入力画面で〔キャンセル〕が押されました。")
                Exit Do
            End If
            '
        Loop Until form02.CheckOk

        '
        If form02.CheckOk Then
            Debug.WriteLine("debug 入力確認画面で〔OK〕が押されました。")

            Using form03 As New RevocateCert03
            '
            form03.PelrelixExecDirectory = BIdata.BaseDirectory + BIdata.PelrelixDirectory
            form03.PelrelixExecName = BIdata.PelrelixName
            form03.PelrelixCertDirectoryBase = BIdata.BaseDirectory + BIdata.CertDirectory
            ' The issuer serial is looked up in AuthList by the authority combo box position, so
            ' the list and the combo entries must be in the same order.
            form03.Issuer = form01.AuthList.SerialNumber(form01.ComboBoxAuthority.SelectedIndex)
            form03.SerialNumber = New ArrayList
            For Each item As ListViewItem In form01.ListView1.CheckedItems
                ' Each ticked row's text must be a decimal serial, because Long.Parse throws on
                ' anything else.
                form03.SerialNumber.Add(Long.Parse(item.Text))
            Next
            ' The reason list starts at code 1, so the index plus one is the reason code.
            form03.ReasonCode = form01.ComboBoxReasonCode.SelectedIndex + 1
            form03.RevocateDate = form01.DateTimePickerRevocateDate.Value
            form03.RGdata = RGdata
            '
            form03.Location = New Point(Location.X + 200, Location.Y + 100)
            ' form03 receives the issuer, the serial list, the reason and the date, and carries
            ' out the revocation.
            form03.ShowDialog()
            '
            If form03.CheckOk Then
                Debug.WriteLine("debug 実行画面が終了しました。")
                Using form04 As New RevocateCert04
                form04.Location = New Point(Location.X + 200, Location.Y + 100)
                form04.ShowDialog()
                End Using
            Else
                Debug.WriteLine("debug 実行画面で〔キャンセル〕が押されたか、失効に失敗しました。")
            End If

            ' Serials recorded before a failure or cancel stay revoked, so the tree is redrawn in
            ' either case to give them the revoked icons.
            TreeViewDisplay()
            ' The details panel then shows the first serial in the revocation list.
            CertTableDisplay(CLng(form03.SerialNumber.Item(0)))
            End Using
        End If
        End Using
        End Using
        '
    End Sub
    '
    Private Sub 失効リストの作成LToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 失効リストの作成LToolStripMenuItem.Click

        Using form01 As New CreateX509crl01
        '
        form01.BIdata = BIdata
        form01.RGdata = RGdata
        form01.Location = Location
        form01.ShowDialog()
        '
        If form01.CheckOk Then
            Debug.WriteLine("debug 入力画面で〔確認〕が押されました。")

            Using form03 As New CreateX509crl03
            ' The authority position is read once, so the issuer serial and the signature
            ' algorithm come from the same AuthList entry.
            Dim Index As Integer = form01.ComboBoxAuthority.SelectedIndex
            '
            form03.PelrelixExecDirectory = BIdata.BaseDirectory + BIdata.PelrelixDirectory
            form03.PelrelixExecName = BIdata.PelrelixName
            form03.PelrelixCertDirectoryBase = BIdata.BaseDirectory + BIdata.CertDirectory
            '
            Dim SerialNumberUnused As Boolean
            Dim SerialNumberString As String
            Dim rCount As Integer = 0
            ' Same free-number probe as the certificate menus, here on the CRL counter.
            Do
                SerialNumberString = RGdata.GetString(BIdata.SerialNumberCrl, "sn")
                If String.IsNullOrEmpty(SerialNumberString) Then
                    SerialNumberUnused = True
                    ' The free CRL number found by the probe becomes the CRL's serial.
                    form03.SerialNumber = BIdata.SerialNumberCrl
                    Exit Do
                Else
                    SerialNumberUnused = False
                    BIdata.NextSerialNumberCrl()
                End If
                rCount += 1
                If rCount > 10 Then Exit Do
            Loop
            '
            If SerialNumberUnused Then
                '
                form03.Issuer = form01.AuthList.SerialNumber(Index)
                form03.SignAlgo = form01.AuthList.SignatureAlgorithm(Index)
                form03.ThisUpdate = form01.DateTimePickerThisUpdate.Value
                ' The next update comes from a text box, not a picker, so its text must parse as a
                ' date or DateTime.Parse throws.
                form03.NextUpdate = DateTime.Parse(form01.TextBoxNextUpdate.Text)
                form03.RGdata = RGdata
                '
                form03.Location = New Point(Location.X + 200, Location.Y + 100)
                form03.ShowDialog()
                '
                If form03.CheckOk Then
                    Debug.WriteLine("debug 実行画面が終了しました。")
                    Using form04 As New CreateX509crl04
                    ' The result dialog is given the CRL file name that form03 produced.
                    form04.CrlFilename = form03.CrlFilename
                    form04.Location = New Point(Location.X + 200, Location.Y + 100)
                    form04.ShowDialog()
                    '
                    BIdata.NextSerialNumberCrl()
                    BIdata.WriteFile()
                    Debug.WriteLine("debug 基本情報ファイルを更新しました。")

                    '失効リストを表示
                    TreeViewAddCrl(form03.SerialNumber, form03.Issuer)
                    RevoTableDisplay(form03.SerialNumber)
                    End Using
                Else
                    Debug.WriteLine("debug 実行画面で〔キャンセル〕が押されました。")
                    BIdata.NextSerialNumberCrl()
                    BIdata.WriteFile()
                    Debug.WriteLine("debug 基本情報ファイルを更新しました。")
                End If
            Else
                Dim MessageStr As String = "シリアル番号に空きが見つかりませんでした。"
                MessageStr += "処理を中止します。"
                MessageBox.Show(MessageStr, "システムエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            End Using
        Else
            ' A cancel in the input dialog leaves the CRL counter and the tree unchanged.
            Debug.WriteLine("debug 入力画面で〔キャンセル〕が押されました。")
        End If
        End Using
        '
    End Sub
    '
    Private Sub ログ表示LToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ログ表示LToolStripMenuItem.Click

        Debug.WriteLine("debug ログを表示します。")
        '
        Using form As New DispLog
        ' The log path is the log directory and file name concatenated with no separator added.
        form.LogFilename = LOGdata.LogDirectory + LOGdata.LogName
        form.Location = Location
        form.ShowDialog()
        End Using

    End Sub
    '
    Private Sub ドキュメントDToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ドキュメントDToolStripMenuItem.Click

        Debug.WriteLine("debug ドキュメントを表示します。")
        ' The same help folder as the "？" links of the screens; index.htm lists their pages.
        Dim HelpPath As String = Application.StartupPath + "/source/torderex/torderex/90_Help/index.htm"
        ' Process.Start opens the page with the handler registered for .htm files. The path is
        ' relative to the startup folder.
        Process.Start(HelpPath)

    End Sub
    '
    Private Sub バージョン情報AToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles バージョン情報AToolStripMenuItem.Click

        Debug.WriteLine("debug バージョン情報を表示します。")
        '
        Dim MessageStr As String = String.Format("{0} Ver{1}", My.Application.Info.ProductName, My.Application.Info.Version.ToString())
        MessageBox.Show(MessageStr, "バージョン情報", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub
    '
    Private Sub お問い合わせCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles お問い合わせCToolStripMenuItem.Click

        Debug.WriteLine("debug 連絡先を表示します。")
        '
        Using form As New DispContact
        ' The contact dialog opens at the same offset from the main form as the progress dialogs.
        form.Location = New Point(Location.X + 200, Location.Y + 100)
        form.ShowDialog()
        End Using

    End Sub

End Class
