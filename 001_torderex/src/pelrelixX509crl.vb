Imports System.IO

''' <summary>
''' Holds the settings for one revocation list and passes them to the command-line issuing tool
''' as an XML request file.
''' </summary>
Public Class pelrelixX509crl

    ' -------------------- public property

    Public Property PelrelixExecDirectory As String

    ''' <summary>
    ''' File name of the tool; sendCommand joins it straight onto PelrelixExecDirectory with no
    ''' separator.
    ''' </summary>
    Public Property PelrelixExecName As String

    ''' <summary>
    ''' CRL番号（失効リストのシリアル番号）
    ''' </summary>
    Public Property SerialNumber As Long

    Public Property SignatureAlgorithm As String

    ''' <summary>
    ''' Serial number of the signing authority, written as its decimal text in the issuer element of
    ''' the request.
    ''' </summary>
    Public Property Issuer As Long

    ''' <summary>
    ''' Formatted as yyyy/MM/dd HH:mm:ss with a JST timezone attribute; the Date value itself is not
    ''' converted between time zones.
    ''' </summary>
    Public Property ThisUpdate As Date

    Public Property NextUpdate As Date

    ''' <summary>
    ''' 出力する失効リストのファイル名（フルパス）
    ''' </summary>
    Public Property CrlFilename As String

    ' -------------------- public function

    Public Sub New()
        ' The trailing "/" is needed because file names are appended directly to this
        ' directory.
        PelrelixExecDirectory = Application.StartupPath + "/bin/"
        PelrelixExecName = "pelrelix.exe"

        SerialNumber = 0
        SignatureAlgorithm = Nothing
        Issuer = 0
        ' Nothing for a Date is its minimum value, so a caller that never sets the update times
        ' sends 0001/01/01 00:00:00.
        ThisUpdate = Nothing
        NextUpdate = Nothing
        CrlFilename = Nothing
    End Sub

    ''' <summary>
    ''' Returns 0 on success, 1 if the XML cannot be written, the tool times out or an exception
    ''' is raised, and otherwise the tool's own non-zero exit code.
    ''' </summary>
    Public Function sendCommand() As Integer

        ' rc keeps the Integer default of 0 until a step fails; the tool is started only while it
        ' is still 0.
        Dim rc As Integer

#Region "Variable"
        Dim XmlPath As String
        Dim XmlData As New System.Collections.ArrayList

#End Region

        ' The request sits beside the tool under a fixed name, so each call overwrites the
        ' previous request file.
        XmlPath = PelrelixExecDirectory + "pelrelix_X509crl.xml"
        XmlData.Add("<?xml version=""1.0"" encoding=""UTF-8""?>")

        XmlData.Add("<beginX509crl action=""issue"">")
        XmlData.Add("  <list>")
        XmlData.Add("    <version>v2</version>")
        ' The tool requires the issuer's own algorithm here.
        XmlData.Add("    <signatureAlgorithm>" + SignatureAlgorithm + "</signatureAlgorithm>")
        XmlData.Add("    <issuer>" + Issuer.ToString() + "</issuer>")
        ' Written in the same JST convention as the validity of issued certificates.
        XmlData.Add("    <thisUpdate timezone=""JST"">" + ThisUpdate.ToString("yyyy/MM/dd HH:mm:ss") + "</thisUpdate>")
        XmlData.Add("    <nextUpdate timezone=""JST"">" + NextUpdate.ToString("yyyy/MM/dd HH:mm:ss") + "</nextUpdate>")
        XmlData.Add("    <subject />")
        XmlData.Add("    <extensions>")
        XmlData.Add("      <authorityKeyIdentifier>")
        XmlData.Add("        <issuerKeyHash method=""SHA-1"" />")
        XmlData.Add("      </authorityKeyIdentifier>")
        ' The list's own sequence number goes into the cRLNumber extension, not into the issuer
        ' element.
        XmlData.Add("      <cRLNumber>" + SerialNumber.ToString() + "</cRLNumber>")
        XmlData.Add("    </extensions>")
        XmlData.Add("  </list>")
        XmlData.Add("  <output>")
        XmlData.Add("    <filename>" + CrlFilename + "</filename>")
        XmlData.Add("  </output>")
        XmlData.Add("</beginX509crl>")

        Try
            ' False truncates any existing file; StreamWriter's default encoding is UTF-8,
            ' matching the declaration on the first line.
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

                ' Ten minutes in milliseconds: 10 × 60 × 1000 = 600000.
                prcTimeout = 10 * 60 * 1000
                prcFilename = String.Format("{0}{1}", PelrelixExecDirectory, PelrelixExecName)
                ' The path is quoted so a startup folder containing spaces reaches the tool as one
                ' argument.
                prcArguments = String.Format("""{0}""", XmlPath)
                Dim prc As Process
                prc = Process.Start(prcFilename, prcArguments)

                ' WaitForExit returns False when the timeout passes first; the exit code is read
                ' only after a real exit.
                prcWaitFlag = prc.WaitForExit(prcTimeout)
                If prcWaitFlag = True Then
                    prcExitcode = prc.ExitCode
                    If prcExitcode = 0 Then
                        Debug.WriteLine("失効リストを発行しました。")
                        rc = 0
                        File.Delete(XmlPath)
                    Else
                        Debug.WriteLine("失効リストの発行に失敗しました。")
                        Debug.WriteLine("終了コード " + prcExitcode.ToString())
                        ' On a non-zero exit the request file is kept and its path is logged,
                        ' unlike success, timeout and exception, which all delete it.
                        rc = prcExitcode

                        Dim logfile As New LogFile

                        logfile.Logout("失効リストの発行に失敗しました。")
                        logfile.Logout("終了コード " + prcExitcode.ToString())
                        logfile.Logout("発行用XMLファイル " + XmlPath)

                    End If
                Else
                    Debug.WriteLine("失効リストの発行でタイムアウトが発生しました。")
                    rc = 1
                    ' Kill is followed by WaitForExit so the process has ended before the request
                    ' file it was reading is deleted.
                    prc.Kill()
                    prc.WaitForExit()
                    prc.Dispose()

                    File.Delete(XmlPath)

                End If
            Catch e As Exception
                Debug.WriteLine("失効リストの発行に失敗しました。")
                Debug.WriteLine(e.Message)
                ' Also reached when Process.Start itself fails, for example when no executable is
                ' found at prcFilename.
                rc = 1

                File.Delete(XmlPath)

            End Try
        End If
#End Region

        Return rc

    End Function

End Class
