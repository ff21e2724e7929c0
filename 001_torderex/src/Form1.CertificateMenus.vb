' Menu handlers that take certificate work through a chain of modal dialogs: an input form, a
' confirmation form that only displays the entries, an execute form that receives them as typed
' properties, and an end form. Three handlers issue an intermediate authority, a user certificate
' or a server certificate, and one imports an existing authority without the confirmation step.
' Each issuing handler finds a free serial number by probing RGdata with the matching BIdata
' counter. After its execute form closes, it advances that counter and saves BIdata with
' WriteFile, whether the run finished or was cancelled. Successful runs add the result to the tree
' view, and every handler disposes its forms in a Finally block.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds an intermediate authority. Input and confirm forms alternate until one of two things
    ''' happens: the confirm form reports 実行, or the input form is cancelled. After 実行, a free
    ''' middle serial number is chosen and the execute form runs with the copied values. On success,
    ''' the end form is shown and both TreeViewAddAuthority and TreeViewAddMiddle are called with
    ''' the new serial number.
    ''' </summary>
    Private Sub 中間認証局の構築NToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles 中間認証局の構築NToolStripMenuItem.Click
        ' form01 and form02 are created once and reused on every pass of the loop below, so
        ' returning from the confirm form reopens the input form with the entries still filled in;
        ' form03 and form04 start as Nothing and are created only when reached.
        Dim form01 As New CreateCertMiddle01            '入力画面（INPUT）
        Dim form02 As New CreateCertMiddle02            '入力確認画面（CONFIRM）
        Dim form03 As CreateCertMiddle03                '実行画面（EXECUTE）
        Dim form04 As CreateCertMiddle04                '終了画面（END）
        ' The Finally at the end disposes the forms on every exit, including the Exit Sub paths
        ' and any exception thrown by Integer.Parse on the entered text.
        Try

        '入力画面で『キャンセル』ボタンが押されるまで処理を繰り返す
        'form01の変数 RGdata を形成する
        form01.RGdata = RGdata

        '入力確認画面で『実行』ボタンが押されるまで処理を繰り返す
        Do
            'form01 の表示制御
            form01.Location = Me.Location               '表示位置
            ' ShowDialog blocks until the input form closes; its CheckOk then decides between the
            ' confirm branch and leaving the loop.
            form01.ShowDialog()                         '画面表示

            '--------------------------------------------------------------------------------
            '入力画面の〔確認〕ボタン処理
            '--------------------------------------------------------------------------------
            If form01.CheckOk = True Then
                System.Diagnostics.Debug.WriteLine("debug 入力画面で〔確認〕が押されました。")

                '入力画面(form01)の内容を表示画面(form02)に表示
                'Authority
                form02.TextBoxAuthority.Text = form01.ComboBoxAuthority.Text
                ' Text fields are copied verbatim for display only; the values actually used are
                ' copied again from form01 into form03 after confirmation.
                form02.TextBoxCountryName.Text = form01.TextBoxCountryName.Text
                form02.TextBoxStateOrProvinceName.Text = form01.TextBoxStateOrProvinceName.Text
                form02.TextBoxLocalityName.Text = form01.TextBoxLocalityName.Text
                form02.TextBoxOrganizationName.Text = form01.TextBoxOrganizationName.Text
                form02.TextBoxOrganizationUnitName.Text = form01.TextBoxOrganizationUnitName.Text
                form02.TextBoxCommonName.Text = form01.TextBoxCommonName.Text

                'NotBefore, NotAfter
                form02.TextBoxNotBefore.Text = DateTime.Parse(form01.DateTimePickerNotBefore.Value.ToString("yyyy/MM/dd 00:00:00"))
                ' Formatting the picker value with a literal 00:00:00 and parsing it back drops
                ' the time of day, so a picker set to 14:30 shows that day at midnight; the
                ' assignment to Text then converts the DateTime to a string in the current
                ' culture.
                form02.TextBoxNotAfter.Text = DateTime.Parse(form01.DateTimePickerNotAfter.Value.ToString("yyyy/MM/dd 00:00:00"))

                'CertificatePolocy
                form02.TextBoxCertificatePolicies.Text = form01.TextBoxCertificatePolicies.Text
                ' The filled and hollow circles mirror the radio buttons; with AnyPolicy chosen
                ' the OID box is cleared so no stale OID is shown.
                If form01.RadioButtonAnyPolicy.Checked = True Then
                    form02.LabelAnyPolicy.Text = "● AnyPolicy"
                    form02.LabelPolicyOID.Text = "○"
                    form02.TextBoxPolicyOID.Text = ""
                Else
                    form02.LabelAnyPolicy.Text = "○ AnyPolicy"
                    form02.LabelPolicyOID.Text = "●"
                    form02.TextBoxPolicyOID.Text = form01.TextBoxPolicyOID.Text
                End If

                'CRLDistributionPoints
                form02.TextBoxCRLDistributionPoints.Text = form01.TextBoxCRLDistributionPoints.Text

                'AuthorityInfoAccess
                form02.TextBoxAuthorityInfoAccess.Text = form01.TextBoxAuthorityInfoAccess.Text

                'BasicConstraints Pathlen
                If form01.CheckBoxPathlen.Checked = True Then
                    ' The filled or hollow square mirrors the checkbox, and the pathlen value is
                    ' shown only when the box is checked.
                    form02.LabelPathlen.Text = "■ この認証局に下位の認証局構築を許可する"
                    form02.TextBoxPathlen.Text = form01.TextBoxPathlen.Text
                Else
                    form02.LabelPathlen.Text = "□ この認証局に下位の認証局構築を許可する"
                    form02.TextBoxPathlen.Text = ""
                End If

                'Keysize, SignAlgorithm, Provider
                form02.TextBoxKeysize.Text = form01.ComboBoxKeysize.Text
                form02.TextBoxSignAlgo.Text = form01.TextBoxSignAlgo.Text
                form02.TextBoxCSP.Text = form01.ComboBoxCSP.Text

                '入力画面(form01)を非表示にし, 入力内容確認画面(form02)を表示する
                form02.Location = Me.Location               '表示位置
                ' If the confirm form closes without setting CheckOk, the Loop Until condition
                ' fails and the input form is shown again.
                form02.ShowDialog()
            Else
                '入力画面で『キャンセル』ボタンが押されていた場合
                System.Diagnostics.Debug.WriteLine("debug 入力画面で〔キャンセル〕が押されました。")
                ' Exit Do leaves without reopening the confirm form; on a later pass
                ' form02.CheckOk still holds the non-execute result that made the loop repeat, so
                ' the If below is skipped.
                Exit Do
            End If
        Loop Until form02.CheckOk = True

        '------------------------------------------------------------------------------------------------
        '入力確認画面の〔実行〕ボタン処理
        '------------------------------------------------------------------------------------------------
        If form02.CheckOk = True Then
            System.Diagnostics.Debug.WriteLine("debug 入力確認画面で〔実行〕が押されました。")
            ' The execute form is created only after confirmation, so form03 stays Nothing on the
            ' cancel path and the Finally guard skips it.
            form03 = New CreateCertMiddle03

            '実行画面で必要なデータを通知する
            form03.PelrelixExecDirectory = BIdata.BaseDirectory + BIdata.PelrelixDirectory    '実行ディレクトリ
            ' The directory values are joined with plain +, with no separator inserted, so any
            ' separator must already be part of the BIdata values.
            form03.PelrelixExecName = BIdata.PelrelixName                                     '実行ファイル名
            form03.PelrelixCertDirectoryBase = BIdata.BaseDirectory + BIdata.CertDirectory '認証局フォルダ
            ' The issuer is taken from AuthList by the combo box's SelectedIndex, which relies on
            ' the combo entries being in the same order as AuthList.
            form03.Issuer = form01.AuthList.SerialNumber(form01.ComboBoxAuthority.SelectedIndex) '発行者

            'シリアル番号を得る
            '               mode param========================================
            Dim cnt As Integer = 0
            ' mode records whether a free number was found, and cnt limits how many occupied
            ' numbers are skipped.
            Dim mode As Boolean
            Dim sn As String
            Do
                '空きがみつかればTrueとする
                sn = RGdata.GetString(BIdata.SerialNumberMiddle, "sn")
                ' An empty or missing "sn" value for the current counter means the number is free.
                ' For example, if the counter is at n and both n and n+1 are taken, the loop
                ' advances twice and assigns n+2.
                If String.IsNullOrEmpty(sn) Then
                    mode = True
                    form03.SerialNumber = BIdata.SerialNumberMiddle
                    Exit Do
                Else
                    mode = False
                    ' The counter is advanced only in memory here; it is written to the file
                    ' later, on the paths that call WriteFile.
                    BIdata.NextSerialNumberMiddle()
                    cnt += 1
                    ' cnt reaches 11 after eleven occupied numbers in a row, and the loop then
                    ' ends with mode still False.
                    If cnt > 10 Then Exit Do                    '一応実装. 基本ありえない
                End If
            Loop
            ' mode is True only when the loop left through the free-number branch, which also set
            ' form03.SerialNumber.
            If mode = True Then
                '入力内容を実行画面に引き継ぐ
                form03.CSRfilename = form01.TextBoxFilename.Text            'CSRファイル名
                form03.CountryName = form01.TextBoxCountryName.Text
                form03.StateOrProvinceName = form01.TextBoxStateOrProvinceName.Text
                form03.LocalityName = form01.TextBoxLocalityName.Text
                form03.OrganizationName = form01.TextBoxOrganizationName.Text
                form03.OrganizationUnitName = form01.TextBoxOrganizationUnitName.Text
                form03.CommonName = form01.TextBoxCommonName.Text

                ' form03 receives the picker values unchanged, including their time of day, while
                ' the confirm form showed them truncated to midnight.
                form03.NotBefore = form01.DateTimePickerNotBefore.Value
                form03.NotAfter = form01.DateTimePickerNotAfter.Value

                form03.CertificatePolicies = form01.TextBoxCertificatePolicies.Text
                If form01.RadioButtonAnyPolicy.Checked = True Then
                    form03.AnyPolicyUsed = True
                    form03.PolicyOID = ""
                Else
                    form03.AnyPolicyUsed = False
                    form03.PolicyOID = form01.TextBoxPolicyOID.Text
                End If

                form03.CRLDistributionPoints = form01.TextBoxCRLDistributionPoints.Text
                form03.AuthorityInfoAccess = form01.TextBoxAuthorityInfoAccess.Text
                If form01.CheckBoxPathlen.Checked = True Then
                    ' Integer.Parse throws on empty or non-numeric pathlen text; the Finally block
                    ' still disposes the forms.
                    form03.Pathlen = Integer.Parse(form01.TextBoxPathlen.Text)
                Else
                    ' -1 is passed when the checkbox is off; the import handler uses the same -1
                    ' when no pathlen is given.
                    form03.Pathlen = -1                 '永続的に有効
                End If
                ' The key size combo text must parse as an integer, or an exception leaves the
                ' handler before the execute form is shown.
                form03.Keysize = Integer.Parse(form01.ComboBoxKeysize.Text)
                form03.SignAlgo = form01.TextBoxSignAlgo.Text
                form03.ProviderName = form01.ComboBoxCSP.Text

                '実行画面を表示
                '実行支配画面にレジストリ操作用データを引き渡す
                form03.RGdata = RGdata
                ' The execute form is placed 200 pixels right of and 100 pixels below the main
                ' window, unlike the input and confirm forms, which open at its location.
                form03.Location = New Point(Me.Location.X + 200, Me.Location.Y + 100)         '表示位置
                ' The execute form does the actual work; its CheckOk afterwards tells completion
                ' from cancellation.
                form03.ShowDialog()
            Else
                'シリアル番号に空きが見つからない場合 SystemError
                Dim no As String
                ' Reached only after eleven occupied serial numbers; the counter has been advanced
                ' in memory but is not written here.
                no = "シリアル番号に空きが見つかりませんでした。"
                no += "処理を中止します。"
                MessageBox.Show(no, _
                                "システムエラー", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' No WriteFile runs on this path, so the advanced counter is saved only if a later
                ' action writes BIdata.
                Exit Sub
            End If

            '----------------------------------------------------
            '実行支配画面からの戻り
            '----------------------------------------------------
            If form03.CheckOk = True Then
                ' Success path: the end form is shown before the counter and the tree are updated.
                System.Diagnostics.Debug.WriteLine("debug 実行画面が終了しました。")

                '終了画面を表示
                form04 = New CreateCertMiddle04

                'treeView への反映と, FileToppage.xml へ反映するための
                '引数作成
                form04.SerialNumber = form03.SerialNumber
                ' The end form gets the serial number actually used, which can be higher than the
                ' counter's value before the probe.
                form04.PelrelixCertDirectoryBase = form03.PelrelixCertDirectoryBase

                form04.Location = New Point(Me.Location.X + 200, Me.Location.Y + 100)         '表示位置
                ' The basic-information update below runs only after the end form is closed.
                form04.ShowDialog()

                '基本情報ファイルを更新する
                BIdata.NextSerialNumberMiddle()
                ' Advancing after use means the next creation starts its probe at the following
                ' number.
                BIdata.WriteFile()
                System.Diagnostics.Debug.WriteLine("debug 基本情報ファイルを更新しました。")

                'treeview に表示された証明書を追加
                TreeViewAddAuthority(form04.SerialNumber)
                ' The authority node is added first, and then TreeViewAddMiddle is called with the
                ' same serial number and the issuer chosen in the input form.
                TreeViewAddMiddle(form04.SerialNumber, form03.Issuer)
            Else
                System.Diagnostics.Debug.WriteLine("debug 実行画面で〔キャンセル〕が押されました。")

                '基本情報ファイルを更新する
                BIdata.NextSerialNumberMiddle()
                ' A cancelled run still advances and saves the counter, so the probed serial
                ' number is skipped afterwards.
                BIdata.WriteFile()
                System.Diagnostics.Debug.WriteLine("debug 基本情報ファイルを更新しました。")

                ' Exit Sub inside the Try still runs the Finally disposal.
                Exit Sub
            End If
        End If
        Finally
            ' form01 and form02 were created with New at their declarations, so they are disposed
            ' without a Nothing check.
            form01.Dispose()
            form02.Dispose()
            If form03 IsNot Nothing Then form03.Dispose()
            If form04 IsNot Nothing Then form04.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' 認証局のインポート
    ''' </summary>
    Private Sub 認証局のインポートIToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 認証局のインポートIToolStripMenuItem.Click
        ' Imports an existing authority. The input form supplies both the file location and the
        ' certificate's fields as text, and the execute form receives them converted to typed
        ' values. No serial counter is probed or advanced, because the serial number comes from
        ' the imported certificate.
        Dim form01 As New ImportCertMiddle01            '入力画面（INPUT）
        '入力確認画面ImportCertMiddle02は
        '省略する
        Dim form03 As ImportCertMiddle03                '実行画面（EXECUTE）
        Dim form04 As CreateCertMiddle04                '終了画面（END）
        Try

        form01.Location = Me.Location               '表示位置
        ' The input form gets the shared registry data before it is shown.
        form01.RGdata = RGdata                      'レジストリデータを形成する

        ' There is no loop here, so a single cancel on the input form ends the handler.
        form01.ShowDialog()
        If form01.CheckOk = True Then
            System.Diagnostics.Debug.WriteLine("debug 入力確認画面で〔実行〕が押されました。")

            '------------------------------------------------------------------------------------------------
            '入力確認画面（form02）を省略して, 実行画面の準備をする
            '------------------------------------------------------------------------------------------------
            form03 = New ImportCertMiddle03

            '実行画面で必要なデータを通知する
            form03.PelrelixExecDirectory = BIdata.BaseDirectory + BIdata.PelrelixDirectory    '実行ディレクトリ
            ' The execute directory and certificate directory are built the same way as in the
            ' creation handlers.
            form03.PelrelixExecName = BIdata.PelrelixName                                     '実行ファイル名
            form03.PelrelixCertDirectoryBase = BIdata.BaseDirectory + BIdata.CertDirectory '認証局フォルダ

            '実行画面で『実行』ボタンが押されるときのデータの引継ぎ
            form03.DirectoryName = form01.DirectoryName
            ' File location, extension and password are passed so the execute form can open the
            ' imported file; KeyExist is passed through as the input form set it.
            form03.FileName = form01.FileName
            form03.FileExtend = form01.FileExtend
            form03.Password = form01.TextBoxPassword.Text
            form03.KeyExist = form01.KeyExist

            ' The serial number text is read as hexadecimal: "1A" gives 26. Sixteen digits
            ' starting 8 to F wrap to a negative Int64 ("FFFFFFFFFFFFFFFF" gives -1). Non-hex text
            ' throws, and so do more than 16 digits.
            form03.SerialNumber = Convert.ToInt64(form01.TextBoxSerialNumber.Text, 16)
            form03.CountryName = form01.TextBoxCountryName.Text
            ' Optional name fields are assigned only when non-empty, so empty ones leave form03's
            ' own defaults in place.
            If Not String.IsNullOrEmpty(form01.TextBoxStateOrProvinceName.Text) Then form03.StateOrProvinceName = form01.TextBoxStateOrProvinceName.Text
            If Not String.IsNullOrEmpty(form01.TextBoxLocalityName.Text) Then form03.LocalityName = form01.TextBoxLocalityName.Text
            form03.OrganizationName = form01.TextBoxOrganizationName.Text
            If Not String.IsNullOrEmpty(form01.TextBoxOrganizationUnitName.Text) Then form03.OrganizationUnitName = form01.TextBoxOrganizationUnitName.Text
            form03.CommonName = form01.TextBoxCommonName.Text

            'NotBefore and NotAfter  2012/04/20 06:29:06 +09:00 の形式
            form03.NotBefore = DateTime.Parse(form01.TextBoxNotBefore.Text)
            ' DateTime.Parse applies a trailing offset such as +09:00 and returns the equivalent
            ' local time.
            form03.NotAfter = DateTime.Parse(form01.TextBoxNotAfter.Text)

            'BasicConst and Pathlen (認証局であればBasicConst=True) (末端であれば BasicConst=False  Pathlen=-1)

            If form01.TextBoxBasicConstraints.Text = "認証局" Then
                ' Only the exact text 認証局 marks the certificate as an authority; any other text is
                ' treated as an end entity.
                form03.BasicConst = True
                If Not String.IsNullOrEmpty(form01.TextBoxPathlen.Text) Then
                    ' An empty box and a lone hyphen both mean no pathlen and become -1; other
                    ' text must parse as an integer.
                    If form01.TextBoxPathlen.Text = "-" Then                 '[-] should be -1
                        form03.Pathlen = -1
                    Else
                        form03.Pathlen = Integer.Parse(form01.TextBoxPathlen.Text)
                    End If
                Else
                    form03.Pathlen = -1
                End If

            Else
                ' End entities always get BasicConst False and Pathlen -1, whatever the pathlen
                ' box holds.
                form03.BasicConst = False
                form03.Pathlen = -1
            End If


            'certificatePolicies and PolicyOID
            If Not String.IsNullOrEmpty(form01.TextBoxCertificatePolicies.Text) Then
                ' Policy properties are set only when a policy text exists; otherwise the policy
                ' OID box is not read at all.
                form03.CertificatePolicies = form01.TextBoxCertificatePolicies.Text

                ' The comparison with anyPolicy is exact and case-sensitive; any other non-empty
                ' or empty OID text is passed as a specific OID.
                If form01.TextBoxPolicyOID.Text = "anyPolicy" Then
                    form03.AnyPolicyUsed = True
                    form03.PolicyOID = ""
                Else
                    form03.AnyPolicyUsed = False
                    form03.PolicyOID = form01.TextBoxPolicyOID.Text
                End If

            End If


            'CRLDistributionPoints
            If Not String.IsNullOrEmpty(form01.TextBoxCRLDistributionPoints.Text) Then form03.CRLDistributionPoints = form01.TextBoxCRLDistributionPoints.Text

            'AuthorityInfoAccess
            If Not String.IsNullOrEmpty(form01.TextBoxAuthorityInfoAccess.Text) Then form03.AuthorityInfoAccess = form01.TextBoxAuthorityInfoAccess.Text

            ' The key size text must be an integer, or Integer.Parse throws before the execute
            ' form opens.
            form03.Keysize = Integer.Parse(form01.TextBoxKeysize.Text)
            ' The displayed algorithm name is mapped to the value form03 expects: sha1RSA to SHA-1
            ' and sha256RSA to SHA-256.
            If form01.TextBoxSignatureAlgorithm.Text = "sha1RSA" Then
                form03.SignAlgo = "SHA-1"
            ElseIf form01.TextBoxSignatureAlgorithm.Text = "sha256RSA" Then
                form03.SignAlgo = "SHA-256"
            Else
                ' Any other name, including an empty one, falls back to SHA-1.
                form03.SignAlgo = "SHA-1"
            End If

            '実行画面を表示
            '実行支配画面にレジストリ操作用データを引き渡す
            form03.RGdata = RGdata
            ' The execute form is offset 200 and 100 pixels from the main window, as in the
            ' creation handlers.
            form03.Location = New Point(Me.Location.X + 200, Me.Location.Y + 100)         '表示位置
            ' After this dialog, form03.CheckOk separates a completed import from a cancelled one.
            form03.ShowDialog()

            '----------------------------------------------------
            '実行支配画面からの戻り
            '----------------------------------------------------
            If form03.CheckOk = True Then
                ' The import reuses CreateCertMiddle04 as its end form.
                System.Diagnostics.Debug.WriteLine("debug 実行画面が終了しました。")

                '終了画面を表示
                form04 = New CreateCertMiddle04

                'treeView への反映と, FileToppage.xml へ反映するための
                '引数作成
                form04.SerialNumber = form03.SerialNumber
                ' The end form receives the imported serial number and the certificate base
                ' directory.
                form04.PelrelixCertDirectoryBase = form03.PelrelixCertDirectoryBase

                form04.Location = New Point(Me.Location.X + 200, Me.Location.Y + 100)         '表示位置
                ' After the end form, BIdata is written without advancing any counter. The
                ' authority is then added to the tree, and five creation and revocation menu items
                ' are enabled.
                form04.ShowDialog()

                '基本情報ファイルを更新する
                BIdata.WriteFile()
                System.Diagnostics.Debug.WriteLine("debug 基本情報ファイルを更新しました。")

                'treeview に表示された証明書を追加
                TreeViewAddAuthority(form04.SerialNumber)

                'メニューを有効にする
                中間認証局の構築NToolStripMenuItem.Enabled = True
                個人証明書の作成UToolStripMenuItem.Enabled = True
                サーバー証明書の作成SToolStripMenuItem.Enabled = True
                証明書の失効RToolStripMenuItem.Enabled = True
                失効リストの作成LToolStripMenuItem.Enabled = True
                System.Diagnostics.Debug.WriteLine("debug すべてのメニューを有効にしました。")
            Else
                System.Diagnostics.Debug.WriteLine("debug 実行画面で〔キャンセル〕が押されました。")

                ' A cancelled import writes nothing and leaves the menus as they were.
                Exit Sub
            End If
        End If
        Finally
            ' form03 and form04 may still be Nothing if the input form was cancelled or the import
            ' did not complete.
            form01.Dispose()
            If form03 IsNot Nothing Then form03.Dispose()
            If form04 IsNot Nothing Then form04.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Issues a user certificate with the same input, confirm, execute and end sequence as the
    ''' intermediate authority. It adds e-mail, picture, password, bundling and SSL client options,
    ''' and it draws from the user serial counter.
    ''' </summary>
    Private Sub 個人証明書の作成UToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles 個人証明書の作成UToolStripMenuItem.Click
        Dim form01 As New CreateCertUser01              '入力画面（INPUT）
        Dim form02 As New CreateCertUser02              '入力確認画面（CONFIRM）
        Dim form03 As CreateCertUser03                  '実行画面（EXECUTE）
        Dim form04 As CreateCertUser04                  '終了画面（END）
        ' pwlen holds the typed password's length, used only to build the masked text for the
        ' confirm form.
        Dim pwlen As Integer
        Try

        '入力画面で『キャンセル』ボタンが押されるまで処理を繰り返す
        'form01の変数 RGdata を形成する
        form01.RGdata = RGdata

        '入力確認画面で『実行』ボタンが押されるまで処理を繰り返す
        Do
            'form01 の表示制御
            form01.Location = Me.Location               '表示位置
            ' The input form keeps its entries between passes because the same instance is shown
            ' again.
            form01.ShowDialog()                         '画面表示

            '------------------------------------------------------------------------------------------------
            '入力画面の〔確認〕ボタン処理
            '------------------------------------------------------------------------------------------------
            If form01.CheckOk = True Then
                System.Diagnostics.Debug.WriteLine("debug 入力画面で〔確認〕が押されました。")

                '入力画面の内容を表示画面に表示
                'Authority
                form02.TextBoxAuthority.Text = form01.ComboBoxAuthority.Text
                ' The file name box is shown on the confirm form and is later passed to form03 as
                ' CSRfilename.
                form02.TextBoxFilename.Text = form01.TextBoxFilename.Text
                form02.TextBoxCountryName.Text = form01.TextBoxCountryName.Text
                form02.TextBoxStateOrProvinceName.Text = form01.TextBoxStateOrProvinceName.Text
                form02.TextBoxLocalityName.Text = form01.TextBoxLocalityName.Text
                form02.TextBoxOrganizationName.Text = form01.TextBoxOrganizationName.Text
                form02.TextBoxOrganizationUnitName.Text = form01.TextBoxOrganizationUnitName.Text
                form02.TextBoxCommonName.Text = form01.TextBoxCommonName.Text
                ' E-mail appears only in the user certificate flow.
                form02.TextBoxEmail.Text = form01.TextBoxEmail.Text

                'NotBefore, NotAfter
                form02.TextBoxNotBefore.Text = DateTime.Parse(form01.DateTimePickerNotBefore.Value.ToString("yyyy/MM/dd 00:00:00"))
                ' The time of day is dropped for display, the same as in the intermediate
                ' authority flow.
                form02.TextBoxNotAfter.Text = DateTime.Parse(form01.DateTimePickerNotAfter.Value.ToString("yyyy/MM/dd 00:00:00"))

                'CertificatePolocy
                form02.TextBoxCertificatePolicies.Text = form01.TextBoxCertificatePolicies.Text
                ' The circle markers show which policy radio button was chosen; the OID box is
                ' cleared for AnyPolicy.
                If form01.RadioButtonAnyPolicy.Checked = True Then
                    form02.LabelAnyPolicy.Text = "● AnyPolicy"
                    form02.LabelPolicyOID.Text = "○"
                    form02.TextBoxPolicyOID.Text = ""
                Else
                    form02.LabelAnyPolicy.Text = "○ AnyPolicy"
                    form02.LabelPolicyOID.Text = "●"
                    form02.TextBoxPolicyOID.Text = form01.TextBoxPolicyOID.Text
                End If

                'CRLDistributionPoints
                form02.TextBoxCRLDistributionPoints.Text = form01.TextBoxCRLDistributionPoints.Text

                'AuthorityInfoAccess
                form02.TextBoxAuthorityInfoAccess.Text = form01.TextBoxAuthorityInfoAccess.Text

                'Picture
                form02.TextBoxPicture.Text = form01.TextBoxPicture.Text

                'Password
                If String.IsNullOrEmpty(form01.TextBoxPassword.Text) Then
                    ' An empty password is shown as empty rather than as a mask.
                    form02.TextBoxPassword.Text = ""
                Else
                    pwlen = form01.TextBoxPassword.TextLength
                    ' The password is shown as one asterisk per character, so a six-character
                    ' password becomes ****** and only its length is revealed.
                    form02.TextBoxPassword.Text = StrDup(pwlen, "*")
                End If

                'Keysize, SignAlgorithm, Provider
                form02.TextBoxKeysize.Text = form01.ComboBoxKeysize.Text
                form02.TextBoxSignAlgo.Text = form01.TextBoxSignAlgo.Text
                form02.TextBoxCSP.Text = form01.ComboBoxCSP.Text

                'WithCert (ユーザー証明書とともに pfx覧かごに入れる)
                If form01.CheckBoxWithCert.Checked = True Then
                    ' The filled or hollow square mirrors the WithCert checkbox.
                    form02.LabelWithCert.Text = "■ 同梱する"
                Else
                    form02.LabelWithCert.Text = "□ 同梱する"
                End If

                'SSLrequire
                If form01.ComboBoxSSLclient.Text = _
                    "SSLrequireファイルを作成する (Apache用)" Then
                    ' The combo text is compared with the exact option strings; any other text,
                    ' including an empty one, is shown as no SSL client authentication.
                    form02.TextBoxSSLrequire.Text = _
                        "SSLrequireファイルを作成する (Apache用)"
                ElseIf form01.ComboBoxSSLclient.Text = _
                        "マッピング内容を出力する (IIS7用)" Then
                    form02.TextBoxSSLrequire.Text = _
                        "マッピング内容を出力する (IIS7用)"
                Else
                    form02.TextBoxSSLrequire.Text = _
                        "SSLクライアント認証を行わない"
                End If

                '入力画面(form01)を非表示にし, 入力内容確認画面(form02)を表示する
                form02.Location = Me.Location               '表示位置
                ' If the confirm form closes without 実行, the loop shows the input form again.
                form02.ShowDialog()
            Else
                '入力画面で『キャンセル』ボタンが押されていた場合
                System.Diagnostics.Debug.WriteLine( _
                    "debug 入力画面で〔キャンセル〕が押されました。")
                ' Leaving here skips the execute step, because form02.CheckOk was not set on any
                ' earlier pass.
                Exit Do
            End If
        Loop Until form02.CheckOk = True

        '------------------------------------------------------------------------------------------------
        '入力確認画面の〔実行〕ボタン処理
        '------------------------------------------------------------------------------------------------
        If form02.CheckOk = True Then
            System.Diagnostics.Debug.WriteLine("debug 入力確認画面で〔実行〕が押されました。")
            ' form03 exists only from here on, which the Finally checks for.
            form03 = New CreateCertUser03

            '実行画面で必要なデータを通知する
            form03.PelrelixExecDirectory = BIdata.BaseDirectory + BIdata.PelrelixDirectory    '実行ディレクトリ
            form03.PelrelixExecName = BIdata.PelrelixName                                     '実行ファイル名
            form03.PelrelixCertDirectoryBase = BIdata.BaseDirectory + BIdata.CertDirectory '認証局フォルダ
            ' The issuer serial number is taken from AuthList at the combo box's SelectedIndex.
            form03.Issuer = form01.AuthList.SerialNumber(form01.ComboBoxAuthority.SelectedIndex) '発行者

            'シリアル番号を得る
            '               mode param========================================
            Dim cnt As Integer = 0
            Dim mode As Boolean
            Dim sn As String
            Do
                '空きがみつかればTrueとする
                sn = RGdata.GetString(BIdata.SerialNumberUser, "sn")
                ' Same free-number probe as for the intermediate authority, but on the user
                ' counter.
                If String.IsNullOrEmpty(sn) Then
                    mode = True
                    form03.SerialNumber = BIdata.SerialNumberUser
                    Exit Do
                Else
                    mode = False
                    BIdata.NextSerialNumberUser()
                    cnt += 1
                    ' Gives up after eleven occupied numbers; the counter stays advanced only in
                    ' memory.
                    If cnt > 10 Then Exit Do                    '一応実装. 基本ありえない
                End If
            Loop
            ' Only a found free number leads to the execute form.
            If mode = True Then
                '実行画面に引き継ぐ
                form03.CSRfilename = form01.TextBoxFilename.Text            'CSRファイル名

                form03.CountryName = form01.TextBoxCountryName.Text
                form03.StateOrProvinceName = form01.TextBoxStateOrProvinceName.Text
                form03.LocalityName = form01.TextBoxLocalityName.Text
                form03.OrganizationName = form01.TextBoxOrganizationName.Text
                form03.OrganizationUnitName = form01.TextBoxOrganizationUnitName.Text
                form03.CommonName = form01.TextBoxCommonName.Text
                ' The e-mail text is passed unchanged, and an empty box gives an empty string.
                form03.Email = form01.TextBoxEmail.Text

                form03.NotBefore = form01.DateTimePickerNotBefore.Value
                ' The unmodified picker values, including their time of day, go to the execute
                ' form.
                form03.NotAfter = form01.DateTimePickerNotAfter.Value

                form03.CertificatePolicies = form01.TextBoxCertificatePolicies.Text
                If form01.RadioButtonAnyPolicy.Checked = True Then
                    form03.AnyPolicyUsed = True
                    form03.PolicyOID = ""
                Else
                    form03.AnyPolicyUsed = False
                    form03.PolicyOID = form01.TextBoxPolicyOID.Text
                End If

                form03.CRLDistributionPoints = form01.TextBoxCRLDistributionPoints.Text
                form03.AuthorityInfoAccess = form01.TextBoxAuthorityInfoAccess.Text
                ' Picture and password text are passed as typed; only the confirm form masked the
                ' password.
                form03.Picture = form01.TextBoxPicture.Text
                form03.Password = form01.TextBoxPassword.Text

                form03.Keysize = Integer.Parse(form01.ComboBoxKeysize.Text)
                form03.SignAlgo = form01.TextBoxSignAlgo.Text
                form03.ProviderName = form01.ComboBoxCSP.Text

                '-----------------------------------------------------------------
                'ユーザー証明書を作成するだけでなく, pfx覧かごに入れるかどうか
                '-----------------------------------------------------------------
                If form01.CheckBoxWithCert.Checked = True Then
                    ' WithCert mirrors the checkbox directly.
                    form03.WithCert = True
                Else
                    form03.WithCert = False
                End If

                '-----------------------------------------------------------------
                'SSLrequire を作成するかどうか
                '-----------------------------------------------------------------
                If form01.ComboBoxSSLclient.Text = _
                    "SSLrequireファイルを作成する (Apache用)" Then
                    ' The SSL option becomes a code for form03: 1 for the first option text, 7 for
                    ' the second, and 0 for anything else.
                    form03.SSLrequire = 1
                ElseIf _
                    form01.ComboBoxSSLclient.Text = _
                    "マッピング内容を出力する (IIS7用)" Then
                    form03.SSLrequire = 7
                Else
                    form03.SSLrequire = 0
                End If


                '実行画面を表示
                '実行支配画面にレジストリ操作用データを引き渡す
                form03.RGdata = RGdata
                ' The execute form is offset from the main window by 200 and 100 pixels.
                form03.Location = New Point(Me.Location.X + 200, Me.Location.Y + 100)

                ' The execute form runs the issuance, and its CheckOk reports whether it
                ' completed.
                form03.ShowDialog()

                '実行画面からの戻り
                If form03.CheckOk = True Then
                    ' Success path: the end form gets the issuer, serial number and directory,
                    ' plus the expected output extension.
                    System.Diagnostics.Debug.WriteLine("debug 実行画面が終了しました。")

                    '終了画面の生成と表示
                    form04 = New CreateCertUser04

                    '終了画面の表示変数のマッピング
                    form04.Issuer = form01.AuthList.SerialNumber(form01.ComboBoxAuthority.SelectedIndex)
                    ' The serial number is the one found by the probe, which may be beyond the
                    ' counter's starting value.
                    form04.SerialNumber = form03.SerialNumber
                    form04.PelrelixCertDirectoryBase = form03.PelrelixCertDirectoryBase
                    '終了画面の処理
                    If String.IsNullOrEmpty(form01.TextBoxFilename.Text) Then
                        ' With no CSR file name and exactly this provider text, the output is a
                        ' cer; with no CSR file name and any other provider, it is a p12.
                        If form01.ComboBoxCSP.Text = "JPKI Crypto Service Provider" Then
                            form04.OutExt1st = "cer"
                        Else
                            form04.OutExt1st = "p12"
                        End If
                    Else
                        ' With a CSR file name, the output is always a cer.
                        form04.OutExt1st = "cer"
                    End If

                    form04.Location = New Point(Me.Location.X + 200, Me.Location.Y + 100)         '表示位置
                    ' The counter update and tree update below wait for the end form to close.
                    form04.ShowDialog()

                    '基本情報ファイルを更新する
                    BIdata.NextSerialNumberUser()
                    ' The counter advances past the used number and is saved immediately.
                    BIdata.WriteFile()
                    System.Diagnostics.Debug.WriteLine("debug 基本情報ファイルを更新しました。")

                    'treeview に表示されたユーザー証明書を追加
                    TreeViewAddUser(form04.SerialNumber, form04.Issuer)
                Else
                    ' A cancelled execute form still consumes the serial number: the counter is
                    ' advanced and saved.
                    System.Diagnostics.Debug.WriteLine("debug 実行画面で〔キャンセル〕が押されました。")

                    '基本情報ファイルを更新
                    BIdata.NextSerialNumberUser()
                    BIdata.WriteFile()
                    System.Diagnostics.Debug.WriteLine("debug 基本情報ファイルを更新しました。")

                    ' Exit Sub still runs the Finally disposal.
                    Exit Sub
                End If
            Else
                'シリアル番号に空きが見つからない場合 SystemError
                Dim no As String
                ' Reached when eleven numbers in a row were taken; the handler stops without
                ' writing BIdata.
                no = "シリアル番号に空きが見つかりませんでした。"
                no += "処理を中止します。"
                MessageBox.Show(no, _
                                "システムエラー", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End If
        Finally
            ' The Finally disposes every form created here, checking form03 and form04 for Nothing
            ' first.
            form01.Dispose()
            form02.Dispose()
            If form03 IsNot Nothing Then form03.Dispose()
            If form04 IsNot Nothing Then form04.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Issues a server certificate with the same input, confirm, execute and end flow as user
    ''' certificates. It draws from the server serial counter and adds the result under its issuer
    ''' in the tree.
    ''' </summary>
    Private Sub サーバー証明書の作成SToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles サーバー証明書の作成SToolStripMenuItem.Click
        ' The server input form carries more subject fields than the user form: street, postal
        ' code and the JI-prefixed fields.
        Dim form01 As New CreateCertServer01            '入力画面（INPUT）
        Dim form02 As New CreateCertServer02            '入力確認画面（CONFIRM）
        Dim form03 As CreateCertServer03                '実行画面（EXECUTE）
        Dim form04 As CreateCertServer04                '終了画面（END）
        ' pwlen is used only to mask the password on the confirm form.
        Dim pwlen As Integer
        Try

        '入力画面で『キャンセル』ボタンが押されるまで処理を繰り返す
        'form01の変数 RGdata を形成する
        form01.RGdata = RGdata

        '入力確認画面で『実行』ボタンが押されるまで処理を繰り返す
        Do
            'form01 の表示制御
            form01.Location = Me.Location               '表示位置
            ' The same input form instance is reshown after returning from the confirm form.
            form01.ShowDialog()                         '画面表示

            '------------------------------------------------------------------------------------------------
            '入力画面の〔確認〕ボタン処理
            '------------------------------------------------------------------------------------------------
            If form01.CheckOk = True Then
                System.Diagnostics.Debug.WriteLine("debug 入力画面で〔確認〕が押されました。")

                '入力画面の内容を表示画面に表示
                'Authority
                form02.TextBoxAuthority.Text = form01.ComboBoxAuthority.Text
                ' The file name decides below whether the key-related fields are shown.
                form02.TextBoxFilename.Text = form01.TextBoxFilename.Text
                form02.TextBoxCountryName.Text = form01.TextBoxCountryName.Text
                form02.TextBoxStateOrProvinceName.Text = form01.TextBoxStateOrProvinceName.Text
                form02.TextBoxLocalityName.Text = form01.TextBoxLocalityName.Text
                form02.TextBoxStreet.Text = form01.TextBoxStreet.Text
                form02.TextBoxPostalCode.Text = form01.TextBoxPostalCode.Text
                form02.TextBoxOrganizationName.Text = form01.TextBoxOrganizationName.Text
                form02.TextBoxOrganizationUnitName.Text = form01.TextBoxOrganizationUnitName.Text
                form02.TextBoxCommonName.Text = form01.TextBoxCommonName.Text
                ' The JI-prefixed fields are copied as text, like the other subject fields.
                form02.TextBoxJICountryName.Text = form01.TextBoxJICountryName.Text
                form02.TextBoxJIStateOrProvinceName.Text = form01.TextBoxJIStateOrProvinceName.Text
                form02.TextBoxJILocalityName.Text = form01.TextBoxJILocalityName.Text
                form02.TextBoxJINumber.Text = form01.TextBoxJINumber.Text

                'NotBefore, NotAfter
                form02.TextBoxNotBefore.Text = DateTime.Parse(form01.DateTimePickerNotBefore.Value.ToString("yyyy/MM/dd 00:00:00"))
                ' The dates are shown at midnight of the chosen day, the same as in the other
                ' flows.
                form02.TextBoxNotAfter.Text = DateTime.Parse(form01.DateTimePickerNotAfter.Value.ToString("yyyy/MM/dd 00:00:00"))

                'CertificatePolocy
                form02.TextBoxCertificatePolicies.Text = form01.TextBoxCertificatePolicies.Text
                ' The radio choice is rendered with circle markers, and the OID box is cleared for
                ' AnyPolicy.
                If form01.RadioButtonAnyPolicy.Checked = True Then
                    form02.LabelAnyPolicy.Text = "● AnyPolicy"
                    form02.LabelPolicyOID.Text = "○"
                    form02.TextBoxPolicyOID.Text = ""
                Else
                    form02.LabelAnyPolicy.Text = "○ AnyPolicy"
                    form02.LabelPolicyOID.Text = "●"
                    form02.TextBoxPolicyOID.Text = form01.TextBoxPolicyOID.Text
                End If

                'CRLDistributionPoints
                form02.TextBoxCRLDistributionPoints.Text = form01.TextBoxCRLDistributionPoints.Text

                'AuthorityInfoAccess
                form02.TextBoxAuthorityInfoAccess.Text = form01.TextBoxAuthorityInfoAccess.Text

                ' With a CSR no key is made here, so the server type, password, key size and
                ' provider do not apply and are shown empty.
                If String.IsNullOrEmpty(form01.TextBoxFilename.Text) Then
                    'ServerType
                    form02.TextBoxServerType.Text = form01.ComboBoxServerType.Text

                    'Password
                    If String.IsNullOrEmpty(form01.TextBoxPassword.Text) Or form01.ComboBoxServerType.SelectedIndex <> 1 Then
                        ' The password is masked only when the server type index is 1 and the box
                        ' is non-empty; any other server type shows it empty even if a password
                        ' was typed.
                        form02.TextBoxPassword.Text = ""
                    Else
                        pwlen = form01.TextBoxPassword.TextLength
                        form02.TextBoxPassword.Text = StrDup(pwlen, "*")
                    End If

                    'Keysize, Provider
                    form02.TextBoxKeysize.Text = form01.ComboBoxKeysize.Text
                    ' Key size and provider are shown as their combo texts.
                    form02.TextBoxCSP.Text = form01.ComboBoxCSP.Text
                Else
                    form02.TextBoxServerType.Text = ""
                    form02.TextBoxPassword.Text = ""
                    form02.TextBoxKeysize.Text = ""
                    form02.TextBoxCSP.Text = ""
                End If

                'SignAlgorithm
                form02.TextBoxSignAlgo.Text = form01.TextBoxSignAlgo.Text

                '入力画面(form01)を非表示にし, 入力内容確認画面(form02)を表示する
                form02.Location = Me.Location               '表示位置
                ' A confirm form closed without 実行 sends the loop back to the input form.
                form02.ShowDialog()
            Else
                '入力画面で『キャンセル』ボタンが押されていた場合
                System.Diagnostics.Debug.WriteLine( _
                    "debug 入力画面で〔キャンセル〕が押されました。")
                ' Cancelling the input form ends the loop, and form02.CheckOk then skips the
                ' execute step.
                Exit Do
            End If
        Loop Until form02.CheckOk = True

        '------------------------------------------------------------------------------------------------
        '入力確認画面の〔実行〕ボタン処理
        '------------------------------------------------------------------------------------------------
        If form02.CheckOk = True Then
            System.Diagnostics.Debug.WriteLine("debug 入力確認画面で〔実行〕が押されました。")
            ' The execute form is created only after confirmation.
            form03 = New CreateCertServer03

            '実行画面で必要なデータを通知する
            form03.PelrelixExecDirectory = BIdata.BaseDirectory + BIdata.PelrelixDirectory    '実行ディレクトリ
            form03.PelrelixExecName = BIdata.PelrelixName                                     '実行ファイル名
            form03.PelrelixCertDirectoryBase = BIdata.BaseDirectory + BIdata.CertDirectory '認証局フォルダ
            ' The issuer is looked up in AuthList by the combo box's SelectedIndex.
            form03.Issuer = form01.AuthList.SerialNumber(form01.ComboBoxAuthority.SelectedIndex) '発行者

            'シリアル番号を得る
            '               mode param========================================
            Dim cnt As Integer = 0
            Dim mode As Boolean
            Dim sn As String
            ' Same free-number probe as the user certificate, here on the server counter.
            Do
                '空きがみつかればTrueとする
                sn = RGdata.GetString(BIdata.SerialNumberServer, "sn")
                If String.IsNullOrEmpty(sn) Then
                    mode = True
                    form03.SerialNumber = BIdata.SerialNumberServer
                    Exit Do
                Else
                    mode = False
                    BIdata.NextSerialNumberServer()
                    cnt += 1
                    ' After eleven taken numbers, the loop ends with mode False and the counter
                    ' advanced only in memory.
                    If cnt > 10 Then Exit Do                    '一応実装. 基本ありえない
                End If
            Loop
            ' Only a free number found by the probe leads to the execute form.
            If mode = True Then
                '実行画面に引き継ぐ
                form03.CSRfilename = form01.TextBoxFilename.Text            'CSRファイル名

                form03.CountryName = form01.TextBoxCountryName.Text
                form03.StateOrProvinceName = form01.TextBoxStateOrProvinceName.Text
                form03.LocalityName = form01.TextBoxLocalityName.Text
                form03.OrganizationName = form01.TextBoxOrganizationName.Text
                form03.OrganizationUnitName = form01.TextBoxOrganizationUnitName.Text
                form03.CommonName = form01.TextBoxCommonName.Text
                form03.Street = form01.TextBoxStreet.Text
                form03.PostalCode = form01.TextBoxPostalCode.Text
                form03.JIcountryName = form01.TextBoxJICountryName.Text
                form03.JIstateOrProvinceName = form01.TextBoxJIStateOrProvinceName.Text
                form03.JIlocalityName = form01.TextBoxJILocalityName.Text
                ' The street, postal code and JI fields are passed as typed; empty boxes give
                ' empty strings.
                form03.JInumber = form01.TextBoxJINumber.Text

                form03.NotBefore = form01.DateTimePickerNotBefore.Value
                ' The pickers' full values, including time of day, are passed on.
                form03.NotAfter = form01.DateTimePickerNotAfter.Value

                form03.CertificatePolicies = form01.TextBoxCertificatePolicies.Text
                If form01.RadioButtonAnyPolicy.Checked = True Then
                    form03.AnyPolicyUsed = True
                    form03.PolicyOID = ""
                Else
                    form03.AnyPolicyUsed = False
                    form03.PolicyOID = form01.TextBoxPolicyOID.Text
                End If

                form03.CRLDistributionPoints = form01.TextBoxCRLDistributionPoints.Text
                ' Policy, CRL and AIA values follow the same rules as in the user flow.
                form03.AuthorityInfoAccess = form01.TextBoxAuthorityInfoAccess.Text

                '-----------------------------------------------------------------
                'サーバーの種類 (True: IIS7用 pfx形式, False: Apache用 cer形式)
                '-----------------------------------------------------------------
                If form01.ComboBoxServerType.SelectedIndex = 1 Then
                    ' Only server type index 1 keeps the typed password; other types send an empty
                    ' password even if one was entered.
                    form03.ServerType = True
                    form03.Password = form01.TextBoxPassword.Text
                Else
                    form03.ServerType = False
                    form03.Password = ""
                End If

                ' Integer.Parse runs on the key size combo whether or not a CSR file name was
                ' given, so its text must be numeric even when the confirm form showed it empty.
                form03.Keysize = Integer.Parse(form01.ComboBoxKeysize.Text)
                form03.SignAlgo = form01.TextBoxSignAlgo.Text
                form03.ProviderName = form01.ComboBoxCSP.Text

                '実行画面を表示
                '実行支配画面にレジストリ操作用データを引き渡す
                form03.RGdata = RGdata
                ' The execute form is placed 200 and 100 pixels from the main window.
                form03.Location = New Point(Me.Location.X + 200, Me.Location.Y + 100)

                ' After the execute form closes, its CheckOk decides between success and cancel
                ' handling.
                form03.ShowDialog()

                '実行画面からの戻り
                If form03.CheckOk = True Then
                    ' Success path: the end form is built from form03's values.
                    System.Diagnostics.Debug.WriteLine("debug 実行画面が終了しました。")

                    '終了画面の生成と表示
                    form04 = New CreateCertServer04

                    '終了画面の表示変数のマッピング
                    form04.Issuer = form03.Issuer
                    ' The issuer is taken back from form03 rather than looked up again in
                    ' AuthList.
                    form04.SerialNumber = form03.SerialNumber
                    form04.PelrelixCertDirectoryBase = form03.PelrelixCertDirectoryBase
                    ' The same choice as CreateCertServer03: a pfx only for IIS7 with a new key,
                    ' otherwise a cer, with a new key beside it as a key file.
                    If String.IsNullOrEmpty(form01.TextBoxFilename.Text) Then
                        If form03.ServerType = True Then
                            form04.OutExt1st = "pfx"
                            form04.OutExt2nd = ""
                        Else
                            form04.OutExt1st = "cer"
                            form04.OutExt2nd = "key"
                        End If
                    Else
                        form04.OutExt1st = "cer"
                        form04.OutExt2nd = ""
                    End If

                    form04.Location = New Point(Me.Location.X + 200, Me.Location.Y + 100)         '表示位置
                    ' The counter and tree updates wait for the end form to close.
                    form04.ShowDialog()

                    '基本情報ファイルを更新する
                    BIdata.NextSerialNumberServer()
                    ' The server counter advances past the used number and is saved.
                    BIdata.WriteFile()
                    System.Diagnostics.Debug.WriteLine("debug 基本情報ファイルを更新しました。")

                    'treeview に表示されたサーバー証明書を追加
                    TreeViewAddServer(form04.SerialNumber, form04.Issuer)
                    ' Only the server flow also refreshes the certificate table for the new serial
                    ' number after adding it to the tree.
                    CertTableDisplay(form04.SerialNumber)
                Else
                    System.Diagnostics.Debug.WriteLine("debug 実行画面で〔キャンセル〕が押されました。")

                    '基本情報ファイルを更新
                    BIdata.NextSerialNumberServer()
                    ' A cancelled run still consumes the server serial number and saves the
                    ' counter.
                    BIdata.WriteFile()
                    System.Diagnostics.Debug.WriteLine("debug 基本情報ファイルを更新しました。")

                    ' Exit Sub runs the Finally disposal.
                    Exit Sub
                End If
            Else
                'シリアル番号に空きが見つからない場合 SystemError
                Dim no As String
                no = "シリアル番号に空きが見つかりませんでした。"
                no += "処理を中止します。"
                MessageBox.Show(no, _
                                "システムエラー", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Leaves without WriteFile, so the in-memory counter advance from the probe is not
                ' saved here.
                Exit Sub
            End If
        End If
        Finally
            ' form01 and form02 always exist here; form03 and form04 are disposed only if they
            ' were created.
            form01.Dispose()
            form02.Dispose()
            If form03 IsNot Nothing Then form03.Dispose()
            If form04 IsNot Nothing Then form04.Dispose()
        End Try
    End Sub

End Class
