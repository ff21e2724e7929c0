''' <summary>
''' Dialog for choosing the certificates to revoke. The caller sets RGdata before showing it and
''' reads CheckOk after it closes. CheckOk is True only when OK was pressed with at least one
''' certificate ticked.
''' </summary>
Public Class RevocateCert01

    '主要パブリック変数

    Public CheckOk As Boolean                       '確認完了ならTrue
    Public RGdata As RegistData                     'RegistDataオブジェクトの変数
    ''' <summary>
    ''' AuthList is rebuilt from RGdata each time the form is shown. Its positions match
    ''' ComboBoxAuthority's items, because the combo's selected index is used to look up the serial.
    ''' </summary>
    Public AuthList As AuthorityListBlock           '認証局の一覧表

    'ロード時の処理
    Private Sub RevocateCert01_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug 証明書の失効の入力画面クラスが作成されました。")
        CheckOk = False
        ' Load runs again when the confirm screen sends the operator back, so the choices are set
        ' only the first time and the ticks, date and reason are kept.
        If ComboBoxReasonCode.Items.Count = 0 Then
            ' The reason index plus one is the reason code. Codes 6 to 9 share one text, so only 6
            ' is offered.
            ComboBoxReasonCode.Items.Add(ReasonMsg1)
            ComboBoxReasonCode.Items.Add(ReasonMsg2)
            ComboBoxReasonCode.Items.Add(ReasonMsg3)
            ComboBoxReasonCode.Items.Add(ReasonMsg4)
            ComboBoxReasonCode.Items.Add(ReasonMsg5)
            ComboBoxReasonCode.Items.Add(ReasonMsg6)
            ComboBoxReasonCode.SelectedIndex = 0
            DateTimePickerRevocateDate.Value = DateTime.Now
            ' OK stays disabled until Shown finds at least one authority.
            ButtonOK.Enabled = False
        End If
    End Sub

    'フォームを表示するときの処理
    Private Sub RevocateCert01_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Debug.WriteLine("debug 証明書の失効の入力画面クラスが表示されました。")
        ' RGdata must be set by the caller before the form is shown, because the authority list is
        ' read from it here.
        AuthList = New AuthorityListBlock
        AuthList.GetArray(RGdata)
        If AuthList.Length > 0 Then
            ComboBoxAuthority.ForeColor = SystemColors.ControlText
            ' The items are added only on the first show, so the chosen authority and its ticks
            ' survive a return from the confirm screen. Setting SelectedIndex to 0 fires
            ' SelectedIndexChanged, which fills the list for the first time.
            If ComboBoxAuthority.Items.Count = 0 Then
                For i As Integer = 0 To AuthList.Length - 1
                    Dim item As String
                    item = String.Format("{0} {1}", AuthList.SerialNumber(i), AuthList.Organization(i))
                    ComboBoxAuthority.Items.Add(item)
                Next
                ComboBoxAuthority.SelectedIndex = 0
            End If
            ButtonOK.Enabled = True
        Else
            ' With no authority to choose, the combo shows a red notice, the list is emptied and
            ' OK stays disabled.
            ComboBoxAuthority.Text = "選択できる認証局がありません"
            ComboBoxAuthority.ForeColor = Color.Red
            ListView1.Items.Clear()
            ButtonOK.Enabled = False
        End If
    End Sub

    '取り消しボタンを押したときの処理
    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 証明書の失効の入力画面を閉じます。")
        CheckOk = False
        Me.Close()
    End Sub

    '確認ボタンを押したときの処理
    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 入力内容を確認します。")
        ' Only the ticks are checked here; the reason and date always have values from Load.
        If ListView1.CheckedItems.Count = 0 Then
            MessageBox.Show("失効させる証明書を選択してください。", "入力値エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Exit Sub
        End If
        CheckOk = True
        Me.Close()
    End Sub

    '認証局の値を選択した時の処理
    Private Sub ComboBoxAuthority_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxAuthority.SelectedIndexChanged
        ' Each change of authority rebuilds the list, so ticks made under another authority are
        ' lost.
        ListupCertificate()
    End Sub

    '失効していない証明書の一覧を表示する
    Private Sub ListupCertificate()
        Debug.WriteLine("debug 失効していない証明書の一覧を表示します。")
        ListView1.Items.Clear()
        ' The handler can run before Shown has built AuthList, and this guard covers that case.
        If AuthList Is Nothing = False Then
            If AuthList.Length > 0 And ComboBoxAuthority.SelectedIndex >= 0 Then
                ' If the second combo item is "101 Org 101", its index 1 gives
                ' AuthList.SerialNumber(1) = 101, and the certificates issued by 101 are listed.
                Dim AuthID As Long = AuthList.SerialNumber(ComboBoxAuthority.SelectedIndex)
                ' Intermediates, personal and server certificates issued by the chosen authority
                ' are listed in that order; the authority itself is not among them.
                ListupSerial(RGdata.GetMiddleList(AuthID))
                ListupSerial(RGdata.GetUserList(AuthID))
                ListupSerial(RGdata.GetServerList(AuthID))
            End If
        End If
    End Sub

    ' 一覧のうち失効理由が 0 の証明書を加える
    Private Sub ListupSerial(ByVal ary As Long())
        ' A list can be Nothing when the authority has no certificate of that type, and it is then
        ' skipped.
        If ary Is Nothing = False Then
            For k = 0 To ary.Length - 1
                Dim SerialNumber As Long = ary(k)
                If SerialNumber > 0 Then
                    ' A certificate is listed only while its "rc" value is 0. Once SetRevocate has
                    ' stored reason 1, it drops out of the list.
                    If RGdata.GetLong(SerialNumber, "rc") = 0 Then
                        Dim CertType As String = RGdata.GetCertType(SerialNumber)
                        Dim TypeName As String
                        ' Any type code other than MD, US and SS is shown with the generic label.
                        If CertType = "MD" Then
                            TypeName = "中間認証局"
                        ElseIf CertType = "US" Then
                            TypeName = "個人証明書"
                        ElseIf CertType = "SS" Then
                            TypeName = "サーバー証明書"
                        Else
                            TypeName = "証明書"
                        End If
                        ' The columns follow the serial and type label with the stored "C_", "S_",
                        ' "L_", "O_", "OU", "CN", "nb" and "na" values in that order, so they must
                        ' match the order of ListView1's columns.
                        Dim item As New ListViewItem(SerialNumber.ToString())
                        item.SubItems.Add(TypeName)
                        item.SubItems.Add(RGdata.GetString(SerialNumber, "C_"))
                        item.SubItems.Add(RGdata.GetString(SerialNumber, "S_"))
                        item.SubItems.Add(RGdata.GetString(SerialNumber, "L_"))
                        item.SubItems.Add(RGdata.GetString(SerialNumber, "O_"))
                        item.SubItems.Add(RGdata.GetString(SerialNumber, "OU"))
                        item.SubItems.Add(RGdata.GetString(SerialNumber, "CN"))
                        item.SubItems.Add(RGdata.GetString(SerialNumber, "nb"))
                        item.SubItems.Add(RGdata.GetString(SerialNumber, "na"))
                        ListView1.Items.Add(item)
                    End If
                End If
            Next
        End If
    End Sub

End Class
