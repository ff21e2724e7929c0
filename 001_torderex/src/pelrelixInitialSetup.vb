' Builds an initialSetup request from the settings and log directory and file names, writes it
' into the tool's directory, runs the tool on it and returns the outcome. The caller sets the four
' Manage and Log properties before calling sendCommand. The return value is 0 on success, the
' tool's exit code if it fails, and 1 if the file can't be written, the tool runs past ten minutes
' or can't be started. The request file is deleted on success, on timeout and on a start error,
' but kept when the tool exits with an error.
Imports System.IO

''' <summary>
''' Holds the file settings of the command-line issuing tool and passes them to it as an
''' initialSetup request file, which creates the tool's settings and its empty store.
''' </summary>
Public Class pelrelixInitialSetup

    ' -------------------- public property

    Public Property PelrelixExecDirectory As String

    Public Property PelrelixExecName As String

    Public Property PelrelixManageDirectory As String

    Public Property PelrelixManageName As String

    Public Property PelrelixLogDirectory As String

    Public Property PelrelixLogName As String

    ' -------------------- public function

    Public Sub New()
        PelrelixExecDirectory = Application.StartupPath + "/bin/"
        PelrelixExecName = "pelrelix.exe"

        ' Nothing joins as an empty string, so any setting left unset is sent as an empty element,
        ' such as <directory></directory>.
        PelrelixManageDirectory = Nothing
        PelrelixManageName = Nothing
        PelrelixLogDirectory = Nothing
        PelrelixLogName = Nothing
    End Sub

    Public Function sendCommand() As Integer

        Dim rc As Integer

#Region "Variable"
        Dim XmlPath As String
        Dim XmlData As New System.Collections.ArrayList

#End Region

        ' The request has a fixed name in the tool directory, and each call overwrites the
        ' previous one.
        XmlPath = PelrelixExecDirectory + "pelrelix_InitialSetup.xml"
        XmlData.Add("<?xml version=""1.0"" encoding=""UTF-8""?>")

        XmlData.Add("<initialSetup>")
        XmlData.Add("  <defines>")
        XmlData.Add("    <manageFiles>")
        ' Each directory and file name is placed between the tags exactly as given.
        XmlData.Add("      <directory>" + PelrelixManageDirectory + "</directory>")
        XmlData.Add("      <filename>" + PelrelixManageName + "</filename>")
        XmlData.Add("    </manageFiles>")
        XmlData.Add("    <logFiles>")
        XmlData.Add("      <directory>" + PelrelixLogDirectory + "</directory>")
        XmlData.Add("      <filename>" + PelrelixLogName + "</filename>")
        ' The tool takes the log settings only together with a rotation; none keeps one file.
        XmlData.Add("      <rotation>none</rotation>")
        XmlData.Add("    </logFiles>")
        XmlData.Add("  </defines>")
        XmlData.Add("</initialSetup>")

        Try
            Using fs As New System.IO.StreamWriter(XmlPath, False)
                For i As Integer = 0 To XmlData.Count - 1
                    fs.WriteLine(XmlData.Item(i))
                Next
                fs.Close()
            End Using
            Debug.WriteLine("XMLファイルを作成しました。")
            Debug.WriteLine("[" + XmlPath + "]")
        Catch e As Exception
            Debug.WriteLine("XMLファイルの作成に失敗しました。")
            Debug.WriteLine("[" + XmlPath + "]")
            Debug.WriteLine(e.Message)
            rc = 1
        End Try

#Region "pelrelix"

        ' The tool runs only when the request file was written.
        If rc = 0 Then
            Try
                Dim prcTimeout As Integer
                Dim prcFilename As String
                Dim prcArguments As String
                Dim prcExitcode As String
                Dim prcWaitFlag As Boolean


                ' The limit is 10 × 60 × 1000 = 600000 ms.
                prcTimeout = 10 * 60 * 1000
                prcFilename = String.Format("{0}{1}", PelrelixExecDirectory, PelrelixExecName)
                ' The path is quoted so that spaces in the startup folder don't split it into
                ' several arguments.
                prcArguments = String.Format("""{0}""", XmlPath)
                Dim prc As Process
                prc = Process.Start(prcFilename, prcArguments)

                prcWaitFlag = prc.WaitForExit(prcTimeout)
                If prcWaitFlag = True Then
                    prcExitcode = prc.ExitCode
                    If prcExitcode = 0 Then
                        Debug.WriteLine("発行局を初期化しました。")
                        rc = 0
                        ' After a successful run, the request file is no longer needed.
                        File.Delete(XmlPath)
                    Else
                        Debug.WriteLine("発行局の初期化に失敗しました。")
                        Debug.WriteLine("終了コード " + prcExitcode.ToString())
                        ' The failing exit code is returned to the caller as it stands, and the
                        ' request file stays in place with its path written to the log.
                        rc = prcExitcode

                        Dim logfile As New LogFile

                        logfile.Logout("発行局の初期化に失敗しました。")
                        logfile.Logout("終了コード " + prcExitcode.ToString())
                        logfile.Logout("初期化用XMLファイル " + XmlPath)

                    End If
                Else
                    Debug.WriteLine("発行局の初期化でタイムアウトが発生しました。")
                    rc = 1
                    ' The timed-out process is killed and awaited before the request file is
                    ' deleted, so the file is no longer held open.
                    prc.Kill()
                    prc.WaitForExit()
                    prc.Dispose()

                    File.Delete(XmlPath)

                End If
            Catch e As Exception
                ' Start errors, such as a missing executable, end here with rc set to 1.
                Debug.WriteLine("発行局の初期化に失敗しました。")
                Debug.WriteLine(e.Message)
                rc = 1

                File.Delete(XmlPath)

            End Try
        End If
#End Region

        Return rc

    End Function

End Class
