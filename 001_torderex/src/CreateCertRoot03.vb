''' <summary>
''' Issues a self-signed root authority certificate on a BackgroundWorker and records it through
''' RGdata. The caller fills the public fields and RGdata before showing the form. Shown starts the
''' worker at once. DoWork creates the output folders, configures a pelrelixCertIssue and calls
''' sendCommand; when that returns 0, it stacks the certificate's values in RGdata under type "RT"
''' and writes them. Cancel only sets BreakFlag, which DoWork reads before issuing and again before
''' writing. RunWorkerCompleted reports any non-zero RetCode and closes the form, after which the
''' caller reads CheckOk and RetCode.
''' </summary>
Public Class CreateCertRoot03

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
    ''' Set by the caller before the form is shown and read on the worker thread. Each value goes
    ''' both to the issuer and to the registry stack. SerialNumber also names the output folder and
    ''' the file.
    ''' </summary>
    Public SerialNumber As Long
    Public CountryName As String
    Public StateOrProvinceName As String
    Public LocalityName As String
    Public OrganizationName As String
    Public CommonName As String
    Public NotBefore As Date
    Public NotAfter As Date
    Public Keysize As Integer
    Public SignAlgo As String
    ''' <summary>
    ''' Compared with four exact provider names. Any other text, including Nothing, is handled as
    ''' the Base provider in both mappings in DoWork.
    ''' </summary>
    Public ProviderName As String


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
    Private Sub CreateCertRoot03_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug ルート認証局構築の実行画面クラスが作成されました。")

        ' CheckOk becomes True only after a successful registry write in DoWork.
        CheckOk = False
        ' RetCode starts at -1 so that an exception thrown before sendCommand, for example while
        ' creating a folder, leaves -1 for RunWorkerCompleted to report.
        RetCode = -1

        ' The three progress labels start in the Control system colour and switch to ControlText
        ' when their step finishes, so each one appears only once its step is reached.
        LabelCreateEnd.ForeColor = SystemColors.Control
        LabelRegistEnd.ForeColor = SystemColors.Control
        LabelAllEnd.ForeColor = SystemColors.Control

        ' Cleared before Shown starts the worker, so only a Cancel pressed while this form is open
        ' can stop it.
        BreakFlag = False

        ' The same LogFile instance is used by DoWork on the worker thread and by
        ' RunWorkerCompleted.
        LOGdata = New LogFile()

    End Sub

    ' 表示後
    Private Sub CreateCertRoot03_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Debug.WriteLine("debug ルート認証局構築の実行画面クラスが表示されました。")

        ' すぐにバックグラウンドジョブを起動
        BackgroundWorker1.RunWorkerAsync()

    End Sub

    ' 〔キャンセル〕クリック
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug ルート認証局構築の実行画面で〔キャンセル〕が押されました。")

        ' フラグ制御
        CheckOk = False
        ' Only a flag for the worker; the form closes when the worker completes.
        BreakFlag = True

    End Sub

    ' バックグラウンドジョブの起動
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Debug.WriteLine("debug ルート認証局構築のバックグラウンド処理を開始します。")

        Dim DirInfoData As IO.DirectoryInfo
        ' 発行局制御クラス
        Dim issue As New pelrelixCertIssue

        ' シリアル番号を文字列に直す（CreateCertMiddle03 と同じ桁数）
        Dim SerialString As String
        ' Examples: serial 42 gives "0042", 12345 gives "00012345", and 123456789 is zero-padded
        ' to 64 digits. Only the folder name is padded; the file name below uses the plain number.
        If SerialNumber < 10000L Then
            SerialString = SerialNumber.ToString("D4")
        ElseIf SerialNumber < 100000000L Then
            SerialString = SerialNumber.ToString("D8")
        Else
            SerialString = SerialNumber.ToString("D64")
        End If

        ' 書き込み先の証明書基本フォルダが無ければ作っておく
        DirInfoData = New IO.DirectoryInfo(PelrelixCertDirectoryBase)
        ' SerialString is appended to PelrelixCertDirectoryBase with no separator, so the base
        ' must already end with one. DirectoryInfo.Create also makes any missing parent folders.
        If Not DirInfoData.Exists Then
            DirInfoData.Create()
            Debug.WriteLine("ディレクトリ" & PelrelixCertDirectoryBase & "を作成しました。")
        End If

        ' 書き込み先のシリアルフォルダが無ければ作っておく
        DirInfoData = New IO.DirectoryInfo(PelrelixCertDirectoryBase & SerialString)
        If Not DirInfoData.Exists Then
            DirInfoData.Create()
            Debug.WriteLine("ディレクトリ" & PelrelixCertDirectoryBase & SerialString & "を作成しました。")
        End If

        ' ルート証明書の発行関数を起動
        ' --------------------------------------------------
        ' k9pia実行ファイルの在処
        issue.PelrelixExecDirectory = PelrelixExecDirectory
        ' k9pia実行ファイル名称
        issue.PelrelixExecName = PelrelixExecName
        ' シリアル番号
        issue.SerialNumber = SerialNumber
        ' 署名アルゴリズム
        issue.SignatureAlgorithm = SignAlgo
        ' 発行者名（0 は自己署名 mySelf）
        issue.Issuer = 0
        ' 開始日
        issue.NotBefore = NotBefore
        ' 終了日
        issue.NotAfter = NotAfter

        ' 国名
        issue.Country = CountryName
        ' 都道府県名
        issue.StateOrProvince = StateOrProvinceName
        ' 市町村名
        If Not String.IsNullOrEmpty(LocalityName) Then
            ' The input screen requires country, organization and common name. State is passed
            ' even when empty, while locality is skipped when empty, and the registry block
            ' follows the same rule.
            issue.Locality = LocalityName
        End If
        ' 組織名
        issue.Organization = OrganizationName

        ' コモンネーム
        issue.CommonName = CommonName

        ' 基本情報
        ' Mandatory
        issue.BasicConst = True
        ' 下位階層数（-1 は無制限）
        issue.PathLen = -1

        ' 暗号プロバイダー
        If (ProviderName = "Microsoft Base Cryptographic Provider v1.0") Then
            ' The issuer and the registry block each map the chosen name to a provider type and
            ' name. They must stay identical so that the stored record describes the key that was
            ' actually used.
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

        ' 証明書のファイル名
        issue.CertFilename = PelrelixCertDirectoryBase & SerialString & "/" & SerialNumber.ToString()
        ' Example: with serial 42 the certificate goes to PelrelixCertDirectoryBase & "0042/42",
        ' and CertExtend gives the extension cer.
        issue.CertExtend = "cer"


        ' 発行を実行
        If BreakFlag = False Then
            ' Cancel is checked only here and before the registry write. A return of 0 means the
            ' certificate was issued.
            RetCode = issue.sendCommand()
            Debug.WriteLine("debug 発行局もどり値 [" & RetCode.ToString & "]")
            ' A separator line is logged before every issue result, so each run's entries can be
            ' told apart in the log.
            Call LOGdata.Logout("--------------------------------------------------------------------------------")

            If RetCode = 0 Then
                Call LOGdata.Logout("ルート認証局証明書を発行しました。")
            Else
                Call LOGdata.Logout("ルート認証局証明書の発行に失敗しました。")
            End If
        Else
            ' キャンセルされた
            RetCode = -3
            Call LOGdata.Logout("ルート認証局証明書の発行がキャンセルされました。")
        End If

        ' RetCode is not 0 here either when sendCommand failed or when the run was cancelled (-3).
        ' Both cases skip registration and show the failure label.
        If RetCode = 0 Then

            ' -2 marks "issued but not yet registered". If any RGdata call below throws, DoWork
            ' ends with -2 and the completion handler reports that code together with the
            ' exception.
            RetCode = -2
            ' DoWork runs off the UI thread, so control changes are marshalled through Invoke,
            ' which waits until the UI thread has run them.
            Me.Invoke(New MethodInvoker(Sub() LabelCreateEnd.ForeColor = SystemColors.ControlText))


            '------------------------------------------------------------------------------------------
            ' レジストリへの登録を始める
            RGdata.StackString("vs", "v3")
            RGdata.StackLong("sn", SerialNumber)
            RGdata.StackString("sg", SignAlgo)

            ' 自己署名なので発行者は自分自身
            RGdata.StackLong("is", SerialNumber)

            ' The time of day is dropped, as in the other execute screens.
            RGdata.StackString("nb", CType(DateTime.Parse(NotBefore.ToString("yyyy/MM/dd 00:00:00")), String))
            ' The ToString format and DateTime.Parse both use the current culture's date
            ' separator. The CType then turns the midnight value back into a string in that
            ' culture's default format, so a time such as 15:30 is stored as 00:00:00 of the same
            ' day.
            RGdata.StackString("na", CType(DateTime.Parse(NotAfter.ToString("yyyy/MM/dd 00:00:00")), String))

            RGdata.StackString("C_", CountryName)
            RGdata.StackString("S_", StateOrProvinceName)
            If Not String.IsNullOrEmpty(LocalityName) Then
                RGdata.StackString("L_", LocalityName)
            End If
            RGdata.StackString("O_", OrganizationName)
            RGdata.StackString("CN", CommonName)

            ' 1 records the BasicConst = True that was set on the issuer. -1 is the unlimited path
            ' length, which keeps the root selectable as the issuer of an intermediate.
            RGdata.StackLong("be", 1)
            RGdata.StackLong("bp", -1)

            ' 暗号プロバイダ名称
            If (ProviderName = "Microsoft Base Cryptographic Provider v1.0") Then
                ' This repeats the issuer mapping above, including the fallback to the Base
                ' provider for unlisted names. Changing one block without the other would store a
                ' provider that differs from the one used to issue.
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

            ' The record type is set after all values are stacked. The personal-certificate screen
            ' passes "US" at the same point.
            RGdata.SetupCurrentType("RT")

            ' A Cancel pressed while sendCommand was running is seen here. The issued files stay
            ' in the serial folder, but CancelStack discards the stacked values and RetCode
            ' becomes -3.
            If BreakFlag = False Then
                RGdata.WriteStack()
                Me.Invoke(New MethodInvoker(Sub()
                                                LabelRegistEnd.ForeColor = SystemColors.ControlText
                                                LabelAllEnd.ForeColor = SystemColors.ControlText
                                            End Sub))
                ' This is the only place CheckOk becomes True, and it is reached only after
                ' WriteStack returns.
                CheckOk = True
                RetCode = 0
                ' The completion handler closes the form only after DoWork returns, so this pause
                ' keeps the finished labels on screen for one second.
                Threading.Thread.Sleep(1000)

                Call LOGdata.Logout("ルート認証局を構築しました。")
            Else
                ' キャンセルされた？
                RGdata.CancelStack()
                RetCode = -3
                Call LOGdata.Logout("ルート認証局の構築がキャンセルされました。")
            End If

        Else
            ' This runs for a sendCommand failure and also for a cancel before issuing.
            Me.Invoke(New MethodInvoker(Sub()
                                            LabelRegistEnd.Text = "… 失敗しました"
                                            LabelRegistEnd.ForeColor = SystemColors.ControlText
                                        End Sub))
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork ends, whether it returned or threw, and closes the form
    ''' on every path.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        Dim messageBoxMessage As String

        Debug.WriteLine("debug バックグラウンド処理の終了値 [" & RetCode.ToString() & "]")

        ' e.Error is set only when DoWork threw. The full exception text goes to the log and only
        ' its Message goes to the dialog.
        If e.Error IsNot Nothing Then
            Call LOGdata.Logout(e.Error.ToString())
        End If

        ' 0（成功）以外はエラー
        If Not (RetCode = 0) Then

            ' エラーメッセージを表示する
            messageBoxMessage = "ルート認証局の構築が失敗しました。"
            ' Codes seen here: -1 means an exception came before issuing, -2 means issued but
            ' registration threw, -3 means cancelled, and any other value is sendCommand's own
            ' return.
            messageBoxMessage &= "エラーコード：" & RetCode.ToString()
            If e.Error IsNot Nothing Then
                messageBoxMessage &= vbCrLf & e.Error.Message
            End If

            MessageBox.Show(messageBoxMessage, _
                              "構築の失敗", _
                              MessageBoxButtons.OK, _
                              MessageBoxIcon.Error)

            ' On success CheckOk is left as DoWork set it; on any non-zero code it is forced to
            ' False.
            CheckOk = False
        End If

        ' Closing after the dialog lets the caller read CheckOk and RetCode as final values.
        Me.Close()

    End Sub

End Class
