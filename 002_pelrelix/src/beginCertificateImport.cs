/*
 * Imports an existing certificate authority in two phases that share the xds cursor and the fds
 * store set by xmlProcess. importCheck and its tag readers walk the request entries, copying
 * values into the value and count fields and keeping the highest error code met. Only when that
 * code is 0 does importAuthority load the certificate and key and check that they match. It also
 * checks that the certificate is a CA with a new serial number and a known signature algorithm. It
 * then stacks one CA record field by field and writes it with stackWrite. Any nonzero code stops
 * the work and becomes the return value of xmlProcess.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;

/// <summary>
/// Registers an existing authority (beginCertificate action="import"): its certificate and key
/// are read from a .p12/.pfx with its password, from a .cer with the .key beside it, or from a
/// .cer whose key is on a JPKI card (subjectPrivatekey key="apply"). The authority is stored
/// under its own serial number with the same ids that issuing an authority writes, so that
/// certificates and revocation lists can then be issued under it.
/// </summary>
internal class beginCertificateImport : IDisposable
{
    /// <summary>
    /// -1 until xmlProcess runs; after that, 0 or the failing code that xmlProcess returns.
    /// </summary>
    private int errCode;

    /// <summary>
    /// Occurrence counters filled by the tag readers and checked only after parsing; for example,
    /// two filename elements give 83002 in importCheck.
    /// </summary>
    private int countInput;
    private int countFilename;
    private int countPassword;
    private int countSubjectPrivatekey;
    private int countCryptographicProviderNames;

    /// <summary>
    /// Path without extension; it is joined to valueExtend with a dot when loading, and the .cer
    /// form also uses it to find the .key file.
    /// </summary>
    private string valueFileName;
    private string valueExtend;
    private string valuePassword;
    private string valueCspName;
    /// <summary>
    /// Stays 0 unless cryptographicProviderNames carries ProviderType=PROV_RSA_FULL, which sets it
    /// to 1.
    /// </summary>
    private int valueProviderType;
    private string valueHsmType;

    /// <summary>
    /// Set by xmlProcess. Every tag reader advances this one cursor, so the readers run strictly in
    /// document order.
    /// </summary>
    private xmlDesign xds;
    private fileManagement fds;

    public beginCertificateImport()
    {
        errCode = -1;
    }

    public int xmlProcess(xmlDesign XD, fileManagement FD)
    {
        xds = XD;
        fds = FD;
        errCode = 0;
        Module1.infoMessage("XMLの解析を開始します。");
        // importAuthority runs only when parsing gave 0; a nonzero code is copied into errCode and
        // returned.
        int result = importCheck();
        if (result == 0)
        {
            Module1.infoMessage("認証局のインポートを開始します。\n  ファイル [" + valueFileName + "." + valueExtend + "]");
            result = importAuthority();
        }
        if (result == 0)
        {
            Module1.infoMessage("認証局がインポートされました。");
        }
        else
        {
            Module1.infoMessage("エラーが発生しました。処理を中止します。");
            errCode = result;
        }
        return errCode;
    }

    /// <summary>
    /// Walks the children of beginCertificate: input (filename extend="p12|pfx|cer", password)
    /// and an optional subjectPrivatekey key="apply". Returns the highest code met.
    /// </summary>
    private int importCheck()
    {
        int result = 0;
        // Reads until the closing beginCertificate tag. Any other entry, including a stray value,
        // stops at once with 83001, without the count checks below.
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "beginCertificate")
            {
                break;
            }
            else if (xds.getType() == "T" && xds.getElement() == "input")
            {
                result = Math.Max(result, tagInput());
            }
            else if (xds.getType() == "T" && xds.getElement() == "subjectPrivatekey")
            {
                result = Math.Max(result, tagSubjectPrivatekey());
            }
            else
            {
                Module1.errorMessage(83001, "処理できないタグが見つかりました。");
                Module1.errorMessage2(xds.getElement() + "は無効です。");
                return 83001;
            }
        }
        // Counts are checked only after the walk, so several problems can be reported together and
        // the highest code wins; a missing filename (83003) with a repeated password (83002)
        // returns 83003.
        if (countInput < 1 || countFilename < 1)
        {
            result = Math.Max(result, 83003);
            Module1.errorMessage(83003, "beginCertificateタグの子要素に不足があります。");
            Module1.errorMessage2("input,filenameタグは必須です。");
        }
        if (countInput > 1 || countFilename > 1 || countPassword > 1 || countSubjectPrivatekey > 1)
        {
            result = Math.Max(result, 83002);
            Module1.errorMessage(83002, "input,filename,password,subjectPrivatekeyタグのいずれかが二回以上指定されています。");
        }
        // The key on a card comes with a certificate alone.
        if (countSubjectPrivatekey > 0 && valueExtend != "cer")
        {
            // valueExtend is still null when no filename was read, so that case also fails this
            // check.
            result = Math.Max(result, 83005);
            Module1.errorMessage(83005, "秘密鍵にICカードを使用するときは、cer形式を指定してください。");
        }
        return result;
    }

    private int tagInput()
    {
        int result = 0;
        // input must carry no attribute; the error is recorded, but its children are still read.
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            result = 83609;
            Module1.errorMessage(83609, "inputタグに属性は指定できません。");
        }
        countInput++;
        // Reads children until </input>. An unexpected entry stops the loop with 83600, and
        // importCheck carries on from the cursor.
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "input")
            {
                break;
            }
            else if (xds.getType() == "T" && xds.getElement() == "filename")
            {
                // Only these three forms can be read.
                valueExtend = xds.getAttrValue();
                // valueExtend is stored even when it is invalid, so later messages can still show
                // it.
                if (xds.getAttribute() != "extend" || (valueExtend != "p12" && valueExtend != "pfx" && valueExtend != "cer"))
                {
                    result = Math.Max(result, 83619);
                    Module1.errorMessage(83619, "filenameタグの属性に間違いがあります。");
                }
                countFilename++;
                // tagValue consumes the text and the closing filename tag.
                result = Math.Max(result, tagValue("filename", 83610, ref valueFileName));
            }
            else if (xds.getType() == "T" && xds.getElement() == "password")
            {
                if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
                {
                    result = Math.Max(result, 83629);
                    Module1.errorMessage(83629, "passwordタグに属性は指定できません。");
                }
                countPassword++;
                result = Math.Max(result, tagValue("password", 83620, ref valuePassword));
            }
            else
            {
                result = Math.Max(result, 83600);
                Module1.errorMessage(83600, "inputタグの子要素に指定できないタグがあります。");
                Module1.errorMessage2(xds.getElement() + "は無効です。");
                break;
            }
        }
        return result;
    }

    private int tagSubjectPrivatekey()
    {
        int result = 0;
        // Only a key already on a card (apply) can be named here.
        if (xds.getAttribute() != "key" || xds.getAttrValue() != "apply")
        {
            result = 83559;
            Module1.errorMessage(83559, "subjectPrivatekeyタグの属性に間違いがあります。");
        }
        // Counted even when the attribute is wrong, so a second subjectPrivatekey still gives
        // 83002 in importCheck.
        countSubjectPrivatekey++;
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "subjectPrivatekey")
            {
                break;
            }
            else if (xds.getType() == "T" && xds.getElement() == "cryptographicProviderNames")
            {
                // The card's provider is of type PROV_RSA_FULL (1).
                if (xds.getAttribute() == "ProviderType" && xds.getAttrValue() == "PROV_RSA_FULL")
                {
                    valueProviderType = 1;
                }
                else
                {
                    result = Math.Max(result, 83549);
                    Module1.errorMessage(83549, "cryptographicProviderNamesタグの属性に間違いがあります。");
                }
                countCryptographicProviderNames++;
                result = Math.Max(result, tagValue("cryptographicProviderNames", 83540, ref valueCspName));
            }
            else if (xds.getType() == "T" && xds.getElement() == "HSMtype")
            {
                // HSMtype is optional and not counted; a second HSMtype overwrites the first value
                // without an error.
                result = Math.Max(result, tagValue("HSMtype", 83560, ref valueHsmType));
            }
            else
            {
                result = Math.Max(result, 83550);
                Module1.errorMessage(83550, "subjectPrivatekeyタグの子要素に指定できないタグがあります。");
                Module1.errorMessage2(xds.getElement() + "は無効です。");
                break;
            }
        }
        // The provider name is required under a card key; HSMtype alone is not enough.
        if (countCryptographicProviderNames < 1)
        {
            result = Math.Max(result, 83553);
            Module1.errorMessage(83553, "subjectPrivatekeyタグの子要素に不足があります。");
            Module1.errorMessage2("属性でapplyを指定した時は、cryptographicProviderNamesタグは必須です。");
        }
        return result;
    }

    /// <summary>
    /// Reads the one text value of the element name. Codes are raised from code: +3 no value,
    /// +2 a second value, +0 a tag inside it.
    /// </summary>
    private int tagValue(string name, int code, ref string value)
    {
        int result = 0;
        int count = 0;
        // With code 83610 for filename, no value gives 83613, two values give 83612, and a tag
        // inside gives 83610.
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == name)
            {
                break;
            }
            else if (xds.getType() == "V")
            {
                // A later value overwrites the earlier one, so the last value is kept alongside
                // the 83612 error.
                value = xds.getElement();
                count++;
                if (count > 1)
                {
                    result = Math.Max(result, code + 2);
                    Module1.errorMessage(code + 2, name + "タグの子要素が二回以上指定されています。");
                }
            }
            else
            {
                result = Math.Max(result, code);
                Module1.errorMessage(code, name + "タグが閉じていません。");
                // Stepping back makes the caller's next nextElement meet the unexpected tag
                // instead of skipping past it.
                xds.backElement();
                return result;
            }
        }
        // An empty element such as <password/> also lands here, because readXml places its E entry
        // directly after the T entry.
        if (count == 0)
        {
            result = Math.Max(result, code + 3);
            Module1.errorMessage(code + 3, name + "タグの子要素が指定されていません。");
        }
        return result;
    }

    /// <summary>
    /// Reads the certificate and its key, checks that it is an authority not yet in the store,
    /// then stacks and writes its record.
    /// </summary>
    private int importAuthority()
    {
        // valueFileName ca\root with valueExtend p12 gives ca\root.p12; with cer, ca\root.key is
        // also read.
        string fileName = valueFileName + "." + valueExtend;
        X509Certificate2 cer;
        RSAParameters key;
        try
        {
            if (valueExtend == "cer")
            {
                cer = new X509Certificate2(fileName);
                if (countSubjectPrivatekey > 0)
                {
                    // The key stays on the card: only its public part is kept, and the card must
                    // hold this very certificate.
                    key = ((RSA)cer.PublicKey.Key).ExportParameters(false);
                    // The card is opened only to compare its certificate with the file, byte for
                    // byte through their base64 forms; a mismatch rejects the import with 83073.
                    using (privatekey card = new privatekey())
                    {
                        card.setCspName(valueCspName, valueProviderType);
                        card.setHsmType(valueHsmType);
                        if (!card.prepareProvider())
                        {
                            Module1.errorMessage(83074, "ICカードを開けませんでした。");
                            Module1.errorMessage2(valueCspName + "は使用できません。");
                            return 83074;
                        }
                        byte[] cardCer = card.getCardCertificate();
                        if (cardCer == null || Convert.ToBase64String(cardCer) != Convert.ToBase64String(cer.RawData))
                        {
                            Module1.errorMessage(83073, "証明書と秘密鍵が一致しません。");
                            Module1.errorMessage2("ICカードの証明書と" + fileName + "が異なります。");
                            return 83073;
                        }
                    }
                }
                else
                {
                    // The .key beside it, as issuing writes it (a CSP blob).
                    RSACryptoServiceProvider rsa = new RSACryptoServiceProvider();
                    // The key is used only for reading and is not kept in a key container; Clear
                    // releases it once its parameters are copied.
                    rsa.PersistKeyInCsp = false;
                    rsa.ImportCspBlob(File.ReadAllBytes(valueFileName + ".key"));
                    key = rsa.ExportParameters(true);
                    rsa.Clear();
                }
            }
            else
            {
                // Exportable is needed so that ExportParameters(true) below can take out the
                // private parts.
                cer = new X509Certificate2(fileName, valuePassword, X509KeyStorageFlags.Exportable);
                if (!cer.HasPrivateKey)
                {
                    Module1.errorMessage(83072, "証明書ファイルに秘密鍵がありません。");
                    Module1.errorMessage2(fileName + "は無効です。");
                    return 83072;
                }
                key = ((RSA)cer.PrivateKey).ExportParameters(true);
            }
        }
        catch (Exception e)
        {
            // A wrong password, a missing file or a file in another form all end here.
            Module1.errorMessage(83071, "証明書ファイルを読み込めませんでした。");
            Module1.errorMessage2(fileName + "は無効です。");
            Module1.errorMessage2(e.Message);
            return 83071;
        }

        // Compares the modulus of the loaded key with the certificate's public key, so a .key file
        // or .p12 key that belongs to another key pair is refused.
        if (Convert.ToBase64String(key.Modulus) != Convert.ToBase64String(((RSA)cer.PublicKey.Key).ExportParameters(false).Modulus))
        {
            Module1.errorMessage(83073, "証明書と秘密鍵が一致しません。");
            Module1.errorMessage2(fileName + "は無効です。");
            return 83073;
        }

        // Only certificates whose basic constraints extension marks a CA are accepted; an
        // end-entity certificate, or one without the extension, gives 83630.
        X509BasicConstraintsExtension basic = (X509BasicConstraintsExtension)cer.Extensions["2.5.29.19"];
        if (basic == null || !basic.CertificateAuthority)
        {
            Module1.errorMessage(83630, "インポートする証明書は認証局ではありません。");
            Module1.errorMessage2(fileName + "は無効です。");
            return 83630;
        }

        // The store keeps the serial number as a positive long, as issuing does.
        long serialNumber = 0;
        try
        {
            // cer.SerialNumber is a hex string; 01A2 becomes 418. More than 16 hex digits overflow
            // and leave 0, and 16 digits with the top bit set convert to a negative number; both
            // end in 83041.
            serialNumber = Convert.ToInt64(cer.SerialNumber, 16);
        }
        catch (Exception)
        {
        }
        if (serialNumber <= 0)
        {
            Module1.errorMessage(83041, "証明書のシリアル番号は扱えない値です。");
            Module1.errorMessage2(cer.SerialNumber + "は無効です。");
            return 83041;
        }
        // A null list is treated as an empty store.
        long[] serialNumbers = fds.getSerialNumberList();
        if (serialNumbers != null && Array.IndexOf(serialNumbers, serialNumber) >= 0)
        {
            Module1.errorMessage(83042, "証明書のシリアル番号はすでに使用されています。");
            Module1.errorMessage2(serialNumber + "は無効です。");
            return 83042;
        }

        string algorithm;
        // Maps the signature OID to the hash name stored under sg. Any other algorithm stops with
        // 83051 before anything has been stacked.
        switch (cer.SignatureAlgorithm.Value)
        {
            case "1.2.840.113549.1.1.5": algorithm = "SHA-1"; break;
            case "1.2.840.113549.1.1.11": algorithm = "SHA-256"; break;
            case "1.2.840.113549.1.1.12": algorithm = "SHA-384"; break;
            case "1.2.840.113549.1.1.14": algorithm = "SHA-224"; break;
            case "1.2.840.113549.1.1.13": algorithm = "SHA-512"; break;
            default:
                Module1.errorMessage(83051, "証明書の署名アルゴリズムは扱えません。");
                Module1.errorMessage2(cer.SignatureAlgorithm.Value + "は無効です。");
                return 83051;
        }

        // From here on the record is only stacked and nothing is written until stackWrite, so
        // every check that can reject the import has to come before this line.
        fds.setType("CA");
        fds.stackElementString("vs", "v" + cer.Version);
        fds.stackElementInt64("sn", serialNumber);
        fds.stackElementString("sg", algorithm);

        // A self-signed authority is issued by itself (0); otherwise by the stored authority of
        // the same name, if there is one.
        string issuerName = Convert.ToBase64String(cer.IssuerName.RawData);
        // Issuer and subject are compared as raw DER names through their base64 strings.
        if (issuerName == Convert.ToBase64String(cer.SubjectName.RawData))
        {
            fds.stackElementInt64("is", 0);
        }
        else if (fds.getAuthorityList() != null)
        {
            // The first stored authority whose subject bytes equal the issuer is taken; if none
            // matches, no is entry is stacked at all.
            foreach (long authority in fds.getAuthorityList())
            {
                byte[] subject = fds.getSubject(authority);
                if (subject != null && Convert.ToBase64String(subject) == issuerName)
                {
                    fds.stackElementInt64("is", authority);
                    break;
                }
            }
        }

        // Both dates are stored in UTC, which nt records.
        fds.stackElementString("nb", cer.NotBefore.ToUniversalTime().ToString("yyyy/MM/dd HH:mm:ss"));
        fds.stackElementString("na", cer.NotAfter.ToUniversalTime().ToString("yyyy/MM/dd HH:mm:ss"));
        fds.stackElementString("nt", "UTC");

        // Decoding with one name part per line turns CN=Root CA and O=Sample into separate lines,
        // stored under CN and O_; other name types are not stored.
        foreach (string part in cer.SubjectName.Decode(X500DistinguishedNameFlags.UseNewLines | X500DistinguishedNameFlags.DoNotUseQuotes).Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
        {
            int eq = part.IndexOf('=');
            string id;
            // Math.Max keeps Substring from failing on a line without '='; such a line gives an
            // empty type and is skipped.
            switch (part.Substring(0, Math.Max(eq, 0)))
            {
                case "C": id = "C_"; break;
                case "S": id = "S_"; break;
                case "L": id = "L_"; break;
                case "O": id = "O_"; break;
                case "OU": id = "OU"; break;
                case "CN": id = "CN"; break;
                case "E": id = "EM"; break;
                default: id = null; break;
            }
            if (id != null)
            {
                fds.stackElementString(id, part.Substring(eq + 1));
            }
        }
        fds.stackElementArray("SB", cer.SubjectName.RawData);
        fds.stackElementArray("CE", cer.RawData);

        // subjectKeyIdentifier as written in the certificate, else the SHA-1 of the public key.
        X509Extension extension = cer.Extensions["2.5.29.14"];
        byte[] keyId;
        if (extension != null)
        {
            // The extension's RawData is an OCTET STRING; skipping its tag and one-byte length
            // leaves the identifier, so 22 bytes give a 20-byte id.
            keyId = new byte[extension.RawData.Length - 2];
            Array.Copy(extension.RawData, 2, keyId, 0, keyId.Length);
        }
        else
        {
            using (SHA1 sha = SHA1.Create())
            {
                keyId = sha.ComputeHash(cer.PublicKey.EncodedKeyValue.RawData);
            }
        }
        fds.stackElementArray("sk", keyId);
        // authorityKeyIdentifier: SEQUENCE { [0] keyIdentifier ... }
        extension = cer.Extensions["2.5.29.35"];
        // Reads only a keyIdentifier [0] (0x80) that directly follows the SEQUENCE header and has
        // a one-byte length; 30 16 80 14 followed by 20 bytes gives a 20-byte ak. Any other layout
        // stores no ak.
        if (extension != null && extension.RawData.Length > 4 && extension.RawData[2] == 0x80)
        {
            keyId = new byte[extension.RawData[3]];
            Array.Copy(extension.RawData, 4, keyId, 0, keyId.Length);
            fds.stackElementArray("ak", keyId);
        }

        fds.stackElementString("be", "CA");
        // basic is non-null here, because the CA check above returned otherwise.
        fds.stackElementString("b-", basic.Critical ? "critical" : "non-critical");
        if (basic.HasPathLengthConstraint)
        {
            fds.stackElementInt64("bp", basic.PathLengthConstraint);
        }

        X509KeyUsageExtension usage = (X509KeyUsageExtension)cer.Extensions["2.5.29.15"];
        if (usage != null)
        {
            // The flags become a comma list in a fixed order; keyCertSign with cRLSign gives
            // "keyCertSign,cRLSign" once the leading comma is trimmed.
            string names = "";
            if ((usage.KeyUsages & X509KeyUsageFlags.DigitalSignature) != 0) names += ",digitalSignature";
            if ((usage.KeyUsages & X509KeyUsageFlags.NonRepudiation) != 0) names += ",nonRepudiation";
            if ((usage.KeyUsages & X509KeyUsageFlags.KeyEncipherment) != 0) names += ",keyEncipherment";
            if ((usage.KeyUsages & X509KeyUsageFlags.DataEncipherment) != 0) names += ",dataEncipherment";
            if ((usage.KeyUsages & X509KeyUsageFlags.KeyAgreement) != 0) names += ",keyAgreement";
            if ((usage.KeyUsages & X509KeyUsageFlags.KeyCertSign) != 0) names += ",keyCertSign";
            if ((usage.KeyUsages & X509KeyUsageFlags.CrlSign) != 0) names += ",cRLSign";
            if ((usage.KeyUsages & X509KeyUsageFlags.EncipherOnly) != 0) names += ",encipherOnly";
            if ((usage.KeyUsages & X509KeyUsageFlags.DecipherOnly) != 0) names += ",decipherOnly";
            fds.stackElementString("ku", names.TrimStart(','));
            fds.stackElementString("k-", usage.Critical ? "critical" : "non-critical");
        }

        fds.stackElementArray("Kn", key.Modulus);
        fds.stackElementArray("Ke", key.Exponent);
        // D is null on the card path, where only the public key was exported, so no private parts
        // are stacked there.
        if (key.D != null)
        {
            fds.stackElementArray("Kd", key.D);
            fds.stackElementArray("Kp", key.P);
            fds.stackElementArray("Kq", key.Q);
            fds.stackElementArray("K1", key.DP);
            fds.stackElementArray("K2", key.DQ);
            fds.stackElementArray("Ki", key.InverseQ);
        }

        // The provider that will sign under this authority: the card's, or the one torderex
        // records for the signature algorithm.
        if (countSubjectPrivatekey > 0)
        {
            fds.stackElementString("Pn", valueCspName);
            fds.stackElementInt64("Pt", valueProviderType);
            if (!string.IsNullOrEmpty(valueHsmType))
            {
                fds.stackElementString("Ht", valueHsmType);
            }
        }
        else if (algorithm == "SHA-1")
        {
            fds.stackElementString("Pn", "Microsoft Base Cryptographic Provider v1.0");
            fds.stackElementInt64("Pt", 1);
        }
        else
        {
            fds.stackElementString("Pn", "Microsoft Enhanced RSA and AES Cryptographic Provider");
            fds.stackElementInt64("Pt", 24);
        }
        // Key size in bits from the modulus length; a 256-byte modulus gives 2048.
        fds.stackElementInt64("Ks", key.Modulus.Length * 8);
        fds.stackElementString("Of", fileName);
        fds.stackWrite();

        // Written to the log only, because xmlProcess shows the success message.
        Module1.logout("認証局 " + serialNumber.ToString() + " をインポートしました。 " + cer.Subject);
        return 0;
    }

    /// <summary>
    /// Holds no resources; Dispose lets dispatch use the class in a using block.
    /// </summary>
    protected virtual void Dispose(bool disposing)
    {
    }

    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
