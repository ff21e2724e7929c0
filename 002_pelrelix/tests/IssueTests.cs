/*
 * Tests certificate and CRL issuing by writing XML requests into a per-test temp folder and
 * running a fresh copy of the engine on them. The constructor copies the engine into dir/bin and
 * runs initialSetup, so its settings and store start empty for every test. Issue and Crl name
 * output files after dir and the serial, which Cer, List and the openssl helper then read back.
 * Signatures are checked by SignedBy and the assertions read the issued files through
 * X509Certificate2 or openssl's printed text. The root (serial 1) must be issued first, because
 * later requests name it as issuer 1.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;

/// <summary>
/// Issuing certificates and a CRL on requests written the way torderex's pelrelixCertIssue writes
/// them, with pelrelix.exe run as torderex runs it: from its own folder (its settings and store
/// are kept beside it), so every test starts with a fresh copy and initialSetup.
/// </summary>
public class IssueTests : IDisposable
{
    /// <summary>
    /// A new Guid per test instance keeps tests from sharing files; Dispose removes the whole tree,
    /// including the engine copy and its store.
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), "pelrelix-issue-" + Guid.NewGuid().ToString("N"));

    /// <summary>
    /// A PEM certificate request; ServerFromCsrCarriesTheCsrKey writes it to server.csr and checks
    /// that its public key ends up in the issued certificate.
    /// </summary>
    const string Csr =
        "-----BEGIN CERTIFICATE REQUEST-----\n" +
        "MIIBeDCB4gIBADA5MQswCQYDVQQGEwJKUDERMA8GA1UECgwIVGVzdCBPcmcxFzAV\n" +
        "BgNVBAMMDnd3dy5leGFtcGxlLmpwMIGfMA0GCSqGSIb3DQEBAQUAA4GNADCBiQKB\n" +
        "gQDfMqw+5JlqHs777zinCymjSpgcMxp1sAQsCYa0Puu3yyrMuzCbQR8Xb2/n03vj\n" +
        "OBpjRj7PEVw+V+wqyYwTlw3l0p4MHdIHM7AYcVPeKphk27QCQQSu+NyLg/AdwRed\n" +
        "CNo/IpdiZCx+MeSjNoMm7T9TTjjSxTLfwoHRMfR6esLlIQIDAQABoAAwDQYJKoZI\n" +
        "hvcNAQELBQADgYEAhEvVfLG+GVHLHCkdnptyMI/zQW4iwhgheB8N4gaN1SZaEu+F\n" +
        "RyrotdHyrJUu6AGmBNIxJpmT+fO4Pc1EviTArezK/O238slvJgEuu/WfiPnvspUn\n" +
        "cs+VG7oxNpAarUSofD+ozh2GTO1YHWIVBvp29cXldHMxXDMAmCMKIKnG3TI=\n" +
        "-----END CERTIFICATE REQUEST-----\n";

    public IssueTests()
    {
        // The returned path is not kept; Run rebuilds the same dir/bin/pelrelix.exe path itself.
        EngineProcess.Copy(Path.Combine(dir, "bin"));
        // Every test depends on this step: without initialSetup the engine has no defines.db or
        // manage.db beside the exe to issue into.
        Assert.Equal(0, Run("setup.xml",
            "<initialSetup><defines><manageFiles><directory>\\files\\</directory><filename>manage.db</filename></manageFiles>" +
            "<logFiles><directory>\\log\\</directory><filename>pelrelix</filename><rotation>none</rotation></logFiles></defines></initialSetup>"));
    }

    public void Dispose()
    {
        Directory.Delete(dir, true);
    }

    /// <summary>
    /// Runs the engine on the request and returns its exit code (cut to 8 bits on Unix).
    /// </summary>
    int Run(string name, string xml)
    {
        string output;
        // The request file is written into dir, which is also the working directory; the engine's
        // printed output is discarded here, so only the exit code is returned.
        return EngineProcess.Run(Path.Combine(dir, "bin", "pelrelix.exe"), Path.Combine(dir, name), xml, out output);
    }

    /// <summary>
    /// Runs openssl in the test folder and returns what it printed.
    /// </summary>
    string Openssl(string args)
    {
        string output;
        // openssl's exit code is ignored here, so a failing command only shows up as output that
        // lacks the text the test expects.
        EngineProcess.Openssl(dir, args, out output);
        return output;
    }

    /// <summary>
    /// The request of pelrelixCertIssue.sendCommand: a new 1024-bit key, or the csr file when csr is
    /// set; output "cer", or "p12" with a password; withCertificate naming withCert when not 0;
    /// valid for 10 years (a root) or 5, or until notAfter when given.
    /// </summary>
    int Issue(long serial, long issuer, string cn, bool ca, string extend = "cer", string password = null, string csr = null, long withCert = 0, DateTime? notAfter = null)
    {
        // Dates use DateTime's default ToString with timezone JST, so the engine reads them in the
        // current culture's format. A root starts a day back, so an issued certificate starting
        // now falls inside the root's validity. The output filename has no extension; the engine
        // adds the extend value, giving for example 3.p12 or 1.cer. Passing csr swaps the
        // key-creation block for the csr file.
        string x = "<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n<beginCertificate action=\"issue\">\n  <certificate>\n" +
            "    <version>v3</version>\n    <serialNumber>" + serial + "</serialNumber>\n" +
            "    <signatureAlgorithm>SHA-256</signatureAlgorithm>\n" +
            "    <issuer>" + (issuer == 0 ? "mySelf" : issuer.ToString()) + "</issuer>\n" +
            "    <validity timezone=\"JST\">\n      <notBefore>" + DateTime.Now.AddDays(issuer == 0 ? -1 : 0) + "</notBefore>\n" +
            "      <notAfter>" + (notAfter ?? DateTime.Now.AddYears(issuer == 0 ? 10 : 5)) + "</notAfter>\n    </validity>\n" +
            "    <subject>\n      <countryName>JP</countryName>\n      <organizationName>Test Org</organizationName>\n" +
            "      <commonName>" + cn + "</commonName>\n    </subject>\n    <subjectPublickeyInfo />\n    <extensions>\n" +
            "      <subjectKeyIdentifier>\n        <subjectKeyHash method=\"SHA-1\" />\n      </subjectKeyIdentifier>\n" +
            "      <authorityKeyIdentifier>\n        <issuerKeyHash method=\"SHA-1\" />\n        <issuerSubject />\n" +
            "        <issuerSerialNumber />\n      </authorityKeyIdentifier>\n" +
            (ca ? "      <basicConstraints critical=\"critical\">\n        <cA>CA</cA>\n      </basicConstraints>\n" +
                  "      <keyUsage critical=\"non-critical\">\n        digitalSignature,keyEncipherment,dataEncipherment,keyCertSign,cRLSign\n      </keyUsage>\n"
                : "      <basicConstraints critical=\"critical\">\n        <cA>endEntity</cA>\n      </basicConstraints>\n") +
            "      <certificatePolicies>\n        <policyInfo>\n          <policyOID>1.2.392.1</policyOID>\n" +
            "          <CPSuri>http://example.jp/cps</CPSuri>\n        </policyInfo>\n      </certificatePolicies>\n" +
            "    </extensions>\n  </certificate>\n" +
            (withCert == 0 ? "" : "  <withCertificate>\n    <serialNumber>" + withCert + "</serialNumber>\n  </withCertificate>\n") +
            (csr == null
                ? "  <subjectPrivatekey key=\"create\">\n    <cryptographicProviderNames ProviderType=\"PROV_RSA_FULL\">\n" +
                  "      Microsoft Base Cryptographic Provider v1.0\n    </cryptographicProviderNames>\n    <keySize>1024</keySize>\n  </subjectPrivatekey>\n"
                : "  <csr format=\"file\">\n    " + csr + "\n  </csr>\n") +
            "  <output>\n    <filename extend=\"" + extend + "\">" + Path.Combine(dir, serial.ToString()) + "</filename>\n" +
            (password == null ? "" : "    <password>" + password + "</password>\n") + "  </output>\n</beginCertificate>\n";
        // Every issue reuses the same request file name, overwriting the previous request.
        return Run("pelrelix_CreateCert.xml", x);
    }

    byte[] Cer(long serial)
    {
        // Only valid after an Issue with extend "cer" for this serial; the file holds DER bytes.
        return File.ReadAllBytes(Path.Combine(dir, serial + ".cer"));
    }

    /// <summary>
    /// Checks the signature of a certificate or CRL (SEQUENCE { tbs, algorithm, BIT STRING }).
    /// </summary>
    static bool SignedBy(byte[] der, byte[] issuerCer)
    {
        // The DER is parsed as SEQUENCE { tbs, algorithm, BIT STRING }: child 0 holds the signed
        // part, child 2 holds the signature.
        analyze a = new analyze();
        a.execAnalyze(der);
        asn1 tbs = new asn1();
        // setSequence wraps the tbs content back into a SEQUENCE, so getByte returns the exact
        // bytes that were signed.
        tbs.setSequence(a.getChildElement(0).getBinary());
        byte[] bits = a.getChildElement(2).getBinary();
        // The first byte of a BIT STRING counts unused bits and is not part of the signature; for
        // a 1024-bit key, 129 content bytes give a 128-byte signature.
        byte[] sig = new byte[bits.Length - 1];
        Array.Copy(bits, 1, sig, 0, sig.Length);
        // The cast requires the issuer's key to be RSA, and verification uses SHA-256 only,
        // matching the SHA-256 every request here asks for.
        RSACryptoServiceProvider key = (RSACryptoServiceProvider)new X509Certificate2(issuerCer).PublicKey.Key;
        return key.VerifyData(tbs.getByte(), "SHA256", sig);
    }

    [Fact]
    public void RootIsSelfSignedWithItsExtensions()
    {
        Assert.Equal(0, Issue(1, 0, "Test Root CA", true));

        // X509Certificate2 lists the subject from the last RDN to the first, so the request's C,
        // O, CN reads back as CN, O, C.
        X509Certificate2 root = new X509Certificate2(Cer(1));
        Assert.Equal("CN=Test Root CA, O=Test Org, C=JP", root.Subject);
        Assert.Equal(root.Subject, root.Issuer);
        Assert.True(SignedBy(Cer(1), Cer(1)));
        Assert.True(((X509BasicConstraintsExtension)root.Extensions["2.5.29.19"]).CertificateAuthority);
        Assert.True(((X509KeyUsageExtension)root.Extensions["2.5.29.15"]).KeyUsages.HasFlag(X509KeyUsageFlags.KeyCertSign));
        Assert.NotNull(root.Extensions["2.5.29.32"]);
        // A created key is written beside the certificate as serial.key.
        Assert.True(File.Exists(Path.Combine(dir, "1.key")));
    }

    [Fact]
    public void ValidityFrom2050OnIsAGeneralizedTime()
    {
        // 2051-06-01 09:00 JST is 00:00 GMT, which openssl prints as "Jun  1 00:00:00 2051 GMT";
        // from 2050 on, X.509 validity times are encoded as GeneralizedTime rather than UTCTime.
        Assert.Equal(0, Issue(1, 0, "Test Root CA", true, notAfter: new DateTime(2051, 6, 1, 9, 0, 0)));

        Assert.Contains("notAfter=Jun  1 00:00:00 2051 GMT", Openssl("x509 -inform DER -in 1.cer -noout -dates"));
    }

    [Fact]
    public void IntermediateIsSignedByTheRoot()
    {
        Assert.Equal(0, Issue(1, 0, "Test Root CA", true));
        // Issuer 1 refers to the root's serial in the engine's store, so it must already have been
        // issued.
        Assert.Equal(0, Issue(2, 1, "Test Sub CA", true));

        Assert.Equal("CN=Test Root CA, O=Test Org, C=JP", new X509Certificate2(Cer(2)).Issuer);
        Assert.True(SignedBy(Cer(2), Cer(1)));
    }

    [Fact]
    public void PersonalP12CarriesTheWithCertificateChain()
    {
        Assert.Equal(0, Issue(1, 0, "Test Root CA", true));
        // withCert 1 asks the engine to add the root's certificate to the .p12 next to the issued
        // one.
        Assert.Equal(0, Issue(3, 1, "Taro", false, "p12", "pass123", withCert: 1));

        // With -nokeys openssl prints every certificate the .p12 holds, each with a "subject="
        // line.
        string certs = Openssl("pkcs12 -in 3.p12 -passin pass:pass123 -nokeys");
        Assert.Contains("subject=C = JP, O = Test Org, CN = Taro", certs);
        Assert.Contains("subject=C = JP, O = Test Org, CN = Test Root CA", certs);
        // The one certificate that X509Certificate2 (torderex, the import) reads is the issued one.
        X509Certificate2 user = new X509Certificate2(Path.Combine(dir, "3.p12"), "pass123");
        Assert.Equal("CN=Taro, O=Test Org, C=JP", user.Subject);
        Assert.True(user.HasPrivateKey);
    }

    [Fact]
    public void ServerFromCsrCarriesTheCsrKey()
    {
        File.WriteAllText(Path.Combine(dir, "server.csr"), Csr);
        Assert.Equal(0, Issue(1, 0, "Test Root CA", true));
        Assert.Equal(0, Issue(4, 1, "www.example.jp", false, csr: Path.Combine(dir, "server.csr")));

        // Stripping the PEM armor leaves base64 with line breaks, which Convert.FromBase64String
        // skips.
        byte[] csr = Convert.FromBase64String(Csr.Replace("-----BEGIN CERTIFICATE REQUEST-----", "").Replace("-----END CERTIFICATE REQUEST-----", ""));
        byte[] key = new X509Certificate2(Cer(4)).GetPublicKey();
        // Both sides become dash-separated hex, so the key check is a byte-sequence search inside
        // the request's DER.
        Assert.Contains(BitConverter.ToString(key), BitConverter.ToString(csr));
        Assert.True(SignedBy(Cer(4), Cer(1)));
    }

    /// <summary>
    /// The request of pelrelixX509crl.sendCommand: CRL 100 of the root 1, written as root.crl.
    /// </summary>
    int Crl(DateTime thisUpdate, DateTime nextUpdate)
    {
        // Asks for CRL number 100 signed by the certificate with serial 1, written to root.crl;
        // the times use the default DateTime format like Issue.
        return Run("crl.xml",
            "<beginX509crl action=\"issue\"><list><version>v2</version><signatureAlgorithm>SHA-256</signatureAlgorithm>" +
            "<issuer>1</issuer><thisUpdate timezone=\"JST\">" + thisUpdate + "</thisUpdate>" +
            "<nextUpdate timezone=\"JST\">" + nextUpdate + "</nextUpdate><subject />" +
            "<extensions><authorityKeyIdentifier /><cRLNumber>100</cRLNumber></extensions></list>" +
            "<output><filename>" + Path.Combine(dir, "root.crl") + "</filename></output></beginX509crl>");
    }

    /// <summary>
    /// The listing's CSV (a header, the column names, one row) of one record of the type.
    /// </summary>
    string[] List(string type, long serial)
    {
        // The engine adds .csv to the filename, which is why list.csv is read next.
        Assert.Equal(0, Run("list.xml",
            "<beginCertificate action=\"list\"><certificate type=\"" + type + "\"><serialNumber>" + serial + "</serialNumber></certificate>" +
            "<output><filename extend=\"csv\">" + Path.Combine(dir, "list") + "</filename></output></beginCertificate>"));
        return File.ReadAllLines(Path.Combine(dir, "list.csv"));
    }

    [Fact]
    public void CrlOfTheRootIsSignedByIt()
    {
        Assert.Equal(0, Issue(1, 0, "Test Root CA", true));
        Assert.Equal(0, Crl(DateTime.Now, DateTime.Now.AddDays(30)));

        Assert.True(SignedBy(File.ReadAllBytes(Path.Combine(dir, "root.crl")), Cer(1)));
    }

    [Fact]
    public void ListingWritesTheRowsOfACertificateAndACrl()
    {
        // Both times are captured once so the expected row can be built from the same strings that
        // went into the request.
        DateTime thisUpdate = DateTime.Now, nextUpdate = thisUpdate.AddDays(30);
        Assert.Equal(0, Issue(1, 0, "Test Root CA", true));
        Assert.Equal(0, Crl(thisUpdate, nextUpdate));

        string[] cert = List("CA", 1);
        Assert.Equal("selected for certificate", cert[0]);
        Assert.StartsWith("v3,1,SHA-256,mySelf,", cert[2]);
        Assert.Contains(",Test Root CA,", cert[2]);
        Assert.Contains("," + Path.Combine(dir, "1.cer") + ",", cert[2]);
        // A field holding a comma is quoted, so the columns stay in line with the header.
        Assert.Equal(0, Issue(2, 1, "Sales, Tokyo", false));
        // The empty column between Test Org and the quoted common name is part of the expected row
        // layout.
        Assert.Contains(",Test Org,,\"Sales, Tokyo\",,", List("endEntity", 2)[2]);
        // The column names end in ", " and the data row ends in " ", and the test expects both
        // exactly.
        Assert.Equal(new[] { "selected for certificate revocate list",
            "version,signatureAlgorithm,issuer,thisUpdate,timezone,nextUpdate,timezone,cRLNumber,filename, ",
            "v2,SHA-256,1," + thisUpdate + ",JST," + nextUpdate + ",JST,100," + Path.Combine(dir, "root.crl") + " " }, List("CRL", 100));
    }

    [Fact]
    public void IssuerNotInTheStoreIsAnError()
    {
        // Serial 99 was never issued, so the engine cannot find the issuer; it must exit nonzero
        // and write no certificate file.
        Assert.NotEqual(0, Issue(5, 99, "Nobody", false));
        Assert.False(File.Exists(Path.Combine(dir, "5.cer")));
    }
}
