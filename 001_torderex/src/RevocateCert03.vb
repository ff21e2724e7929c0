''' <summary>
''' Revokes a list of certificates on a background worker, records each revocation, and shows
''' progress through three labels and an error dialog. Shown starts BackgroundWorker1, and DoWork
''' loops over SerialNumber. For each serial it calls pelrelixCertRevocate.sendCommand, then
''' RGdata.SetRevocate and WriteStack, and it stops at the first failure or cancel. The Cancel
''' button only sets BreakFlag, which DoWork checks before each command and again before each write,
''' so a command that is already running still finishes. RunWorkerCompleted reads the shared RetCode
''' to decide whether to show the error dialog, then closes the form.
''' </summary>
Public Class RevocateCert03

    '------------------------------------------------------------------------
    '   証明書失効を作成する
    '
    '
    '           入力 RGdata.Devidename    作成するデバイス名称
    '               PelrelixExecDirectory   pelrelixCertForm.exeディレクト
    '               PelrelixCertDirectoryBase  証明書が作成されるディレクトリ
    '               RGdata.DeviceId      デバイスID
    '               RGdata.DeviceType    デバイスの種別
    '                          終了値 RetCode
    '                                   0     正常終了
    '                             正の値　　　IssuerError.exeのエラー
    '                             負の値　　　k9pca側のエラー
    '------------------------------------------------------------------------
    Public RGdata As RegistData
    Public PelrelixExecDirectory As String
    Public PelrelixExecName As String
    Public PelrelixCertDirectoryBase As String
    ''' <summary>
    ''' Each item must convert to Int64, because it is passed to sendCommand with CType and to
    ''' SetRevocate with CLng.
    ''' </summary>
    Public SerialNumber As System.Collections.ArrayList
    Public Issuer As Long
    ''' <summary>
    ''' Only values below 6 reach the revocation command, but SetRevocate still receives the value
    ''' as given.
    ''' </summary>
    Public ReasonCode As Integer
    Public RevocateDate As Date
    ''' <summary>
    ''' True only after at least one serial has been both revoked and written; a cancel or a nonzero
    ''' final RetCode forces it back to False.
    ''' </summary>
    Public CheckOk As Boolean
    ''' <summary>
    ''' Holds the code of the last serial processed: the sendCommand result, -2 while recording, -3
    ''' after a cancel, or 0 once written.
    ''' </summary>
    Public RetCode As Integer

    Private BreakFlag As Boolean
    Private LOGdata As LogFile

    ' load （ 失効を作成するフォームロード処理 ）
    Private Sub RevocateCert03_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' ログ出力
        Debug.WriteLine("debug 証明書の失効の実行画面クラスが作成されました。")


        ' 初期処理
        CheckOk = False
        ' Stays at -1 if SerialNumber is empty, because the loop never runs, and the completion
        ' handler then reports error code -1.
        RetCode = -1

        ' 証明書作成処理中の文字を無色化する
        LabelCreateEnd.ForeColor = System.Drawing.SystemColors.Control
        ' Setting the text color to the control background hides the labels; the worker reveals
        ' each one by switching it to ControlText.
        LabelRegistEnd.ForeColor = System.Drawing.SystemColors.Control
        LabelAllEnd.ForeColor = System.Drawing.SystemColors.Control

        ' キャンセルボタンフラグ
        BreakFlag = False

        ' ログファイル操作クラス
        LOGdata = New LogFile
    End Sub

    ' Shown （ 失効を作成するフォーム表示処理 ）
    Private Sub RevocateCert03_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' ログ出力
        Debug.WriteLine("debug 証明書の失効の実行画面クラスが表示されました。")

        ' 証明書の失効 バックグラウンドスレッド処理の開始
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ' キャンセルボタン押下処理
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' ログ出力
        Debug.WriteLine("debug 証明書の失効の実行画面で〔キャンセル〕が押されました。")
        CheckOk = False
        ' Cancel does not stop the worker directly; it only raises the flag that the loop checks,
        ' so the form still closes from RunWorkerCompleted.
        BreakFlag = True
    End Sub

    ' BackgroundWorkder1 （ 失効を作成するバックグラウンド処理 ）
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' ログ出力
        Debug.WriteLine("debug 証明書の失効のバックグラウンド処理を開始します。")

        ' 証明書の失効出力オブジェクトの準備
        Dim revocateClass As New pelrelixCertRevocate
        revocateClass.PelrelixExecDirectory = PelrelixExecDirectory
        revocateClass.PelrelixExecName = PelrelixExecName

        ' 証明書の失効出力処理用にパラメータ切り出し（失効リスト）
        Dim i As Integer
        For i = 0 To SerialNumber.Count - 1

            ' work項目を初期化
            RetCode = -1

            ' 証明書の失効出力オブジェクトへシリアル番号を設定
            revocateClass.SerialNumber = CType(SerialNumber.Item(i), Int64)

            ' 証明書の失効出力オブジェクトへ失効事由を設定
            If ReasonCode < 6 Then
                ' For 6 or more, the command keeps whatever reason code it already had.
                revocateClass.ReasonCode = ReasonCode
            End If

            ' 証明書の失効出力オブジェクトへ失効日付を設定
            revocateClass.RevocateDate = RevocateDate

            ' pelrelixCertRevocate.exeの起動
            If BreakFlag = False Then
                RetCode = revocateClass.sendCommand()
                Debug.WriteLine("debug 発行局もどり値 [" & RetCode.ToString() & "]")

                ' ログ出力
                LOGdata.Logout("--------------------------------------------------------------------------------")
                ' Only 0 is logged as success, so a 43042 result is logged as a failure even
                ' though the loop goes on to record that serial.
                If RetCode = 0 Then
                    LOGdata.Logout("証明書を失効しました。")
                    LOGdata.Logout("証明書のシリアル番号 " & SerialNumber.Item(i).ToString)
                Else
                    LOGdata.Logout("証明書の失効に失敗しました。")
                    LOGdata.Logout("証明書のシリアル番号 " & SerialNumber.Item(i).ToString)
                End If
            Else
                ' ログ出力
                RetCode = -3
                LOGdata.Logout("証明書の失効がキャンセルされました。")
                LOGdata.Logout("証明書のシリアル番号 " & SerialNumber.Item(i).ToString)
                Exit For
            End If

            ' 失敗ならば終了する
            If RetCode = 0 Or RetCode = 43042 Then
                'エラー以外の場合
            Else
                ' DoWork runs off the UI thread, so controls are changed through Invoke; any code
                ' other than 0 or 43042 marks a failure and skips the remaining serials.
                Me.Invoke(New MethodInvoker(Sub()
                                                LabelRegistEnd.Text = "… 失敗しました"
                                                LabelRegistEnd.ForeColor = System.Drawing.SystemColors.ControlText
                                            End Sub))
                Exit For
            End If

            ' 実行中処理の終了マーク
            RetCode = -2
            ' If SetRevocate or WriteStack throws, RetCode stays -2 and is reported with the
            ' exception's message.
            Me.Invoke(New MethodInvoker(Sub() LabelCreateEnd.ForeColor = System.Drawing.SystemColors.ControlText))

            ' 証明書の軌跡へ記録する
            RGdata.SetRevocate(CLng(SerialNumber.Item(i)), ReasonCode, RevocateDate)

            ' レジストリの書き込み
            ' キャンセルボタン が押されていなかったとき 書き込み実行
            If BreakFlag = False Then
                RGdata.WriteStack()
                Me.Invoke(New MethodInvoker(Sub()
                                                LabelRegistEnd.ForeColor = System.Drawing.SystemColors.ControlText
                                                LabelAllEnd.ForeColor = System.Drawing.SystemColors.ControlText
                                            End Sub))
                CheckOk = True
                ' Overwrites a 43042 from sendCommand, so the completion handler sees success for
                ' that serial.
                RetCode = 0
                ' ログ出力
                LOGdata.Logout("証明書が失効したことを登録しました。")
                LOGdata.Logout("証明書のシリアル番号 " & SerialNumber.Item(i).ToString)
            Else
                ' キャンセル が押されていたとき 書き込み キャンセル
                RGdata.CancelStack()
                ' Example: if Cancel is pressed while the second command runs, that serial is
                ' still revoked and passed to SetRevocate, but the stack is cancelled here and -3
                ' is reported.
                RetCode = -3
                ' ログ出力
                LOGdata.Logout("証明書の失効登録がキャンセルされました。。")
                LOGdata.Logout("証明書のシリアル番号 " & SerialNumber.Item(i).ToString)
                Exit For
            End If
        Next
        ' 終了表示の設定
        If RetCode = 0 Then
            ' 正常終了
            System.Threading.Thread.Sleep(1000)
        End If
    End Sub

    ' BackgroundWorkder1 （ 失効を作成するバックグラウンド処理背景処理の終了 ）
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        ' ログ出力
        Debug.WriteLine("debug バックグラウンド処理の終了値 [" & RetCode.ToString() & "]")

        ' Runs on the UI thread after DoWork ends, including when it threw, and the full exception
        ' is logged.
        If e.Error IsNot Nothing Then
            Call LOGdata.Logout(e.Error.ToString())
        End If

        ' 終了値を回収する
        If RetCode <> 0 Then
            Dim msg As String = "証明書の失効が失敗しました。"
            msg += "エラーコード：" & RetCode.ToString()
            If e.Error IsNot Nothing Then
                msg += vbCrLf & e.Error.Message
            End If
            MessageBox.Show(msg, "失効の失敗", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' 失敗した単独ダイアログ表示
            CheckOk = False
        End If

        ' 入力ダイアログを閉じる
        Me.Close()
    End Sub

End Class
