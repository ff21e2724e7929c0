''' <summary>
''' A Windows Forms dialog that imports an existing certificate-authority certificate, run as a
''' background job that starts as soon as the form is shown. The caller fills the public fields
''' first: source file, password, subject names, validity, extensions, key size and signature
''' algorithm. The worker copies the certificate (and optionally its key) into a folder named from
''' the serial number and passes it to pelrelixCertImport. On success it pushes the certificate
''' attributes into RGdata and writes them. Progress labels are revealed through Invoke. On
''' completion the form reports any non-zero RetCode, sets CheckOk, and closes itself, so the caller
''' reads CheckOk and RetCode after the dialog returns.
''' </summary>
Public Class ImportCertMiddle03

    ''API設定用
    Public RGdata As RegistData

    ''PELRELIX
    Public PelrelixExecDirectory As String
    Public PelrelixExecName As String
    ''' <summary>
    ''' The worker appends the serial-number folder name straight onto this string with no
    ''' separator, so it must already end with a path separator.
    ''' </summary>
    Public PelrelixCertDirectoryBase As String

    Public DirectoryName As String
    Public FileName As String
    Public FileExtend As String
    ''' <summary>
    ''' An empty value or a single "-" both mean no password; PelrelixCI then receives Nothing.
    ''' </summary>
    Public Password As String
    ''' <summary>
    ''' Only used when FileExtend is "cer": True also copies a same-named ".key" file. False marks
    ''' the import for the JPKIused path and selects that provider pair.
    ''' </summary>
    Public KeyExist As Boolean

    ''' <summary>
    ''' Drives both the padded folder name and the unpadded file name inside it, and is stored as
    ''' "sn".
    ''' </summary>
    Public SerialNumber As Long
    Public CountryName As String
    Public StateOrProvinceName As String
    Public LocalityName As String
    Public OrganizationName As String
    Public OrganizationUnitName As String
    Public CommonName As String
    Public NotBefore As Date
    Public NotAfter As Date
    Public BasicConst As Boolean
    Public Pathlen As Integer

    Public CertificatePolicies As String	'証明書ポリシー
    Public AnyPolicyUsed As Boolean	'証明書ポリシー anyPolicy 
    Public PolicyOID As String	'証明書ポリシー 固有
    Public CRLDistributionPoints As String	'CRL配布ポイント
    Public AuthorityInfoAccess As String	'認証局情報アクセス


    Public Keysize As Integer
    Public SignAlgo As String

    '戻り値
    Public CheckOk As Boolean
    ''' <summary>
    ''' Stays -1 if the worker fails before the import command returns. It is -2 while the record is
    ''' being registered, -3 on cancellation, and 0 only after the record is written; any other
    ''' value comes from sendCommand.
    ''' </summary>
    Public RetCode As Integer

    '内部処理向変数
    Dim BreakFlag As Boolean
    Dim LOGdata As LogFile


    Private Sub ImportCertMiddle03_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug 認証局インポートの実行画面クラスが作成されました。")
        CheckOk = False
        RetCode = -1

        ' The labels are painted in the background color so they are invisible; each one is
        ' switched to ControlText as its stage finishes.
        LabelCreateEnd.ForeColor = System.Drawing.SystemColors.Control
        LabelRegistEnd.ForeColor = System.Drawing.SystemColors.Control
        LabelAllEnd.ForeColor = System.Drawing.SystemColors.Control

        BreakFlag = False
        LOGdata = New LogFile
    End Sub

    Private Sub ImportCertMiddle03_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Debug.WriteLine("debug 認証局インポートの実行画面クラスが表示されました。")
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' The worker only checks BreakFlag at two points, before the import command and before writing
    ''' the record, so a click during either step takes effect only at the next check.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 認証局インポートの実行画面で〔キャンセル〕が押されました。")
        CheckOk = False
        BreakFlag = True
    End Sub


    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Debug.WriteLine("debug 認証局インポートのバックグラウンド処理を開始します。")


        Dim TorderexDir As System.IO.DirectoryInfo

        ''処理
        Const FmtD4 As String = "D4"
        Const FmtD8 As String = "D8"
        Const FmtD64 As String = "D64"
        Dim Xserial As String

        ' Picks a padding width for the folder name, e.g. 123 becomes "0123", 12345 becomes
        ' "00012345", and anything from 100000000 upward is padded to 64 digits.
        If SerialNumber < 10000 Then
            Xserial = SerialNumber.ToString(FmtD4)
        ElseIf SerialNumber < 100000000 Then
            Xserial = SerialNumber.ToString(FmtD8)
        Else
            Xserial = SerialNumber.ToString(FmtD64)
        End If

        TorderexDir = New System.IO.DirectoryInfo(PelrelixCertDirectoryBase)
        If TorderexDir.Exists = False Then
            TorderexDir.Create()
            Debug.WriteLine("ディレクトリ" & PelrelixCertDirectoryBase & "を作成しました。")
        End If
        ' With base "C:\ca\" and serial 123 this creates "C:\ca\0123".
        TorderexDir = New System.IO.DirectoryInfo(PelrelixCertDirectoryBase & Xserial)
        If TorderexDir.Exists = False Then
            TorderexDir.Create()
            Debug.WriteLine("ディレクトリ" & PelrelixCertDirectoryBase & Xserial & "を作成しました。")
        End If


        'package
        Dim CertFullName As String
        Dim CertFilename As String
        Dim CertExtend As String
        ' Compared case-insensitively; any other extension is treated as PKCS#12 and the copy is
        ' always renamed to ".pfx", whatever its original extension was.
        If FileExtend.ToLower = "cer" Then

            CertFullName = DirectoryName & "/" & FileName & "." & FileExtend
            ' The file inside the padded folder uses the unpadded serial, e.g. "C:\ca\0123/123",
            ' with the extension added at copy time.
            CertFilename = PelrelixCertDirectoryBase & Xserial & "/" & SerialNumber.ToString
            CertExtend = "cer"
            Dim FSC As System.IO.FileInfo
            FSC = New System.IO.FileInfo(CertFullName)
            ' Overwrite is allowed, so re-importing the same serial replaces the earlier copy.
            FSC.CopyTo(CertFilename & "." & CertExtend, True)
            Debug.WriteLine("ファイル" & CertFullName & "を" & CertFilename & "へコピーしました。")

            If KeyExist = True Then
                ' The key must sit beside the certificate with the same base name, e.g. "ca.cer"
                ' and "ca.key".
                CertFullName = DirectoryName & "/" & FileName & "." & "key"
                FSC = New System.IO.FileInfo(CertFullName)
                FSC.CopyTo(CertFilename & "." & "key", True)
                Debug.WriteLine("ファイル" & CertFullName & "を" & CertFilename & "へコピーしました。")

            End If

        Else

            CertFullName = DirectoryName & "/" & FileName & "." & FileExtend
            CertFilename = PelrelixCertDirectoryBase & Xserial & "/" & SerialNumber.ToString
            CertExtend = "pfx"
            Dim FSC As System.IO.FileInfo
            FSC = New System.IO.FileInfo(CertFullName)
            FSC.CopyTo(CertFilename & "." & CertExtend, True)
            Debug.WriteLine("ファイル" & CertFullName & "を" & CertFilename & "へコピーしました。")
        End If


        Dim PelrelixCI As New pelrelixCertImport

        PelrelixCI.PelrelixExecDirectory = PelrelixExecDirectory
        PelrelixCI.PelrelixExecName = PelrelixExecName

        PelrelixCI.CertFilename = CertFilename
        PelrelixCI.CertExtend = CertExtend

        If String.IsNullOrEmpty(Password) = False And Password <> "-" Then
            PelrelixCI.CertPassword = Password
        Else
            PelrelixCI.CertPassword = Nothing
        End If

        ' A ".cer" without a key file is the same condition used later to pick the provider pair
        ' stored as "RT"/"Pn".
        If CertExtend = "cer" And KeyExist = False Then
            PelrelixCI.JPKIused = True
        Else
            PelrelixCI.JPKIused = False
        End If

        If BreakFlag = False Then
            ' Only a return of 0 continues to registration; any other value is kept as the error
            ' code shown to the user.
            RetCode = PelrelixCI.sendCommand()

            Debug.WriteLine("debug 発行局もどり値 [" & RetCode.ToString & "]")


            LOGdata.Logout("--------------------------------------------------------------------------------")

            If RetCode = 0 Then
                LOGdata.Logout("証明書をインポートしました。")
            Else
                LOGdata.Logout("証明書のインポートに失敗しました。")
            End If

        Else
            RetCode = -3
            LOGdata.Logout("証明書のインポートがキャンセルされました。")
        End If


        If RetCode = 0 Then
            ' Set before registering so an exception anywhere below leaves -2 for
            ' RunWorkerCompleted to report.
            RetCode = -2


            ' DoWork runs on a worker thread, so label changes are marshalled to the UI thread
            ' through Invoke.
            Me.Invoke(New MethodInvoker(Sub() LabelCreateEnd.ForeColor = System.Drawing.SystemColors.ControlText))
            RGdata.StackString("vs", "v3")

            RGdata.StackLong("sn", SerialNumber)
            RGdata.StackString("sg", SignAlgo)
            ' Formatting and reparsing drops the time of day, so e.g. 2:30 PM becomes midnight of
            ' the same day before the value is converted to a string for "nb".
            RGdata.StackString("nb", Date.Parse(NotBefore.ToString("yyyy/MM/dd 00:00:00")))
            RGdata.StackString("na", Date.Parse(NotAfter.ToString("yyyy/MM/dd 00:00:00")))

            RGdata.StackString("nt", "JST")

            RGdata.StackString("C_", CountryName)
            ' Optional subject parts are added only when non-empty, while C_, O_ and CN are always
            ' added.
            If String.IsNullOrEmpty(StateOrProvinceName) = False Then
                RGdata.StackString("S_", StateOrProvinceName)
            End If
            If String.IsNullOrEmpty(LocalityName) = False Then
                RGdata.StackString("L_", LocalityName)
            End If
            RGdata.StackString("O_", OrganizationName)
            If String.IsNullOrEmpty(OrganizationUnitName) = False Then
                RGdata.StackString("OU", OrganizationUnitName)
            End If
            RGdata.StackString("CN", CommonName)

            If BasicConst = True Then
                RGdata.StackLong("be", 1)
                ' The path length is recorded only when basic constraints are on; otherwise only
                ' "be" = 0 is written.
                RGdata.StackLong("bp", Pathlen)
            Else
                RGdata.StackLong("be", 0)
            End If

            If String.IsNullOrEmpty(CertificatePolicies) = False Then

                ' "co" is written only together with "cu": the literal "anyPolicy" when
                ' AnyPolicyUsed is set, otherwise PolicyOID.
                RGdata.StackString("cu", CertificatePolicies)

                If AnyPolicyUsed = True Then
                    RGdata.StackString("co", "anyPolicy")
                Else
                    RGdata.StackString("co", PolicyOID)
                End If


            End If

            'CRL配布ポイント
            If String.IsNullOrEmpty(CRLDistributionPoints) = False Then
                RGdata.StackString("lu", CRLDistributionPoints)
            End If

            '認証局情報アクセス
            If String.IsNullOrEmpty(AuthorityInfoAccess) = False Then
                RGdata.StackString("Ac", AuthorityInfoAccess)
            End If


            If CertExtend = "cer" And KeyExist = False Then
                RGdata.StackString("RT", "PROV_RSA_FULL")
                RGdata.StackString("Pn", "JPKI Crypto Service Provider")
            Else
                ' SHA-1 keeps the full RSA provider; other algorithms get the AES-capable provider
                ' type.
                If SignAlgo = "SHA-1" Then
                    RGdata.StackString("RT", "PROV_RSA_FULL")
                    RGdata.StackString("Pn", "Microsoft Base Cryptographic Provider v1.0")

                Else
                    Dim os As System.OperatingSystem

                    os = Environment.OSVersion

                    ' Windows NT version 5.1 gets the provider name with the "(Prototype)" suffix;
                    ' every other OS version gets the plain name.
                    If os.Platform = PlatformID.Win32NT And os.Version.Major = 5 And os.Version.Minor = 1 Then
                        'WinXP_SP1          5.1

                        RGdata.StackString("RT", "PROV_RSA_AES")
                        RGdata.StackString("Pn", "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)")


                    Else

                        RGdata.StackString("RT", "PROV_RSA_AES")
                        RGdata.StackString("Pn", "Microsoft Enhanced RSA and AES Cryptographic Provider")


                    End If
                End If
            End If
            RGdata.StackLong("Ks", Keysize)
            RGdata.SetupCurrentType("CA")

            ' A second cancellation check, after the import already succeeded. Cancelling here
            ' calls CancelStack, so the collected values are not written.
            If BreakFlag = False Then
            ''DB登録
                RGdata.WriteStack()

                Me.Invoke(New MethodInvoker(Sub()
                                                LabelRegistEnd.ForeColor = System.Drawing.SystemColors.ControlText
                                                LabelAllEnd.ForeColor = System.Drawing.SystemColors.ControlText
                                            End Sub))

                CheckOk = True
                RetCode = 0

                ' The pause leaves the completed labels visible for a second before
                ' RunWorkerCompleted closes the form.
                System.Threading.Thread.Sleep(1000)

                LOGdata.Logout("インポートした証明書を登録しました。")
            Else
                RGdata.CancelStack()
                RetCode = -3
                LOGdata.Logout("インポートした証明書の登録がキャンセルされました。。")
            End If
        Else
            ' Reached whenever the import returned non-zero or was cancelled; the label text then
            ' reads as failed in both cases.
            Me.Invoke(New MethodInvoker(Sub()
                                            LabelRegistEnd.Text = "… 失敗しました"
                                            LabelRegistEnd.ForeColor = System.Drawing.SystemColors.ControlText
                                        End Sub))


        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork ends, including when it threw, in which case e.Error
    ''' holds the exception and RetCode keeps its last value.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Debug.WriteLine("debug バックグラウンド処理の終了値 [" & RetCode.ToString & "]")

        If e.Error IsNot Nothing Then
            Call LOGdata.Logout(e.Error.ToString())
        End If

        ' Any non-zero code, including -3 for a cancellation, is shown as an error dialog with the
        ' exception message appended when there is one.
        If RetCode <> 0 Then
            Dim msg As String
            msg = "認証局のインポートが失敗しました。"
            msg = msg & "エラーコード：" & RetCode.ToString
            If e.Error IsNot Nothing Then
                msg = msg & vbCrLf & e.Error.Message
            End If
            MessageBox.Show(msg, "インポートの失敗", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            CheckOk = False
        End If

        ' The form always closes itself here, whether or not the import succeeded.
        Me.Close()
    End Sub
End Class
