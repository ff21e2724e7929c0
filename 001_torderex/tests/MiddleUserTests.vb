Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' The intermediate authority, the import of an authority and the personal certificate, through
''' the screens Form1's handlers use. The engine runs from a fresh temp folder holding a copy of
''' the pelrelix.exe that the torderex build puts in its bin folder; openssl makes the files that
''' come from elsewhere (a CSR, a .p12).
''' </summary>
Public Class MiddleUserTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp directory, named by a new GUID, so
    ''' tests share no engine files or registry; Dispose deletes the whole tree.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "torderex-" + Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Engine folder ending in a slash, because the classes under test join file names straight
    ''' onto PelrelixExecDirectory.
    ''' </summary>
    Private ReadOnly bin As String
    ''' <summary>
    ''' One registry record in dir, shared by SetupRoot and the screens of a test, so what a screen
    ''' records can be read back by the asserts.
    ''' </summary>
    Private ReadOnly rg As torderex.RegistData

    Public Sub New()
        bin = Path.Combine(dir, "bin") + "/"
        Call CopyEngine(bin)
        rg = New torderex.RegistData(dir + "/", "Registry")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ' 初期化して、ルート認証局 1 を発行し登録する (ルート認証局の構築と同じ記録)
    Private Sub SetupRoot()
        ' InitialSetup runs before the first certificate is issued in the fresh engine folder.
        Call InitialSetup(bin)
        Dim root As New torderex.pelrelixCertIssue
        root.PelrelixExecDirectory = bin
        ' Serial 1 with BasicConst True and no issuer set gives the self-signed authority that the
        ' other tests sign with.
        root.SerialNumber = 1
        root.SignatureAlgorithm = "SHA-256"
        ' Starting a day earlier keeps the root valid for certificates whose NotBefore is today.
        root.NotBefore = Date.Today.AddDays(-1)
        root.NotAfter = Date.Today.AddYears(2)
        root.Country = "JP"
        root.Organization = "Test"
        root.CommonName = "Test Root"
        root.BasicConst = True
        root.ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider"
        root.Keysize = 1024
        ' CertFilename carries no extension; CertExtend supplies it, so the root is written to
        ' dir/1.cer, the file later handed to Verifies.
        root.CertFilename = Path.Combine(dir, "1")
        root.CertExtend = "cer"
        Assert.Equal(0, root.sendCommand())
        ' Values are stacked first and reach the record only at WriteStack, under the type set by
        ' SetupCurrentType just before it.
        rg.StackLong("sn", 1)
        rg.StackString("O_", "Test")
        rg.StackString("nb", CStr(Date.Today.AddDays(-1)))
        rg.StackString("na", CStr(Date.Today.AddYears(2)))
        rg.StackLong("bp", -1)
        rg.SetupCurrentType("RT")
        rg.WriteStack()
    End Sub

    ''' <summary>
    ''' Builds a chain for cert with the given authority files as extra certificates; revocation is
    ''' not checked and an unknown root is allowed, so True means the signatures link up to one of
    ''' those files rather than to a system-trusted root.
    ''' </summary>
    Private Function Verifies(ByVal cert As X509Certificate2, ByVal ParamArray authorities As String()) As Boolean
        Dim chain As New X509Chain
        For Each a As String In authorities
            chain.ChainPolicy.ExtraStore.Add(New X509Certificate2(a))
        Next
        chain.ChainPolicy.RevocationMode = X509RevocationMode.NoCheck
        chain.ChainPolicy.VerificationFlags = X509VerificationFlags.AllowUnknownCertificateAuthority
        Return chain.Build(cert)
    End Function

    ''' <summary>
    ''' An intermediate from a CSR made with openssl: the execute screen sends the CSR, the
    ''' certificate carries that key, verifies against the root and is recorded under it.
    ''' </summary>
    <Fact>
    Public Sub IntermediateFromCsrCarriesItsKeyAndVerifiesAgainstTheRoot()
        SetupRoot()
        ' openssl writes the key and the CSR into dir; the modulus is taken from the CSR so it can
        ' be compared with the issued certificate's key.
        Openssl(dir, "req -new -newkey rsa:1024 -nodes -keyout mid.key -out mid.csr -subj ""/C=JP/O=Middle/CN=Middle CA""")
        ' openssl prints Modulus= followed by uppercase hex; trimming and removing the prefix
        ' leaves the bare hex, the same form BitConverter gives once its dashes are removed.
        Dim modulus As String = Openssl(dir, "req -in mid.csr -noout -modulus").Trim().Replace("Modulus=", "")

        Dim form03 As New torderex.CreateCertMiddle03
        form03.RGdata = rg
        form03.PelrelixExecDirectory = bin
        form03.PelrelixExecName = "pelrelix.exe"
        form03.PelrelixCertDirectoryBase = dir + "/certificate/"
        form03.Issuer = 1
        ' The certificate is written to certificate/<serial>/<serial>.cer under
        ' PelrelixCertDirectoryBase, here certificate/1001/1001.cer.
        form03.SerialNumber = 1001
        form03.CSRfilename = Path.Combine(dir, "mid.csr")
        form03.CountryName = "JP"
        form03.StateOrProvinceName = "Tokyo"
        form03.OrganizationName = "Middle"
        form03.CommonName = "Middle CA"
        form03.NotBefore = Date.Today
        form03.NotAfter = Date.Today.AddYears(1)
        form03.Pathlen = -1
        ' Keysize is set although the key comes from the CSR; the modulus assert below shows that
        ' the CSR's 1024-bit key is the one certified.
        form03.Keysize = 2048
        form03.SignAlgo = "SHA-256"
        form03.ProviderName = "Microsoft Base Cryptographic Provider v1.0"
        form03.ShowDialog()
        Assert.True(form03.CheckOk)

        Dim cert As New X509Certificate2(dir + "/certificate/1001/1001.cer")
        Assert.Equal(modulus, BitConverter.ToString(cert.GetRSAPublicKey().ExportParameters(False).Modulus).Replace("-", ""))
        Assert.True(Verifies(cert, Path.Combine(dir, "1.cer")))
        Assert.Equal("MD", rg.GetCertType(1001))
        ' GetMiddleList for issuer 1 returns only this intermediate, since the root itself was
        ' recorded as RT.
        Assert.Equal(New Long() {1001}, rg.GetMiddleList(1))
    End Sub

    ''' <summary>
    ''' A root exported with openssl as a .p12 with a password: the input screen fills what the
    ''' handler hands to the execute screen, and the execute screen registers it as an authority.
    ''' </summary>
    <Fact>
    Public Sub ImportOfP12MadeWithOpensslFillsTheFieldsAndRegistersTheAuthority()
        ' The config gives the root every extension the input screen reads back: CA basic
        ' constraints with pathlen 1, key usage, a policy with a CPS, a distribution point and an
        ' issuer access location.
        File.WriteAllText(Path.Combine(dir, "ca.cnf"),
            "[req]" & vbLf & "distinguished_name=dn" & vbLf & "x509_extensions=ext" & vbLf & "[dn]" & vbLf &
            "[ext]" & vbLf & "basicConstraints=critical,CA:true,pathlen:1" & vbLf & "keyUsage=keyCertSign,cRLSign,digitalSignature" & vbLf &
            "subjectKeyIdentifier=hash" & vbLf & "certificatePolicies=@pol" & vbLf &
            "crlDistributionPoints=URI:http://example.jp/root.crl" & vbLf & "authorityInfoAccess=caIssuers;URI:http://example.jp/root.cer" & vbLf &
            "[pol]" & vbLf & "policyIdentifier=1.2.392.100.1" & vbLf & "CPS.1=http://example.jp/cps" & vbLf)
        ' -set_serial 0x2A makes the serial 42; the input screen shows it as hex 2A, and
        ' Convert.ToInt64 with base 16 turns it back into 42 for the registry.
        Openssl(dir, "req -x509 -newkey rsa:2048 -nodes -keyout root.key -out root.cer -days 365 -set_serial 0x2A -sha256 -config ca.cnf " &
                "-subj ""/C=JP/ST=Tokyo/L=Chiyoda/O=Import Org/OU=CA Unit/CN=Import Root""")
        ' Mono reads only the PKCS#12 encryption of OpenSSL 1.x (3DES), not the AES default of
        ' OpenSSL 3.
        Openssl(dir, "pkcs12 -export -in root.cer -inkey root.key -out root.p12 -passout pass:secret123 " &
                "-keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1")

        ' The input screen is driven directly: the file fields are set by hand and ReadCertificate
        ' fills the rest of its boxes from the .p12.
        Dim form01 As New torderex.ImportCertMiddle01
        form01.RGdata = rg
        form01.Show()
        form01.TextBoxFilename.Text = Path.Combine(dir, "root.p12")
        form01.DirectoryName = dir
        form01.FileName = "root"
        form01.FileExtend = "p12"
        form01.TextBoxPassword.Text = "secret123"
        Assert.True(form01.ReadCertificate())
        ' The form is closed before the asserts; its text boxes are still read afterwards.
        form01.Close()

        Assert.Equal("2A", form01.TextBoxSerialNumber.Text)
        Assert.Equal("JP", form01.TextBoxCountryName.Text)
        Assert.Equal("Tokyo", form01.TextBoxStateOrProvinceName.Text)
        Assert.Equal("Chiyoda", form01.TextBoxLocalityName.Text)
        Assert.Equal("Import Org", form01.TextBoxOrganizationName.Text)
        Assert.Equal("CA Unit", form01.TextBoxOrganizationUnitName.Text)
        Assert.Equal("Import Root", form01.TextBoxCommonName.Text)
        Assert.Equal("認証局", form01.TextBoxBasicConstraints.Text)
        Assert.Equal("1", form01.TextBoxPathlen.Text)
        Assert.Equal("http://example.jp/cps", form01.TextBoxCertificatePolicies.Text)
        Assert.Equal("1.2.392.100.1", form01.TextBoxPolicyOID.Text)
        Assert.Equal("http://example.jp/root.crl", form01.TextBoxCRLDistributionPoints.Text)
        Assert.Equal("http://example.jp/root.cer", form01.TextBoxAuthorityInfoAccess.Text)
        Assert.Equal("2048", form01.TextBoxKeysize.Text)
        ' The algorithm is shown as the .NET friendly name sha256RSA, while the execute screen
        ' below is given SHA-256.
        Assert.Equal("sha256RSA", form01.TextBoxSignatureAlgorithm.Text)
        Dim notAfter As Date = DateTime.Parse(form01.TextBoxNotAfter.Text)
        ' Compared with NotAfter read from the certificate file, so the box text must round-trip
        ' through DateTime.Parse to the same local time.
        Assert.Equal(New X509Certificate2(Path.Combine(dir, "root.cer")).NotAfter, notAfter)

        ' 実行画面 (ハンドラーと同じ引き継ぎ)
        Call InitialSetup(bin)
        ' The fields are passed on one by one, with serial, pathlen and key size parsed back from
        ' the box text.
        Dim form03 As New torderex.ImportCertMiddle03
        form03.RGdata = rg
        form03.PelrelixExecDirectory = bin
        form03.PelrelixExecName = "pelrelix.exe"
        form03.PelrelixCertDirectoryBase = dir + "/certificate/"
        form03.DirectoryName = form01.DirectoryName
        form03.FileName = form01.FileName
        form03.FileExtend = form01.FileExtend
        form03.Password = form01.TextBoxPassword.Text
        ' KeyExist is taken from the input screen as ReadCertificate left it.
        form03.KeyExist = form01.KeyExist
        form03.SerialNumber = Convert.ToInt64(form01.TextBoxSerialNumber.Text, 16)
        form03.CountryName = form01.TextBoxCountryName.Text
        form03.OrganizationName = form01.TextBoxOrganizationName.Text
        form03.CommonName = form01.TextBoxCommonName.Text
        form03.NotBefore = DateTime.Parse(form01.TextBoxNotBefore.Text)
        form03.NotAfter = notAfter
        form03.BasicConst = True
        form03.Pathlen = Integer.Parse(form01.TextBoxPathlen.Text)
        form03.Keysize = Integer.Parse(form01.TextBoxKeysize.Text)
        form03.SignAlgo = "SHA-256"
        form03.ShowDialog()
        Assert.True(form03.CheckOk)
        ' The imported root is recorded with type CA, not RT, under the decimal serial 42.
        Assert.Equal("CA", rg.GetCertType(42))
    End Sub

    ''' <summary>
    ''' A personal certificate with an e-mail and a picture: the execute screen's request makes a
    ''' .p12 that opens with the password and holds both, signed by the root, recorded as a user
    ''' under the root where the end screen shows it.
    ''' </summary>
    <Fact>
    Public Sub PersonalCertificateWithEmailAndPictureGivesP12HoldingBoth()
        SetupRoot()
        Dim picture As String = Path.Combine(dir, "face.png")
        ' An 8×8 PNG with one red pixel gives a small, non-blank file whose bytes are searched for
        ' in the certificate.
        Using bmp As New System.Drawing.Bitmap(8, 8)
            bmp.SetPixel(1, 1, System.Drawing.Color.Red)
            bmp.Save(picture, System.Drawing.Imaging.ImageFormat.Png)
        End Using

        Dim form03 As New torderex.CreateCertUser03
        form03.RGdata = rg
        form03.PelrelixExecDirectory = bin
        form03.PelrelixExecName = "pelrelix.exe"
        form03.PelrelixCertDirectoryBase = dir + "/certificate/"
        form03.Issuer = 1
        form03.SerialNumber = 2001
        ' No CSR is given; the .p12 built from this request still holds a private key, as the
        ' HasPrivateKey assert shows.
        form03.CSRfilename = ""
        form03.CountryName = "JP"
        form03.OrganizationName = "Test"
        form03.CommonName = "Taro Yamada"
        form03.Email = "taro@example.jp"
        form03.NotBefore = Date.Today
        form03.NotAfter = Date.Today.AddYears(1)
        form03.Picture = picture
        form03.Password = "secret123"
        form03.Keysize = 1024
        form03.SignAlgo = "SHA-256"
        form03.ProviderName = "Microsoft Base Cryptographic Provider v1.0"
        form03.WithCert = True
        form03.SSLrequire = 0
        form03.ShowDialog()
        Assert.True(form03.CheckOk)

        ' The end screen gets issuer, serial, base folder and output extension and shows the .p12
        ' path; the test reads that path instead of building it.
        Dim form04 As New torderex.CreateCertUser04
        form04.Issuer = 1
        form04.SerialNumber = 2001
        form04.PelrelixCertDirectoryBase = form03.PelrelixCertDirectoryBase
        form04.OutExt1st = "p12"
        form04.Show()
        Dim p12 As String = form04.TextBoxOutput.Text
        form04.Close()

        ' Opening with the password checks both that the password was applied and that the private
        ' key is inside.
        Dim cert As New X509Certificate2(p12, "secret123")
        Assert.True(cert.HasPrivateKey)
        Assert.Contains("E=taro@example.jp", cert.Subject)
        ' Single fails the test if the extension with this OID is missing or appears more than
        ' once.
        Dim original As X509Extension = cert.Extensions.Cast(Of X509Extension)().Single(Function(x) x.Oid.Value = "0.2.440.200280.100")
        Dim bytes As Byte() = File.ReadAllBytes(picture)
        Dim raw As String = BitConverter.ToString(original.RawData)
        ' Comparing as dash-separated hex keeps matches on byte boundaries, so the picture's bytes
        ' must appear whole in the extension value.
        Assert.Contains(BitConverter.ToString(bytes), raw)
        ' The original file name is the name alone, without the folder's separator.
        Assert.Contains("0C-08-" + BitConverter.ToString(System.Text.Encoding.UTF8.GetBytes("face.png")), raw)
        ' The certificate must chain to the root file written by SetupRoot.
        Assert.True(Verifies(cert, Path.Combine(dir, "1.cer")))
        Assert.Equal("US", rg.GetCertType(2001))
        ' The e-mail is recorded under the EM key of the user's entry.
        Assert.Equal("taro@example.jp", rg.GetString(2001, "EM"))
    End Sub

    ''' <summary>
    ''' Subject text holding "&" or "<" reaches the engine escaped, so the request stays well
    ''' formed and the certificate carries the text as typed.
    ''' </summary>
    <Fact>
    Public Sub SubjectTextWithAmpersandAndLessThanIsIssued()
        SetupRoot()
        Dim issue As New torderex.pelrelixCertIssue
        issue.PelrelixExecDirectory = bin
        issue.SerialNumber = 2002
        issue.SignatureAlgorithm = "SHA-256"
        issue.Issuer = 1
        issue.NotBefore = Date.Today
        issue.NotAfter = Date.Today.AddYears(1)
        issue.Country = "JP"
        issue.Organization = "R&D <Lab>"
        issue.CommonName = "Taro & Hanako"
        issue.ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider"
        issue.Keysize = 1024
        issue.CertFilename = Path.Combine(dir, "2002")
        issue.CertExtend = "cer"
        Assert.Equal(0, issue.sendCommand())
        Dim cert As New X509Certificate2(Path.Combine(dir, "2002.cer"))
        ' Finding the text as typed in Subject shows that the escaping is undone by the engine and
        ' not carried into the name.
        Assert.Contains("R&D <Lab>", cert.Subject)
        Assert.Contains("Taro & Hanako", cert.Subject)
    End Sub

    ''' <summary>
    ''' The input screens refuse an e-mail, a p12 password or a policy OID that KeyinCheck
    ''' rejects.
    ''' </summary>
    <Fact>
    Public Sub KeyinCheckRefusesBadEmailPasswordAndOid()
        Dim keyin As New torderex.KeyinCheck
        ' An address with a dotted domain passes; one whose domain has no dot, or one with a
        ' doubled @, fails.
        Assert.True(keyin.Check4Email("taro.yamada@example.co.jp"))
        Assert.False(keyin.Check4Email("taro@example"))
        Assert.False(keyin.Check4Email("taro@@example.jp"))
        ' A password fails when it is empty or contains a space.
        Assert.True(keyin.Check4Password("Secret_123"))
        Assert.False(keyin.Check4Password(""))
        Assert.False(keyin.Check4Password("pass word"))
        ' An OID fails when it ends in a dot or contains a letter.
        Assert.True(keyin.Check4oid("1.2.392.100"))
        Assert.False(keyin.Check4oid("1.2."))
        Assert.False(keyin.Check4oid("1.2.a"))
    End Sub

End Class
