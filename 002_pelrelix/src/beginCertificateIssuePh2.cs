/*
 * Builds and signs one X.509 certificate from items an earlier stage stacked in five intermediate
 * lists, then writes it to disk. issueCert runs the stages in a fixed order. getBasic reads the
 * serial, algorithm, issuer number and subject name. getSubjectKey takes the subject's RSA public
 * key from a given or new key, a card or a csr. getIssuer loads the signing side, and
 * makeCertificate assembles and signs TBSCertificate. outCertificate writes the files. The stages
 * pass results through fields (subjectN/E, subjectKeyId, the asn1 parts, certificate), so each
 * depends on those before it having run.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using Org.BouncyCastle.Asn1.Pkcs;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;

/// <summary>
/// Issues one certificate per issueCert call from the items that beginCertificateIssuePh1 stacked:
/// imCer (the certificate), imKey (subjectPrivatekey), imCsr (csr), imOut (output) and imWit
/// (withCertificate). Like beginX509crlPh2, each stage returns false after its message, and the
/// records stacked in fds are written only when every stage succeeds.
/// </summary>
/// <remarks>
/// Records added to fds here, beside those Ph1 stacked: "SB" subject name (DER), "sk" subject key
/// identifier, "ak" authority key identifier extension, "Ks" key size when Ph1 had none, "Kn" "Ke" "Kd" "Kp" "Kq" "K1" "K2" "Ki" the RSA parameters of an authority (the private
/// ones only when the key is known), "CE" the certificate (DER), "Of" the output file and "cn" the
/// csr file.
/// </remarks>
class beginCertificateIssuePh2 : IDisposable
{
    /// <summary>
    /// 1 means SHA-1, 2 SHA-256, 3 SHA-384, 4 SHA-224 and 5 SHA-512, as Ph1 stacks it.
    /// </summary>
    int valueSignatureAlgorithm;
    /// <summary>
    /// Serial from the serialNumber item. It is encoded by serialBytes, reused as
    /// authorityCertSerialNumber for a root, and used as the key alias in a p12/pfx.
    /// </summary>
    long valueSerialNumber;
    /// <summary>
    /// Zero means a self-signed root. Any other value is the store key under which fds holds the
    /// issuing authority's name, key and other records.
    /// </summary>
    long issuerNumber;
    /// <summary>
    /// True only when the certificate-level cA item is exactly "CA". It makes the subject's key
    /// parts be stacked so this certificate can later be loaded as an issuer by getIssuer.
    /// </summary>
    bool valueCa;
    /// <summary>
    /// First subjectPrivatekey value: "create", "apply", "file", "base64" or "hex". When no such
    /// item exists it stays null and the key comes from the csr instead.
    /// </summary>
    string keyMode;
    string fileName;
    /// <summary>
    /// Starts at -1 so that getOutput reads the first filename value as this number and every later
    /// one as the name.
    /// </summary>
    int fileType;
    /// <summary>
    /// First "output" value only. "SSLRequire" or "MAP7" makes outCertificate write an extra text
    /// file beside the certificate.
    /// </summary>
    string outputWith;
    string password;
    /// <summary>
    /// Set by the first keyUsage entry and read by the second, carrying criticality between two
    /// separate makeKeyUsage calls.
    /// </summary>
    string keyUsageCritical;

    /// <summary>
    /// Provider object for the subject key. It stays null on the csr path, signs the certificate
    /// for a root, and supplies the .key or p12 private key.
    /// </summary>
    privatekey subjectKey;
    /// <summary>
    /// Created only when issuerNumber is not zero, from the issuer's stored records.
    /// </summary>
    privatekey issuerKey;
    /// <summary>
    /// Big-endian modulus and exponent. They feed makePublicKey, publicKeyBits and the stacked
    /// Kn/Ke records.
    /// </summary>
    byte[] subjectN;
    byte[] subjectE;
    /// <summary>
    /// SHA-1 of the RSAPublicKey DER unless a SHA-256 subjectKeyHash replaces it. It also serves as
    /// a root's own authority keyIdentifier.
    /// </summary>
    byte[] subjectKeyId;
    /// <summary>
    /// Full signed DER, set by makeCertificate and read by outCertificate.
    /// </summary>
    byte[] certificate;

    /// <summary>
    /// These four parts are created fresh by each issueCert call and disposed and nulled by lr.
    /// </summary>
    asn1 asn1Subject;
    asn1 asn1Issuer;
    asn1 asn1PublicKey;
    asn1 asn1SignatureAlgorithm;

    xmlDesign xds;
    /// <summary>
    /// Holds issuer records, read with getSubject, getInt64, getString and getArray, and a stack of
    /// new records that stackWrite commits or stackCancel drops.
    /// </summary>
    fileManagement fds;
    /// <summary>
    /// Each list is walked as a cursor: resetIndex, getItem (null past the end), getString or
    /// getInt64 for the current value, nextIndex. Extension builders continue from wherever
    /// makeExtensions left the cursor.
    /// </summary>
    intermediate imCer;
    intermediate imKey;
    intermediate imCsr;
    intermediate imOut;
    intermediate imWit;
    /// <summary>
    /// Inner stages set their own code and message first, but issueCert overwrites errCode on every
    /// failure branch. The value returned is therefore 0, 10110, 10113, 10114 or 10116.
    /// </summary>
    int errCode;

    public beginCertificateIssuePh2()
    {
        // -1 until issueCert runs; the other fields start empty so that lr and getOutput find
        // known values.
        errCode = -1;
        valueSignatureAlgorithm = 0;
        valueSerialNumber = 0;
        issuerNumber = 0;
        valueCa = false;
        keyMode = null;
        fileName = null;
        fileType = -1;
        outputWith = null;
        password = null;
        subjectKey = null;
        issuerKey = null;
        asn1Subject = null;
        asn1Issuer = null;
        asn1PublicKey = null;
        asn1SignatureAlgorithm = null;
    }

    /// <summary>
    /// Runs the stages in order: read the certificate items, get the subject key, get the issuer,
    /// build and sign the certificate, write the output files. Returns 0 on success or the code of
    /// the stage that failed.
    /// </summary>
    public int issueCert(xmlDesign XD, fileManagement FD, intermediate IMcer, intermediate IMkey, intermediate IMcsr, intermediate IMout, intermediate IMwit)
    {
        // References only; the caller keeps ownership of the design, the store and the five lists.
        xds = XD;
        fds = FD;
        imCer = IMcer;
        imKey = IMkey;
        imCsr = IMcsr;
        imOut = IMout;
        imWit = IMwit;
        errCode = 0;

        // New objects each call, because lr disposed and nulled the previous ones.
        asn1Subject = new asn1();
        asn1Issuer = new asn1();
        asn1PublicKey = new asn1();
        asn1SignatureAlgorithm = new asn1();

        // getBasic always returns true, so a failure here is from the key and gives 10116.
        // getBasic must come first: getSubjectKey reads valueSignatureAlgorithm and valueCa, and
        // getCsrKey tests whether asn1Subject is empty.
        if (getBasic() && getSubjectKey())
        {
            // Runs after the subject key because a root copies asn1Subject, which getCsrKey may
            // only just have filled from the csr.
            if (getIssuer())
            {
                // Also fails on a bad validity date or an unknown extension tag; the inner message
                // stays and 10113 is added.
                if (makeCertificate())
                {
                    // Output settings are read only now and have no failure case of their own.
                    getOutput();
                    if (outCertificate())
                    {
                        // Commits every record stacked during this run (Ks, K*, SB, sk, ak, CE,
                        // Of, cn) in one step.
                        fds.stackWrite();
                    }
                    else
                    {
                        // Drops everything stacked so far, including SB and CE, so a failed write
                        // leaves the store unchanged.
                        fds.stackCancel();
                        Module1.errorMessage(10110, "証明書のファイル出力でエラーが発生しました。");
                        errCode = 10110;
                    }
                }
                else
                {
                    fds.stackCancel();
                    Module1.errorMessage(10113, "証明書の作成時にエラーが発生しました。");
                    errCode = 10113;
                }
            }
            else
            {
                fds.stackCancel();
                Module1.errorMessage(10114, "認証局の取得時にエラーが発生しました。");
                errCode = 10114;
            }
        }
        else
        {
            fds.stackCancel();
            Module1.errorMessage(10116, "鍵の取得時にエラーが発生しました。");
            errCode = 10116;
        }

        // Runs on success and failure alike, releasing key providers and asn1 parts before
        // returning.
        lr();
        return errCode;
    }

    /// <summary>
    /// Disposes then nulls each part. A second call, as from Dispose after issueCert, finds only
    /// nulls and does nothing.
    /// </summary>
    void lr()
    {
        if (subjectKey != null) subjectKey.Dispose();
        if (issuerKey != null) issuerKey.Dispose();
        if (asn1Subject != null) asn1Subject.Dispose();
        if (asn1Issuer != null) asn1Issuer.Dispose();
        if (asn1PublicKey != null) asn1PublicKey.Dispose();
        if (asn1SignatureAlgorithm != null) asn1SignatureAlgorithm.Dispose();
        subjectKey = null;
        issuerKey = null;
        asn1Subject = null;
        asn1Issuer = null;
        asn1PublicKey = null;
        asn1SignatureAlgorithm = null;
    }

    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*

    /// <summary>
    /// Reads serialNumber, signatureAlgorithm, issuer, cA and the subject name from imCer.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool getBasic()
    {
        // Collects each encoded RDN SET in item order; its bytes become the content of the subject
        // SEQUENCE.
        MemoryStream names = new MemoryStream();

        imCer.resetIndex();
        // Later duplicates of serialNumber, signatureAlgorithm, issuer or cA overwrite earlier
        // ones.
        while (imCer.getItem() != null)
        {
            string item = imCer.getItem();
            if (item == "serialNumber")
            {
                valueSerialNumber = imCer.getInt64();
            }
            else if (item == "signatureAlgorithm")
            {
                valueSignatureAlgorithm = (int)imCer.getInt64();
            }
            else if (item == "issuer")
            {
                issuerNumber = imCer.getInt64();
            }
            else if (item == "cA")
            {
                // Any other string, including an empty one, gives an end-entity certificate.
                valueCa = (imCer.getString() == "CA");
            }
            else if (item == "subject" && imCer.getString() == "1")
            {
                // subject の子要素を出てくる順に RDN にする
                imCer.nextIndex();
                // Stops at the closing "subject" item. Its value is not "1", so the outer branch
                // is not re-entered, and the nextIndex below steps past it.
                while (imCer.getItem() != null && imCer.getItem() != "subject")
                {
                    addName(names, imCer.getItem(), imCer.getString());
                    imCer.nextIndex();
                }
            }
            imCer.nextIndex();
        }

        // With no subject children this is an empty name, which getCsrKey detects by a size of two
        // or less and replaces with the csr's subject.
        asn1Subject.setSequence(names.ToArray());
        // Built once here; the same object is placed both in TBSCertificate and in the outer
        // Certificate, so the two algorithm fields always match.
        makeSignatureAlgorithm(asn1SignatureAlgorithm);
        return true;
    }

    /// <summary>
    /// One attribute of the name as SET { SEQUENCE { OID, value } }. countryName is a
    /// PrintableString, eMail an IA5String, the others UTF8String. Unknown items add nothing.
    /// </summary>
    void addName(MemoryStream names, string item, string value)
    {
        // kind 0 is UTF8String, 1 PrintableString and 2 IA5String. An unmatched item returns
        // before any asn1 object exists, so unknown subject children are dropped without error.
        string oid;
        int kind = 0;

        if (item == "countryName") { oid = "2.5.4.6"; kind = 1; }
        else if (item == "stateOrProvinceName") oid = "2.5.4.8";
        else if (item == "localityName") oid = "2.5.4.7";
        else if (item == "organizationName") oid = "2.5.4.10";
        else if (item == "organizationUnitName") oid = "2.5.4.11";
        else if (item == "commonName") oid = "2.5.4.3";
        else if (item == "eMail") { oid = "1.2.840.113549.1.9.1"; kind = 2; }
        else if (item == "postalCode") oid = "2.5.4.17";
        else if (item == "streetAddress") oid = "2.5.4.9";
        else if (item == "jurisdictionOfIncorporationCountryName") { oid = "1.3.6.1.4.1.311.60.2.1.3"; kind = 1; }
        else if (item == "jurisdictionOfIncorporationStateOrProvinceName") oid = "1.3.6.1.4.1.311.60.2.1.2";
        else if (item == "jurisdictionOfIncorporationLocalityName") oid = "1.3.6.1.4.1.311.60.2.1.1";
        else if (item == "jurisdictionOfIncorporationNumber") { oid = "2.5.4.5"; kind = 1; }
        else return;

        asn1 tmp1 = new asn1();
        asn1 tmp2 = new asn1();
        asn1 tmp3 = new asn1();
        asn1 tmp4 = new asn1();
        tmp1.setOID(oid);
        if (kind == 1) tmp2.setPrintableString(value);
        else if (kind == 2) tmp2.setIA5String(value);
        else tmp2.setUTF8String(value);
        tmp3.setSequence(tmp1, tmp2);
        tmp4.setSet(tmp3);
        // Appended in call order, which keeps the RDN order of the items.
        byte[] wrs = tmp4.getByte();
        names.Write(wrs, 0, wrs.Length);
        tmp4.Dispose();
        tmp3.Dispose();
        tmp2.Dispose();
        tmp1.Dispose();
    }

    /// <summary>
    /// Same identifiers as the CRL code, with NULL parameters.
    /// </summary>
    void makeSignatureAlgorithm(asn1 retChild)
    {
        asn1 tmp = new asn1();
        asn1 tmp2 = new asn1();

        // 1 and any unlisted number, including 0 when no item was given, fall through to the SHA-1
        // identifier.
        if (valueSignatureAlgorithm == 2) tmp.setOID("1.2.840.113549.1.1.11");
        else if (valueSignatureAlgorithm == 3) tmp.setOID("1.2.840.113549.1.1.12");
        else if (valueSignatureAlgorithm == 4) tmp.setOID("1.2.840.113549.1.1.14");
        else if (valueSignatureAlgorithm == 5) tmp.setOID("1.2.840.113549.1.1.13");
        else tmp.setOID("1.2.840.113549.1.1.5");
        // Parameters are an explicit NULL, as RSA PKCS #1 v1.5 identifiers carry.
        tmp2.setNull();
        retChild.setSequence(tmp, tmp2);
        tmp2.Dispose();
        tmp.Dispose();
    }

    /// <summary>
    /// Maps the same numbers to the hash name given to privatekey.setSignatureAlgorithm. The
    /// default is SHA-1, like makeSignatureAlgorithm's.
    /// </summary>
    static string signatureName(int SA)
    {
        if (SA == 2) return "SHA-256";
        if (SA == 3) return "SHA-384";
        if (SA == 4) return "SHA-224";
        if (SA == 5) return "SHA-512";
        return "SHA-1";
    }

    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*

    /// <summary>
    /// Gets the subject's public key: a new key ("create"), a key given as file, base64 or hex, the
    /// card's key ("apply"), or the key of the csr. The subject key object is kept for a root,
    /// which signs itself, and for the output.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool getSubjectKey()
    {
        // Optional provider settings. Each stays null or 0 when its item is absent.
        string cspname = null;
        int csptype = 0;
        string hsm = null;
        int size = 0;
        byte[] keyData = null;

        imKey.resetIndex();
        while (imKey.getItem() != null)
        {
            string item = imKey.getItem();
            // subjectPrivatekey appears at least twice: the first value is the mode, a later one
            // the data. A data value of "0" and any data under "create" or "apply" are ignored.
            if (item == "subjectPrivatekey")
            {
                string wrs = imKey.getString();
                if (keyMode == null)
                {
                    keyMode = wrs;
                }
                else if (wrs != "0")
                {
                    // file, base64, hex の値
                    if (keyMode == "file") keyData = readKeyFile(wrs);
                    else if (keyMode == "base64") keyData = Module1.base642byte(wrs);
                    else if (keyMode == "hex") keyData = Module1.hex2byte(wrs);
                }
            }
            else if (item == "cryptographicProviderNames")
            {
                cspname = imKey.getString();
            }
            else if (item == "ProviderType")
            {
                csptype = (int)imKey.getInt64();
            }
            else if (item == "keySize")
            {
                size = (int)imKey.getInt64();
            }
            else if (item == "HSMtype")
            {
                hsm = imKey.getString();
            }
            imKey.nextIndex();
        }

        // No subjectPrivatekey item at all means the key is taken from the csr, and subjectKey
        // stays null.
        if (keyMode == null)
        {
            return getCsrKey();
        }

        subjectKey = new privatekey();
        // The CSP name and type are optional and apply to every mode.
        if (cspname != null)
        {
            subjectKey.setCspName(cspname, csptype);
        }
        if (keyMode == "apply")
        {
            if (hsm != null)
            {
                subjectKey.setHsmType(hsm);
            }
        }
        else if (keyMode == "create")
        {
            // The keySize item's value, or 0 when absent, is passed as is.
            subjectKey.setKeySize(size);
        }
        else
        {
            // 指定された鍵を読み込む
            RSAParameters rp;
            // Fails for unreadable bytes and also when keyData is null, as with a data value of
            // "0" or an unlisted mode. Both give 10117.
            if (!readKey(keyData, out rp))
            {
                Module1.errorMessage(10117, "subjectPrivatekeyタグで指定された秘密鍵が読めません。");
                errCode = 10117;
                return false;
            }
            // The loaded parts go to the provider object; the file's own padding was fixed by
            // readKey.
            subjectKey.setN(rp.Modulus);
            subjectKey.setE(rp.Exponent);
            subjectKey.setD(rp.D);
            subjectKey.setP(rp.P);
            subjectKey.setQ(rp.Q);
            subjectKey.setDP(rp.DP);
            subjectKey.setDQ(rp.DQ);
            subjectKey.setInverseQ(rp.InverseQ);
        }
        // Set before prepareProvider so that the provider is prepared with this hash.
        subjectKey.setSignatureAlgorithm(signatureName(valueSignatureAlgorithm));
        // A provider that can't be prepared returns false with no message here; issueCert reports
        // 10116.
        if (!subjectKey.prepareProvider())
        {
            return false;
        }

        if (keyMode == "apply")
        {
            // カードの証明書から公開鍵を取り出す
            byte[] wrc = subjectKey.getCardCertificate();
            // A card without a certificate, or one whose public key can't be read, gives 10118.
            // readCertificateKey has already stacked Ks.
            if (wrc == null || !readCertificateKey(wrc))
            {
                Module1.errorMessage(10118, "カードの証明書が読めません。");
                errCode = 10118;
                return false;
            }
        }
        else
        {
            // Exports the private parts too, so a created key's generated values and a loaded
            // key's values are read back the same way.
            RSAParameters rp = subjectKey.getProvider().ExportParameters(true);
            subjectN = rp.Modulus;
            subjectE = rp.Exponent;
            // A created key's size is not stacked here; for a loaded key the size comes from the
            // key itself.
            if (keyMode != "create")
            {
                fds.stackElementInt64("Ks", subjectKey.getKeySize());
            }
            // 認証局は後で署名に使うので秘密鍵まで記録する
            if (valueCa)
            {
                fds.stackElementArray("Kd", rp.D);
                fds.stackElementArray("Kp", rp.P);
                fds.stackElementArray("Kq", rp.Q);
                fds.stackElementArray("K1", rp.DP);
                fds.stackElementArray("K2", rp.DQ);
                fds.stackElementArray("Ki", rp.InverseQ);
            }
        }
        // makePublicKey always returns true, so this path succeeds once the provider is ready.
        return makePublicKey();
    }

    /// <summary>
    /// A key file holds the bytes as this class writes a .key (a CSP blob), or a PKCS #1
    /// RSAPrivateKey or PKCS #8 PrivateKeyInfo in DER or PEM.
    /// </summary>
    static byte[] readKeyFile(string name)
    {
        // DER and CSP-blob files pass through fromPem unchanged; only PEM text is decoded.
        byte[] wrs = Module1.file2byte(name);
        return fromPem(wrs);
    }

    /// <summary>
    /// PEM text is turned into its DER bytes; anything else is returned unchanged.
    /// </summary>
    static byte[] fromPem(byte[] VL)
    {
        // Anything shorter than 11 bytes can't start with the ten characters "-----BEGIN" plus
        // content, so it is returned as is.
        if (VL == null || VL.Length < 11)
        {
            return VL;
        }
        // Binary DER starts with 0x30 and a blob with other bytes, so neither passes the
        // "-----BEGIN" test.
        string text = System.Text.Encoding.ASCII.GetString(VL);
        if (!text.StartsWith("-----BEGIN"))
        {
            return VL;
        }
        // Drops every line that starts with "-----" (the BEGIN and END lines) and joins the rest
        // with surrounding spaces trimmed.
        string[] lines = text.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
        string body = "";
        foreach (string line in lines)
        {
            if (!line.StartsWith("-----"))
            {
                body = body + line.Trim();
            }
        }
        // Throws FormatException when the joined body isn't base64.
        return Convert.FromBase64String(body);
    }

    /// <summary>
    /// Decodes DER (PKCS #1 or PKCS #8) or a CSP blob into RSAParameters. True only when a private
    /// exponent was found.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    static bool readKey(byte[] VL, out RSAParameters rp)
    {
        // Assigned first so that the out value is set on every early return.
        rp = new RSAParameters();
        if (VL == null || VL.Length < 2)
        {
            return false;
        }
        try
        {
            // 0x30 is the SEQUENCE tag, so DER keys take this branch and anything else is handed
            // to ImportCspBlob.
            if (VL[0] == 0x30)
            {
                // RSAPrivateKey ::= SEQUENCE { version, n, e, d, p, q, dp, dq, qinv }
                analyze wka = new analyze();
                if (!wka.execAnalyze(VL))
                {
                    wka.Dispose();
                    return false;
                }
                // key starts as the whole structure. It is replaced by the first child of the
                // third element when there are exactly three children and that element has
                // content, the PrivateKeyInfo shape.
                analyze key = wka;
                // PKCS #8 PrivateKeyInfo { version, algorithm, OCTET STRING { RSAPrivateKey } }
                if (wka.getChildCount() == 3 && wka.getChildElement(2).getChildCount() > 0)
                {
                    key = wka.getChildElement(2).getChildElement(0);
                }
                // Fewer than nine children cannot be an RSAPrivateKey, so the key is rejected.
                if (key.getChildCount() < 9)
                {
                    wka.Dispose();
                    return false;
                }
                // INTEGER content may carry a 00 sign byte, removed here. half is the CRT part
                // length, e.g. a 256-byte modulus gives 128 and a 129-byte one gives 65.
                byte[] n = stripZero(key.getChildElement(1).getBinary());
                int half = (n.Length + 1) / 2;
                rp.Modulus = n;
                rp.Exponent = stripZero(key.getChildElement(2).getBinary());
                // RSAParameters needs D as long as Modulus and the CRT parts as long as half. An
                // INTEGER that lost leading zeros is padded back, e.g. a 127-byte DP becomes 128
                // bytes.
                rp.D = padZero(key.getChildElement(3).getBinary(), n.Length);
                rp.P = padZero(key.getChildElement(4).getBinary(), half);
                rp.Q = padZero(key.getChildElement(5).getBinary(), half);
                rp.DP = padZero(key.getChildElement(6).getBinary(), half);
                rp.DQ = padZero(key.getChildElement(7).getBinary(), half);
                rp.InverseQ = padZero(key.getChildElement(8).getBinary(), half);
                wka.Dispose();
            }
            else
            {
                RSACryptoServiceProvider wkr = new RSACryptoServiceProvider();
                // Not persisted, so importing the blob leaves no key container behind.
                wkr.PersistKeyInCsp = false;
                wkr.ImportCspBlob(VL);
                rp = wkr.ExportParameters(true);
                wkr.Clear();
            }
        }
        catch (Exception e)
        {
            // Any exception, such as a malformed blob, is reported and ends in false.
            Module1.errorMessage2(e.Message);
            return false;
        }
        // A public-only blob exports no D, so it is refused here like an unreadable key.
        return rp.D != null;
    }

    /// <summary>
    /// Takes the public key, and the subject where the request has none, from the csr.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool getCsrKey()
    {
        byte[] csr = null;
        // As with the key, the first csr value is the mode and later values the data; a later data
        // value replaces an earlier one.
        string mode = null;

        imCsr.resetIndex();
        while (imCsr.getItem() != null)
        {
            if (imCsr.getItem() == "csr")
            {
                if (mode == null)
                {
                    mode = imCsr.getString();
                }
                else if (mode == "file")
                {
                    csr = fromPem(Module1.file2byte(imCsr.getString()));
                    // Only the file form records the csr file name as "cn".
                    fds.stackElementString("cn", imCsr.getString());
                }
                else if (mode == "base64")
                {
                    csr = Module1.base642byte(imCsr.getString());
                }
                else if (mode == "hex")
                {
                    csr = Module1.hex2byte(imCsr.getString());
                }
            }
            imCsr.nextIndex();
        }

        bool wrstat = false;
        analyze wka = new analyze();
        // The try covers parsing. Any exception is reported, and the code falls through to 10119
        // because wrstat stays false.
        try
        {
            // CertificationRequest ::= SEQUENCE { info SEQUENCE { version, subject, spki, [0] }, ... }
            if (csr != null && wka.execAnalyze(csr) && wka.getChildCount() > 0)
            {
                // Element 0 of CertificationRequest is certificationRequestInfo, whose third child
                // is subjectPublicKeyInfo.
                analyze info = wka.getChildElement(0);
                if (info.getChildCount() >= 3 && readPublicKey(info.getChildElement(2)))
                {
                    // The csr's subject is used only when imCer gave no subject children, leaving
                    // asn1Subject as an empty name.
                    if (asn1Subject.getSize() <= 2)
                    {
                        byte[] wrs = info.getChildElement(1).getBinary();
                        // The name's content is wrapped in a new SEQUENCE; content that is missing
                        // becomes an empty name.
                        asn1Subject.setSequence(wrs != null ? wrs : new byte[0]);
                    }
                    wrstat = true;
                }
            }
        }
        catch (Exception e)
        {
            Module1.errorMessage2(e.Message);
        }
        // Disposed on every path, after success or an exception.
        wka.Dispose();

        if (!wrstat)
        {
            Module1.errorMessage(10119, "csrタグで指定された証明書要求が読めません。");
            errCode = 10119;
            return false;
        }
        // Reached only when subjectN and subjectE were set by readPublicKey.
        return makePublicKey();
    }

    /// <summary>
    /// Takes the public key of a certificate (DER): tbsCertificate's subjectPublicKeyInfo.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool readCertificateKey(byte[] VL)
    {
        bool wrstat = false;
        analyze wka = new analyze();
        if (wka.execAnalyze(VL) && wka.getChildCount() > 0)
        {
            analyze tbs = wka.getChildElement(0);
            // With the [0] version tag (0xA0) first, subjectPublicKeyInfo is the seventh element
            // (index 6); without it, the sixth (index 5).
            int i = (tbs.getChildCount() > 0 && tbs.getChildElement(0).getType() == 0xa0) ? 6 : 5;
            // A tbsCertificate too short to reach that index gives false and, in the caller,
            // 10118.
            if (tbs.getChildCount() > i)
            {
                wrstat = readPublicKey(tbs.getChildElement(i));
            }
        }
        wka.Dispose();
        return wrstat;
    }

    /// <summary>
    /// SubjectPublicKeyInfo ::= SEQUENCE { algorithm, BIT STRING { RSAPublicKey { n, e } } }.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool readPublicKey(analyze spki)
    {
        if (spki.getChildCount() < 2)
        {
            return false;
        }
        analyze bits = spki.getChildElement(1);
        // The second child must be a BIT STRING (tag 0x03) holding the RSAPublicKey as a child.
        if (bits.getType() != 0x03 || bits.getChildCount() < 1)
        {
            return false;
        }
        analyze pub = bits.getChildElement(0);
        if (pub.getChildCount() < 2)
        {
            return false;
        }
        // Sign bytes are removed so that N and E match the form used by the key paths.
        subjectN = stripZero(pub.getChildElement(0).getBinary());
        subjectE = stripZero(pub.getChildElement(1).getBinary());
        // Size in bits from the stripped modulus, e.g. 256 bytes gives 2048.
        fds.stackElementInt64("Ks", subjectN.Length * 8);
        return true;
    }

    /// <summary>
    /// Builds subjectPublicKeyInfo from N and E, the subject key identifier from it, and records
    /// the public parts of an authority.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makePublicKey()
    {
        asn1 tmp1 = new asn1();
        asn1 tmp2 = new asn1();
        asn1 tmp3 = new asn1();
        asn1 tmp4 = new asn1();
        asn1 tmp5 = new asn1();
        asn1 tmp6 = new asn1();

        // unsignedBytes restores a sign byte where the top bit is set, so the INTEGER stays
        // positive.
        tmp1.setInteger(unsignedBytes(subjectN));
        tmp2.setInteger(unsignedBytes(subjectE));
        tmp3.setSequence(tmp1, tmp2);
        // rsaEncryption with NULL parameters as the AlgorithmIdentifier.
        tmp4.setOID("1.2.840.113549.1.1.1");
        tmp5.setNull();
        tmp6.setSequence(tmp4, tmp5);
        // tmp1 is set again, now as the BIT STRING with 0 unused bits that holds the RSAPublicKey
        // DER.
        tmp1.setBitString(0, tmp3.getByte());
        asn1PublicKey.setSequence(tmp6, tmp1);

        // subjectKeyIdentifier の既定値: 公開鍵(BIT STRING の中身)の SHA-1
        subjectKeyId = hashKey(tmp3.getByte(), "SHA-1");

        // The public parts of an authority are recorded for any key source, so getIssuer can
        // rebuild them later.
        if (valueCa)
        {
            fds.stackElementArray("Kn", subjectN);
            fds.stackElementArray("Ke", subjectE);
        }

        tmp6.Dispose();
        tmp5.Dispose();
        tmp4.Dispose();
        tmp3.Dispose();
        tmp2.Dispose();
        tmp1.Dispose();
        return true;
    }

    /// <summary>
    /// Only "SHA-256" selects SHA-256; any other name gives SHA-1.
    /// </summary>
    static byte[] hashKey(byte[] VL, string method)
    {
        HashAlgorithm hs;
        if (method == "SHA-256") hs = new SHA256Managed();
        else hs = new SHA1CryptoServiceProvider();
        byte[] wrs = hs.ComputeHash(VL);
        hs.Dispose();
        return wrs;
    }

    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*

    /// <summary>
    /// For a root (issuer 0) the issuer is the subject and the subject key signs. Otherwise the
    /// issuer's name and key come from the store, loaded as the CRL code loads them.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool getIssuer()
    {
        int kk, hs;
        string wrs;

        // A root needs no issuer lookup: its issuer name is its own subject, and subjectKey signs
        // in makeCertificate.
        if (issuerNumber == 0)
        {
            // The subject's full encoding is copied as raw bytes, so issuer and subject are
            // byte-identical.
            asn1Issuer.setChar(asn1Subject.getByte());
            return true;
        }

        // A number with no stored subject gives 10120, with the number in the second message.
        byte[] wras0 = fds.getSubject(issuerNumber);
        if (wras0 == null)
        {
            Module1.errorMessage(10120, "issuerタグで指定された認証局が見つかりませんでした。");
            Module1.errorMessage2(issuerNumber + "は無効です。");
            errCode = 10120;
            return false;
        }
        asn1Issuer.setChar(wras0);

        issuerKey = new privatekey();

        // The stored provider type; a negative value becomes 0 before it is used.
        kk = (int)fds.getInt64(issuerNumber, "Pt");
        if (kk < 0)
        {
            kk = 0;
        }
        // Empty or missing CSP and HSM names are skipped, and the provider object keeps its
        // defaults.
        wrs = fds.getString(issuerNumber, "Pn");
        if (!string.IsNullOrEmpty(wrs))
        {
            issuerKey.setCspName(wrs, kk);
        }
        wrs = fds.getString(issuerNumber, "Ht");
        if (!string.IsNullOrEmpty(wrs))
        {
            issuerKey.setHsmType(wrs);
        }
        // The stored key size is applied only when positive.
        hs = (int)fds.getInt64(issuerNumber, "Ks");
        if (hs > 0)
        {
            issuerKey.setKeySize(hs);
        }
        // The issuer's own stored signature setting is used here, not this certificate's
        // valueSignatureAlgorithm.
        wrs = fds.getString(issuerNumber, "sg");
        if (!string.IsNullOrEmpty(wrs))
        {
            issuerKey.setSignatureAlgorithm(wrs);
        }
        // Public parts first. The private parts below exist only for an authority whose key was
        // loaded or exported when it was issued.
        if (fds.getArray(issuerNumber, "Kn") != null)
        {
            issuerKey.setN(fds.getArray(issuerNumber, "Kn"));
            issuerKey.setE(fds.getArray(issuerNumber, "Ke"));
        }
        if (fds.getArray(issuerNumber, "Kd") != null)
        {
            issuerKey.setD(fds.getArray(issuerNumber, "Kd"));
            issuerKey.setP(fds.getArray(issuerNumber, "Kp"));
            issuerKey.setQ(fds.getArray(issuerNumber, "Kq"));
            issuerKey.setDP(fds.getArray(issuerNumber, "K1"));
            issuerKey.setDQ(fds.getArray(issuerNumber, "K2"));
            issuerKey.setInverseQ(fds.getArray(issuerNumber, "Ki"));
        }
        // The stage result is whether the issuer's provider could be prepared; false becomes
        // 10114.
        return issuerKey.prepareProvider();
    }

    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*

    /// <summary>
    /// TBSCertificate ::= SEQUENCE { [0] version, serialNumber, signature, issuer, validity,
    /// subject, subjectPublicKeyInfo, [3] extensions }, then the hash of its DER is signed with the
    /// issuer's key, or the subject's own for a root.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeCertificate()
    {
        bool wrstat = false;
        byte[] hsha, sign;

        asn1 asn1Version = new asn1();
        asn1 asn1Serial = new asn1();
        asn1 asn1Validity = new asn1();
        asn1 asn1Extensions = new asn1();
        asn1 asn1Basic = new asn1();
        asn1 asn1Cert = new asn1();
        asn1 tmp = new asn1();

        // Short-circuits, so a validity error stops before extensions are built. The builders set
        // their own codes, and issueCert then reports 10113.
        if (makeVersion(asn1Version) && makeValidity(asn1Validity) && makeExtensions(asn1Extensions))
        {
            asn1Serial.setInteger(serialBytes(valueSerialNumber));
            // Stacked before signing; a later failure cancels it with the rest of the stack.
            fds.stackElementArray("SB", asn1Subject.getByte());

            // makeExtensions leaves the part unset when nothing was built, and a size over 2 is
            // taken to mean it was set, so TBSCertificate omits [3].
            if (asn1Extensions.getSize() > 2)
            {
                asn1Basic.setSequence(asn1Version, asn1Serial, asn1SignatureAlgorithm, asn1Issuer, asn1Validity, asn1Subject, asn1PublicKey, asn1Extensions);
            }
            else
            {
                asn1Basic.setSequence(asn1Version, asn1Serial, asn1SignatureAlgorithm, asn1Issuer, asn1Validity, asn1Subject, asn1PublicKey);
            }

            // The digest of the TBSCertificate DER is computed here with the hash named by
            // valueSignatureAlgorithm, and getSignHash receives only that digest.
            if (valueSignatureAlgorithm == 2)
            {
                var SHA256 = new SHA256Managed();
                hsha = SHA256.ComputeHash(asn1Basic.getByte());
                SHA256.Dispose();
            }
            else if (valueSignatureAlgorithm == 3)
            {
                var SHA384 = new SHA384Managed();
                hsha = SHA384.ComputeHash(asn1Basic.getByte());
                SHA384.Dispose();
            }
            else if (valueSignatureAlgorithm == 5)
            {
                var SHA512 = new SHA512Managed();
                hsha = SHA512.ComputeHash(asn1Basic.getByte());
                SHA512.Dispose();
            }
            else if (valueSignatureAlgorithm == 4)
            {
                hsha = new byte[1] { 0 };
            }
            else
            {
                var SHA1 = new SHA1CryptoServiceProvider();
                hsha = SHA1.ComputeHash(asn1Basic.getByte());
                SHA1.Dispose();
            }

            // A root signs with its own subject key; any other certificate uses the key getIssuer
            // prepared.
            if (issuerNumber == 0)
            {
                sign = subjectKey.getSignHash(hsha);
            }
            else
            {
                sign = issuerKey.getSignHash(hsha);
            }

            if (sign != null)
            {
                // The signature goes into a BIT STRING with 0 unused bits.
                tmp.setBitString(0, sign);
                // Certificate ::= SEQUENCE { tbsCertificate, signatureAlgorithm, signatureValue },
                // reusing the same algorithm object as inside TBSCertificate.
                asn1Cert.setSequence(asn1Basic, asn1SignatureAlgorithm, tmp);
                // Kept for outCertificate and stacked as "CE", where later runs read it for
                // withCertificate chains.
                certificate = asn1Cert.getByte();
                fds.stackElementArray("CE", certificate);
                wrstat = true;
            }
            else
            {
                Module1.errorMessage(10115, "証明書の署名に失敗しました。");
                Module1.errorMessage2("署名結果が想定外です。");
                errCode = 10115;
            }
        }

        // Every temporary is released whether or not signing succeeded.
        tmp.Dispose();
        asn1Cert.Dispose();
        asn1Basic.Dispose();
        asn1Extensions.Dispose();
        asn1Validity.Dispose();
        asn1Serial.Dispose();
        asn1Version.Dispose();
        return wrstat;
    }

    /// <summary>
    /// v1 is encoded as 0, v2 as 1 and v3 as 2, inside [0].
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeVersion(asn1 retChild)
    {
        asn1 tmp = new asn1();
        string wrs = null;

        // The last version item wins. A missing item or any other value gives v3.
        imCer.resetIndex();
        while (imCer.getItem() != null)
        {
            if (imCer.getItem() == "version")
            {
                wrs = imCer.getString();
            }
            imCer.nextIndex();
        }
        if (wrs == "v1") tmp.setInteger(0);
        else if (wrs == "v2") tmp.setInteger(1);
        else tmp.setInteger(2);
        // Wrapped in the explicit [0] tag that TBSCertificate uses for version.
        retChild.setCSA0(tmp.getByte());
        tmp.Dispose();
        return true;
    }

    /// <summary>
    /// The first validity item holds the zone; notBefore and notAfter are shifted to UTC as Ph1
    /// reads them (JST -9 hours, GMT and UTC unchanged).
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeValidity(asn1 retChild)
    {
        int timeDiff = 0;
        bool zone = false;
        asn1 tmp1 = new asn1();
        asn1 tmp2 = new asn1();

        try
        {
            imCer.resetIndex();
            while (imCer.getItem() != null)
            {
                // Only the first validity item sets the zone. "JST" shifts by -9 hours and any
                // other value by 0, e.g. 09:00 JST is written as 00:00 UTC.
                if (imCer.getItem() == "validity" && !zone)
                {
                    zone = true;
                    timeDiff = (imCer.getString() == "JST") ? -9 : 0;
                }
                else if (imCer.getItem() == "notBefore")
                {
                    // Convert.ToDateTime parses with the current culture; a string it can't parse
                    // throws and lands in the catch.
                    tmp1.setUTCTime(Convert.ToDateTime(imCer.getString()).AddHours(timeDiff));
                }
                else if (imCer.getItem() == "notAfter")
                {
                    tmp2.setUTCTime(Convert.ToDateTime(imCer.getString()).AddHours(timeDiff));
                }
                imCer.nextIndex();
            }
            // Validity ::= SEQUENCE { notBefore, notAfter }, both as UTCTime.
            retChild.setSequence(tmp1, tmp2);
        }
        catch (Exception e)
        {
            Module1.errorMessage(10180, "validityタグの子要素には日時を指定してください。");
            Module1.errorMessage2(e.Message);
            errCode = 10180;
            return false;
        }
        finally
        {
            // Runs on success and failure, after retChild was built or the error was recorded.
            tmp2.Dispose();
            tmp1.Dispose();
        }
        return true;
    }

    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*

    /// <summary>
    /// The children of "extensions" in tag order, each as one Extension, wrapped as
    /// [3] SEQUENCE. No extensions leaves retChild unset.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeExtensions(asn1 retChild)
    {
        bool wrstat = true;
        MemoryStream exts = new MemoryStream();

        imCer.resetIndex();
        // Finds the opening "extensions" item, the one whose value is "1"; the nextIndex after it
        // moves onto the first child.
        while (imCer.getItem() != null && !(imCer.getItem() == "extensions" && imCer.getString() == "1"))
        {
            imCer.nextIndex();
        }
        imCer.nextIndex();

        // Each builder starts on its own item and leaves the cursor on its last item: the closing
        // tag, the raw data item, or the same item for keyUsage. The nextIndex below then steps
        // past it.
        while (wrstat && imCer.getItem() != null && imCer.getItem() != "extensions")
        {
            asn1 ext = new asn1();
            string item = imCer.getItem();

            // Dispatch is by exact tag name, and the extensions appear in the certificate in tag
            // order.
            if (item == "subjectKeyIdentifier") wrstat = makeSubjectKeyIdentifier(ext);
            else if (item == "authorityKeyIdentifier") wrstat = makeAuthorityKeyIdentifier(ext);
            else if (item == "keyUsage") wrstat = makeKeyUsage(ext);
            else if (item == "basicConstraints") wrstat = makeBasicConstraints(ext);
            else if (item == "certificatePolicies") wrstat = makeCertificatePolicies(ext);
            else if (item == "cRLDistributionPoints") wrstat = makeCrlDistributionPoints(ext);
            else if (item == "AuthorityInfoAccess") wrstat = makeAuthorityInfoAccess(ext);
            else if (item == "originalData") wrstat = makeOrgdata(ext);
            else
            {
                // An unknown tag sets 10212 and ends the loop; no extensions are kept.
                Module1.errorMessage(10212, "処理できないタグが見つかりました。");
                Module1.errorMessage2(item + "は無効です。");
                errCode = 10212;
                wrstat = false;
            }

            // Builders that produced nothing, such as the first keyUsage entry or empty policies,
            // leave ext at a size of 2 or less and add no bytes.
            if (wrstat && ext.getSize() > 2)
            {
                byte[] wrs = ext.getByte();
                exts.Write(wrs, 0, wrs.Length);
            }
            ext.Dispose();
            imCer.nextIndex();
        }

        // Extensions ::= SEQUENCE OF Extension, then the explicit [3] tag.
        if (wrstat && exts.Length > 0)
        {
            asn1 tmp = new asn1();
            tmp.setSequence(exts.ToArray());
            retChild.setCSA3(tmp.getByte());
            tmp.Dispose();
        }
        return wrstat;
    }

    /// <summary>
    /// Extension ::= SEQUENCE { extnID, critical BOOLEAN (only when given), extnValue }. As in the
    /// CRL code, "critical" gives TRUE, "non-critical" FALSE, and anything else leaves it out.
    /// </summary>
    static void makeExtension(asn1 retChild, string oid, string critical, byte[] value)
    {
        asn1 tmp1 = new asn1();
        asn1 tmp2 = new asn1();
        asn1 tmp3 = new asn1();

        tmp1.setOID(oid);
        tmp3.setOctetString(value);
        if (critical == "critical")
        {
            tmp2.setBoolean(true);
            retChild.setSequence(tmp1, tmp2, tmp3);
        }
        else if (critical == "non-critical")
        {
            tmp2.setBoolean(false);
            retChild.setSequence(tmp1, tmp2, tmp3);
        }
        else
        {
            retChild.setSequence(tmp1, tmp3);
        }
        tmp3.Dispose();
        tmp2.Dispose();
        tmp1.Dispose();
    }

    /// <summary>
    /// With "file", "base64" or "hex" the decoded bytes are the whole extension, as in the CRL
    /// code. Returns null otherwise.
    /// </summary>
    byte[] rawExtension()
    {
        // The current item's value is the mode and the data is on the next item, where the cursor
        // is left. For any other value the cursor doesn't move.
        string wrs = imCer.getString();
        if (wrs == "file")
        {
            imCer.nextIndex();
            return Module1.file2byte(imCer.getString());
        }
        if (wrs == "base64")
        {
            imCer.nextIndex();
            return Module1.base642byte(imCer.getString());
        }
        if (wrs == "hex")
        {
            imCer.nextIndex();
            return Module1.hex2byte(imCer.getString());
        }
        return null;
    }

    /// <summary>
    /// Callers read the opening value as criticality before calling rawExtension, so the same value
    /// is both the critical setting and the raw mode.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeSubjectKeyIdentifier(asn1 retChild)
    {
        string critical = imCer.getString();
        byte[] raw = rawExtension();

        // Raw bytes are used whole, and no "sk" record is stacked for them.
        if (raw != null)
        {
            retChild.setChar(raw);
            return true;
        }

        imCer.nextIndex();
        while (imCer.getItem() != null && imCer.getItem() != "subjectKeyIdentifier")
        {
            // Only a SHA-256 subjectKeyHash changes the identifier. It also changes a root's
            // authority keyIdentifier when authorityKeyIdentifier comes later in tag order.
            if (imCer.getItem() == "subjectKeyHash" && imCer.getString() == "SHA-256")
            {
                subjectKeyId = hashKey(publicKeyBits(), "SHA-256");
            }
            imCer.nextIndex();
        }

        asn1 tmp = new asn1();
        // KeyIdentifier ::= OCTET STRING, which makeExtension wraps again as extnValue.
        tmp.setOctetString(subjectKeyId);
        makeExtension(retChild, "2.5.29.14", critical, tmp.getByte());
        // Stacked so that certificates later issued by this one take it as their keyIdentifier.
        fds.stackElementArray("sk", subjectKeyId);
        tmp.Dispose();
        return true;
    }

    /// <summary>
    /// The RSAPublicKey bytes inside subjectPublicKeyInfo's BIT STRING.
    /// </summary>
    byte[] publicKeyBits()
    {
        // Rebuilds the same RSAPublicKey bytes that makePublicKey hashes, so only the hash
        // differs.
        asn1 tmp1 = new asn1();
        asn1 tmp2 = new asn1();
        tmp1.setInteger(unsignedBytes(subjectN));
        tmp2.setInteger(unsignedBytes(subjectE));
        asn1 tmp3 = new asn1();
        tmp3.setSequence(tmp1, tmp2);
        byte[] wrs = tmp3.getByte();
        tmp3.Dispose();
        tmp2.Dispose();
        tmp1.Dispose();
        return wrs;
    }

    /// <summary>
    /// keyIdentifier [0] is the issuer's stored "sk" (for a root the subject's own identifier),
    /// authorityCertIssuer [1] the name of the issuer certificate's issuer and
    /// authorityCertSerialNumber [2] the issuer certificate's serial number, so that the pair names
    /// the issuer certificate. With no children all three are made.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeAuthorityKeyIdentifier(asn1 retChild)
    {
        // Opening value, as in the other builders: criticality, or a raw mode that rawExtension
        // acts on.
        string critical = imCer.getString();
        byte[] raw = rawExtension();
        MemoryStream wrm = new MemoryStream();
        bool keyHash = false, subject = false, serial = false;

        if (raw != null)
        {
            retChild.setChar(raw);
            // For raw input the raw bytes themselves are recorded as "ak".
            fds.stackElementArray("ak", raw);
            return true;
        }

        // Only the presence of each child matters; its value is not read.
        imCer.nextIndex();
        while (imCer.getItem() != null && imCer.getItem() != "authorityKeyIdentifier")
        {
            if (imCer.getItem() == "issuerKeyHash") keyHash = true;
            else if (imCer.getItem() == "issuerSubject") subject = true;
            else if (imCer.getItem() == "issuerSerialNumber") serial = true;
            imCer.nextIndex();
        }
        // With no children, keyIdentifier, authorityCertIssuer and authorityCertSerialNumber are
        // all included.
        if (!keyHash && !subject && !serial)
        {
            keyHash = subject = serial = true;
        }

        asn1 tmp1 = new asn1();
        asn1 tmp2 = new asn1();
        asn1 tmp3 = new asn1();
        byte[] wrs;

        if (keyHash)
        {
            // A root uses its current subjectKeyId; an issued certificate uses the issuer's stored
            // "sk".
            wrs = (issuerNumber == 0) ? subjectKeyId : fds.getArray(issuerNumber, "sk");
            if (wrs == null)
            {
                // 記録のない認証局は公開鍵の SHA-1 とする
                wrs = issuerKeyId();
            }
            // With neither a stored "sk" nor stored Kn/Ke the keyIdentifier is left out; the other
            // parts are still built.
            if (wrs != null)
            {
                // Implicit [0] context tag on the identifier bytes.
                tmp1.setCS80(wrs);
                wrs = tmp1.getByte();
                wrm.Write(wrs, 0, wrs.Length);
            }
        }
        if (subject)
        {
            // "is" is the issuer's own issuer number. When it isn't positive, as for a root
            // issuer, asn1Issuer (the issuer's own name) is used.
            long ii = (issuerNumber == 0) ? 0 : fds.getInt64(issuerNumber, "is");
            wrs = (ii > 0) ? fds.getSubject(ii) : asn1Issuer.getByte();
            if (wrs != null)
            {
                // The name goes in a [4] directoryName inside the [1] GeneralNames; tmp1 is reused
                // for each part in turn.
                tmp2.setCSA4(wrs);
                tmp1.setCSA1(tmp2.getByte());
                wrs = tmp1.getByte();
                wrm.Write(wrs, 0, wrs.Length);
            }
        }
        if (serial)
        {
            // A root uses its own serial. Otherwise the issuer's stored "sm" is used when
            // positive, else the issuer number itself.
            long t = (issuerNumber == 0) ? valueSerialNumber : issuerNumber;
            if (issuerNumber != 0 && fds.getInt64(issuerNumber, "sm") > 0)
            {
                t = fds.getInt64(issuerNumber, "sm");
            }
            // Implicit [2] with the same minimal INTEGER content as serialNumber.
            tmp1.setCS82(serialBytes(t));
            wrs = tmp1.getByte();
            wrm.Write(wrs, 0, wrs.Length);
        }

        // AuthorityKeyIdentifier ::= SEQUENCE of whichever parts were written, in tag order [0],
        // [1], [2].
        tmp3.setSequence(wrm.ToArray());
        makeExtension(retChild, "2.5.29.35", critical, tmp3.getByte());
        // The whole Extension encoding, OID and criticality included, is recorded as "ak".
        fds.stackElementArray("ak", retChild.getByte());

        tmp3.Dispose();
        tmp2.Dispose();
        tmp1.Dispose();
        return true;
    }

    /// <summary>
    /// SHA-1 of an RSAPublicKey rebuilt from the issuer's stored Kn and Ke, the same form as a
    /// default subjectKeyId. Returns null when either record is missing.
    /// </summary>
    byte[] issuerKeyId()
    {
        byte[] n = fds.getArray(issuerNumber, "Kn");
        byte[] e = fds.getArray(issuerNumber, "Ke");
        if (n == null || e == null)
        {
            return null;
        }
        asn1 tmp1 = new asn1();
        asn1 tmp2 = new asn1();
        asn1 tmp3 = new asn1();
        tmp1.setInteger(unsignedBytes(n));
        tmp2.setInteger(unsignedBytes(e));
        tmp3.setSequence(tmp1, tmp2);
        byte[] wrs = hashKey(tmp3.getByte(), "SHA-1");
        tmp3.Dispose();
        tmp2.Dispose();
        tmp1.Dispose();
        return wrs;
    }

    /// <summary>
    /// The comma list of usage names becomes the named bits of the BIT STRING, digitalSignature
    /// (0) to decipherOnly (8), with the trailing zero bits counted as unused.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeKeyUsage(asn1 retChild)
    {
        // Array index equals the KeyUsage bit number.
        string[] names = { "digitalSignature", "nonRepudiation", "keyEncipherment", "dataEncipherment", "keyAgreement", "keyCertSign", "cRLSign", "encipherOnly", "decipherOnly" };
        int bits = 0;
        int i, last = -1;

        // keyUsage is stacked twice with no closing item: first its criticality, then the list.
        if (imCer.getString() == "defualt" || imCer.getString() == "critical" || imCer.getString() == "non-critical")
        {
            // Only the criticality is kept. Returning true with retChild unset makes
            // makeExtensions write nothing for this entry.
            keyUsageCritical = imCer.getString();
            return true;
        }

        // Names are trimmed and matched exactly; unknown or repeated names add no bits.
        foreach (string wrs in imCer.getString().Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
        {
            for (i = 0; i < names.Length; i++)
            {
                if (wrs.Trim() == names[i])
                {
                    bits |= 1 << i;
                    if (last < i) last = i;
                }
            }
        }
        // A list with no known name builds no extension.
        if (last < 0)
        {
            return true;
        }

        // One byte covers bits 0 to 7; decipherOnly (bit 8) needs a second byte.
        byte[] val = new byte[last / 8 + 1];
        for (i = 0; i <= last; i++)
        {
            if ((bits & (1 << i)) != 0)
            {
                // Bit 0 is the most significant bit of the first byte, e.g. bit 5 gives 0x04.
                val[i / 8] |= (byte)(0x80 >> (i % 8));
            }
        }
        asn1 tmp = new asn1();
        // digitalSignature, keyCertSign, cRLSign give bits 0, 5, 6: one byte 0x86, last 6, so 1
        // unused bit. decipherOnly alone gives 80 in the second byte and 7 unused bits.
        tmp.setBitString(7 - last % 8, val);
        // keyUsageCritical stays null when no criticality entry came first, and then the BOOLEAN
        // is left out.
        makeExtension(retChild, "2.5.29.15", keyUsageCritical, tmp.getByte());
        tmp.Dispose();
        return true;
    }

    /// <summary>
    /// BasicConstraints ::= SEQUENCE { cA BOOLEAN (TRUE only), pathLenConstraint INTEGER (CA
    /// only) }; an end entity gets an empty SEQUENCE.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeBasicConstraints(asn1 retChild)
    {
        string critical = imCer.getString();
        bool ca = false;
        // -1 means absent; 0 and above are written, 0 being a valid pathLenConstraint.
        long pathLen = -1;

        imCer.nextIndex();
        while (imCer.getItem() != null && imCer.getItem() != "basicConstraints")
        {
            // Read from this extension's own children; the certificate-level valueCa is not
            // consulted.
            if (imCer.getItem() == "cA") ca = (imCer.getString() == "CA");
            else if (imCer.getItem() == "pathLenConstraint") pathLen = imCer.getInt64();
            imCer.nextIndex();
        }

        asn1 tmp1 = new asn1();
        asn1 tmp2 = new asn1();
        asn1 tmp3 = new asn1();
        if (ca)
        {
            tmp1.setBoolean(true);
            if (pathLen >= 0)
            {
                tmp2.setInteger(pathLen);
                tmp3.setSequence(tmp1, tmp2);
            }
            else
            {
                tmp3.setSequence(tmp1);
            }
        }
        else
        {
            // cA FALSE is the default and is omitted, so an end entity gets SEQUENCE {}.
            tmp3.setSequence(new byte[0]);
        }
        makeExtension(retChild, "2.5.29.19", critical, tmp3.getByte());
        tmp3.Dispose();
        tmp2.Dispose();
        tmp1.Dispose();
        return true;
    }

    /// <summary>
    /// One PolicyInformation per policyInfo: the policy OID ("anyPolicy" is 2.5.29.32.0) with a
    /// CPS URI qualifier or a user notice qualifier (explicitText as UTF8String).
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeCertificatePolicies(asn1 retChild)
    {
        // Builds the SEQUENCE OF PolicyInformation as the children are read. Each policyInfo with
        // value "1" opens a policy and the next policyInfo closes it.
        string critical = imCer.getString();
        MemoryStream policies = new MemoryStream();
        string oid = null, cps = null, notice = null;
        byte[] wrs;

        imCer.nextIndex();
        while (imCer.getItem() != null && imCer.getItem() != "certificatePolicies")
        {
            string item = imCer.getItem();
            if (item == "policyInfo" && imCer.getString() == "1")
            {
                // Clears the previous policy's values so qualifiers never carry over.
                oid = null; cps = null; notice = null;
            }
            else if (item == "policyOID")
            {
                // "anyPolicy" maps to its OID; any other value is used as a dotted OID.
                oid = (imCer.getString() == "anyPolicy") ? "2.5.29.32.0" : imCer.getString();
            }
            else if (item == "CPSuri") cps = imCer.getString();
            else if (item == "userNotice") notice = imCer.getString();
            else if (item == "policyInfo" && oid != null)
            {
                // A closing policyInfo without a policyOID is skipped. When both CPSuri and
                // userNotice are given, only the CPS qualifier is written.
                asn1 tmp1 = new asn1();
                asn1 tmp2 = new asn1();
                asn1 tmp3 = new asn1();
                asn1 tmp4 = new asn1();
                asn1 tmp5 = new asn1();
                asn1 tmp6 = new asn1();
                tmp1.setOID(oid);
                if (cps != null)
                {
                    // PolicyQualifierInfo { id-qt-cps, IA5String }, inside the qualifiers
                    // SEQUENCE.
                    tmp2.setOID("1.3.6.1.5.5.7.2.1");
                    tmp3.setIA5String(cps);
                    tmp4.setSequence(tmp2, tmp3);
                    tmp5.setSequence(tmp4);
                    tmp6.setSequence(tmp1, tmp5);
                }
                else if (notice != null)
                {
                    // UserNotice ::= SEQUENCE { explicitText }. tmp3 is then set again as the
                    // PolicyQualifierInfo { id-qt-unotice, UserNotice }.
                    tmp2.setOID("1.3.6.1.5.5.7.2.2");
                    tmp3.setUTF8String(notice);
                    tmp4.setSequence(tmp3);
                    tmp3.setSequence(tmp2, tmp4);
                    tmp5.setSequence(tmp3);
                    tmp6.setSequence(tmp1, tmp5);
                }
                else
                {
                    // A policy with no qualifier is just SEQUENCE { policyIdentifier }.
                    tmp6.setSequence(tmp1);
                }
                wrs = tmp6.getByte();
                policies.Write(wrs, 0, wrs.Length);
                tmp6.Dispose(); tmp5.Dispose(); tmp4.Dispose(); tmp3.Dispose(); tmp2.Dispose(); tmp1.Dispose();
            }
            imCer.nextIndex();
        }

        // Without any complete policy no extension is made.
        if (policies.Length > 0)
        {
            asn1 tmp = new asn1();
            tmp.setSequence(policies.ToArray());
            makeExtension(retChild, "2.5.29.32", critical, tmp.getByte());
            tmp.Dispose();
        }
        return true;
    }

    /// <summary>
    /// One DistributionPoint { [0] { [0] fullName { [6] URI } } } per distUrl.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeCrlDistributionPoints(asn1 retChild)
    {
        string critical = imCer.getString();
        MemoryStream points = new MemoryStream();

        imCer.nextIndex();
        while (imCer.getItem() != null && imCer.getItem() != "cRLDistributionPoints")
        {
            // Each distUrl child gives one DistributionPoint; all other children are passed over.
            if (imCer.getItem() == "distUrl")
            {
                asn1 tmp1 = new asn1();
                asn1 tmp2 = new asn1();
                asn1 tmp3 = new asn1();
                asn1 tmp4 = new asn1();
                // The URL's ASCII bytes under [6] uniformResourceIdentifier; Encoding.ASCII turns
                // characters outside ASCII into '?'.
                tmp1.setCS86(System.Text.Encoding.ASCII.GetBytes(imCer.getString()));
                // The inner [0] is fullName and the outer [0] the distributionPoint field.
                tmp2.setCSA0(tmp1.getByte());
                tmp3.setCSA0(tmp2.getByte());
                tmp4.setSequence(tmp3);
                byte[] wrs = tmp4.getByte();
                points.Write(wrs, 0, wrs.Length);
                tmp4.Dispose(); tmp3.Dispose(); tmp2.Dispose(); tmp1.Dispose();
            }
            imCer.nextIndex();
        }

        // Without any distUrl no extension is made.
        if (points.Length > 0)
        {
            asn1 tmp = new asn1();
            tmp.setSequence(points.ToArray());
            makeExtension(retChild, "2.5.29.31", critical, tmp.getByte());
            tmp.Dispose();
        }
        return true;
    }

    /// <summary>
    /// AccessDescription { OID (ocsp 1.3.6.1.5.5.7.48.1 / caIssuers .48.2), [6] URI } per child.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeAuthorityInfoAccess(asn1 retChild)
    {
        string critical = imCer.getString();
        MemoryStream access = new MemoryStream();

        imCer.nextIndex();
        while (imCer.getItem() != null && imCer.getItem() != "AuthorityInfoAccess")
        {
            string oid = null;
            // Only "ocsp" and "caIssuer" children are used; others are passed over.
            if (imCer.getItem() == "ocsp") oid = "1.3.6.1.5.5.7.48.1";
            else if (imCer.getItem() == "caIssuer") oid = "1.3.6.1.5.5.7.48.2";
            if (oid != null)
            {
                asn1 tmp1 = new asn1();
                asn1 tmp2 = new asn1();
                asn1 tmp3 = new asn1();
                tmp1.setOID(oid);
                // accessLocation as a [6] URI GeneralName of the ASCII bytes.
                tmp2.setCS86(System.Text.Encoding.ASCII.GetBytes(imCer.getString()));
                tmp3.setSequence(tmp1, tmp2);
                byte[] wrs = tmp3.getByte();
                access.Write(wrs, 0, wrs.Length);
                tmp3.Dispose(); tmp2.Dispose(); tmp1.Dispose();
            }
            imCer.nextIndex();
        }

        if (access.Length > 0)
        {
            asn1 tmp = new asn1();
            tmp.setSequence(access.ToArray());
            makeExtension(retChild, "1.3.6.1.5.5.7.1.1", critical, tmp.getByte());
            tmp.Dispose();
        }
        return true;
    }

    /// <summary>
    /// With "file", "base64" or "hex" the decoded bytes are used raw. Otherwise the children are
    /// built by makeOriginal and concatenated, ending at the closing "originalData", as in the CRL
    /// code; torderex writes one child, the whole extension.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    bool makeOrgdata(asn1 retChild)
    {
        bool wrstat = true;
        MemoryStream wry = new MemoryStream();
        // The opening value here is only the raw mode; there is no criticality for this tag.
        byte[] raw = rawExtension();

        if (raw != null)
        {
            retChild.setChar(raw);
            return true;
        }

        imCer.nextIndex();
        while (imCer.getItem() != null && imCer.getItem() != "originalData")
        {
            asn1 tmp = new asn1();
            makeOriginal wkbe = new makeOriginal();
            // makeOriginal reads from the same imCer cursor and writes one encoded element into
            // tmp.
            wrstat = wkbe.makeAsn1(imCer, tmp);
            wkbe.Dispose();
            // A child that can't be built stops the tag with 10381, and makeExtensions then stops
            // too.
            if (!wrstat)
            {
                tmp.Dispose();
                Module1.errorMessage(10381, "originalDataタグの子要素が作成できません。");
                errCode = 10381;
                return false;
            }
            byte[] wrs = tmp.getByte();
            wry.Write(wrs, 0, wrs.Length);
            tmp.Dispose();
            imCer.nextIndex();
        }
        // The children's bytes are concatenated and used as-is. No children leaves retChild unset,
        // so nothing is added.
        if (wry.Length > 0)
        {
            retChild.setChar(wry.ToArray());
        }
        return wrstat;
    }

    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*

    /// <summary>
    /// filename's number (0 p12, 1 pfx, 2 cer) and name, the password and the output form.
    /// </summary>
    void getOutput()
    {
        imOut.resetIndex();
        while (imOut.getItem() != null)
        {
            if (imOut.getItem() == "filename")
            {
                // Like the key and csr modes, the first filename value is the type and later ones
                // the name; a later name replaces an earlier one.
                if (fileType < 0)
                {
                    fileType = (int)imOut.getInt64();
                }
                else
                {
                    fileName = imOut.getString();
                }
            }
            else if (imOut.getItem() == "password")
            {
                // The last password wins, while the first output value wins.
                password = imOut.getString();
            }
            else if (imOut.getItem() == "output" && outputWith == null)
            {
                outputWith = imOut.getString();
            }
            imOut.nextIndex();
        }
    }

    /// <summary>
    /// Writes the file that filename names, with its extension added: .cer (DER), and beside it a
    /// .key when the key was created here; or .p12 / .pfx with the key, the withCertificate
    /// certificates and the password. Then the SSLRequire or MAP7 file when output asks for one.
    /// </summary>
    /// <remarks>
    /// The .key file is the key as a CSP blob (the PRIVATEKEYBLOB of RSACryptoServiceProvider's
    /// ExportCspBlob(true)), read back with ImportCspBlob.
    /// </remarks>
    [return: MarshalAs(UnmanagedType.U1)]
    bool outCertificate()
    {
        string outName;
        try
        {
            // 0 and 1 give PKCS #12 files. Any other number, including -1 when no filename type
            // was given, gives .cer.
            if (fileType == 0 || fileType == 1)
            {
                outName = fileName + (fileType == 0 ? ".p12" : ".pfx");
                // Mono の X509Certificate2Collection.Export は最後の一枚と鍵しか書き出さないので
                // BouncyCastle で書く。鍵も証明書も 3DES で暗号化する (Mono も OpenSSL 3 も読める)
                Pkcs12Store store = new Pkcs12StoreBuilder()
                    .SetKeyAlgorithm(PkcsObjectIdentifiers.PbeWithShaAnd3KeyTripleDesCbc)
                    .SetCertAlgorithm(PkcsObjectIdentifiers.PbeWithShaAnd3KeyTripleDesCbc)
                    .Build();
                // 発行した証明書を先頭に、withCertificate の証明書を続ける
                List<X509CertificateEntry> chain = new List<X509CertificateEntry>();
                // The issued certificate is converted to BouncyCastle's type and comes first in
                // the chain.
                chain.Add(new X509CertificateEntry(DotNetUtilities.FromX509Certificate(new X509Certificate2(certificate))));
                imWit.resetIndex();
                while (imWit.getItem() != null)
                {
                    // Each serialNumber in withCertificate looks up that certificate's stacked
                    // "CE"; numbers without one are skipped without error.
                    if (imWit.getItem() == "serialNumber")
                    {
                        byte[] wrs = fds.getArray(imWit.getInt64(), "CE");
                        if (wrs != null)
                        {
                            chain.Add(new X509CertificateEntry(DotNetUtilities.FromX509Certificate(new X509Certificate2(wrs))));
                        }
                    }
                    imWit.nextIndex();
                }
                // A key from the csr path has no provider, so only the certificate is stored. The
                // serial in decimal is the alias.
                if (subjectKey != null && subjectKey.getProvider() != null)
                {
                    AsymmetricKeyParameter key = DotNetUtilities.GetKeyPair(subjectKey.getProvider()).Private;
                    store.SetKeyEntry(valueSerialNumber.ToString(), new AsymmetricKeyEntry(key), chain.ToArray());
                }
                else
                {
                    // 鍵がないときは証明書だけ
                    store.SetCertificateEntry(valueSerialNumber.ToString(), chain[0]);
                }
                // FileMode.Create replaces any existing file of that name.
                using (FileStream fs = new FileStream(outName, FileMode.Create))
                {
                    // SecureRandom supplies the salts for the PBE encryption that Save applies
                    // with the password.
                    store.Save(fs, password.ToCharArray(), new SecureRandom());
                }
            }
            else
            {
                // The DER certificate as it was signed, with no PEM wrapping.
                outName = fileName + ".cer";
                File.WriteAllBytes(outName, certificate);
                // Only a key generated in this run is written; loaded, card and csr keys are not.
                if (keyMode == "create")
                {
                    // ExportCspBlob(true) includes the private parts, in the form readKey's blob
                    // branch imports.
                    File.WriteAllBytes(fileName + ".key", subjectKey.getProvider().ExportCspBlob(true));
                }
            }
            // Recorded only after the main file was written.
            fds.stackElementString("Of", outName);

            if (outputWith == "SSLRequire")
            {
                // The serial comes from X509Certificate2.SerialNumber as hex text, and SimpleName
                // gives the subject's and issuer's common names.
                X509Certificate2 cert = new X509Certificate2(certificate);
                string text = "SSLRequire %{SSL_CLIENT_M_SERIAL} eq \"" + cert.SerialNumber + "\"";
                text = text + " and %{SSL_CLIENT_S_DN_CN} eq \"" + cert.GetNameInfo(X509NameType.SimpleName, false) + "\"";
                text = text + " and %{SSL_CLIENT_I_DN_CN} eq \"" + cert.GetNameInfo(X509NameType.SimpleName, true) + "\"";
                File.WriteAllText(fileName + "_SSLRequire.txt", text + "\n");
            }
            else if (outputWith == "MAP7")
            {
                // IIS 7 の一対一マッピング (oneToOneMappings の add 要素)
                string text = "<add enabled=\"true\" userName=\"\" password=\"\" certificate=\"" + Convert.ToBase64String(certificate) + "\" />";
                // The certificate attribute is the base64 of the DER.
                File.WriteAllText(fileName + "_MAP7.txt", text + "\n");
            }
        }
        catch (Exception e)
        {
            // Any exception in writing ends here with 3805. issueCert then cancels the stack and
            // reports 10110.
            errCode = 3805;
            Module1.errorMessage(3805, "証明書ファイルの作成に失敗しました。");
            Module1.errorMessage2(e.Message);
            return false;
        }
        return true;
    }

    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*

    /// <summary>
    /// Big-endian unsigned bytes as INTEGER content: leading zeros dropped, one 00 added when the
    /// top bit is set. 0x00 0xC8 and 0xC8 both give 00 C8.
    /// </summary>
    static byte[] unsignedBytes(byte[] VL)
    {
        // Stops at the last byte, so an all-zero input keeps one 00, e.g. 00 00 gives 00.
        int i = 0;
        while (i < VL.Length - 1 && VL[i] == 0) i++;
        // One 00 is added when the top bit is set, keeping the INTEGER positive, e.g. 80 gives 00
        // 80.
        int lead = ((VL[i] & 0x80) != 0) ? 1 : 0;
        byte[] wrs = new byte[VL.Length - i + lead];
        Array.Copy(VL, i, wrs, lead, VL.Length - i);
        return wrs;
    }

    static byte[] serialBytes(long VL)
    {
        // Fills eight bytes big-endian, e.g. 300 gives 00 .. 01 2C, which unsignedBytes shortens
        // to 01 2C.
        byte[] wrs = new byte[8];
        for (int i = 7; i >= 0; i--)
        {
            wrs[i] = (byte)(VL % 256);
            VL = VL / 256;
        }
        return unsignedBytes(wrs);
    }

    /// <summary>
    /// Removes leading zeros but keeps at least one byte, e.g. 00 C8 gives C8 and 00 00 gives 00.
    /// </summary>
    static byte[] stripZero(byte[] VL)
    {
        int i = 0;
        while (i < VL.Length - 1 && VL[i] == 0) i++;
        byte[] wrs = new byte[VL.Length - i];
        Array.Copy(VL, i, wrs, 0, wrs.Length);
        return wrs;
    }

    /// <summary>
    /// Strips, then left-pads with zeros to size, e.g. 7F with size 2 gives 00 7F. Longer input is
    /// returned stripped but not cut.
    /// </summary>
    static byte[] padZero(byte[] VL, int size)
    {
        byte[] wrs = stripZero(VL);
        if (wrs.Length >= size) return wrs;
        byte[] wrp = new byte[size];
        Array.Copy(wrs, 0, wrp, size - wrs.Length, wrs.Length);
        return wrp;
    }

    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
        if (disposing)
        {
            // Only the managed path does work: it releases what a finished or failed issueCert may
            // have left.
            lr();
        }
    }

    /// <summary>
    /// IDisposable entry point; safe to call after issueCert, which already ran lr.
    /// </summary>
    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
