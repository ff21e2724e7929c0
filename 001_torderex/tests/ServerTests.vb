Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' The server certificate, through the classes Form1 uses. The engine runs from a fresh temp
''' folder holding a copy of the pelrelix.exe that the torderex build puts in its bin folder.
''' </summary>
Public Class ServerTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "torderex-" + Guid.NewGuid().ToString("N"))
    Private ReadOnly bin As String

    Private Const CsrText As String =
        "-----BEGIN CERTIFICATE REQUEST-----" & vbLf &
        "MIIBdzCB4QIBADA4MQswCQYDVQQGEwJKUDEQMA4GA1UECgwHRXhhbXBsZTEXMBUG" & vbLf &
        "A1UEAwwOd3d3LmV4YW1wbGUuanAwgZ8wDQYJKoZIhvcNAQEBBQADgY0AMIGJAoGB" & vbLf &
        "AMDe0xEFWi3PxIHcuLT2jH4vX2SpZuDCuYP9cikvBHiMUZSBhXnBCh0Oyw0RM5my" & vbLf &
        "u2dDM4fDW0YcsUROgV6MIWZNQ0thUyR0g8rxKm2ebu74eVkg36WqCl75tBko9ur5" & vbLf &
        "jG8xNvuE8xSDh/q2VhBwpspjcwUOwlOxQLrokIBhySgFAgMBAAGgADANBgkqhkiG" & vbLf &
        "9w0BAQsFAAOBgQAueRbWbhXgxRdS8EKOA6KjKF6Uh1mtnDN9GFelAV0drdQ2JPvA" & vbLf &
        "5YbN6OwzHVcZpXHm0JA5WK82hv1BpuHe4vTYIdP5ffMUNmJM7qJOL98x10YmOZov" & vbLf &
        "AbStuHW+urVPKUBIPZWRQUEMG/UY/v9xYKqONfljDQXrhTXiAFRPRrisGQ==" & vbLf &
        "-----END CERTIFICATE REQUEST-----" & vbLf

    ' openssl req -in www.csr -noout -modulus
    Private Const CsrModulus As String =
        "C0DED311055A2DCFC481DCB8B4F68C7E2F5F64A966E0C2B983FD72292F04788C5194818579C10A1D0ECB0D113399B2BB67433387C35B461CB1444E815E8C21664D434B6153247483CAF12A6D9E6EEEF8795920DFA5AA0A5EF9B41928F6EAF98C6F3136FB84F3148387FAB6561070A6CA6373050EC253B140BAE8908061C92805"

    Public Sub New()
        bin = Path.Combine(dir, "bin") + "/"
        Call CopyEngine(bin)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' A CSR made elsewhere: the execute step sends it to the engine, which signs its key with the
    ''' root; the certificate is written where the end screen shows it and recorded under the root.
    ''' </summary>
    <Fact>
    Public Sub ServerCertificateFromCsrCarriesItsKeyAndVerifiesAgainstTheRoot()
        ' 初期化して、ルート認証局 1 を発行する
        Call InitialSetup(bin)
        Dim root As New torderex.pelrelixCertIssue
        root.PelrelixExecDirectory = bin
        root.SerialNumber = 1
        root.SignatureAlgorithm = "SHA-256"
        root.NotBefore = Date.Today.AddDays(-1)
        root.NotAfter = Date.Today.AddYears(2)
        root.Country = "JP"
        root.Organization = "Test"
        root.CommonName = "Test Root"
        root.BasicConst = True
        root.ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider"
        root.Keysize = 1024
        root.CertFilename = Path.Combine(dir, "1")
        root.CertExtend = "cer"
        Assert.Equal(0, root.sendCommand())

        ' openssl で作った CSR (openssl req -new -newkey rsa:1024 -subj "/C=JP/O=Example/CN=www.example.jp")
        Dim csr As String = Path.Combine(dir, "www.csr")
        File.WriteAllText(csr, CsrText)

        Dim rg As New torderex.RegistData(dir + "/", "Registry")
        Dim form03 As New torderex.CreateCertServer03
        form03.RGdata = rg
        form03.PelrelixExecDirectory = bin
        form03.PelrelixExecName = "pelrelix.exe"
        form03.PelrelixCertDirectoryBase = dir + "/certificate/"
        form03.SerialNumber = 40001
        form03.Issuer = 1
        form03.CSRfilename = csr
        form03.CountryName = "JP"
        form03.OrganizationName = "Example"
        form03.CommonName = "www.example.jp"
        form03.NotBefore = Date.Today
        form03.NotAfter = Date.Today.AddYears(1)
        form03.ServerType = False
        form03.Keysize = 2048
        form03.SignAlgo = "SHA-256"
        form03.ProviderName = "Microsoft Base Cryptographic Provider v1.0"
        ' A failure shows a message box over the execute screen; the guard closes the topmost
        ' window every minute so that the test fails instead of waiting.
        Dim guard As New Timer With {.Interval = 60000}
        AddHandler guard.Tick, Sub() Application.OpenForms(Application.OpenForms.Count - 1).Close()
        guard.Start()
        form03.ShowDialog()
        guard.Stop()
        Assert.True(form03.CheckOk)

        ' 終了画面が示すファイル
        Dim form04 As New torderex.CreateCertServer04
        form04.Issuer = 1
        form04.SerialNumber = 40001
        form04.PelrelixCertDirectoryBase = form03.PelrelixCertDirectoryBase
        form04.OutExt1st = "cer"
        form04.OutExt2nd = ""
        form04.Show()
        Dim cert As New X509Certificate2(form04.TextBoxOutput.Text)
        form04.Close()

        Assert.Equal("CN=www.example.jp, O=Example, C=JP", cert.Subject)
        Assert.Equal(CsrModulus, BitConverter.ToString(cert.GetRSAPublicKey().ExportParameters(False).Modulus).Replace("-", ""))
        Dim chain As New X509Chain
        chain.ChainPolicy.ExtraStore.Add(New X509Certificate2(Path.Combine(dir, "1.cer")))
        chain.ChainPolicy.RevocationMode = X509RevocationMode.NoCheck
        chain.ChainPolicy.VerificationFlags = X509VerificationFlags.AllowUnknownCertificateAuthority
        Assert.True(chain.Build(cert))
        Assert.Equal("SS", rg.GetCertType(40001))
        Assert.Equal(1L, rg.GetLong(40001, "is"))
    End Sub

    ''' <summary>
    ''' SelectCSR loads a file only when CsrAnalyze returns 0, and otherwise shows its message. A
    ''' file that is not a CSR, or a PEM file of another kind, must be refused with a message.
    ''' </summary>
    <Fact>
    Public Sub SelectCsrRefusesAFileThatIsNotACsr()
        Dim text As String = Path.Combine(dir, "notcsr.csr")
        File.WriteAllText(text, "hello" & vbLf)
        Dim pem As String = Path.Combine(dir, "cert.csr")
        File.WriteAllText(pem, "-----BEGIN CERTIFICATE-----" & vbLf & "MIIBAA==" & vbLf & "-----END CERTIFICATE-----" & vbLf)

        Dim analyze As New torderex.CsrAnalyze
        analyze.ReadAndAnalyze(text)
        Assert.Equal(-2, analyze.ReturnCode)
        Assert.Equal("ファイルはCSRではありません。", analyze.ErrorMessage)

        analyze = New torderex.CsrAnalyze
        analyze.ReadAndAnalyze(pem)
        Assert.NotEqual(0, analyze.ReturnCode)
        Assert.NotEqual("", analyze.ErrorMessage)

        Dim empty As String = Path.Combine(dir, "empty.csr")
        File.WriteAllText(empty, "")
        analyze = New torderex.CsrAnalyze
        analyze.ReadAndAnalyze(empty)
        Assert.Equal(-3, analyze.ReturnCode)
        Assert.Equal("CSRファイルの読み込みに失敗しました。", analyze.ErrorMessage)
    End Sub

End Class
