/*
 * Validates the XML request for issuing a certificate, reports each problem through Module1 and
 * returns the highest error code it met, or 0. xmlCheck stores the xmlDesign cursor, the
 * fileManagement object and five intermediate objects in fields so the tag handlers can share
 * them. When the action is "issue", it then walks the children of beginCertificate and hands each
 * known tag to its handler. The handlers move that same cursor forward to their own closing tag,
 * push accepted values into imCer and fds, and update the count and value fields. Once the closing
 * beginCertificate tag is reached, xmlCheck uses those counts and values for checks that span
 * tags, such as telling a root CA, an intermediate CA and an end-entity certificate apart.
 */
using System;

internal partial class beginCertificateIssuePh1 : IDisposable
{
    private int errCode;

    /// <summary>
    /// Occurrence counters for the certificate fields. The handlers compare them to enforce the
    /// order of the fields, and xmlCheck uses them to find duplicate or missing tags.
    /// </summary>
    private int countVersion;
    private int countSirialNumber;
    private int countSignatureAlgorithm;
    private int countIssuer;
    private int countNotBefore;
    private int countNotAfter;
    private int countValidity;
    private int countCountryName;
    private int countStateOrProvinceName;
    private int countLocalityName;
    private int countOrganizationName;
    private int countOrganizationUnitName;
    private int countCommonName;
    private int countEmail;
    private int countPostalCode;
    private int countStreetAddress;
    private int countJurisdictionOfIncorporationCountryName;
    private int countJurisdictionOfIncorporationStateOrProvinceName;
    private int countJurisdictionOfIncorporationLocalityName;
    private int countJurisdictionOfIncorporationNumber;
    private int countSubject;
    private int countSubjectPublickeyInfo;
    private int countSubjectKeyIdentifier;
    private int countSubjectHash;
    private int countAuthorityKeyIdentifier;
    private int countIssuerKeyHash;
    private int countIssuerSubject;
    private int countIssuerSirialNumber;
    private int countKeyUsage;
    private int countCa;
    private int countPathLenConstraint;
    private int countBasicConstraints;
    private int countCPSuri;
    private int countPolicyOID;
    private int countDisplayText;
    private int countPolicyInfo;
    private int countCertificatePolicies;
    private int countDistUrl;
    private int countCrlDistributionPoints;
    private int countOcsp;
    private int countCaIssuer;
    private int countAuthorityInfoAccess;
    private int countExtensions;
    private int countOriginalData;

    /// <summary>
    /// Counters for the direct children of beginCertificate and their contents.
    /// countSirialNumber2total is compared with a limit of 10 after each withCertificate tag.
    /// </summary>
    private int countBasic;
    private int countCertificate;
    private int countSirialNumber2;
    private int countSirialNumber2total;
    private int countWithCrtificate;
    private int countCryptographicProviderNames;
    private int countKeySize;
    private int countHsmType;
    private int countSubjectPrivatekey;
    private int countFilename;
    private int countPassword;
    private int countOutput;
    private int countCsr;

    /// <summary>
    /// xmlCheck rejects targetType 0 and 1 for a root CA and when valuePrivatekeyAttr is "apply";
    /// the initial -1 passes both checks.
    /// </summary>
    private int targetType = -1;

    /// <summary>
    /// Values captured from tags for the checks that span tags; -1 is the starting value and stays
    /// when no tag sets the field.
    /// </summary>
    private long valueSirialNumber = -1;
    private int valueSignatureAlgorithm = -1;
    private int valueAuthSignaAlgorithm = -1;
    private long valueIssuer = -1;
    private int valueCa = -1;
    private long valueNotBefore = -1;
    private long valueNotAfter = -1;
    private int valueTimeDiff = -1;
    private long valueAuthNotBefore = -1;
    private long valueAuthNotAfter = -1;

    /// <summary>
    /// keyUsage flags that both CA kinds require; they stay false unless set, so a request without
    /// them fails those checks.
    /// </summary>
    private bool valueKeyCertSign = false;
    private bool valueKeyCrlSign = false;
    private int valueAuthPathlen = -1;
    private int valueMyPathlen = -1;
    private int valueCSPprovType = 0;
    private string valueCSPprovName = null;
    private string valuePrivatekeyAttr = null;

