' Appends timestamped lines to a log file. The constructor settles the directory and file name,
' using Form1's values when Form1.LogName is set, and Logout writes one line per call, creating
' the directory on first use.
Imports System.IO

Public Class LogFile
    '----メンバー変数-------------------------------------------------------------------------
    Public Property LogDirectory As String
    Public Property LogName As String

    '----コンストラクタ-----------------------------------------------------------------------
    Sub New()
        Debug.WriteLine("LogFileクラスが作成されました。")
        '----初期設定-----------------
        LogDirectory = Application.StartupPath + "/bin/log/"
        LogName = "torderex.log"
        ' Form1's directory is taken together with its name, so Form1.LogDirectory must end with a
        ' separator.
        If Not String.IsNullOrEmpty(Form1.LogName) Then
            LogDirectory = Form1.LogDirectory
            LogName = Form1.LogName
        End If
        '----デバッグ表示-------------
        Debug.WriteLine("LogDirectory      [" + LogDirectory + "]")
        Debug.WriteLine("LogName           [" + LogName + "]")
    End Sub

    '----ログ出力-----------------------------------------------------------------------------
    Public Sub Logout(LogMsg As String)
        Dim LogDirInfo As New DirectoryInfo(LogDirectory)

        If Not LogDirInfo.Exists Then
            LogDirInfo.Create()
            Debug.WriteLine("ディレクトリ" + LogDirectory + "を作成しました。")
        End If
        'ログ出力
        Dim ProcId As Integer = Process.GetCurrentProcess.Id
        ' Line format is "yyyy/MM/dd HH:mm:ss (pid) message". The process id tells apart lines
        ' from separate running instances.
        Dim writeStr As String = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss (") + ProcId.ToString + ") " + LogMsg
        Dim FullLogPath As String = LogDirectory + LogName
        ' Opened in append mode and closed after each line, so nothing stays buffered between
        ' calls.
        Dim sw As New StreamWriter(FullLogPath, True)
        sw.WriteLine(writeStr)
        sw.Close()
    End Sub
End Class
