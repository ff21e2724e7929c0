''' <summary>
''' Issues a certificate revocation list on a background worker and records it through RGdata. Load
''' resets CheckOk, RetCode and the cancel flag and hides the progress labels, and Shown starts the
''' worker at once. The worker makes the target folder and has pelrelixX509crl write the .crl file.
''' It then stacks the list's fields and writes them unless cancel was pressed. The completion
''' handler reports any nonzero RetCode and closes the form.
''' </summary>
Public Class CreateX509crl03

    '------------------------------------------------------------------------
    '   失効リストを作成する
    '
    '
    '           入力 PelrelixExecDirectory   pelrelix.exeのディレクトリ
    '               PelrelixCertDirectoryBase  失効リストが作成されるディレクトリ
    '               SerialNumber             失効リストのシリアル番号（CRL番号）
    '               Issuer                   発行する認証局のシリアル番号
    '                          終了値 RetCode
    '                                   0     正常終了
    '                             正の値　　　pelrelix.exeのエラー
    '                             負の値　　　torderex側のエラー
    '------------------------------------------------------------------------
    Public RGdata As RegistData
    Public PelrelixExecDirectory As String
    Public PelrelixExecName As String
    ''' <summary>
    ''' No separator is added between this and the folder name, so it needs a trailing separator for
    ''' the list to land inside that folder.
    ''' </summary>
    Public PelrelixCertDirectoryBase As String
    Public SerialNumber As Long
    Public Issuer As Long
    Public SignAlgo As String
    Public ThisUpdate As Date
    Public NextUpdate As Date
    ''' <summary>
    ''' 作成した失効リストのファイル名（終了画面で表示する）
    ''' </summary>
    Public CrlFilename As String
    ''' <summary>
    ''' True only when the list was issued and recorded.
    ''' </summary>
    Public CheckOk As Boolean
    ''' <summary>
    ''' Ends as 0 on success, -3 on cancel, -2 if recording threw, otherwise the sendCommand code.
    ''' </summary>
    Public RetCode As Integer

    ''' <summary>
    ''' Set on the UI thread by Cancel and read by the worker before sendCommand and again before
    ''' WriteStack.
    ''' </summary>
    Private BreakFlag As Boolean
    Private LOGdata As LogFile

    ' load （ 失効リストを作成するフォームロード処理 ）
    Private Sub CreateX509crl03_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Debug.WriteLine("debug 失効リストの実行画面クラスが作成されました。")

        ' 初期処理
        CheckOk = False
        ' -1 survives only if the worker stops before assigning a code, for example when creating
        ' the folder throws.
        RetCode = -1

        ' 処理中の文字を無色化する
        LabelCreateEnd.ForeColor = System.Drawing.SystemColors.Control
        LabelRegistEnd.ForeColor = System.Drawing.SystemColors.Control
        LabelAllEnd.ForeColor = System.Drawing.SystemColors.Control

        ' キャンセルボタンフラグ
        BreakFlag = False

        ' ログファイル操作クラス
        LOGdata = New LogFile
    End Sub

    ' Shown （ 失効リストを作成するフォーム表示処理 ）
    Private Sub CreateX509crl03_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Debug.WriteLine("debug 失効リストの実行画面クラスが表示されました。")

        ' 失効リストの作成 バックグラウンドスレッド処理の開始
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ' キャンセルボタン押下処理
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 失効リストの実行画面で〔キャンセル〕が押されました。")
        CheckOk = False
        ' A press during sendCommand does not stop pelrelix.exe; it only makes the worker skip the
        ' registry write afterwards.
        BreakFlag = True
    End Sub

    ' BackgroundWorkder1 （ 失効リストを作成するバックグラウンド処理 ）
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Debug.WriteLine("debug 失効リストのバックグラウンド処理を開始します。")

        Dim DirInfoData As IO.DirectoryInfo
        Dim crlClass As New pelrelixX509crl

        ' シリアル番号を文字列に直す（証明書と同じフォルダ名の付け方）
        Dim SerialString As String
        ' The folder is named from the list's own serial, not the issuer: 42 gives "0042", 123456
        ' gives "00123456".
        If SerialNumber < 10000L Then
            SerialString = SerialNumber.ToString("D4")
        ElseIf SerialNumber < 100000000L Then
            SerialString = SerialNumber.ToString("D8")
        Else
            SerialString = SerialNumber.ToString("D64")
        End If

        ' 書き込み先のシリアルフォルダが無ければ作っておく
        DirInfoData = New IO.DirectoryInfo(PelrelixCertDirectoryBase & SerialString)
        If Not DirInfoData.Exists Then
            DirInfoData.Create()
            Debug.WriteLine("ディレクトリ" & PelrelixCertDirectoryBase & SerialString & "を作成しました。")
        End If
        ' Set before the cancel check, so it holds a path even when no file was written.
        CrlFilename = PelrelixCertDirectoryBase & SerialString & "/" & SerialNumber.ToString() & ".crl"

        ' 失効リスト出力オブジェクトの準備
        crlClass.PelrelixExecDirectory = PelrelixExecDirectory
        crlClass.PelrelixExecName = PelrelixExecName
        crlClass.SerialNumber = SerialNumber
        crlClass.SignatureAlgorithm = SignAlgo
        crlClass.Issuer = Issuer
        crlClass.ThisUpdate = ThisUpdate
        crlClass.NextUpdate = NextUpdate
        crlClass.CrlFilename = CrlFilename

        ' pelrelix.exeの起動
        If BreakFlag = False Then
            ' 0 means the list was written; any other value is kept and shown by the completion
            ' handler.
            RetCode = crlClass.sendCommand()
            Debug.WriteLine("debug 発行局もどり値 [" & RetCode.ToString() & "]")

            LOGdata.Logout("--------------------------------------------------------------------------------")
            If RetCode = 0 Then
                LOGdata.Logout("失効リストを作成しました。")
            Else
                LOGdata.Logout("失効リストの作成に失敗しました。")
            End If
            LOGdata.Logout("失効リストのシリアル番号 " & SerialNumber.ToString())
        Else
            RetCode = -3
            LOGdata.Logout("失効リストの作成がキャンセルされました。")
        End If

        If RetCode = 0 Then

            ' 実行中処理の終了マーク
            RetCode = -2
            ' DoWork runs off the UI thread, so label changes go through Invoke.
            Me.Invoke(New MethodInvoker(Sub() LabelCreateEnd.ForeColor = System.Drawing.SystemColors.ControlText))

            ' 失効リストの軌跡へ記録する
            RGdata.StackString("vs", "v2")
            RGdata.StackLong("sn", SerialNumber)
            RGdata.StackString("sg", SignAlgo)
            RGdata.StackLong("is", Issuer)
            ' ToString formats these dates by the current culture and keeps the time of day.
            RGdata.StackString("rt", ThisUpdate.ToString())
            RGdata.StackString("rn", NextUpdate.ToString())
            RGdata.SetupCurrentType("CR")

            ' キャンセルボタン が押されていなかったとき 書き込み実行
            If BreakFlag = False Then
                RGdata.WriteStack()
                Me.Invoke(New MethodInvoker(Sub()
                                                LabelRegistEnd.ForeColor = System.Drawing.SystemColors.ControlText
                                                LabelAllEnd.ForeColor = System.Drawing.SystemColors.ControlText
                                            End Sub))
                CheckOk = True
                RetCode = 0
                ' Keeps the finished labels visible for a second, because the completion handler
                ' closes the form at once.
                System.Threading.Thread.Sleep(1000)

                LOGdata.Logout("失効リストを登録しました。")
            Else
                ' The .crl file written above stays on disk; only the record is dropped.
                RGdata.CancelStack()
                RetCode = -3
                LOGdata.Logout("失効リストの登録がキャンセルされました。")
            End If
        Else
            ' After a failure or a cancel before recording, LabelAllEnd stays hidden.
            Me.Invoke(New MethodInvoker(Sub()
                                            LabelRegistEnd.Text = "… 失敗しました"
                                            LabelRegistEnd.ForeColor = System.Drawing.SystemColors.ControlText
                                        End Sub))
        End If
    End Sub

    ' BackgroundWorkder1 （ 失効リストを作成するバックグラウンド処理の終了 ）
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        Debug.WriteLine("debug バックグラウンド処理の終了値 [" & RetCode.ToString() & "]")

        ' An exception from the worker is logged in full; its message is added to the dialog only
        ' when RetCode is also nonzero.
        If e.Error IsNot Nothing Then
            Call LOGdata.Logout(e.Error.ToString())
        End If

        ' 終了値を回収する
        If RetCode <> 0 Then
            ' Any nonzero code, including -3 for cancel, is shown as a failure.
            Dim msg As String = "失効リストの作成が失敗しました。"
            msg += "エラーコード：" & RetCode.ToString()
            If e.Error IsNot Nothing Then
                msg += vbCrLf & e.Error.Message
            End If
            MessageBox.Show(msg, "作成の失敗", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CheckOk = False
        End If

        ' 実行画面を閉じる
        Me.Close()
    End Sub

End Class
