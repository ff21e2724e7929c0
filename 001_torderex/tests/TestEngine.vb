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

End Module
