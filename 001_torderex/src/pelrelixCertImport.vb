' Writes an XML certificate-import request built from the public properties, runs an external
' executable on it, and returns an integer status. sendCommand writes the request into the
' executable's directory. It then starts the executable with the request path as its argument and
' waits up to ten minutes. It returns 0 on success, passes back the command's own nonzero exit
' code, and returns 1 for a write failure, launch failure or timeout. Once the command has been
' attempted, the request file is deleted whatever the result.
Imports System.IO
Imports System.Security

Public Class pelrelixCertImport

    ''' <summary>
    ''' Paths are formed by plain concatenation, so this value must end with a separator.
    ''' </summary>
    Public Property PelrelixExecDirectory As String = Application.StartupPath & "/bin/"
    Public Property PelrelixExecName As String = "pelrelix.exe"
    Public Property CertFilename As String = Nothing
    Public Property CertExtend As String = Nothing
    Public Property CertPassword As String = Nothing
    Public Property JPKIused As Boolean = False

    Public Function sendCommand() As Integer
        ' The default of 0 is what lets the command step run when writing succeeds.
        Dim result As Integer
        Dim pelrelix As String
        Dim cmdlines As New ArrayList

        '入力用ファイル名の設定
        pelrelix = PelrelixExecDirectory & "pelrelix_ImportCert.xml"

        ' XMLファイルの作成
        cmdlines.Add("<?xml version=""1.0"" encoding=""UTF-8""?>")
        cmdlines.Add("<beginCertificate action=""import"">")
        cmdlines.Add("  <input>")
        ' Escape keeps quotes, ampersands and angle brackets in the values from breaking the XML
        ' markup.
        cmdlines.Add("    <filename extend=""" & SecurityElement.Escape(CertExtend) & """>" & SecurityElement.Escape(CertFilename) & "</filename>")
        ' An empty or unset password leaves out the password element entirely.
        If Not String.IsNullOrEmpty(CertPassword) Then
            cmdlines.Add("    <password>" & SecurityElement.Escape(CertPassword) & "</password>")
        End If
        cmdlines.Add("  </input>")
        If JPKIused Then
            cmdlines.Add("  <subjectPrivatekey key=""apply"">")
            cmdlines.Add("    <cryptographicProviderNames ProviderType=""PROV_RSA_FULL"">")
            cmdlines.Add("      JPKI Crypto Service Provider")
            cmdlines.Add("    </cryptographicProviderNames>")
            cmdlines.Add("    <HSMtype>JPKI</HSMtype>")
            cmdlines.Add("  </subjectPrivatekey>")
        End If
        cmdlines.Add("</beginCertificate>")
        Try
            '1行ずつ書き込む
            Using objWriter As New StreamWriter(pelrelix, False)
                For i As Integer = 0 To cmdlines.Count - 1
                    objWriter.WriteLine(cmdlines(i))
                Next
                objWriter.Close()
            End Using
            Debug.WriteLine("XMLファイルを作成しました。")
            Debug.WriteLine("[" + pelrelix + "]")
        Catch ex As Exception
            Debug.WriteLine("XMLファイルの作成に失敗しました。")
            Debug.WriteLine("[" + pelrelix + "]")
            Debug.WriteLine(ex.Message)
            result = 1  '異常終了
        End Try

        'PKIコマンドを実行する
        If (result = 0) Then
            Dim exitCode As String
            Dim p As Process = Nothing
            Try
                Dim timeout As Integer = 600000  ' タイムアウト設定 10分(600,000 ミリ秒)
                Dim cmd As String = String.Format("{0}{1}", PelrelixExecDirectory, PelrelixExecName)
                ' Quoting keeps a path containing spaces as a single argument.
                Dim arg As String = String.Format("""{0}""", pelrelix)
                p = Process.Start(cmd, arg)
                Dim isExited As Boolean = p.WaitForExit(timeout)
                If (isExited) Then
                    ' The exit code passes through a String, so an exit code of 3 becomes "3" and
                    ' converts back to 3 when assigned to result.
                    exitCode = p.ExitCode
                    If (exitCode = 0) Then
                        Debug.WriteLine("証明書を発行しました。")
                        result = 0
                    Else
                        'pia コマンドの異常終了
                        Debug.WriteLine("証明書の発行に失敗しました。")
                        Debug.WriteLine("終了コード " & exitCode.ToString())
                        result = exitCode   'コマンドが返してきた値を呼出元に通知する
                    End If
                Else
                    ' タイムアウト発生。
                    Debug.WriteLine("証明書の発行でタイムアウトが発生しました。")
                    ' Waiting after Kill ensures the process has ended before it is disposed and
                    ' its request file is deleted.
                    p.Kill()
                    p.WaitForExit()
                    result = 1  'タイムアウトは1で代用する
                End If
            Catch ex As Exception
                ' コマンド実行失敗(ファイルが存在しないなど)
                Debug.WriteLine("証明書の発行に失敗しました。")
                Debug.WriteLine(ex.Message)
                result = 1  '異常終了
            Finally
                If p IsNot Nothing Then p.Dispose()
                ' The request file holds the password, so it is removed whatever the outcome.
                Try
                    ' Only failures to delete are logged, and they do not change the result.
                    File.Delete(pelrelix)
                Catch ex As Exception
                    Debug.WriteLine(ex.Message)
                End Try
            End Try
        End If

        ' A command that itself exits with 1 cannot be told apart from a timeout or launch
        ' failure.
        Return result
    End Function

End Class
