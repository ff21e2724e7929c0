Imports System.Text.RegularExpressions

' Windows Forms under Mono serves one modal loop at a time: screens shown by tests of two classes
' at once hang each other, so the test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Revoking, the revocation list and the other menus, through the classes Form1 uses. The engine
''' runs from a fresh temp folder holding a copy of the pelrelix.exe that the torderex build puts
''' in its bin folder.
''' </summary>
Public Class RevokeCrlTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder per test instance, named by a new GUID and removed in Dispose.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "torderex-" + Guid.NewGuid().ToString("N"))
    Private ReadOnly bin As String

    Public Sub New()
        bin = Path.Combine(dir, "bin") + "/"
        Call CopyEngine(bin)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ' 初期化して、ルート認証局 1 と個人証明書 50001 (先頭バイト C3) を発行する
    Private Sub SetupRootAndUser()
        Call InitialSetup(bin)
        ' Serial 1 is issued first with issuer 0 and BasicConst True as the root; 50001 is then
        ' issued with issuer 1, so that root signs it.
        For Each serial As Long In {1L, 50001L}
            Dim issue As New torderex.pelrelixCertIssue
            issue.PelrelixExecDirectory = bin
            issue.SerialNumber = serial
            issue.SignatureAlgorithm = "SHA-256"
            issue.Issuer = If(serial = 1, 0, 1)
            issue.NotBefore = Date.Today.AddDays(-1)
            issue.NotAfter = Date.Today.AddYears(1)
            issue.Country = "JP"
            issue.Organization = "Test"
            issue.CommonName = "cn" + serial.ToString()
            issue.BasicConst = (serial = 1)
            issue.ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider"
            issue.Keysize = 1024
            ' The files are dir/1.cer and dir/50001.cer, which the CRL test converts to PEM for
            ' openssl verify.
            issue.CertFilename = Path.Combine(dir, serial.ToString())
            issue.CertExtend = "cer"
            Assert.Equal(0, issue.sendCommand())
        Next
    End Sub

    Private Function Revoke(ByVal serial As Long) As Integer
        Dim revocate As New torderex.pelrelixCertRevocate
        revocate.PelrelixExecDirectory = bin
        revocate.SerialNumber = serial
        ' The engine's reason code 8; the CRL test expects this revocation to appear as Privilege
        ' Withdrawn.
        revocate.ReasonCode = 8
        ' Five seconds before now, so the revocation lies before the ThisUpdate that the CRL test
        ' later takes from DateTime.Now.
        revocate.RevocateDate = DateTime.Now.AddSeconds(-5)
        Return revocate.sendCommand()
    End Function

    <Fact>
    Public Sub EngineRevokesACertificateOnlyOnce()
        SetupRootAndUser()
        Assert.Equal(0, Revoke(50001))
        ' Revoking the same serial a second time must return a non-zero code.
        Assert.NotEqual(0, Revoke(50001))
    End Sub

    <Fact>
    Public Sub CrlExecuteStepWritesAndRecordsTheList()
        SetupRootAndUser()
        Assert.Equal(0, Revoke(50001))
        Dim rg As New torderex.RegistData(dir + "/", "Registry")
        Dim form03 As New torderex.CreateX509crl03
        form03.RGdata = rg
        form03.PelrelixExecDirectory = bin
        form03.PelrelixExecName = "pelrelix.exe"
        form03.PelrelixCertDirectoryBase = dir + "/certificate/"
        ' 5001 is the list's own serial: its registry key and its folder, giving
        ' certificate/5001/5001.crl.
        form03.SerialNumber = 5001
        form03.Issuer = 1
        form03.SignAlgo = "SHA-256"
        form03.ThisUpdate = DateTime.Now
        ' NextUpdate is read back later from the rn key of the list's entry.
        form03.NextUpdate = DateTime.Today.AddMonths(1)
        form03.ShowDialog()
        Assert.True(form03.CheckOk)
        Assert.True(File.Exists(dir + "/certificate/5001/5001.crl"))
        Assert.Equal("CR", rg.GetCertType(5001))
        Assert.Equal(New Long() {5001}, rg.GetCRLlist(1))
        Assert.Equal(form03.NextUpdate, DateTime.Parse(rg.GetString(5001, "rn")))
        ' 失効した証明書を理由 (privilegeWithdrawn は CRL では 9) と共に載せ、openssl はそれを拒む
        Dim crl As String = Openssl(dir, "crl -inform DER -in certificate/5001/5001.crl -noout -text")
        ' 50001 is 0xC351, so openssl prints C351 as the revoked serial.
        Assert.Contains("Serial Number: C351", crl)
        Assert.Contains("Privilege Withdrawn", crl)
        Openssl(dir, "x509 -inform DER -in 1.cer -out 1.pem")
        Openssl(dir, "x509 -inform DER -in 50001.cer -out 50001.pem")
        Openssl(dir, "crl -inform DER -in certificate/5001/5001.crl -out 5001.pem")
        ' Verifying the user certificate against the root and this list must report it as revoked.
        Assert.Contains("certificate revoked", Openssl(dir, "verify -crl_check -CAfile 1.pem -CRLfile 5001.pem 50001.pem", 2))
    End Sub

    <Fact>
    Public Sub CrlInputKeepsOkOffWithoutAuthority()
        Dim form01 As New torderex.CreateX509crl01
        form01.RGdata = New torderex.RegistData(dir + "/", "Registry")
        form01.Show()
        ' DoEvents processes pending messages before the button is read; the registry in the fresh
        ' folder holds no authority.
        Application.DoEvents()
        Assert.False(form01.ButtonOK.Enabled)
        form01.Close()
    End Sub

    ''' <summary>
    ''' The yearly cycles give the first October 1 (Year10) or April 1 (Year4) after this update.
    ''' </summary>
    <Fact>
    Public Sub CrlNextUpdateOfTheYearlyCyclesIsTheFirstBoundaryAfterThisUpdate()
        Dim form01 As New torderex.CreateX509crl01
        form01.BIdata = New torderex.BaseInfoData
        form01.RGdata = New torderex.RegistData(dir + "/", "Registry")
        form01.Show()
        ' This update is February 1 of next year: for Year10 the next boundary is October 1 of
        ' that year; one day later with Year4 it is April 1 of the same year.
        Dim thisUpdate As New Date(Date.Today.Year + 1, 2, 1)
        form01.BIdata.CrlCycle = "Year10"
        form01.DateTimePickerThisUpdate.Value = thisUpdate
        Assert.Equal(New Date(thisUpdate.Year, 10, 1), Date.Parse(form01.TextBoxNextUpdate.Text))
        form01.BIdata.CrlCycle = "Year4"
        ' Changing the picker value recomputes TextBoxNextUpdate, and the cycle is set first so
        ' the new cycle is used.
        form01.DateTimePickerThisUpdate.Value = thisUpdate.AddDays(1)
        Assert.Equal(New Date(thisUpdate.Year, 4, 1), Date.Parse(form01.TextBoxNextUpdate.Text))
        form01.Close()
    End Sub

    <Fact>
    Public Sub LogDisplayShowsTheLinesWritten()
        Dim log As New torderex.LogFile
        ' LogDirectory ends with a slash because LogName is appended to it directly when the file
        ' path is built.
        log.LogDirectory = dir + "/log/"
        log.Logout("証明書を失効しました。")
        Dim form As New torderex.DispLog
        form.LogFilename = log.LogDirectory + log.LogName
        form.Show()
        ' 時刻は 24 時間制で書かれる
        Assert.Contains(DateTime.Now.ToString("yyyy/MM/dd HH:"), form.TextBoxLog.Text)
        Assert.Contains("証明書を失効しました。", form.TextBoxLog.Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub EveryHelpPageTheProgramOpensIsInTheOutput()
        ' String literals sit in the program as UTF-16, at either byte alignment.
        Dim exe As Byte() = File.ReadAllBytes(GetType(torderex.LogFile).Assembly.Location)
        ' Each decoding reads a pair of bytes as one character; starting one byte later catches
        ' the literals that the first pass splits across pairs.
        Dim strings As String = System.Text.Encoding.Unicode.GetString(exe) + System.Text.Encoding.Unicode.GetString(exe, 1, exe.Length - 1)
        ' Each distinct name ending in .htm found this way counts as a page the program opens, and
        ' index.htm must be among them.
        Dim pages = Regex.Matches(strings, "[A-Za-z0-9_]+\.htm").Cast(Of Match)().Select(Function(m) m.Value).Distinct().ToList()
        Assert.Contains("index.htm", pages)
        For Each page In pages
            ' Each page must exist in the help folder copied into the test output, and the page
            ' name is the failure message.
            Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "source/torderex/torderex/90_Help", page)), page)
        Next
    End Sub

End Class