    /// <summary>
    /// The tag handlers read these fields directly, so they rely on xmlCheck having assigned them
    /// first.
    /// </summary>
    private xmlDesign xds;
    private fileManagement fds;

    /// <summary>
    /// imCer receives the accepted certificate fields from the handlers; xmlCheck resets the index
    /// of all five before scanning.
    /// </summary>
    private intermediate imCer;
    private intermediate imKey;
    private intermediate imCsr;
    private intermediate imOut;
    private intermediate imWit;


    public beginCertificateIssuePh1()
    {
        // Sets errCode to -1, the listed counters to 0 and the value fields to the same starting
        // values as their initializers.
        errCode = -1;

        countVersion = 0;
        countSirialNumber = 0;
        countSignatureAlgorithm = 0;
        countNotBefore = 0;
        countNotAfter = 0;
        countValidity = 0;
        countCountryName = 0;
        countStateOrProvinceName = 0;
        countLocalityName = 0;
        countOrganizationName = 0;
        countOrganizationUnitName = 0;
        countCommonName = 0;
        countEmail = 0;
        countPostalCode = 0;
        countStreetAddress = 0;
        countJurisdictionOfIncorporationCountryName = 0;
        countJurisdictionOfIncorporationStateOrProvinceName = 0;
        countJurisdictionOfIncorporationLocalityName = 0;
        countJurisdictionOfIncorporationNumber = 0;
        countSubject = 0;
        countSubjectPublickeyInfo = 0;
        countCsr = 0;
        countSubjectKeyIdentifier = 0;
        countAuthorityKeyIdentifier = 0;
        countKeyUsage = 0;
        countCa = 0;
        countPathLenConstraint = 0;
        countBasicConstraints = 0;
        countCPSuri = 0;
        countPolicyOID = 0;
        countDisplayText = 0;
        countPolicyInfo = 0;
        countCertificatePolicies = 0;
        countDistUrl = 0;
        countCrlDistributionPoints = 0;
        countOcsp = 0;
        countCaIssuer = 0;
        countAuthorityInfoAccess = 0;
        countExtensions = 0;
        countOriginalData = 0;

        countBasic = 0;
        countCertificate = 0;
        countSirialNumber2 = 0;
        countSirialNumber2total = 0;
        countWithCrtificate = 0;
        countCryptographicProviderNames = 0;
        countKeySize = 0;
        countHsmType = 0;
        countSubjectPrivatekey = 0;
        countFilename = 0;
        countPassword = 0;
        countOutput = 0;

        targetType = -1;

        valueSirialNumber = -1;
        valueSignatureAlgorithm = -1;
        valueAuthSignaAlgorithm = -1;
        valueIssuer = -1;
        valueCa = -1;
        valueNotBefore = -1;
        valueNotAfter = -1;
        valueTimeDiff = -1;
        valueAuthNotBefore = -1;
        valueAuthNotAfter = -1;

        valueKeyCertSign = false;
        valueKeyCrlSign = false;
        valueAuthPathlen = -1;
        valueMyPathlen = -1;
        valueCSPprovType = 0;
        valueCSPprovName = null;
    }

    private void li()
    {
    }

    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*

