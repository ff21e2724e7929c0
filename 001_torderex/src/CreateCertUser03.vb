''' <summary>
''' Issues a personal certificate signed by a chosen authority on a BackgroundWorker and records it
''' through RGdata. The caller sets the public fields and RGdata before showing the form. Shown
''' starts the worker. DoWork makes the issuer's folder, configures a pelrelixCertIssue with the
''' subject, optional extensions, output format and chain bundling, and calls sendCommand; a 0
''' return leads to stacking the same values under type "US" and writing them. Cancel only sets
''' BreakFlag, which is checked before issuing and before the write. RunWorkerCompleted reports
''' failures and closes the form, leaving CheckOk and RetCode for the caller.
''' </summary>
Public Class CreateCertUser03

#Region "引数宣言"
    ' RegistData構造体（レジストリへの書き込みデータ）
    Public RGdata As RegistData

    ' K9pia実行ファイルのディレクトリ
    Public PelrelixExecDirectory As String
    ' K9pia実行ファイル名
    Public PelrelixExecName As String

    ' 生成する証明書のディレクトリ
    Public PelrelixCertDirectoryBase As String


    ''' <summary>
    ''' The serial of the certificate being issued. It becomes the file name inside the issuer's
    ''' folder and the "sn" value in the registry.
    ''' </summary>
    Public SerialNumber As Long
    ''' <summary>
    ''' The issuing authority's serial. It names the output folder, is stored as "is", and is the
    ''' key passed to RGdata.GetLong when the chain is bundled.
    ''' </summary>
    Public Issuer As Long
    ''' <summary>
    ''' When set, it is passed as CsrFilename and the output becomes cer instead of p12.
    ''' </summary>
    Public CSRfilename As String
    Public CountryName As String
    Public StateOrProvinceName As String
    Public LocalityName As String
    Public OrganizationName As String
    Public OrganizationUnitName As String
    Public CommonName As String
    Public Email As String
    Public NotBefore As Date
    Public NotAfter As Date
    Public CertificatePolicies As String
    ''' <summary>
    ''' When True, "anyPolicy" replaces PolicyOID. Both are read only when CertificatePolicies is
    ''' non-empty.
    ''' </summary>
    Public AnyPolicyUsed As Boolean
    Public PolicyOID As String
    Public CRLDistributionPoints As String
    Public AuthorityInfoAccess As String
    Public Picture As String                ' 証明書に入れる画像ファイル名
    ''' <summary>
    ''' Passed to the issuer only when non-empty, and never stacked for the registry.
    ''' </summary>
    Public Password As String               ' p12形式のパスワード
    Public Keysize As Integer
    Public SignAlgo As String
    ''' <summary>
    ''' Compared with four exact names, falling back to the Base provider. The JPKI name also forces
    ''' cer output.
    ''' </summary>
    Public ProviderName As String
    Public WithCert As Boolean              ' 認証局の証明書を同梱するか
    Public SSLrequire As Integer            ' 0 なし, 1 Apache用, 7 IIS7用


    ' フォームは閉じれるか
    Public CheckOk As Boolean
    ' 戻り値の返却
    Public RetCode As Integer

    ' 中止ボタンが押されたか
    Private BreakFlag As Boolean

    ' ログファイル制御クラスの宣言
    Dim LOGdata As LogFile

#End Region

    ' 起動時
    Private Sub CreateCertUser03_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug 個人証明書の実行画面クラスが作成されました。")

        ' CheckOk turns True only after the registry write succeeds in DoWork.
        CheckOk = False
        ' If DoWork throws before sendCommand, for example while creating a folder, RetCode keeps
        ' this -1 and the completion handler reports it.
        RetCode = -1

        ' The progress labels start in the Control colour and switch to ControlText as each step
        ' completes, so they appear one by one.
        LabelCreateEnd.ForeColor = SystemColors.Control
        LabelRegistEnd.ForeColor = SystemColors.Control
        LabelAllEnd.ForeColor = SystemColors.Control

        ' Reset before Shown starts the worker, so only a Cancel pressed on this form stops the
        ' run.
        BreakFlag = False

        ' One LogFile is shared by the worker thread in DoWork and by the completion handler.
        LOGdata = New LogFile()

    End Sub

    ' 表示後
    Private Sub CreateCertUser03_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Debug.WriteLine("debug 個人証明書の実行画面クラスが表示されました。")

        ' すぐにバックグラウンドジョブを起動
        BackgroundWorker1.RunWorkerAsync()

    End Sub

    ' 〔キャンセル〕クリック
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 個人証明書の実行画面で〔キャンセル〕が押されました。")

        ' フラグ制御
        CheckOk = False
        ' This only raises a flag for the worker to check before issuing and before the
        ' registry write.
        BreakFlag = True

    End Sub

    ' バックグラウンドジョブの起動
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Debug.WriteLine("debug 個人証明書のバックグラウンド処理を開始します。")

        Dim DirInfoData As IO.DirectoryInfo
        ' 発行局制御クラス
        Dim issue As New pelrelixCertIssue

        ' 個人証明書は発行者（認証局）のフォルダーに置く
        ' 発行者のシリアル番号を文字列に直す (42 は "0042")
        Dim IssuerString As String
        ' Beyond the four-digit case, 12345 gives "00012345", and anything from 100000000 up is
        ' zero-padded to 64 digits. The file name below uses the unpadded SerialNumber.
        If Issuer < 10000L Then
            IssuerString = Issuer.ToString("D4")
        ElseIf Issuer < 100000000L Then
            IssuerString = Issuer.ToString("D8")
        Else
            IssuerString = Issuer.ToString("D64")
        End If

        ' 書き込み先の証明書基本フォルダが無ければ作っておく
        DirInfoData = New IO.DirectoryInfo(PelrelixCertDirectoryBase)
        ' IssuerString is appended with no separator, so PelrelixCertDirectoryBase must end with
        ' one. Create also builds any missing parent folders.
        If Not DirInfoData.Exists Then
            DirInfoData.Create()
            Debug.WriteLine("ディレクトリ" & PelrelixCertDirectoryBase & "を作成しました。")
        End If

        ' 書き込み先の発行者フォルダが無ければ作っておく
        DirInfoData = New IO.DirectoryInfo(PelrelixCertDirectoryBase & IssuerString)
        ' Every certificate issued by one authority lands in this folder, so files are told apart
        ' only by their serial.
        If Not DirInfoData.Exists Then
            DirInfoData.Create()
            Debug.WriteLine("ディレクトリ" & PelrelixCertDirectoryBase & IssuerString & "を作成しました。")
        End If

        ' 個人証明書の発行関数を起動
        ' --------------------------------------------------
        issue.PelrelixExecDirectory = PelrelixExecDirectory
        issue.PelrelixExecName = PelrelixExecName
        issue.SerialNumber = SerialNumber
        issue.SignatureAlgorithm = SignAlgo
        ' Unlike the root screen, which passes 0, the issuer here is the chosen authority's
        ' serial.
        issue.Issuer = Issuer
        issue.NotBefore = NotBefore
        issue.NotAfter = NotAfter

        issue.Country = CountryName
        ' Only country, organization and common name are always passed. The other subject parts
        ' are passed only when non-empty, and the registry block uses the same conditions so the
        ' stored record matches the certificate.
        If Not String.IsNullOrEmpty(StateOrProvinceName) Then
            issue.StateOrProvince = StateOrProvinceName
        End If
        If Not String.IsNullOrEmpty(LocalityName) Then
            issue.Locality = LocalityName
        End If
        issue.Organization = OrganizationName
        If Not String.IsNullOrEmpty(OrganizationUnitName) Then
            issue.OrganizationUnit1 = OrganizationUnitName
        End If
        issue.CommonName = CommonName
        If Not String.IsNullOrEmpty(Email) Then
            issue.Email = Email
        End If

        ' エンドエンティティ
        issue.BasicConst = False

        'Certificate Policies、無しの場合が多い
        If Not String.IsNullOrEmpty(CertificatePolicies) Then
            ' The typed policy text is passed as PolicyURI. An OID is set only together with it,
            ' so a PolicyOID with empty CertificatePolicies is ignored here and in the registry.
            issue.PolicyURI = CertificatePolicies
            If AnyPolicyUsed = True Then
                issue.PolicyOID = "anyPolicy"
            Else
                issue.PolicyOID = PolicyOID
            End If
        End If

        'CRLDistributionPoints、無しの場合が多い
        If Not String.IsNullOrEmpty(CRLDistributionPoints) Then
            ' CRL and AIA are each passed as the single string entered. The registry block stores
            ' them under "lu" and "Ac".
            issue.CrlDistribution = CRLDistributionPoints
        End If

        ' Authority Information Access、無しの場合が多い
        If Not String.IsNullOrEmpty(AuthorityInfoAccess) Then
            issue.AuthInfo = AuthorityInfoAccess
        End If

        ' 画像 (JIS X 0149 の originalData)
        If Not String.IsNullOrEmpty(Picture) Then
            ' The image is passed only as a file name.
            issue.ImageFilename = Picture
        End If

        ' 認証局の証明書を同梱する. 発行者に上位の認証局があればそれも同梱する
        ' (a root records itself as its issuer, an imported authority records none)
        If WithCert = True Then
            ' Example: for Issuer 1000 whose "is" is 1, withCert1 is 1000 and withCert2 is 1. For
            ' a root 1 whose "is" is 1, only withCert1 is set.
            issue.withCert1 = Issuer
            If RGdata.GetLong(Issuer, "is") <> Issuer Then
                issue.withCert2 = RGdata.GetLong(Issuer, "is")
            End If
        End If

        If Not String.IsNullOrEmpty(CSRfilename) Then
            ' With a CSR the subject's key comes from that request, and CertExtend below becomes
            ' cer.
            issue.CsrFilename = CSRfilename
        End If
        If Not String.IsNullOrEmpty(Password) Then
            issue.CertPassword = Password
        End If
        ' Passed on every run, including 0.
        issue.SSLrequire = SSLrequire

        ' 暗号プロバイダー
        ' Names not listed here fall back to the Base provider. The registry block further down
        ' repeats this same mapping, so change both together.
        If (ProviderName = "Microsoft Base Cryptographic Provider v1.0") Then
            issue.ProviderType = "PROV_RSA_FULL"
            issue.ProviderName = "Microsoft Base Cryptographic Provider v1.0"
        ElseIf (ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider") Then
            issue.ProviderType = "PROV_RSA_AES"
            issue.ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider"
        ElseIf (ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)") Then
            issue.ProviderType = "PROV_RSA_AES"
            issue.ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)"
        ElseIf (ProviderName = "JPKI Crypto Service Provider") Then
            issue.ProviderType = "PROV_RSA_FULL"
            issue.ProviderName = "JPKI Crypto Service Provider"
        Else
            issue.ProviderType = "PROV_RSA_FULL"
            issue.ProviderName = "Microsoft Base Cryptographic Provider v1.0"
        End If

        ' 暗号長
        issue.Keysize = Keysize

        ' 証明書のファイル名 (拡張子は CertExtend)
        issue.CertFilename = PelrelixCertDirectoryBase & IssuerString & "/" & SerialNumber.ToString()
        ' A p12 is produced only for a new key outside the IC card; a CSR or a JPKI key gives cer.
        ' The end screen chooses its extension by the same rule.
        If String.IsNullOrEmpty(CSRfilename) And ProviderName <> "JPKI Crypto Service Provider" Then
            ' Example: no CSR and the Enhanced provider give p12; a CSR, or the JPKI provider,
            ' gives cer.
            issue.CertExtend = "p12"
        Else
            issue.CertExtend = "cer"
        End If


        ' 発行を実行
        If BreakFlag = False Then
            ' A return of 0 means the certificate was issued.
            RetCode = issue.sendCommand()
            Debug.WriteLine("debug 発行局もどり値 [" & RetCode.ToString & "]")
            ' A separator line precedes every issue result in the log.
            Call LOGdata.Logout("--------------------------------------------------------------------------------")

            If RetCode = 0 Then
                Call LOGdata.Logout("個人証明書を発行しました。")
            Else
                Call LOGdata.Logout("個人証明書の発行に失敗しました。")
            End If
        Else
            ' キャンセルされた
            RetCode = -3
            Call LOGdata.Logout("個人証明書の発行がキャンセルされました。")
        End If

        ' A sendCommand failure and a cancel (-3) both skip registration and go to the failure
        ' label below.
        If RetCode = 0 Then

            ' -2 means "issued but not yet registered". If a RGdata call below throws, the
            ' completion handler reports -2 together with the exception.
            RetCode = -2
            ' Control changes from the worker thread go through Invoke, which waits for the UI
            ' thread to apply them.
            Me.Invoke(New MethodInvoker(Sub() LabelCreateEnd.ForeColor = SystemColors.ControlText))


            '------------------------------------------------------------------------------------------
            ' レジストリへの登録を始める
            RGdata.StackString("vs", "v3")
            RGdata.StackLong("sn", SerialNumber)
            RGdata.StackString("sg", SignAlgo)

            RGdata.StackLong("is", Issuer)

            ' The time of day is dropped, as on the other execute screens.
            RGdata.StackString("nb", CType(DateTime.Parse(NotBefore.ToString("yyyy/MM/dd 00:00:00")), String))
            ' The date format and DateTime.Parse share the current culture's separators. The CType
            ' gives back a string in that culture's default format, so any time of day is stored
            ' as midnight of the same date.
            RGdata.StackString("na", CType(DateTime.Parse(NotAfter.ToString("yyyy/MM/dd 00:00:00")), String))

            RGdata.StackString("C_", CountryName)
            ' The optional subject parts are stacked under the same non-empty conditions used for
            ' the issuer, so a key is absent when its value was empty.
            If Not String.IsNullOrEmpty(StateOrProvinceName) Then
                RGdata.StackString("S_", StateOrProvinceName)
            End If
            If Not String.IsNullOrEmpty(LocalityName) Then
                RGdata.StackString("L_", LocalityName)
            End If
            RGdata.StackString("O_", OrganizationName)
            If Not String.IsNullOrEmpty(OrganizationUnitName) Then
                RGdata.StackString("OU", OrganizationUnitName)
            End If
            RGdata.StackString("CN", CommonName)
            If Not String.IsNullOrEmpty(Email) Then
                RGdata.StackString("EM", Email)
            End If

            ' 0 records the BasicConst = False that was set on the issuer.
            RGdata.StackLong("be", 0)

            ' 無しの場合が多い
            If Not String.IsNullOrEmpty(CertificatePolicies) Then
                ' "cu" holds the policy text, and "co" holds either "anyPolicy" or PolicyOID,
                ' following the same choice made for the issuer.
                RGdata.StackString("cu", CertificatePolicies)
                If AnyPolicyUsed = True Then
                    RGdata.StackString("co", "anyPolicy")
                Else
                    RGdata.StackString("co", PolicyOID)
                End If
            End If

            ' 無しの場合が多い
            If Not String.IsNullOrEmpty(CRLDistributionPoints) Then
                RGdata.StackString("lu", CRLDistributionPoints)
            End If

            ' 無しの場合が多い
            If Not String.IsNullOrEmpty(AuthorityInfoAccess) Then
                RGdata.StackString("Ac", AuthorityInfoAccess)
            End If

            ' 暗号プロバイダ名称
            If (ProviderName = "Microsoft Base Cryptographic Provider v1.0") Then
                ' This repeats the issuer mapping, including the Base fallback, so the stored
                ' provider matches the one that issued. Changing only one block would make them
                ' differ.
                RGdata.StackString("Pt", "PROV_RSA_FULL")
                RGdata.StackString("Pn", "Microsoft Base Cryptographic Provider v1.0")
            ElseIf (ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider") Then
                RGdata.StackString("Pt", "PROV_RSA_AES")
                RGdata.StackString("Pn", "Microsoft Enhanced RSA and AES Cryptographic Provider")
            ElseIf (ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)") Then
                RGdata.StackString("Pt", "PROV_RSA_AES")
                RGdata.StackString("Pn", "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)")
            ElseIf (ProviderName = "JPKI Crypto Service Provider") Then
                RGdata.StackString("Pt", "PROV_RSA_FULL")
                RGdata.StackString("Pn", "JPKI Crypto Service Provider")
            Else
                RGdata.StackString("Pt", "PROV_RSA_FULL")
                RGdata.StackString("Pn", "Microsoft Base Cryptographic Provider v1.0")
            End If

            RGdata.StackLong("Ks", Keysize)

            ' The type is set after all values are stacked; the root screen passes "RT" at this
            ' point.
            RGdata.SetupCurrentType("US")

            ' A Cancel pressed during sendCommand is caught here. The issued file stays in the
            ' issuer folder, but CancelStack drops the stacked values and RetCode becomes -3.
            If BreakFlag = False Then
                RGdata.WriteStack()
                Me.Invoke(New MethodInvoker(Sub()
                                                LabelRegistEnd.ForeColor = SystemColors.ControlText
                                                LabelAllEnd.ForeColor = SystemColors.ControlText
                                            End Sub))
                ' CheckOk becomes True only here, after WriteStack returns.
                CheckOk = True
                RetCode = 0
                ' Delays the completion handler, which closes the form, by one second so the
                ' finished labels are seen.
                Threading.Thread.Sleep(1000)

                Call LOGdata.Logout("個人証明書を登録しました。")
            Else
                ' キャンセルされた？
                RGdata.CancelStack()
                RetCode = -3
                Call LOGdata.Logout("個人証明書の登録がキャンセルされました。")
            End If

        Else
            ' Shown both for a failed sendCommand and for a cancel before issuing.
            Me.Invoke(New MethodInvoker(Sub()
                                            LabelRegistEnd.Text = "… 失敗しました"
                                            LabelRegistEnd.ForeColor = SystemColors.ControlText
                                        End Sub))
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread once DoWork has returned or thrown.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        Dim messageBoxMessage As String

        Debug.WriteLine("debug バックグラウンド処理の終了値 [" & RetCode.ToString() & "]")

        ' e.Error is set only when DoWork threw. Its full text is logged and its Message is added
        ' to the dialog.
        If e.Error IsNot Nothing Then
            Call LOGdata.Logout(e.Error.ToString())
        End If

        ' 0（成功）以外はエラー
        If Not (RetCode = 0) Then

            ' エラーメッセージを表示する
            messageBoxMessage = "個人証明書の作成が失敗しました。"
            ' Possible codes: -1 means an exception came before issuing, -2 means issued but
            ' registration threw, -3 means cancelled, and any other value is sendCommand's return.
            messageBoxMessage &= "エラーコード：" & RetCode.ToString()
            If e.Error IsNot Nothing Then
                messageBoxMessage &= vbCrLf & e.Error.Message
            End If

            MessageBox.Show(messageBoxMessage, _
                              "作成の失敗", _
                              MessageBoxButtons.OK, _
                              MessageBoxIcon.Error)

            ' On success CheckOk keeps the True set in DoWork; every other code leaves it False.
            CheckOk = False
        End If

        ' この時点で画面は閉じる
        Me.Close()

    End Sub

End Class
