using System;
using System.IO;

/// <summary>
/// Importing an authority on requests written the way torderex's pelrelixCertImport writes them,
/// with pelrelix.exe run from its own folder as torderex runs it. The .p12 files are made by
/// openssl (with the PBE that the .NET Framework and Mono read), and what is then issued under
/// the imported authority is checked by openssl verify.
/// </summary>
public class ImportTests : IDisposable
{
    readonly string dir = Path.Combine(Path.GetTempPath(), "pelrelix-import-" + Guid.NewGuid().ToString("N"));

    public ImportTests()
    {
        Directory.CreateDirectory(dir);
    }

    public void Dispose()
    {
        Directory.Delete(dir, true);
    }

    /// <summary>
    /// A fresh engine folder (its own settings and store) after initialSetup.
    /// </summary>
    string Engine(string name)
    {
        string exe = EngineProcess.Copy(Path.Combine(dir, name, "bin"));
        Assert.Equal(0, Run(exe,
            "<initialSetup><defines><manageFiles><directory>\\files\\</directory><filename>manage.db</filename></manageFiles>" +
            "<logFiles><directory>\\log\\</directory><filename>pelrelix</filename><rotation>none</rotation></logFiles></defines></initialSetup>"));
        return exe;
    }

    /// <summary>
    /// The stand-in card's file, set on the engine when not null.
    /// </summary>
    string card;

    string lastOutput;

    int Run(string exe, string xml)
    {
        return EngineProcess.Run(exe, Path.Combine(dir, "pelrelix_request.xml"), xml, out lastOutput, card);
    }

    /// <summary>
    /// Runs openssl in the test folder and returns its exit code.
    /// </summary>
    int Openssl(string args)
    {
        string output;
        return EngineProcess.Openssl(dir, args, out output);
    }

    const string Pbe = " -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1";

    /// <summary>
    /// A CA certificate and key made by openssl, packed into name.p12 (password 1234), with
    /// name.cer (DER) beside it, signed with the digest, with the key usage given.
    /// </summary>
    void OpensslCa(string name, int serial, string digest = "sha256", string keyUsage = "keyCertSign,cRLSign")
    {
        Assert.Equal(0, Openssl("req -x509 -newkey rsa:2048 -nodes -" + digest + " -days 3650 -subj /C=JP/O=Test/CN=" + name +
            " -set_serial " + serial + " -addext basicConstraints=critical,CA:TRUE -addext keyUsage=" + keyUsage +
            " -keyout " + name + ".pem -out " + name + ".crt"));
        Assert.Equal(0, Openssl("pkcs12 -export -in " + name + ".crt -inkey " + name + ".pem -out " + name + ".p12 -passout pass:1234" + Pbe));
        Assert.Equal(0, Openssl("x509 -in " + name + ".crt -outform DER -out " + name + ".cer"));
    }

    static string Import(string file, string extend, string password, bool card = false)
    {
        return "<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n<beginCertificate action=\"import\">\n  <input>\n" +
            "    <filename extend=\"" + extend + "\">" + file + "</filename>\n" +
            (password == null ? "" : "    <password>" + password + "</password>\n") + "  </input>\n" +
            (card ? "  <subjectPrivatekey key=\"apply\">\n    <cryptographicProviderNames ProviderType=\"PROV_RSA_FULL\">\n" +
                    "      JPKI Crypto Service Provider\n    </cryptographicProviderNames>\n    <HSMtype>JPKI</HSMtype>\n  </subjectPrivatekey>\n" : "") +
            "</beginCertificate>\n";
    }

    /// <summary>
    /// Issues a certificate (a root when issuer is 0) with a new key, written as file.cer and
    /// file.key, starting now or at notBefore (GMT); as file.p12 (password 1234) with the
    /// certificate of withCert when that is not 0.
    /// </summary>
    int Issue(string exe, long serial, long issuer, string file, long withCert = 0, DateTime? notBefore = null)
    {
        return Run(exe, "<beginCertificate action=\"issue\"><certificate><version>v3</version><serialNumber>" + serial + "</serialNumber>" +
            "<signatureAlgorithm>SHA-256</signatureAlgorithm><issuer>" + (issuer == 0 ? "mySelf" : issuer.ToString()) + "</issuer>" +
            "<validity timezone=\"GMT\"><notBefore>" + (notBefore ?? DateTime.UtcNow.AddDays(issuer == 0 ? -1 : 0)).ToString("yyyy/MM/dd HH:mm:ss") + "</notBefore>" +
            "<notAfter>" + DateTime.UtcNow.AddYears(issuer == 0 ? 10 : 1).ToString("yyyy/MM/dd HH:mm:ss") + "</notAfter></validity>" +
            "<subject><countryName>JP</countryName><organizationName>Test</organizationName><commonName>" + file + "</commonName></subject>" +
            "<subjectPublickeyInfo /><extensions><subjectKeyIdentifier><subjectKeyHash method=\"SHA-1\" /></subjectKeyIdentifier>" +
            "<authorityKeyIdentifier><issuerKeyHash method=\"SHA-1\" /></authorityKeyIdentifier>" +
            "<basicConstraints critical=\"critical\"><cA>" + (issuer == 0 ? "CA" : "endEntity") + "</cA></basicConstraints>" +
            (issuer == 0 ? "<keyUsage>keyCertSign,cRLSign</keyUsage>" : "") + "</extensions></certificate>" +
            (withCert == 0 ? "" : "<withCertificate><serialNumber>" + withCert + "</serialNumber></withCertificate>") +
            "<subjectPrivatekey key=\"create\"><cryptographicProviderNames ProviderType=\"PROV_RSA_AES\">" +
            "Microsoft Enhanced RSA and AES Cryptographic Provider</cryptographicProviderNames><keySize>2048</keySize></subjectPrivatekey>" +
            "<output><filename extend=\"" + (withCert == 0 ? "cer" : "p12") + "\">" + Path.Combine(dir, file) + "</filename>" +
            (withCert == 0 ? "" : "<password>1234</password>") + "</output></beginCertificate>");
    }

