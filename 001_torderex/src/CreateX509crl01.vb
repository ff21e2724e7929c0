''' <summary>
''' Dialog that collects the inputs for issuing a certificate revocation list: the issuing
''' authority, the this-update time and a computed next-update date. When the form is shown, it
''' loads the authorities into AuthList and the combo box. Choosing an authority, or changing the
''' this-update time, calls ListupSubject to rebuild the preview of revoked certificates from
''' RGdata. A date change also recomputes the next-update date from BIdata.CrlCycle. Choosing an
''' authority enables or disables OK according to its cryptographic provider and this machine, and
''' CheckOk ends True only when the OK click passes its checks and closes the form.
''' </summary>
Public Class CreateX509crl01

    '主要パブリック変数

    Public CheckOk As Boolean                       '確認完了ならTrue
    ''' <summary>
    ''' Its CrlCycle selects the next-update rule; while it is Nothing the date handler clears both
    ''' text boxes instead.
    ''' </summary>
    Public BIdata As BaseInfoData                   'BaseInfoDataオブジェクトの変数
    ''' <summary>
    ''' ListupSubject calls methods on it whenever authorities exist, so it must be assigned before
    ''' the form is shown.
    ''' </summary>
    Public RGdata As RegistData                     'RegistDataオブジェクトの変数
    ''' <summary>
    ''' Rebuilt on Shown; its indexes line up with the combo box items because the items are added
    ''' in the same order.
    ''' </summary>
    Public AuthList As AuthorityListBlock           '認証局の一覧表

    'ロード時の処理
    Private Sub CreateX509crl01_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Load runs before Shown, so the form starts in the "no authority" state with OK disabled
        ' until Shown finds entries.
        Debug.WriteLine("debug 失効リストの入力画面クラスが作成されました。")
        CheckOk = False
        TextBoxSubject.Text = ""
        TextBoxNextUpdate.Text = ""
        ' Setting Value already raises ValueChanged, which fills the next-update box if BIdata is
        ' set; the 60-second lead keeps this value later than the MinDate taken a moment
        ' afterwards, and MinDate then blocks picking a past time.
        DateTimePickerThisUpdate.Value = DateTime.Now.ToLocalTime.AddSeconds(60D)
        DateTimePickerThisUpdate.MinDate = DateTime.Now.ToLocalTime
        ComboBoxAuthority.Text = "選択できる認証局がありません"
        ComboBoxAuthority.ForeColor = Color.Red
        ButtonOK.Enabled = False
    End Sub

    'フォームを表示するときの処理
    Private Sub CreateX509crl01_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Debug.WriteLine("debug 失効リストの入力画面クラスが表示されました。")
        AuthList = New AuthorityListBlock
        ' Fills the list from RGdata; Length is what every later handler checks before indexing
        ' into it.
        AuthList.GetArray(RGdata)
        If AuthList.Length > 0 Then
            ComboBoxAuthority.ForeColor = SystemColors.ControlText
            If ComboBoxAuthority.Items.Count = 0 Then
                For i As Integer = 0 To AuthList.Length - 1
                    Dim item As String
                    item = String.Format("{0} {1}", AuthList.SerialNumber(i), AuthList.Organization(i))
                    ComboBoxAuthority.Items.Add(item)
                Next
            Else
                Debug.WriteLine("debug 認証局が作成済みです。")
            End If
            ' Assigning text equal to an item selects that item, normally raising
            ' SelectedIndexChanged; that handler is the only place that enables OK.
            ComboBoxAuthority.Text = String.Format("{0} {1}", AuthList.SerialNumber(0), AuthList.Organization(0))
            ' Called directly as well, so the preview is built even when the selection did not
            ' change and the event did not fire.
            ListupSubject()
        Else
            ' Returns to the same state Load set up, with OK disabled.
            ComboBoxAuthority.Text = "選択できる認証局がありません"
            ComboBoxAuthority.ForeColor = Color.Red
            TextBoxNextUpdate.Text = ""
            TextBoxSubject.Text = ""
            ButtonOK.Enabled = False
        End If
    End Sub

    '取り消しボタンを押したときの処理
    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 失効リストの入力画面を閉じます。")
        CheckOk = False
        Me.Close()
    End Sub

    '確認ボタンを押したときの処理
    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 入力内容を確認します。")
        ' If either check fails, the click does nothing: the form stays open and CheckOk stays
        ' False.
        If AuthList.Length > 0 Then
            If String.IsNullOrEmpty(TextBoxNextUpdate.Text) = False Then
                CheckOk = True
                Me.Close()
            End If
        End If
    End Sub

    '認証局の値を選択した時の処理
    Private Sub ComboBoxAuthority_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxAuthority.SelectedIndexChanged
        Dim serial As Integer
        ' This is the combo box index, not a serial number; it indexes AuthList because the items
        ' follow AuthList order.
        serial = ComboBoxAuthority.SelectedIndex

        '対象認証局の失効証明書を一覧表示
        ListupSubject()

        'Windowsバージョンにしたがって警告
        Dim vi As OperatingSystem = Environment.OSVersion
        ' On Windows NT version 5.1 the plain provider name is refused; on every other version the
        ' "(Prototype)" name is refused, and any other provider enables OK.
        If vi.Platform = PlatformID.Win32NT And vi.Version.Major = 5 And vi.Version.Minor = 1 Then
            If AuthList.ProviderName(serial) = "Microsoft Enhanced RSA and AES Cryptographic Provider" Then
                Dim message As String
                message = "警告：このパソコンでサポートしていない暗号プロバイダを使った認証局を選択しています。"
                MessageBox.Show(message)
                ButtonOK.Enabled = False
            Else
                ButtonOK.Enabled = True
            End If
        Else
            If AuthList.ProviderName(serial) = "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)" Then
                Dim message As String
                message = "警告：このパソコンでサポートしていない暗号プロバイダを使った認証局を選択しています。"
                MessageBox.Show(message)
                ButtonOK.Enabled = False
            Else
                ButtonOK.Enabled = True
            End If
        End If

        'ICカードドライバの警告
        Dim f As New IO.FileInfo("C:/Program Files/Common Files/e-gov_app/load_path/default.dat")
        ' When this file is absent and the authority uses the JPKI provider, OK is disabled. This
        ' check can only disable, so it runs last and overrides an enable from the version check
        ' above.
        If f.Exists = False Then
            If AuthList.ProviderName(serial) = "JPKI Crypto Service Provider" Then
                Dim message As String
                message = "警告：このパソコンでサポートしていない暗号プロバイダを使った認証局を選択しています。"
                MessageBox.Show(message)
                ButtonOK.Enabled = False
            End If
        End If

    End Sub

    '更新日の内容を変更したときの処理
    Private Sub DateTimePickerThisUpdate_ValueChanged(sender As System.Object, e As System.EventArgs) Handles DateTimePickerThisUpdate.ValueChanged
        ' With BIdata missing, the next-update box is cleared, so ButtonOK_Click will not accept
        ' the form.
        If BIdata Is Nothing = False Then
            ' Year4: the first April 1 after this update. A this-update in June of year Y gives
            ' April 1 of Y+1; one in February of Y gives April 1 of Y.
            If String.Equals(BIdata.CrlCycle, "Year4") Then
                Dim B As DateTime
                Dim A As DateTime
                B = DateTimePickerThisUpdate.Value
                A = B.ToLocalTime.AddYears(1)
                Dim Result As New DateTime(If(A.Month < 4, A.Year - 1, A.Year), 4, 1, 0, 0, 0)
                ' The zeros are literal, so the time is always written as midnight; "/" and ":"
                ' are replaced by the current culture's date and time separators.
                TextBoxNextUpdate.Text = Result.ToString("yyyy/MM/dd 00:00:00")
            ElseIf String.Equals(BIdata.CrlCycle, "Year10") Then
                Dim B As DateTime
                Dim A As DateTime
                A = DateTimePickerThisUpdate.Value
                B = A.ToLocalTime.AddYears(1)
                Dim Result As New DateTime(If(B.Month < 10, B.Year - 1, B.Year), 10, 1, 0, 0, 0)
                TextBoxNextUpdate.Text = Result.ToString("yyyy/MM/dd 00:00:00")
            ElseIf String.Equals(BIdata.CrlCycle, "Half") Then
                Dim B As DateTime
                Dim A As DateTime
                A = DateTimePickerThisUpdate.Value
                B = A.ToLocalTime.AddMonths(6)
                If B.Month < 7 Then
                    Dim Result As New DateTime(B.Year, 1, 1, 0, 0, 0)
                    TextBoxNextUpdate.Text = Result.ToString("yyyy/MM/dd 00:00:00")
                Else
                    Dim Result As New DateTime(B.Year, 7, 1, 0, 0, 0)
                    TextBoxNextUpdate.Text = Result.ToString("yyyy/MM/dd 00:00:00")
                End If
            ElseIf String.Equals(BIdata.CrlCycle, "Quarter") Then
                Dim B As DateTime
                Dim A As DateTime
                A = DateTimePickerThisUpdate.Value
                B = A.ToLocalTime.AddMonths(3)
                If B.Month < 4 Then
                    Dim Result As New DateTime(B.Year, 1, 1, 0, 0, 0)
                    TextBoxNextUpdate.Text = Result.ToString("yyyy/MM/dd 00:00:00")
                ElseIf B.Month < 7 Then
                    Dim Result As New DateTime(B.Year, 4, 1, 0, 0, 0)
                    TextBoxNextUpdate.Text = Result.ToString("yyyy/MM/dd 00:00:00")
                ElseIf B.Month < 10 Then
                    Dim Result As New DateTime(B.Year, 7, 1, 0, 0, 0)
                    TextBoxNextUpdate.Text = Result.ToString("yyyy/MM/dd 00:00:00")
                Else
                    Dim Result As New DateTime(B.Year, 10, 1, 0, 0, 0)
                    TextBoxNextUpdate.Text = Result.ToString("yyyy/MM/dd 00:00:00")
                End If
            ElseIf String.Equals(BIdata.CrlCycle, "Monthly") Then
                Dim B As DateTime
                Dim A As DateTime
                A = DateTimePickerThisUpdate.Value
                B = A.ToLocalTime.AddMonths(1)
                Dim Result As New DateTime(B.Year, B.Month, 1, 0, 0, 0)
                TextBoxNextUpdate.Text = Result.ToString("yyyy/MM/dd 00:00:00")
            Else
                Dim B As DateTime
                Dim A As DateTime
                A = DateTimePickerThisUpdate.Value
                B = A.ToLocalTime.AddMonths(1)
                Dim Result As New DateTime(B.Year, B.Month, 1, 0, 0, 0)
                TextBoxNextUpdate.Text = Result.ToString("yyyy/MM/dd 00:00:00")
            End If
            ' Refreshed because whether a certificate is listed depends on the this-update time.
            ListupSubject()
        Else
            TextBoxNextUpdate.Text = ""
            TextBoxSubject.Text = ""
        End If

    End Sub

    '失効証明書の一覧を表示する
    Private Sub ListupSubject()
        Debug.WriteLine("debug 失効証明書の一覧を表示します。")
        ' Cleared first, so the box stays blank when there is no authority or nothing qualifies.
        TextBoxSubject.Text = ""
        '対象認証局の失効証明書を一覧表示
        If AuthList Is Nothing = False Then
            If AuthList.Length > 0 Then
                Dim serial As Integer
                serial = ComboBoxAuthority.SelectedIndex
                ' The authority's serial number is the key that all three certificate lists below
                ' are fetched by.
                Dim AuthID As Long = AuthList.SerialNumber(serial)
                Dim result As String = ""
                Dim ary As Long()
                ' First of three passes with identical filtering; this one shows each
                ' certificate's "O_" value, while the user and server passes show "CN".
                ary = RGdata.GetMiddleList(AuthID)
                If ary Is Nothing = False Then
                    For k = 0 To ary.Length - 1
                        Dim SerialNumber As Long
                        SerialNumber = ary(k)
                        ' Entries of zero or below are skipped without reading their record.
                        If SerialNumber > 0 Then
                            Dim b2 As DateTime
                            Dim b1 As DateTime
                            ' DateTime.Parse uses the current culture; a value it cannot read
                            ' throws FormatException and ends the handler with the box still
                            ' empty.
                            b2 = DateTime.Parse(RGdata.GetString(SerialNumber, "nb"))
                            b1 = DateTime.Parse(RGdata.GetString(SerialNumber, "na"))
                            ' A certificate is listed only if the this-update time lies within its
                            ' validity and its revocation date is not later. Example: valid
                            ' 2024/01/01–2025/01/01 and revoked 2024/06/01 is listed at 2024/07/01
                            ' but not at 2025/02/01, once it has expired.
                            If b2 <= DateTimePickerThisUpdate.Value And DateTimePickerThisUpdate.Value <= b1 Then
                                Dim r1 As String
                                r1 = RGdata.GetString(SerialNumber, "rd")
                                ' An empty revocation date means the certificate is not revoked,
                                ' so it is left out.
                                If String.IsNullOrEmpty(r1) = False Then
                                    Dim r2 As DateTime
                                    r2 = DateTime.Parse(r1)
                                    If r2 <= DateTimePickerThisUpdate.Value Then
                                        Dim O As String
                                        Dim ri As String
                                        Dim reason As String
                                        O = RGdata.GetString(SerialNumber, "O_")
                                        ri = RGdata.GetString(SerialNumber, "rc")
                                        ' Codes 1 to 5 map to fixed descriptions, and any other
                                        ' non-empty code shows "その他"; with no code, the line omits
                                        ' the reason.
                                        If String.IsNullOrEmpty(ri) = False Then
                                            If ri = "1" Then
                                                reason = "所有者・サーバーの秘密鍵が紛失・盗難などにより信頼性が失墜したため"
                                            ElseIf ri = "2" Then
                                                reason = "認証局の秘密鍵が紛失・盗難などにより信頼性が失墜したため"
                                            ElseIf ri = "3" Then
                                                reason = "所有者・サーバーの内容（部署・名前など）に変更があったため"
                                            ElseIf ri = "4" Then
                                                reason = "内容の変更をともなわない証明書の交換"
                                            ElseIf ri = "5" Then
                                                reason = "所有者の退職・サービスの終了などにより証明書が不要となった"
                                            Else
                                                reason = "その他"
                                            End If
                                            ' Each line reads serial number, name, revocation date
                                            ' as stored and the reason, separated by spaces and
                                            ' ended with CRLF.
                                            result += String.Format("{0} {1} {2} {3}", SerialNumber, O, r1, reason) & vbCrLf
                                        Else
                                            result += String.Format("{0} {1} {2}", SerialNumber, O, r1) & vbCrLf
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ary = Nothing
                End If
                ' Second pass over the user certificates of the same authority, under the same
                ' rules.
                ary = RGdata.GetUserList(AuthID)
                If ary Is Nothing = False Then
                    For k = 0 To ary.Length - 1
                        Dim SerialNumber As Long
                        SerialNumber = ary(k)
                        If SerialNumber > 0 Then
                            Dim b2 As DateTime
                            Dim b1 As DateTime
                            b2 = DateTime.Parse(RGdata.GetString(SerialNumber, "nb"))
                            b1 = DateTime.Parse(RGdata.GetString(SerialNumber, "na"))
                            If b2 <= DateTimePickerThisUpdate.Value And DateTimePickerThisUpdate.Value <= b1 Then
                                Dim r1 As String
                                r1 = RGdata.GetString(SerialNumber, "rd")
                                If String.IsNullOrEmpty(r1) = False Then
                                    Dim r2 As DateTime
                                    r2 = DateTime.Parse(r1)
                                    If r2 <= DateTimePickerThisUpdate.Value Then
                                        Dim CN As String
                                        Dim ri As String
                                        Dim reason As String
                                        CN = RGdata.GetString(SerialNumber, "CN")
                                        ri = RGdata.GetString(SerialNumber, "rc")
                                        If String.IsNullOrEmpty(ri) = False Then
                                            If ri = "1" Then
                                                reason = "所有者・サーバーの秘密鍵が紛失・盗難などにより信頼性が失墜したため"
                                            ElseIf ri = "2" Then
                                                reason = "認証局の秘密鍵が紛失・盗難などにより信頼性が失墜したため"
                                            ElseIf ri = "3" Then
                                                reason = "所有者・サーバーの内容（部署・名前など）に変更があったため"
                                            ElseIf ri = "4" Then
                                                reason = "内容の変更をともなわない証明書の交換"
                                            ElseIf ri = "5" Then
                                                reason = "所有者の退職・サービスの終了などにより証明書が不要となった"
                                            Else
                                                reason = "その他"
                                            End If
                                            result += String.Format("{0} {1} {2} {3}", SerialNumber, CN, r1, reason) & vbCrLf
                                        Else
                                            result += String.Format("{0} {1} {2}", SerialNumber, CN, r1) & vbCrLf
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ary = Nothing
                End If
                ' Third pass over the server certificates, under the same rules.
                ary = RGdata.GetServerList(AuthID)
                If ary Is Nothing = False Then
                    For k = 0 To ary.Length - 1
                        Dim SerialNumber As Long
                        SerialNumber = ary(k)
                        If SerialNumber > 0 Then
                            Dim b2 As DateTime
                            Dim b1 As DateTime
                            b2 = DateTime.Parse(RGdata.GetString(SerialNumber, "nb"))
                            b1 = DateTime.Parse(RGdata.GetString(SerialNumber, "na"))
                            If b2 <= DateTimePickerThisUpdate.Value And DateTimePickerThisUpdate.Value <= b1 Then
                                Dim r1 As String
                                r1 = RGdata.GetString(SerialNumber, "rd")
                                If String.IsNullOrEmpty(r1) = False Then
                                    Dim r2 As DateTime
                                    r2 = DateTime.Parse(r1)
                                    If r2 <= DateTimePickerThisUpdate.Value Then
                                        Dim CN As String
                                        Dim ri As String
                                        Dim reason As String
                                        CN = RGdata.GetString(SerialNumber, "CN")
                                        ri = RGdata.GetString(SerialNumber, "rc")
                                        If String.IsNullOrEmpty(ri) = False Then
                                            If ri = "1" Then
                                                reason = "所有者・サーバーの秘密鍵が紛失・盗難などにより信頼性が失墜したため"
                                            ElseIf ri = "2" Then
                                                reason = "認証局の秘密鍵が紛失・盗難などにより信頼性が失墜したため"
                                            ElseIf ri = "3" Then
                                                reason = "所有者・サーバーの内容（部署・名前など）に変更があったため"
                                            ElseIf ri = "4" Then
                                                reason = "内容の変更をともなわない証明書の交換"
                                            ElseIf ri = "5" Then
                                                reason = "所有者の退職・サービスの終了などにより証明書が不要となった"
                                            Else
                                                reason = "その他"
                                            End If
                                            result += String.Format("{0} {1} {2} {3}", SerialNumber, CN, r1, reason) & vbCrLf
                                        Else
                                            result += String.Format("{0} {1} {2}", SerialNumber, CN, r1) & vbCrLf
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ary = Nothing
                End If

                ' The text box is written once, after all three passes, so it never shows a
                ' partial list.
                TextBoxSubject.Text = result
            End If
        End If
    End Sub

#Region "[リンクラベル]"

    ''' <summary>
    ''' Each help link joins the startup folder with a fixed relative path and file name, and
    ''' Process.Start opens it with the shell's default handler for .htm files.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim ur As String = String.Format("{0}{1}{2}", Application.StartupPath, "/source/torderex/torderex/90_Help/", "CreateX509crl10.htm")
        Diagnostics.Process.Start(ur)
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Dim ur As String = String.Format("{0}{1}{2}", Application.StartupPath, "/source/torderex/torderex/90_Help/", "CreateX509crl11.htm")
        Diagnostics.Process.Start(ur)
    End Sub

    Private Sub LinkLabel3_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        Dim ur As String = String.Format("{0}{1}{2}", Application.StartupPath, "/source/torderex/torderex/90_Help/", "CreateX509crl40.htm")
        Diagnostics.Process.Start(ur)
    End Sub

    Private Sub LinkLabel4_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        Dim ur As String = String.Format("{0}{1}{2}", Application.StartupPath, "/source/torderex/torderex/90_Help/", "CreateX509crl41.htm")
        Diagnostics.Process.Start(ur)
    End Sub

    Private Sub LinkLabel5_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel5.LinkClicked
        ' Same pattern as the other links; only the file name differs.
        Dim ur As String = String.Format("{0}{1}{2}", Application.StartupPath, "/source/torderex/torderex/90_Help/", "CreateX509crl42.htm")
        Diagnostics.Process.Start(ur)
    End Sub

#End Region

End Class
