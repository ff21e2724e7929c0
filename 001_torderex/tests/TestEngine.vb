''' <summary>
''' The engine for the tests: a copy of the pelrelix.exe that the torderex build puts in its bin
''' folder, initialised as Form1's first start does.
''' </summary>
Friend Module TestEngine

    ''' <summary>
    ''' &lt;tests&gt;/bin/&lt;config&gt;/net48 -> &lt;src&gt;/bin/&lt;config&gt;/net48/bin/pelrelix.exe
    ''' </summary>
    Friend Function EnginePath() As String
        Dim net As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Return Path.Combine(net.Parent.Parent.Parent.Parent.FullName, "src", "bin", net.Parent.Name, net.Name, "bin", "pelrelix.exe")
    End Function

    ''' <summary>
    ''' Copies the engine and the library it loads into the folder bin (ending in "/").
    ''' </summary>
    Friend Sub CopyEngine(ByVal bin As String)
        Dim engine As String = EnginePath()
        Directory.CreateDirectory(bin)
        File.Copy(engine, bin + "pelrelix.exe")
        File.Copy(Path.Combine(Path.GetDirectoryName(engine), "BouncyCastle.Cryptography.dll"), bin + "BouncyCastle.Cryptography.dll")
    End Sub

    ''' <summary>
    ''' Sends the engine in bin the initialSetup request that Form1's first start sends.
    ''' </summary>
    Friend Sub InitialSetup(ByVal bin As String)
        Dim init As New torderex.pelrelixInitialSetup
        init.PelrelixExecDirectory = bin
        init.PelrelixExecName = "pelrelix.exe"
        init.PelrelixManageDirectory = "/files/"
        init.PelrelixManageName = "Serial.db"
        init.PelrelixLogDirectory = "/log/"
        init.PelrelixLogName = "torderex.log"
        Assert.Equal(0, init.sendCommand())
    End Sub

    ''' <summary>
    ''' Runs openssl in dir and checks its exit code; returns what it printed, its errors last.
    ''' </summary>
    Friend Function Openssl(ByVal dir As String, ByVal args As String, Optional ByVal exitCode As Integer = 0) As String
        Dim psi As New ProcessStartInfo("openssl", args)
        psi.WorkingDirectory = dir
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Using p As Process = Process.Start(psi)
            Dim output As String = p.StandardOutput.ReadToEnd()
            Dim errors As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            Assert.Equal(exitCode, p.ExitCode)
            Return output + errors
        End Using
    End Function

End Module
