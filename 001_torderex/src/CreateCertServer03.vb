' Runs one server certificate issue behind a progress form. The caller fills the public fields,
' showing the form starts a BackgroundWorker, and the worker copies those fields into a
' pelrelixCertIssue instance whose sendCommand result decides what follows. On success the same
' values are stacked into RGdata and written under type "SS", and a label is revealed on the UI
' thread as each step ends. BreakFlag is set by the Cancel button and is read twice in the worker,
' before issuing and before writing, so a cancel made while sendCommand runs takes effect only at
' the registration step. RetCode and CheckOk carry the outcome back to the caller, and the
' completion handler reports any nonzero code and then closes the form.
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.ComponentModel

Public Class CreateCertServer03
    ' サーバー証明書作成処理の実行画面クラス
    Public RGdata As RegistData                       ' 証明書を登録するRegistDataクラス
    Public PelrelixExecDirectory As String               ' K9piaの実行ディレクトリ
    Public PelrelixExecName As String                    ' K9piaの実行プログラム
    Public PelrelixCertDirectoryBase As String           ' K9piaの証明書格納ディレクトリ
    ''' <summary>
    ''' Used both as the certificate file name inside the issuer directory and as a registered
    ''' value.
    ''' </summary>
    Public SerialNumber As Long
    ''' <summary>
    ''' Selects the per-issuer subdirectory name, zero-padded by magnitude in DoWork.
    ''' </summary>
    Public Issuer As Long
    Public CountryName As String
    Public StateOrProvinceName As String
    Public LocalityName As String
    Public OrganizationName As String
    Public OrganizationUnitName As String
    Public CommonName As String
    Public Street As String
    Public PostalCode As String
    Public JIcountryName As String
    Public JIstateOrProvinceName As String
    Public JIlocalityName As String
    Public JInumber As String
    Public NotBefore As DateTime
    Public NotAfter As DateTime
    Public CertificatePolicies As String
    Public AnyPolicyUsed As Boolean
    Public PolicyOID As String
    Public CRLDistributionPoints As String
    Public AuthorityInfoAccess As String
    ''' <summary>
    ''' When True and no CSR is given, the output extension becomes pfx unless the JPKI provider is
    ''' chosen.
    ''' </summary>
    Public ServerType As Boolean                     ' サーバー証明書のタイプ
    Public Keysize As Integer                        ' 鍵サイズ
    Public SignAlgo As String                        ' 署名アルゴリズム
    Public ProviderName As String                    ' プロバイダー記録
    Public CSRfilename As String                     ' CSRファイル名
    Public Password As String                        ' パスワード
    ''' <summary>
    ''' Becomes True only after the registration write completes; cancel and any failure leave or
    ''' reset it False.
    ''' </summary>
    Public CheckOk As Boolean
    ''' <summary>
    ''' Outcome code. It starts at -1, takes the sendCommand result, and is then -2 while
    ''' registering, 0 on full success and -3 on cancel. An exception keeps whatever value was last
    ''' set.
    ''' </summary>
    Public RetCode As Integer

    ''' <summary>
    ''' Written on the UI thread by the Cancel button and read by the worker thread.
    ''' </summary>
    Private BreakFlag As Boolean
    Private LOGdata As LogFile

    ''' <summary>
    ''' Resets the outcome so that a form closed before the worker finishes reports failure. The
    ''' status labels get the background colour, which hides them until each step repaints them in
    ''' ControlText.
    ''' </summary>
    Private Sub CreateCertServer03_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Debug.WriteLine("debug サーバー証明書の実行画面クラスが作成されました。")


        CheckOk = False
        RetCode = -1

        LabelCreateEnd.ForeColor = SystemColors.Control
        LabelRegistEnd.ForeColor = SystemColors.Control
        LabelAllEnd.ForeColor = SystemColors.Control
        BreakFlag = False
        LOGdata = New LogFile
    End Sub

    ''' <summary>
    ''' Work starts from Shown rather than Load, so the form is visible and LOGdata already exists
    ''' when DoWork runs.
    ''' </summary>
    Private Sub CreateCertServer03_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Debug.WriteLine("debug サーバー証明書の実行画面クラスが表示されました。")
        ' バックグラウンド処理の開始
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Does not stop the worker directly. It only raises BreakFlag, which DoWork checks before
    ''' issuing and again before writing the registration.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug サーバー証明書の実行画面で〔キャンセル〕が押されました。")
        ' 処理を中止する。
        CheckOk = False
        BreakFlag = True
    End Sub

#Region "バックグラウンドワーカー"
    ''' <summary>
    ''' Runs on the worker thread, so every label change below goes through Me.Invoke. All steps run
    ''' in order: build directories, fill parameters, issue, then register.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' バックグラウンド処理（実処理部分）
        Debug.WriteLine("debug サーバー証明書のバックグラウンド処理を開始します。")

        ' 新規にk9piaCertIssueのインスタンスを生成する
        Dim pelrelixWork As New pelrelixCertIssue
        Dim CreateName As String = ""
        ' Pads the issuer number to 4, 8 or 64 digits. For example, 42 gives "0042", 123456 gives
        ' "00123456", and 100000000 gives a 64-character string of leading zeros.
        If Issuer < 10000 Then
            CreateName = Issuer.ToString("D4")
        ElseIf Issuer < 100000000 Then
            CreateName = Issuer.ToString("D8")
        Else
            CreateName = Issuer.ToString("D64")
        End If
        Dim dirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(PelrelixCertDirectoryBase)
        ' The base directory is created first, then the issuer subdirectory inside it; Create is
        ' skipped when either already exists.
        If Not dirInfo.Exists Then
            'ディレクトリを作成する
            dirInfo.Create()
            Debug.WriteLine("ディレクトリ" & PelrelixCertDirectoryBase & "を作成しました。")
        End If
        ' PelrelixCertDirectoryBase is joined without a separator, so it must already end with one.
        dirInfo = New System.IO.DirectoryInfo(PelrelixCertDirectoryBase & CreateName)
        If Not dirInfo.Exists Then
            'ディレクトリを作成する
            dirInfo.Create()
            Debug.WriteLine("ディレクトリ" & PelrelixCertDirectoryBase & CreateName & "を作成しました。")
        End If

        ' パラメーターの設定
        pelrelixWork.PelrelixExecDirectory = PelrelixExecDirectory
        pelrelixWork.PelrelixExecName = PelrelixExecName
        pelrelixWork.SerialNumber = SerialNumber
        pelrelixWork.SignatureAlgorithm = SignAlgo
        pelrelixWork.Issuer = Issuer
        pelrelixWork.NotBefore = NotBefore
        pelrelixWork.NotAfter = NotAfter
        pelrelixWork.Country = CountryName
        ' Optional name parts are passed on only when non-empty, so unset ones are left as the
        ' issuer object's own defaults.
        If Not String.IsNullOrEmpty(StateOrProvinceName) Then
            pelrelixWork.StateOrProvince = StateOrProvinceName
        End If
        If Not String.IsNullOrEmpty(LocalityName) Then
            pelrelixWork.Locality = LocalityName
        End If
        pelrelixWork.Organization = OrganizationName
        If Not String.IsNullOrEmpty(OrganizationUnitName) Then
            pelrelixWork.OrganizationUnit1 = OrganizationUnitName
        End If
        pelrelixWork.CommonName = CommonName
        If Not String.IsNullOrEmpty(Street) Then
            pelrelixWork.Street = Street
        End If
        If Not String.IsNullOrEmpty(PostalCode) Then
            pelrelixWork.Postal = PostalCode
        End If
        If Not String.IsNullOrEmpty(JIcountryName) Then
            pelrelixWork.JIcountry = JIcountryName
        End If
        If Not String.IsNullOrEmpty(JIstateOrProvinceName) Then
            pelrelixWork.JIstateOrProvince = JIstateOrProvinceName
        End If
        If Not String.IsNullOrEmpty(JIlocalityName) Then
            pelrelixWork.JIlocality = JIlocalityName
        End If
        If Not String.IsNullOrEmpty(JInumber) Then
            pelrelixWork.JInumber = JInumber
        End If
        pelrelixWork.BasicConst = False
        ' A policy OID is sent only together with a policy URI. AnyPolicyUsed overrides PolicyOID
        ' with the fixed "anyPolicy".
        If Not String.IsNullOrEmpty(CertificatePolicies) Then
            pelrelixWork.PolicyURI = CertificatePolicies
            If AnyPolicyUsed Then
                pelrelixWork.PolicyOID = "anyPolicy"
            Else
                pelrelixWork.PolicyOID = PolicyOID
            End If
        End If
        If Not String.IsNullOrEmpty(CRLDistributionPoints) Then
            pelrelixWork.CrlDistribution = CRLDistributionPoints
        End If
        If Not String.IsNullOrEmpty(AuthorityInfoAccess) Then
            pelrelixWork.AuthInfo = AuthorityInfoAccess
        End If
        If Not String.IsNullOrEmpty(CSRfilename) Then
            pelrelixWork.CsrFilename = CSRfilename
        End If
        If Not String.IsNullOrEmpty(Password) Then
            pelrelixWork.CertPassword = Password
        End If

        ' Maps the chosen provider to its provider type. Any unrecognised or empty name falls back
        ' to the Base provider with PROV_RSA_FULL.
        If ProviderName = "Microsoft Base Cryptographic Provider v1.0" Then
            pelrelixWork.ProviderType = "PROV_RSA_FULL"
            pelrelixWork.ProviderName = "Microsoft Base Cryptographic Provider v1.0"
        ElseIf ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider" Then
            pelrelixWork.ProviderType = "PROV_RSA_AES"
            pelrelixWork.ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider"
        ElseIf ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)" Then
            pelrelixWork.ProviderType = "PROV_RSA_AES"
            pelrelixWork.ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)"
        ElseIf ProviderName = "JPKI Crypto Service Provider" Then
            pelrelixWork.ProviderType = "PROV_RSA_FULL"
            pelrelixWork.ProviderName = "JPKI Crypto Service Provider"
        Else
            pelrelixWork.ProviderType = "PROV_RSA_FULL"
            pelrelixWork.ProviderName = "Microsoft Base Cryptographic Provider v1.0"
        End If

        pelrelixWork.Keysize = Keysize
        ' The path has no extension; the extension is supplied separately through CertExtend.
        pelrelixWork.CertFilename = PelrelixCertDirectoryBase & CreateName & "/" & SerialNumber.ToString
        ' With a CSR the output is always cer. Without one, only ServerType True with a provider
        ' other than JPKI produces pfx. This test uses the raw ProviderName, so an unrecognised
        ' name mapped to the Base provider above still yields pfx.
        If String.IsNullOrEmpty(CSRfilename) Then
            If ServerType Then
                If ProviderName = "JPKI Crypto Service Provider" Then
                    pelrelixWork.CertExtend = "cer"
                Else
                    pelrelixWork.CertExtend = "pfx"
                End If
            Else
                pelrelixWork.CertExtend = "cer"
            End If
        Else
            pelrelixWork.CertExtend = "cer"
        End If

        ' First cancel point. Once sendCommand starts, a cancel is not seen until the registration
        ' check below.
        If Not BreakFlag Then
            ' 処理を開始する場合
            RetCode = pelrelixWork.sendCommand()

            Debug.WriteLine("debug 発行局もどり値 [" & RetCode.ToString & "]")

            LOGdata.Logout("--------------------------------------------------------------------------------")
            ' Any nonzero return from sendCommand is kept as RetCode and skips registration
            ' entirely.
            If RetCode = 0 Then
                LOGdata.Logout("サーバー証明書を発行しました。")
            Else
                LOGdata.Logout("サーバー証明書の発行に失敗しました。")
            End If
        Else
            ' 処理を中断する場合
            RetCode = -3
            LOGdata.Logout("サーバー証明書の発行がキャンセルされました。")
        End If

        If RetCode = 0 Then
            ' Marks that registration has started. If a Stack or Write call throws, the completion
            ' handler shows -2.
            RetCode = -2
            ' Marshals to the UI thread because controls belong to it; revealing the label marks
            ' issuing as finished.
            Me.Invoke(New MethodInvoker(Sub() LabelCreateEnd.ForeColor = SystemColors.ControlText))

            ' 証明書の登録処理を実行する
            RGdata.StackString("vs", "v3")
            RGdata.StackLong("sn", SerialNumber)
            RGdata.StackString("sg", SignAlgo)
            RGdata.StackLong("is", Issuer)
            ' Formatting with a 00:00:00 time and parsing back drops the time of day. For example,
            ' 14:30 on a date registers as midnight of that date, stored as the CStr text of the
            ' parsed value.
            RGdata.StackString("nb", CStr(DateTime.Parse(NotBefore.ToString("yyyy/MM/dd 00:00:00"))))
            RGdata.StackString("na", CStr(DateTime.Parse(NotAfter.ToString("yyyy/MM/dd 00:00:00"))))
            RGdata.StackString("C_", CountryName)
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
            If Not String.IsNullOrEmpty(Street) Then
                RGdata.StackString("ST", Street)
            End If
            If Not String.IsNullOrEmpty(PostalCode) Then
                RGdata.StackString("PO", PostalCode)
            End If
            If Not String.IsNullOrEmpty(JIcountryName) Then
                RGdata.StackString("JC", JIcountryName)
            End If
            If Not String.IsNullOrEmpty(JIstateOrProvinceName) Then
                RGdata.StackString("JS", JIstateOrProvinceName)
            End If
            If Not String.IsNullOrEmpty(JIlocalityName) Then
                RGdata.StackString("JA", JIlocalityName)
            End If
            If Not String.IsNullOrEmpty(JInumber) Then
                RGdata.StackString("JN", JInumber)
            End If
            ' Mirrors BasicConst = False given to the issuer.
            RGdata.StackLong("be", 0)
            If Not String.IsNullOrEmpty(CertificatePolicies) Then
                RGdata.StackString("cu", CertificatePolicies)
                If AnyPolicyUsed Then
                    RGdata.StackString("co", "anyPolicy")
                Else
                    RGdata.StackString("co", PolicyOID)
                End If
            End If
            If Not String.IsNullOrEmpty(CRLDistributionPoints) Then
                RGdata.StackString("lu", CRLDistributionPoints)
            End If
            If Not String.IsNullOrEmpty(AuthorityInfoAccess) Then
                RGdata.StackString("Ac", AuthorityInfoAccess)
            End If
            ' Repeats the provider fallback used for issuing, so an unrecognised name is
            ' registered as the Base provider.
            If ProviderName = "Microsoft Base Cryptographic Provider v1.0" Then
                RGdata.StackString("RT", "PROV_RSA_FULL")
                RGdata.StackString("Pn", "Microsoft Base Cryptographic Provider v1.0")
            ElseIf ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider" Then
                RGdata.StackString("RT", "PROV_RSA_AES")
                RGdata.StackString("Pn", "Microsoft Enhanced RSA and AES Cryptographic Provider")
            ElseIf ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)" Then
                RGdata.StackString("RT", "PROV_RSA_AES")
                RGdata.StackString("Pn", "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)")
            ElseIf ProviderName = "JPKI Crypto Service Provider" Then
                RGdata.StackString("RT", "PROV_RSA_FULL")
                RGdata.StackString("Pn", "JPKI Crypto Service Provider")
            Else
                RGdata.StackString("RT", "PROV_RSA_FULL")
                RGdata.StackString("Pn", "Microsoft Base Cryptographic Provider v1.0")
            End If
            RGdata.StackLong("Ks", Keysize)

            ' 証明書タイプのセット
            RGdata.SetupCurrentType("SS")
            ' Second cancel point. If cancelled, the stacked values go to CancelStack instead of
            ' WriteStack, and the certificate issued above stays on disk.
            If Not BreakFlag Then
                ' 処理を開始する場合
                RGdata.WriteStack()

                Me.Invoke(New MethodInvoker(Sub()
                                                LabelRegistEnd.ForeColor = SystemColors.ControlText
                                                LabelAllEnd.ForeColor = SystemColors.ControlText
                                            End Sub))
                CheckOk = True
                RetCode = 0
                ' Keeps the worker alive about one second with all labels shown before the
                ' completion handler closes the form.
                Threading.Thread.Sleep(1000)
                LOGdata.Logout("サーバー証明書を登録しました。")
            Else
                ' 処理を中断する場合
                RGdata.CancelStack()
                RetCode = -3
                LOGdata.Logout("サーバー証明書の登録がキャンセルされました。。")
            End If
        Else
            ' Reached only when sendCommand returned nonzero; the cancel path skips this label
            ' change.
            Me.Invoke(New MethodInvoker(Sub()
                                            LabelRegistEnd.Text = "… 失敗しました"
                                            LabelRegistEnd.ForeColor = SystemColors.ControlText
                                        End Sub))
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork ends, whether it returned or threw. The exception is
    ''' logged, and any nonzero RetCode, including -3 for cancel, is shown with its code before the
    ''' form always closes.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Debug.WriteLine("debug バックグラウンド処理の終了値 [" & RetCode.ToString & "]")
        If e.Error IsNot Nothing Then
            Call LOGdata.Logout(e.Error.ToString())
        End If
        If RetCode <> 0 Then
            Dim mst As String = "サーバー証明書の作成が失敗しました。"
            mst = mst & "エラーコード：" & RetCode.ToString
            If e.Error IsNot Nothing Then
                mst = mst & vbCrLf & e.Error.Message
            End If
            MessageBox.Show(mst, "作成の失敗", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CheckOk = False
        End If

        Me.Close()
    End Sub
#End Region

End Class