    public int xmlCheck(xmlDesign XD,fileManagement FD,intermediate IMcer, intermediate IMkey, intermediate IMcsr, intermediate IMout, intermediate IMwit)
    {
        // Kept in fields rather than passed down, because every tag handler reads and advances
        // this same cursor and writes to the same stores.
        xds = XD;
        fds = FD;
        imCer = IMcer;
        imKey = IMkey;
        imCsr = IMcsr;
        imOut = IMout;
        imWit = IMwit;
        imCer.resetIndex();
        imKey.resetIndex();
        imCsr.resetIndex();
        imOut.resetIndex();
        imWit.resetIndex();
        // The type starts as "uk" and becomes "CA" or "ET" only after the scan reaches the closing
        // tag; on any early return it stays "uk".
        fds.setType("uk");

        int x = 0;  // return value
        // Anything other than exactly action="issue" skips every check and returns 3009. If no
        // element follows the opening tag, x stays 0 and no check runs.
        if (string.Equals(xds.getAttribute(), "action") && string.Equals(xds.getAttrValue(), "issue"))
        {
            if (xds.nextElement())
            {
                bool closed = false;
                do
                {
                    // The closing beginCertificate tag ends the scan. If input runs out before it,
                    // closed stays false and 5005 is returned without the cross-section checks.
                    if (xds.getType() == "E" && xds.getElement() == "beginCertificate")
                    {
                        closed = true;
                        break;
                    }

                    if (xds.getType() == "T" && xds.getElement() == "certificate")
                    {
                        int a = tagCertificate();
                        // x keeps the highest code seen. For example, if tagCertificate returns
                        // 1018 and the duplicate check below raises 1002, x stays 1018.
                        if (x < a) x = a;
                        // Checked after the handler returns; a count above 1 reports 1002.
                        if (countCertificate > 1)
                        {
                            if (x < 1002) x = 1002;
                            Module1.errorMessage(1002, "certificateタグが二回以上指定されています。");
                        }
                    }
                    else
                    if (xds.getType() == "T" && xds.getElement() == "withCertificate")
                    {
                        int a = tagWithCrtificate();
                        if (x < a) x = a;
                        // A total of exactly 10 passes; 11 or more reports 1002, even though the
                        // message says 10.
                        if (countSirialNumber2total > 10)
                        {
                            if (x < 1002) x = 1002;
                            int cc = 10;
                            Module1.errorMessage(1002, "withCertificateタグの中でシリアル番号が" + cc.ToString() + "回以上指定されています。");
                        }
                    }
                    else
                    if (xds.getType() == "T" && xds.getElement() == "subjectPrivatekey")
                    {
                        int a = tagSubjectPrivatekey();
                        if (x < a) x = a;
                        if (countSubjectPrivatekey > 1)
                        {
                            if (x < 1002) x = 1002;
                            Module1.errorMessage(1002, "subjectPrivatekeyタグが二回以上指定されています。");
                        }
                    }
                    else
                    if (xds.getType() == "T" && xds.getElement() == "csr")
                    {
                        int a = tagCsr();
                        if (x < a) x = a;
                        if (countCsr > 1)
                        {
                            if (x < 1002) x = 1002;
                            Module1.errorMessage(1002, "csrタグが二回以上指定されています。");
                        }
                    }
                    else 
                    if (xds.getType() == "T" && xds.getElement() == "output")
                    {
                        int a = tagOutput();
                        if (x < a) x = a;
                        if (countOutput > 1)
                        {
                            if (x < 1002) x = 1002;
                            Module1.errorMessage(1002, "outputタグが二回以上指定されています。");
                        }
                    }
                    else 
                    if (xds.getType() == "V")
                    {
                        // A bare value directly under beginCertificate is reported, but the scan
                        // goes on to the next element.
                        if (x < 3001) x = 3001;
                        Module1.errorMessage(3001,"beginCertificateタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement()+"は無効です。");
                    }
                    else
                    {
                        // An unknown tag or an unexpected element type ends the scan at once. The
                        // closing-tag, required-tag and classification checks below are then
                        // skipped.
                        if (xds.getType() == "T")
                        {
                            if (x < 3000) x = 3000;
                            Module1.errorMessage(3000, "beginCertificateタグの子要素に指定できないタグがあります。");
                            Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                        }
                        else
                        {
                            if (x < 5005) x = 5005;
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            // With no attribute data the message stays generic; otherwise it names
                            // the element and its type.
                            if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
                            {
                                Module1.errorMessage2("XMLに問題があります。");
                            }
                            else
                            {
                                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                            }
                        }
                        return x;
                    }
                } while (xds.nextElement());
                if (!closed)
                {
                    if (x < 5005) x = 5005;
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2("XMLに問題があります。");
                    return x;
                }
                // Reported without returning, so the classification checks below still run.
                if (countCertificate < 1 || countOutput < 1)
                {
                    if (x < 1003) x = 1003;
                    Module1.errorMessage(1003,"beginCertificateタグの子要素に不足があります。");
                    Module1.errorMessage2("certificate,outputタグは必須です。");
                }


                // Checked after the scan, once every child tag has been handled. The message
                // forbids p12/pfx output (targetType 0 or 1) when an existing private key is used.
                if (valuePrivatekeyAttr == "apply")
                {
                    switch (targetType)
                    {
                    case 0:
                    case 1:
                        if (x < 1005) x = 1005;
                        Module1.errorMessage(1005, "既存の秘密鍵を使用するときは、p12形式／pfx形式を指定できません。");
                        break;
                    }
                }



                // type(CA,eeなど)
                int r = 0;
                // CA
                if (valueCa == 0)
                {
                    // A valueCa of 0 selects the CA path: an issuer value of 0 then means a root
                    // CA (r = 0), and any other value an intermediate CA (r = 1). Any other
                    // valueCa, including the initial -1, leads to the end-entity checks (r = 2).
                    if (valueIssuer == 0) r = 0;
                    else r = 1;
                    // fds gets the matching type: "CA" for both CA kinds and "ET" for the
                    // end-entity case.
                    fds.setType("CA");
                }
                else
                {
                    fds.setType("ET");
                    r = 2;
                }



                // A root CA needs subjectPrivatekey and may not use csr or withCertificate. It
                // must enable keyCertSign and cRLSign in keyUsage and may not use output type 0 or
                // 1. Each breach is reported with 1003 or 1005.
                if (r == 0)
                {
                    // ルートCAだぞ
                    if (countSubjectPrivatekey < 1)
                    {
                        if (x < 1003) x = 1003;
                        Module1.errorMessage(1003, "beginCertificateタグの子要素に不足があります。");
                        Module1.errorMessage2("ルート認証局証明書を作成するには、subjectPrivatekeyタグは必須です。");
                    }
                    if (countCsr > 0)
                    {
                        if (x < 1005) x = 1005;
                        Module1.errorMessage(1005, "ルート認証局証明書を作成するときは、csrタグを指定できません。");
                    }
                    if (valueKeyCertSign != true)
                    {
                        if (x < 1005) x = 1005;
                        Module1.errorMessage(1005, "ルート認証局証明書を作成するときは、keyUsageタグでkeyCertSignを指定してください。");
                    }
                    if (valueKeyCrlSign != true)
                    {
                        if (x < 1005) x = 1005;
                        Module1.errorMessage(1005, "ルート認証局証明書を作成するときは、keyUsageタグでcRLSignを指定してください。");
                    }
                    if (countWithCrtificate > 0)
                    {
                        if (x < 1005) x = 1005;
                        Module1.errorMessage(1005, "ルート認証局証明書を作成するときは、withCrtificateタグを指定できません。");
                    }
                    switch (targetType)
                    {
                    case 0:
                    case 1:
                        if (x < 1005) x = 1005;
                        Module1.errorMessage(1005, "ルート認証局証明書を作成するときは、p12形式／pfx形式を指定できません。");
                        break;
                    }
                }
                else
                if (r == 1)
                {
                    // 中間
                    if (countSubjectPrivatekey < 1 && countCsr < 1)
                    {
                        // Only the case where subjectPrivatekey and csr are both absent is flagged
                        // here. The keyUsage checks below use 1006, not the root case's 1005.
                        if (x < 1003) x = 1003;
                        Module1.errorMessage(1003,"beginCertificateタグの子要素に不足があります。");
                        Module1.errorMessage2("中間認証局証明書を作成するには、subjectPrivatekeyタグまたはcsrタグのどちらか一方のみを指定してください。");
                    }
                    if (valueKeyCertSign != true)
                    {
                        if (x < 1006) x = 1006;
                        Module1.errorMessage(1006, "中間認証局証明書を作成するときは、keyUsageタグでkeyCertSignを指定してください。");
                    }
                    if (valueKeyCrlSign != true)
                    {
                        if (x < 1006) x = 1006;
                        Module1.errorMessage(1006, "中間認証局証明書を作成するときは、keyUsageタグでcRLSignを指定してください。");
                    }
                }
                else
                if (r == 2 || r == 3)
                {
                    // ee
                    if (countSubjectPrivatekey < 1 && countCsr < 1)
                    {
                        if (x < 1003) x = 1003;
                        Module1.errorMessage(1003, "beginCertificateタグの子要素に不足があります。");
                        Module1.errorMessage2("エンドエンティティ証明書を作成するには、subjectPrivatekeyタグまたはcsrタグのどちらか一方のみを指定してください。");
                    }
                    // An end-entity certificate must name its issuing CA, so an issuer value of 0
                    // is rejected with 1007.
                    if (valueIssuer == 0)
                    {
                        if (x < 1007) x = 1007;
                        Module1.errorMessage(1007, "エンドエンティティ証明書を作成するには、issuerタグで認証局のシリアル番号を指定してください。");
                    }
                    // The subject's algorithm code must equal the issuing CA's. If the
                    // signatureAlgorithm tag held an unknown name, valueSignatureAlgorithm is
                    // still -1 and is compared as such.
                    if (valueSignatureAlgorithm != valueAuthSignaAlgorithm)
                    {
                        if (x < 1007) x = 1007;
                        Module1.errorMessage(1007, "エンドエンティティ証明書を作成するには、認証局と同じ署名アルゴリズムを指定してください。");
                    }
                }
            }
        }
        else
        {
            // x is still 0 here, so a direct assignment gives the same result as the highest-code
            // pattern.
            x = 3009;
            Module1.errorMessage(3009, "beginCertificateタグの属性に間違いがあります。");
        }

    return x;
    }
    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*

    private int tagVersion()
    {
        //V3のみ
        int x = 0;
        // Counts the values read inside this tag, for the missing-value and duplicate checks.
        int countValue = 0;
        // Any attribute or attribute value is an error; x is still 0, so a plain assignment is
        // enough.
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            x = 3039; Module1.errorMessage(3039, "versionタグに属性は指定できません。");
        }
        // version must come first among the certificate fields. If any later field, from
        // serialNumber to extensions, was already counted, 1018 is reported, but reading
        // continues.
        if (countSirialNumber != 0 || countSignatureAlgorithm != 0 || countIssuer != 0 || countValidity != 0 || countSubject != 0 || countSubjectPublickeyInfo != 0 || countExtensions != 0)
        {
            if (x < 1018) x = 1018;
            Module1.errorMessage(1018, "versionタグの順番が間違っています。");
        }
        // Counted before the body is read, so the order checks of later tags see version even if
        // its body is faulty.
        countVersion++;
        // Reads from the element after the opening tag up to the matching closing tag and leaves
        // the cursor on that closing tag.
        if (xds.nextElement())
        {
            do
            {
                if (xds.getType() == "E" && xds.getElement() == "version")
                {
                    if (countValue == 0)
                    {
                        if (x < 1033) x = 1033;
                        Module1.errorMessage(1033, "versionタグの子要素が指定されていません。");
                    }
                    break;
                }

                if (xds.getType() == "V")
                {
                    // The comparison ignores case, so "V3" is accepted, but the literal "v3" is
                    // what gets stacked.
                    if (xds.getElement().ToLower() == "v3")
                    {
                        imCer.stackElementString("version", "v3");
                        fds.stackElementString("vs", "v3");
                    }
                    else if (xds.getElement().ToLower() == "v1")
                    {
                        // v1 and v2 are reported as out of range but are still stacked. Any other
                        // text is rejected with 3031 and nothing is stored.
                        if (x < 1034) x = 1034;
                        Module1.errorMessage(1034, "versionタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                        imCer.stackElementString("version", "v1");
                        fds.stackElementString("vs", "v1");
                    }
                    else
                    if (xds.getElement().ToLower() == "v2")
                    {
                        if (x < 1034) x = 1034;
                        Module1.errorMessage(1034, "versionタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                        imCer.stackElementString("version", "v2");
                        fds.stackElementString("vs", "v2");
                    }
                    else
                    {
                        if (x < 3031) x = 3031;
                        Module1.errorMessage(3031, "versionタグの子要素にはバージョン番号を指定してください。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    // Every value counts, valid or not, so a second value reports 1032 even when
                    // the first was rejected; each recognized value is stacked again.
                    countValue++;
                    if (countValue > 1)
                    {
                        if (x < 1032) x = 1032;
                        Module1.errorMessage(1032, "versionタグの子要素が二回以上指定されています。");
                    }
                }
                else
                if (xds.getType() == "T")
                {
                    // A nested tag means version was never closed. backElement steps the cursor
                    // back so the caller sees that tag again instead of losing it.
                    if (x < 3030) x = 3030;
                    Module1.errorMessage(3030, "versionタグが閉じていません。");
                    xds.backElement();
                    break;
                }
                else
                {
                    // Any other element type stops the read with 5005, without stepping back.
                    if (x < 5005) x = 5005;
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            } while (xds.nextElement());
        }
        return x;
    }
    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*

    private int tagSirialNumber()
    {
        //"。st"がfalseの時：　シーケンス番号だけ判定(　serialNumber format="hex"　の指定は無くても良い）
        int x = 0;
        int countValue = 0;
        long seqNumber;
        bool st;
        // The attribute picks the number base: none means decimal, format="hex" means base 16, and
        // anything else reports 3049 and falls back to decimal.
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            st=false;
        }
        else
        if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "hex"))
        {
            st=true;
        }
        else
        {
            st=false;
            x = 3049; Module1.errorMessage(3049, "serialNumberタグの属性に間違いがあります。");
        }
        // serialNumber must follow version and come before every later field. Unlike version, a
        // missing version counts as an order error here.
        if (countVersion == 0 || countSignatureAlgorithm != 0 || countIssuer != 0 || countValidity != 0 || countSubject != 0 || countSubjectPublickeyInfo != 0 || countExtensions != 0)
        {
            if (x < 1018) x = 1018;
            Module1.errorMessage(1018, "serialNumberタグの順番が間違っています。");
        }
        countSirialNumber++;
        // Same loop as tagVersion, written as a while. It stops at the closing serialNumber tag,
        // at a nested tag (stepping back) or at an unexpected type.
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "serialNumber")
            {
                if (countValue == 0)
                {
                    if (x < 1043) x = 1043;
                    Module1.errorMessage(1043, "serialNumberタグの子要素が指定されていません。");
                }
                break;
            }

            if (xds.getType() == "V")
            {
                try
                {
                    // In hex mode "1A" parses as 26, while in decimal mode "1A" throws and ends in
                    // the catch. A 16-digit hex value with its top bit set, such as
                    // "FFFFFFFFFFFFFFFF", parses as negative and fails the check below.
                    if (st)
                        seqNumber = Convert.ToInt64(xds.getElement(), 16);
                    else
                        seqNumber = Convert.ToInt64(xds.getElement());

                    // Zero and negative numbers are rejected with 3041 and are not stored.
                    if (seqNumber > 0)
                    {
                        bool okusriCertFound = false;

                        // The new number must not match any serial number fds already holds. A
                        // null list skips the comparison, and the number is accepted.
                        long[] okusriCert = fds.getSerialNumberList();
                        if (okusriCert != null)
                        {
                            for (int i = 0; i < okusriCert.Length; i++)
                            {
                                if (okusriCert[i] == seqNumber)
                                {
                                    okusriCertFound = true;
                                    break;
                                }
                            }
                            okusriCert = null; //gc
                            if (okusriCertFound)
                            {
                                if (x < 1042) x = 1042;
                                Module1.errorMessage(1042, "serialNumberタグで指定された値はすでに使用されています。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }
                        }
                        // Only a positive, unused number is stacked: into imCer under
                        // "serialNumber" and into fds under "sn".
                        if (!okusriCertFound)
                        {
                            imCer.stackElementInt64("serialNumber", seqNumber);
                            fds.stackElementInt64("sn", seqNumber);
                        }
                    }
                    else
                    {
                        if (x < 3041) x = 3041;
                        Module1.errorMessage(3041, "serialNumberタグの子要素には正の整数値を指定してください。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                }
                catch (Exception se)
                {
                    // Format and overflow failures from Convert.ToInt64 both end here; the
                    // exception text is reported after the value.
                    if (x < 3041) x = 3041;
                    Module1.errorMessage(3041, "serialNumberタグの子要素には正の整数値を指定してください。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                    Module1.errorMessage2(se.Message);
                }
                // Counted whether or not the value was accepted. A second value reuses code 1042,
                // the same code as an already-used number.
                countValue++;
                if (countValue > 1)
                {
                    if (x < 1042) x = 1042;
                    Module1.errorMessage(1042, "serialNumberタグの子要素が二回以上指定されています。");
                }
            }
            else
            if (xds.getType() == "T")
            {
                if (x < 3040) x = 3040;
                Module1.errorMessage(3040, "serialNumberタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                if (x < 5005) x = 5005;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }
        return x;
    }
    //**・・・・・・・・*・*・*・*・*・*・*・*・*・*・・*・*・*・*・*・*・*
    private int tagSignatureAlgorithm()
    {
        int x = 0;
        int countValue = 0;
        // Any attribute is an error, as for version.
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            x = 3059; Module1.errorMessage(3059, "signatureAlgorithmタグに属性は指定できません。");
        }
        // Needs version and serialNumber before it and no later field.
        if (countVersion == 0 || countSirialNumber == 0 || countIssuer != 0 || countValidity != 0 || countSubject != 0 || countSubjectPublickeyInfo != 0 || countExtensions != 0)
        {
            if (x < 1018) x = 1018;
            Module1.errorMessage(1018, "signatureAlgorithmタグの順番が間違っています。");
        }
        countSignatureAlgorithm++;
        if (xds.nextElement())
        {
            do
            {
                if (xds.getType() == "E" && xds.getElement() == "signatureAlgorithm")
                {
                    if (countValue == 0)
                    {
                        if (x < 1053) x = 1053;
                        Module1.errorMessage(1053, "signatureAlgorithmタグの子要素が指定されていません。");
                    }
                    break;
                }

                if (xds.getType() == "V")
                {
                    // Names are matched exactly, including case, unlike version. SHA-1 and SHA-256
                    // are accepted as codes 1 and 2. SHA-384, SHA-224 and SHA-512 are stored as 3,
                    // 4 and 5 but reported as out of range.
                    if (xds.getElement() == "SHA-1")
                    {
                        // xmlCheck reads valueSignatureAlgorithm again: for an end-entity
                        // certificate it must equal valueAuthSignaAlgorithm.
                        valueSignatureAlgorithm = 1;
                        imCer.stackElementInt64("signatureAlgorithm", 1);
                        fds.stackElementString("sg", "SHA-1");
                    }
                    else if (xds.getElement() == "SHA-256")
                    {
                        valueSignatureAlgorithm = 2;
                        imCer.stackElementInt64("signatureAlgorithm", 2);
                        fds.stackElementString("sg", "SHA-256");
                    }
                    else
                    if (xds.getElement() == "SHA-384")
                    {
                        valueSignatureAlgorithm = 3;
                        imCer.stackElementInt64("signatureAlgorithm", 3);
                        fds.stackElementString("sg", "SHA-384");
                        if (x < 1054) x = 1054;
                        Module1.errorMessage(1054, "signatureAlgorithmタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else
                    if (xds.getElement() == "SHA-224")
                    {
                        valueSignatureAlgorithm = 4;
                        imCer.stackElementInt64("signatureAlgorithm", 4);
                        fds.stackElementString("sg", "SHA-224");
                        if (x < 1054) x = 1054;
                        Module1.errorMessage(1054, "signatureAlgorithmタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else
                    if (xds.getElement() == "SHA-512")
                    {
                        valueSignatureAlgorithm = 5;
                        imCer.stackElementInt64("signatureAlgorithm", 5);
                        fds.stackElementString("sg", "SHA-512");
                        if (x < 1054) x = 1054;
                        Module1.errorMessage(1054, "signatureAlgorithmタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else
                    {
                        // An unknown name stores nothing and leaves valueSignatureAlgorithm at its
                        // earlier value.
                        if (x < 3051) x = 3051;
                        Module1.errorMessage(3051, "signatureAlgorithmタグの子要素には署名アルゴリズム名を指定してください。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    // A later recognized value overwrites valueSignatureAlgorithm, so the last one
                    // wins, while 1052 records the duplicate.
                    countValue++;
                    if (countValue > 1)
                    {
                        if (x < 1052) x = 1052;
                        Module1.errorMessage(1052, "signatureAlgorithmタグの子要素が二回以上指定されています。");
                    }
                }
                else
                if (xds.getType() == "T")
                {
                    // A nested tag means signatureAlgorithm was never closed; stepping back lets
                    // the caller handle that tag.
                    if (x < 3050) x = 3050;
                    Module1.errorMessage(3050, "signatureAlgorithmタグが閉じていません。");
                    xds.backElement();
                    break;
                }
                else
                {
                    if (x < 5005) x = 5005;
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            } while (xds.nextElement());
        }
        return x;
    }
}
