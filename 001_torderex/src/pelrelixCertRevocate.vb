' Writes a revoke request for one certificate to an XML file, runs the issuing tool on it and
' returns its result. The caller sets SerialNumber, ReasonCode and RevocateDate, then calls
' sendCommand. The reason code becomes a reason name, and the request file is written into the
' tool's directory under a fixed name. The tool is started with that file's path as its only
' argument and given ten minutes to finish. The return value is 0 on success, the tool's exit code
' when it fails, and 1 when the file can't be written, the tool times out or can't be started.
Imports System.IO

''' <summary>
''' Holds one certificate to revoke and passes it to the command-line issuing tool as an XML
''' request file.
''' </summary>
Public Class pelrelixCertRevocate

    ' -------------------- public property

    Public Property PelrelixExecDirectory As String

    Public Property PelrelixExecName As String

    Public Property SerialNumber As Long

    ''' <summary>
    ''' 0 is unspecified, 1 to 9 are ReasonCode1 to ReasonCode9 of CommonDefines.
    ''' </summary>
    Public Property ReasonCode As Integer

    Public Property RevocateDate As Date

    ' -------------------- public function

    Public Sub New()
        ' Paths are joined by plain concatenation, so the directory must end with a separator.
        PelrelixExecDirectory = Application.StartupPath + "/bin/"
        PelrelixExecName = "pelrelix.exe"

        SerialNumber = 0
        ReasonCode = 0
        ' A Date set to Nothing is 0001/01/01 00:00:00, and that is what is written if the caller
        ' never sets RevocateDate.
        RevocateDate = Nothing
    End Sub

    Public Function sendCommand() As Integer

        ' rc starts at 0 and stays 0 unless a step fails; a failed file write keeps the tool from
        ' running.
        Dim rc As Integer

#Region "Variable"
        Dim XmlPath As String
        Dim XmlData As New System.Collections.ArrayList
        Dim Reason As String

#End Region

        ' 失効理由の名前
        Select Case ReasonCode
            Case 1
                Reason = ReasonCode1
            Case 2
                Reason = ReasonCode2
            Case 3
                Reason = ReasonCode3
            Case 4
                Reason = ReasonCode4
            Case 5
                Reason = ReasonCode5
            Case 6
                Reason = ReasonCode6
            Case 7
                Reason = ReasonCode7
            Case 8
                Reason = ReasonCode8
            Case 9
                Reason = ReasonCode9
            ' Any code outside 1 to 9, including 0 and negative values, is sent as "unspecified".
            Case Else
                Reason = "unspecified"
        End Select

        ' The request file has a fixed name in the tool directory and is overwritten on each
        ' call; the tool takes one certificate per request.
        XmlPath = PelrelixExecDirectory + "pelrelix_RevocateCert.xml"
        XmlData.Add("<?xml version=""1.0"" encoding=""UTF-8""?>")

        XmlData.Add("<beginCertificate action=""revoke"">")
        XmlData.Add("  <certificate>")
        ' The serial is written in decimal, so serial 10001 gives
        ' <serialNumber>10001</serialNumber>.
        XmlData.Add("    <serialNumber>" + SerialNumber.ToString() + "</serialNumber>")
        XmlData.Add("    <reasonCode>" + Reason + "</reasonCode>")
        ' Written in the same JST convention as the validity of issued certificates.
        XmlData.Add("    <revocateDate timezone=""JST"">" + RevocateDate.ToString("yyyy/MM/dd HH:mm:ss") + "</revocateDate>")
        XmlData.Add("  </certificate>")
        XmlData.Add("</beginCertificate>")

        Try
            ' False replaces any request left by an earlier call, and StreamWriter's default UTF-8
            ' matches the declaration on the first line.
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

        If rc = 0 Then
            Try
                Dim prcTimeout As Integer
                Dim prcFilename As String
                Dim prcArguments As String
                Dim prcExitcode As String
                Dim prcWaitFlag As Boolean

                ' The timeout is 600000 ms, which is ten minutes.
                prcTimeout = 10 * 60 * 1000
                prcFilename = String.Format("{0}{1}", PelrelixExecDirectory, PelrelixExecName)
                ' The path is quoted so that a directory containing spaces still reaches the tool
                ' as one argument.
                prcArguments = String.Format("""{0}""", XmlPath)
                Dim prc As Process
                prc = Process.Start(prcFilename, prcArguments)

                prcWaitFlag = prc.WaitForExit(prcTimeout)
                If prcWaitFlag = True Then
                    prcExitcode = prc.ExitCode
                    If prcExitcode = 0 Then
                        Debug.WriteLine("証明書を失効しました。")
                        rc = 0
                        File.Delete(XmlPath)
                    Else
                        Debug.WriteLine("証明書の失効に失敗しました。")
                        Debug.WriteLine("終了コード " + prcExitcode.ToString())
                        ' The tool's non-zero exit code is passed back unchanged, and the request
                        ' file is kept so the logged path can be opened.
                        rc = prcExitcode

                        Dim logfile As New LogFile

                        logfile.Logout("証明書の失効に失敗しました。")
                        logfile.Logout("終了コード " + prcExitcode.ToString())
                        logfile.Logout("失効用XMLファイル " + XmlPath)

                    End If
                Else
                    Debug.WriteLine("証明書の失効でタイムアウトが発生しました。")
                    rc = 1
                    ' The process is killed and awaited before the file is deleted, so the tool no
                    ' longer has it open.
                    prc.Kill()
                    prc.WaitForExit()
                    prc.Dispose()

                    File.Delete(XmlPath)

                End If
            Catch e As Exception
                ' This is reached when, for example, the executable is missing and Process.Start
                ' throws; rc becomes 1 and the request is removed.
                Debug.WriteLine("証明書の失効に失敗しました。")
                Debug.WriteLine(e.Message)
                rc = 1

                File.Delete(XmlPath)

            End Try
        End If
#End Region

        Return rc

    End Function

End Class