    [Fact]
    public void RootOfTheEnginePackedByOpensslImportsAndIssues()
    {
        Assert.Equal(0, Issue(Engine("first"), 10, 0, "root"));
        Assert.Equal(0, Openssl("rsa -inform MSBLOB -in root.key -out root.pem"));
        Assert.Equal(0, Openssl("x509 -inform DER -in root.cer -out root.crt"));
        Assert.Equal(0, Openssl("pkcs12 -export -in root.crt -inkey root.pem -out root.p12 -passout pass:secret" + Pbe));

        string exe = Engine("second");
        Assert.Equal(0, Run(exe, Import(Path.Combine(dir, "root"), "p12", "secret")));
        Assert.Equal(0, Issue(exe, 11, 10, "user", withCert: 10));
        // The user's certificate verifies against the authority's certificate that the .p12 holds.
        Assert.Equal(0, Openssl("pkcs12 -in user.p12 -passin pass:1234 -nokeys -clcerts -out user.crt"));
        Assert.Equal(0, Openssl("pkcs12 -in user.p12 -passin pass:1234 -nokeys -cacerts -out chain.crt"));
        Assert.Equal(0, Openssl("verify -CAfile chain.crt user.crt"));
    }

    [Fact]
    public void WrongPasswordIsAnError()
    {
        OpensslCa("ca", 5);
        Assert.NotEqual(0, Run(Engine("store"), Import(Path.Combine(dir, "ca"), "p12", "wrong")));
        Assert.Contains("[83071]", lastOutput);
    }

    [Fact]
    public void CardCertificateWithApplyImportsAndIssues()
    {
        OpensslCa("card", 7);
        string exe = Engine("store");
        card = Path.Combine(dir, "card.p12");
        Assert.Equal(0, Run(exe, Import(Path.Combine(dir, "card"), "cer", null, true)));
        Assert.Equal(0, Issue(exe, 8, 7, "user"));
        Assert.Equal(0, Openssl("verify -CAfile card.crt user.cer"));
    }

    [Fact]
    public void CrlsOfEveryAuthoritySignWithTheHashOfEach()
    {
        OpensslCa("ca", 5, "sha512");
        string exe = Engine("store");
        Assert.Equal(0, Run(exe, Import(Path.Combine(dir, "ca"), "p12", "1234")));

        Assert.Equal(0, Run(exe, "<beginX509crl action=\"issueAll\"></beginX509crl>"));
        Assert.Equal(0, Openssl("crl -inform DER -in CA_5_compromise.crl -CAfile ca.crt -noout"));
    }

    [Fact]
    public void AuthoritiesThatCannotSignAListAreSkippedAndTheLaterOnesGetTheirs()
    {
        OpensslCa("ca", 5, keyUsage: "critical,keyCertSign");
        string exe = Engine("store");
        Assert.Equal(0, Run(exe, Import(Path.Combine(dir, "ca"), "p12", "1234")));
        Assert.Equal(0, Issue(exe, 10, 0, "next", notBefore: DateTime.UtcNow.AddDays(1)));
        Assert.Equal(0, Issue(exe, 20, 0, "root"));

        Assert.Equal(0, Run(exe, "<beginX509crl action=\"issueAll\"></beginX509crl>"));
        Assert.False(File.Exists(Path.Combine(dir, "CA_5_compromise.crl")));
        Assert.False(File.Exists(Path.Combine(dir, "CA_10_compromise.crl")));
        Assert.Equal(0, Openssl("x509 -inform DER -in root.cer -out root.crt"));
        Assert.Equal(0, Openssl("crl -inform DER -in CA_20_compromise.crl -CAfile root.crt -noout"));
    }
}
