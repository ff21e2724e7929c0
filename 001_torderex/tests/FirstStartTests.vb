Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' The first start (Form1_Load with the terms and setup dialogs answered as a user would), the
''' record the tree is drawn from, and the root authority through its execute screen. Form1 keeps
''' its files beside the program (Application.StartupPath, here the test host's folder), so the two
''' start tests put a copy of the engine in its bin folder and remove what they made there.
''' </summary>
Public Class FirstStartTests
    Implements IDisposable

    Private ReadOnly startup As String = Application.StartupPath
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "torderex-" + Guid.NewGuid().ToString("N"))

    Public Sub New()
        Cleanup()
        Directory.CreateDirectory(Path.Combine(startup, "bin"))
        File.Copy(EnginePath(), Path.Combine(startup, "bin", "pelrelix.exe"), True)
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Cleanup()
        File.Delete(Path.Combine(startup, "bin", "pelrelix.exe"))
        Directory.Delete(dir, True)
    End Sub

    Private Sub Cleanup()
        For Each made As String In {Path.Combine(startup, "files"), Path.Combine(startup, "bin", "files")}
            If Directory.Exists(made) Then Directory.Delete(made, True)
        Next
    End Sub

    ''' <summary>
    ''' Shows a new main window; while its Load runs, the terms are agreed or declined and the
    ''' setup is confirmed with its proposed serials. Returns the window and the dialogs it showed.
    ''' </summary>
    Private Function StartProgram(ByVal agree As Boolean, ByVal shown As List(Of String)) As torderex.Form1
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If TypeOf f Is torderex.FirstCond Then
                        shown.Add("FirstCond")
                        Dim cond = DirectCast(f, torderex.FirstCond)
                        If agree Then
                            cond.RadioButtonAgree.Checked = True
                            cond.ButtonOK.PerformClick()
                        Else
                            cond.ButtonCancel.PerformClick()
                        End If
                    ElseIf TypeOf f Is torderex.FirstSetup Then
                        shown.Add("FirstSetup")
                        DirectCast(f, torderex.FirstSetup).ButtonOK.PerformClick()
                    End If
                Next
            End Sub
        answer.Start()
        Dim main As New torderex.Form1
        main.Show()
        answer.Stop()
        Return main
    End Function

    <Fact>
    Public Sub FirstStartWritesBaseInfoRegistryAndEngineSettingsAndTheNextStartReadsThem()
        Dim shown As New List(Of String)
        Dim first = StartProgram(True, shown)
        first.Close()
        Assert.Equal({"FirstCond", "FirstSetup"}, shown.ToArray())

        Dim info As New torderex.BaseInfoData
        Assert.Equal(0, info.DataReady)
        Assert.Equal(1L, info.SerialNumberRoot)
        Assert.Equal(torderex.CommonDefines.CrlCycleMonthly, info.CrlCycle)
        Assert.True(File.Exists(Path.Combine(startup, "files", "Registry")))
        ' pelrelixInitialSetup ran the engine: its settings and empty store are there.
        Assert.True(File.Exists(Path.Combine(startup, "bin", "files", "defines.db")))
        Assert.True(File.Exists(Path.Combine(startup, "bin", "files", "Serial.db")))

        shown.Clear()
        Dim again = StartProgram(True, shown)
        Assert.Empty(shown)
        Assert.Equal("認証局が構築されていません", again.TreeView1.Nodes(0).Text)
        again.Close()
    End Sub

    <Fact>
    Public Sub DecliningTheTermsWritesNothing()
        Dim shown As New List(Of String)
        StartProgram(False, shown).Close()
        Assert.Equal({"FirstCond"}, shown.ToArray())
        Assert.False(Directory.Exists(Path.Combine(startup, "files")))
        Assert.False(Directory.Exists(Path.Combine(startup, "bin", "files")))
    End Sub

    ''' <summary>
    ''' What the execute screens stack is read back after a restart the way TreeViewDisplay reads
    ''' it: authorities at the top (roots and intermediates), each one's children by issuer, and
    ''' Nothing where a list is empty. A cancelled stack and a revocation are kept apart.
    ''' </summary>
    <Fact>
    Public Sub RegistDataListsSurviveARestartAsTheTreeReadsThem()
        Dim rg As New torderex.RegistData(dir + "/", "Registry")
        Assert.Null(rg.GetAuthorityList())
        For Each entry In {New With {.sn = 1L, .type = "RT", .issuer = 1L},
                           New With {.sn = 101L, .type = "MD", .issuer = 1L},
                           New With {.sn = 10001L, .type = "US", .issuer = 101L},
                           New With {.sn = 50001L, .type = "SS", .issuer = 1L},
                           New With {.sn = 90001L, .type = "CR", .issuer = 1L}}
            rg.StackLong("sn", entry.sn)
            rg.StackLong("is", entry.issuer)
            rg.StackString("O_", "Org " & entry.sn)
            rg.SetupCurrentType(entry.type)
            rg.WriteStack()
        Next
        rg.StackLong("sn", 10002)
        rg.SetupCurrentType("US")
        rg.CancelStack()
        rg.SetRevocate(10001, 1, #1/2/2030#)
        rg.WriteStack()

        Dim restarted As New torderex.RegistData(dir + "/", "Registry")
        Assert.Equal({1L, 101L}, restarted.GetAuthorityList())
        Assert.Equal({101L}, restarted.GetMiddleList(1))
        Assert.Equal({50001L}, restarted.GetServerList(1))
        Assert.Equal({90001L}, restarted.GetCRLlist(1))
        Assert.Null(restarted.GetUserList(1))
        Assert.Equal({10001L}, restarted.GetUserList(101))
        Assert.Null(restarted.GetMiddleList(101))
        Assert.Equal("MD", restarted.GetCertType(101))
        Assert.Equal("Org 101", restarted.GetString(101, "O_"))
        Assert.Null(restarted.GetCertType(10002))
        Assert.Equal(1L, restarted.GetLong(10001, "rc"))
        Assert.Equal(#1/2/2030#, DateTime.Parse(restarted.GetString(10001, "rd")))
        Assert.Equal(0L, restarted.GetLong(101, "rc"))
    End Sub

    ''' <summary>
    ''' The root job from the execute screen on, as Form1's handler sets it up: the engine issues a
    ''' self-signed CA certificate into certificate/&lt;serial&gt;/ and the root is recorded so that
    ''' it heads the tree and can sign an intermediate.
    ''' </summary>
    <Fact>
    Public Sub RootAuthorityIsIssuedSelfSignedAndRecorded()
        Dim bin As String = dir + "/bin/"
        Call CopyEngine(bin)
        Call InitialSetup(bin)

        Dim rg As New torderex.RegistData(dir + "/files/", "Registry")
        Dim form03 As New torderex.CreateCertRoot03
        form03.RGdata = rg
        form03.PelrelixExecDirectory = bin
        form03.PelrelixExecName = "pelrelix.exe"
        form03.PelrelixCertDirectoryBase = dir + "/certificate/"
        form03.SerialNumber = 1
        form03.CountryName = "JP"
        form03.StateOrProvinceName = "Tokyo"
        form03.OrganizationName = "Test Org"
        form03.CommonName = "Test Root"
        form03.NotBefore = Date.Today
        form03.NotAfter = Date.Today.AddYears(5)
        form03.Keysize = 1024
        form03.SignAlgo = "SHA-256"
        form03.ProviderName = "Microsoft Base Cryptographic Provider v1.0"
        form03.ShowDialog()
        Assert.True(form03.CheckOk)

        Dim cert As New X509Certificate2(Path.Combine(dir, "certificate", "0001", "1.cer"))
        Assert.Equal("CN=Test Root, O=Test Org, S=Tokyo, C=JP", cert.Subject)
        Assert.Equal(cert.Subject, cert.Issuer)
        Assert.True(DirectCast(cert.Extensions("2.5.29.19"), X509BasicConstraintsExtension).CertificateAuthority)

        Dim restarted As New torderex.RegistData(dir + "/files/", "Registry")
        Assert.Equal({1L}, restarted.GetAuthorityList())
        Assert.Equal("RT", restarted.GetCertType(1))
        Assert.Equal("Test Org", restarted.GetString(1, "O_"))
        Dim issuers As New torderex.AuthorityListBlock
        issuers.GetArrayMiddle(restarted)
        Assert.Equal({1L}, issuers.SerialNumber)
    End Sub

End Class
