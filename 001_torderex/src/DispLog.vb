Public Class DispLog

    ''' <summary>
    ''' 表示するログファイルのパス（呼び出し側が LOGdata.LogDirectory + LOGdata.LogName を設定する）
    ''' </summary>
    Public LogFilename As String

    ''' <summary>
    ''' フォームの読み込み時にログファイルの内容を表示します。
    ''' </summary>
    Private Sub DispLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug ログを表示します。")
        ' LogFile writes with StreamWriter's default UTF-8, so the file is read the same way.
        If IO.File.Exists(LogFilename) Then
            TextBoxLog.Text = IO.File.ReadAllText(LogFilename)
        Else
            TextBoxLog.Text = ""
        End If
        ' 最新の行が見えるように末尾へ移動する
        TextBoxLog.SelectionStart = TextBoxLog.TextLength
        TextBoxLog.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' OKボタンを押されたときに自画面を閉じます。
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Close()
    End Sub
End Class
