/*
 * Validates a beginX509crl request read through the xmlDesign cursor. While checking, it fills
 * several stores: the imCrl buffer gets the revocation list fields, imOut gets the output
 * filename, and fileManagement gets header values and is asked for known authorities and used
 * serial numbers. xmlCheck is the only public entry. It walks the children of beginX509crl and
 * passes each list or output tag to a private tag method, which in turn descends into its own
 * child tags, so control follows the XML nesting. Each tag method advances the shared cursor
 * itself and returns the highest error code it met. Instance counters drive the order, duplicate
 * and required-child checks, so one instance serves one document.
 */
using System;

/// <summary>
/// Disposing runs lq, which is empty. The xds, fds, imCrl and imOut references are passed in by the
/// caller of xmlCheck and are never disposed here.
/// </summary>
class beginX509crlPh1 : IDisposable
{
    private int errCode;
    /// <summary>
    /// Each count field records how many times a tag's opening was handled during this parse. Tag
    /// methods read their siblings' counts to check order: a later sibling that was already counted
    /// makes the current tag out of place. Parent methods read the counts after a child returns to
    /// find repeats (count above 1), and at their end element to find missing children (count below
    /// 1).
    /// </summary>
    private int countVersion;
    private int countSignatureAlgorithm;
    private int countIssuer;
    private int countThisUpdate;
    private int countNextUpdate;
    private int countSubject;
    private int countAuthorityKeyIdentifier;
    private int countIssuerKeyHash;
    private int countIssuerSubject;
    private int countIssuerSirialNumber;
    /// <summary>
    /// countCrlNumber, countIssuer and countList are not set in the constructor. They start from
    /// the C# field default of 0, like the counters that are set explicitly.
    /// </summary>
    private int countCrlNumber;
    private int countExtensions;
    /// <summary>
    /// One counter is shared by originalData under extensions and originalData under subject. A
    /// counted occurrence in each place therefore adds up to 2, and tagExtensions then reports
    /// originalData as repeated.
    /// </summary>
    private int countOriginalData;
    /// <summary>
    /// Read by xmlCheck both after each tagList call and at the end element of beginX509crl.
    /// </summary>
    private int countList;
    private int countFilename;
    private int countOutput;
    /// <summary>
    /// Holds the code tagSignatureAlgorithm assigns and tagIssuer compares against. 1 to 5 stand
    /// for SHA-1, SHA-256, SHA-384, SHA-224 and SHA-512. 9 means no value was given. It stays 0
    /// until signatureAlgorithm is read.
    /// </summary>
    private int valueSignatureAlgorithm;
    /// <summary>
    /// A copy of valueSignatureAlgorithm. tagIssuer makes it only when the authority's own sg
    /// string names the same hash as the chosen code.
    /// </summary>
    private int valueAuthSignaAlgorithm;
    /// <summary>
    /// The authority serial number accepted by tagIssuer. Later lookups in fds use it as the key
    /// for that authority's entries.
    /// </summary>
    private long valueIssuer;
    /// <summary>
    /// These hold DateTime.ToBinary values of the parsed times after the timezone hour shift. They
    /// are not the stacked text.
    /// </summary>
    private long valueThisUpdate;
    private long valueNextUpdate;
    /// <summary>
    /// Hour shift applied to the parsed time: -9 for timezone JST, 0 for GMT, UTC, no attribute or
    /// an unknown attribute.
    /// </summary>
    private int valueThisUpdateTimeDiff;
    private int valueNextUpdateTimeDiff;
    /// <summary>
    /// The authority's validity bounds as ToBinary values. They are stored only when the current
    /// time falls inside the bounds. tagThisUpdate compares its own time with valueAuthNotBefore.
    /// </summary>
    private long valueAuthNotBefore;
    private long valueAuthNotAfter;
    private long valueCrlNumber;
    /// <summary>
    /// The single cursor shared by every tag method. Each method leaves it on its own end element,
    /// or steps it back with backElement so the caller sees a foreign item.
    /// </summary>
    private xmlDesign xds;
    /// <summary>
    /// Receives header values through stackElementString and stackElementInt64. It also answers
    /// lookups: the authority list, per-authority strings, and used serial numbers.
    /// </summary>
    private fileManagement fds;
    /// <summary>
    /// imCrl receives every revocation list field. imOut receives only the filename from
    /// tagFilename.
    /// </summary>
    private intermediate imCrl;
    private intermediate imOut;


    // コンストラクタ
    public beginX509crlPh1()
    {
        errCode = -1;            // 想定外のエラー
        // Counters start at zero, so the first occurrence of each tag makes its count 1. The
        // duplicate tests check for a count above 1 and the required tests for a count below 1.
        countVersion = 0;
        countSignatureAlgorithm = 0;
        countThisUpdate = 0;
        countNextUpdate = 0;
        countSubject = 0;
        countAuthorityKeyIdentifier = 0;
        countIssuerKeyHash = 0;
        countIssuerSubject = 0;
        countIssuerSirialNumber = 0;
        countExtensions = 0;
        countOriginalData = 0;
        countFilename = 0;
        countOutput = 0;

        // valueSignatureAlgorithm starts at 0, which matches none of the codes 1 to 5 or 9. This
        // matters when issuer is read before signatureAlgorithm: tagIssuer then runs its algorithm
        // comparison against 0.
        valueSignatureAlgorithm = 0;
        valueAuthSignaAlgorithm = 0;
        valueIssuer = 0;
        valueThisUpdate = 0;
        valueNextUpdate = 0;
        valueThisUpdateTimeDiff = 0;
        valueNextUpdateTimeDiff = 0;
        valueAuthNotBefore = 0;
        valueAuthNotAfter = 0;
        valueCrlNumber = 0;

        // xds and fds stay null until xmlCheck stores the caller's objects, so no private tag
        // method can run before xmlCheck.
        xds = null;
        fds = null;
    }

    // デストラクタ
    private void lq()
    {
    }


    //---------------------------------------------------------------
    // xml解析処理
    //---------------------------------------------------------------
    public int xmlCheck(xmlDesign XD, fileManagement FD, intermediate IMcrl, intermediate IMout)
    {
        // The four references are kept in fields because every private tag method reads and
        // advances the same cursor and writes to the same stores, instead of taking them as
        // parameters.
        xds = XD;
        fds = FD;
        imCrl = IMcrl;
        imOut = IMout;
        IMcrl.resetIndex();
        imOut.resetIndex();
        // No other call in this class changes this type again, so "uk" stays in fds whatever error
        // code is returned.
        fds.setType("uk");     // タグまたは属性のエラーがあると unknown に設定

        // errLocal keeps the largest code seen so far, because every branch raises it only when
        // its own code is higher. The result is the most severe code by number: if tagList returns
        // 51018 and tagOutput returns 53600, xmlCheck returns 53600. A result of 0 means no
        // problem was found.
        int errLocal = 0;

        // beginX509crlの記述が正しいか確認する
        if (string.Equals(xds.getAttribute(), "action") && string.Equals(xds.getAttrValue(), "issue"))
        {
            //--------------------
            // action属性 OK!
            if (xds.nextElement())
            {
                // The attribute test above reads the item current on entry. After that, each pass
                // of this loop handles one item. If the input runs out before the end element of
                // beginX509crl, the loop stops quietly and the list/output requirement is never
                // checked.
                do
                {
                    // Only the matching end element runs the required-children check. For example,
                    // a document with a list but no output reaches this point with countOutput
                    // still 0 and gets 51003.
                    if (xds.getType() == "E" && xds.getElement() == "beginX509crl")
                    {
                        //--------------------
                        // エラーあるかも
                        if (countList < 1 || countOutput < 1)
                        {
                            if (errLocal < 51003) { errLocal = 51003; }
                            Module1.errorMessage(51003, "beginX509crlタグの子要素に不足があります。");
                            Module1.errorMessage2("list,outputタグは必須です。");
                        }
                        break;
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "list")
                    {
                        // tagList consumes the whole list subtree and raises countList inside
                        // itself, but only when list has no attribute. Its code is merged first,
                        // and the duplicate test follows: a second clean list makes countList 2
                        // and adds 51002.
                        int tagErrCode = tagList();
                        if (errLocal < tagErrCode) { errLocal = tagErrCode; }
                        if (countList > 1)
                        {
                            if (errLocal < 51002) { errLocal = 51002; }
                            Module1.errorMessage(51002, "listタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "output")
                    {
                        // tagOutput raises countOutput whether or not its attribute is valid, so
                        // any second output tag gives 2 here and adds 51002.
                        int tagErrCode = tagOutput();
                        if (errLocal < tagErrCode) { errLocal = tagErrCode; }
                        if (countOutput > 1)
                        {
                            if (errLocal < 51002) { errLocal = 51002; }
                            Module1.errorMessage(51002, "outputタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "V")
                    {
                        // Text directly under beginX509crl is reported, but parsing continues with
                        // the next item.
                        if (errLocal < 53001) { errLocal = 53001; }
                        Module1.errorMessage(53001, "beginX509crlタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T")
                    {
                        // Any other tag stops the whole parse. The loop breaks without
                        // backElement, so that tag's content is never read and the list/output
                        // requirement is not checked.
                        if (errLocal < 53000) { errLocal = 53000; }
                        Module1.errorMessage(53000, "beginX509crlタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                        break;
                    }
                    else
                    {
                        // This branch is reached by any item type other than T, E or V, and also
                        // by an end element named something other than beginX509crl. Either one
                        // ends the parse with 5005.
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        // The second message depends on whether the current item has attribute
                        // text. With neither an attribute name nor a value, it blames the XML as a
                        // whole; otherwise it names the element and its type.
                        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
                        {
                            Module1.errorMessage2("XMLに問題があります。");
                        }
                        else
                        {
                            Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        }
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else
        {
            //--------------------
            // action属性 エラー
            errLocal = 53009;
            // With a wrong or missing action attribute, the cursor is never advanced, so no tag
            // method runs and nothing is stacked into imCrl or imOut.
            Module1.errorMessage(53009, "beginX509crlタグの属性に間違いがあります。");
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  versionタグ
    //---------------------------------------------------------------
    private int tagVersion()
    {
        // version may be left empty. The end-element default stacks v2 in imCrl but the word
        // "defualt" in fds, while an explicit empty value stacks v2 in both stores. So fds shows
        // whether the value came from the input.
        int errLocal = 0;
        int countElement = 0;
        // versionタグの記述が正しいか確認する
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            //--------------------
            // 属性 エラー
            errLocal = 53039;
            Module1.errorMessage(53039, "versionタグに属性は指定できません。");
        }
        // 順序の確認
        if (countSignatureAlgorithm != 0 || countIssuer != 0 || countThisUpdate != 0
            || countNextUpdate != 0 || countSubject != 0 || countExtensions != 0)
        {
            // version must come first in list. If any later sibling was already counted, 51018 is
            // raised, but the tag is still parsed and stacked.
            if (errLocal < 51018) { errLocal = 51018; }
            Module1.errorMessage(51018, "versionタグの順番が間違っています。");
        }
        // 個数確認のためカウント
        countVersion++;
        // The counter was raised before the children are read, so tagList's duplicate test sees
        // the new count even when this tag ends in an error.
        if (xds.nextElement())
        {
            do
            {
                // An end element reached with no earlier value means the element was empty. The
                // default is stacked here because no V item arrived.
                if (xds.getType() == "E" && xds.getElement() == "version")
                {
                    // 終了タグ
                    if (countElement == 0)
                    {
                        imCrl.stackElementString("version", "v2");
                        fds.stackElementString("vs", "defualt");
                    }
                    break;
                }
                else if (xds.getType() == "V")
                {
                    // データ
                    if (string.IsNullOrEmpty(xds.getElement()))
                    {
                        // An empty value string counts as a value: countElement rises, so the end
                        // element does not stack the default a second time.
                        imCrl.stackElementString("version", "v2");
                        fds.stackElementString("vs", "v2");             // Vヘッダファイル用
                    }
                    else if (xds.getElement().ToLower() == "v1")
                    {
                        // Matching goes through ToLower, so "V1" or "V3" take these branches too.
                        // v1 and v3 are stacked as written into both stores, yet they raise 51034.
                        // The buffers therefore hold the value even though the run reports an
                        // error.
                        if (errLocal < 51034) { errLocal = 51034; }
                        Module1.errorMessage(51034, "versionタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                        imCrl.stackElementString("version", "v1");
                        fds.stackElementString("vs", "v1");
                    }
                    else if (xds.getElement().ToLower() == "v2")
                    {
                        imCrl.stackElementString("version", "v2");
                        fds.stackElementString("vs", "v2");
                    }
                    else if (xds.getElement().ToLower() == "v3")
                    {
                        if (errLocal < 51034) { errLocal = 51034; }
                        Module1.errorMessage(51034, "versionタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                        imCrl.stackElementString("version", "v3");
                        fds.stackElementString("vs", "v3");
                    }
                    else
                    {
                        // Any other text stacks nothing but still counts as a value. A version
                        // holding only invalid text therefore leaves no version entry in imCrl at
                        // all.
                        if (errLocal < 53031) { errLocal = 53031; }
                        Module1.errorMessage(53031, "versionタグの子要素に値は指定できません。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    // Invalid values count too, so a second value of any kind raises 51032. The
                    // second value is stacked again if it is valid.
                    countElement++;
                    if (countElement > 1)
                    {
                        if (errLocal < 51032) { errLocal = 51032; }
                        Module1.errorMessage(51032, "versionタグの子要素が二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" || xds.getType() == "E")
                {
                    // 規定要素以外
                    if (countElement == 0)
                    {
                        // A new tag or a foreign end element means version was never closed. The
                        // default is stacked if no value arrived, and backElement lets the
                        // caller's loop, which calls nextElement next, reach that item.
                        imCrl.stackElementString("version", "v2");
                        fds.stackElementString("vs", "defualt");
                    }
                    xds.backElement();
                    break;
                }
                else
                {
                    // Any other item type ends version with 5005, without backElement.
                    if (errLocal < 5005) { errLocal = 5005; }
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            } while (xds.nextElement());
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  signatureAlgorithmタグ
    //---------------------------------------------------------------
    private int tagSignatureAlgorithm()
    {
        // Maps the algorithm name to the code kept in valueSignatureAlgorithm for tagIssuer. SHA-1
        // gives 1, SHA-256 2, SHA-384 3, SHA-224 4, SHA-512 5, and an absent value 9. Names are
        // matched case-sensitively, so "sha-256" falls through to 53051.
        int errLocal = 0;
        int countElement = 0;
        // signatureAlgorithmタグの記述が正しいか確認する
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            //--------------------
            // 属性 エラー
            errLocal = 53059;
            Module1.errorMessage(53059, "signatureAlgorithmタグに属性は指定できません。");
        }
        // 順序の確認
        if (countVersion == 0 || countIssuer != 0 || countThisUpdate != 0
            || countNextUpdate != 0 || countSubject != 0 || countExtensions != 0)
        {
            // Requires version to have been seen and no later list child yet. As with the other
            // order checks, the tag is still parsed after 51018.
            if (errLocal < 51018) { errLocal = 51018; }
            Module1.errorMessage(51018, "signatureAlgorithmタグの順番が間違っています。");
        }
        // 個数確認のためカウント
        countSignatureAlgorithm++;
        if (xds.nextElement())
        {
            do
            {
                if (xds.getType() == "E" && xds.getElement() == "signatureAlgorithm")
                {
                    // 終了タグ
                    if (countElement == 0)
                    {
                        // With no value, code 9 is used, which makes tagIssuer skip its algorithm
                        // comparison. fds receives a descriptive name instead of one of the five
                        // hash names.
                        valueSignatureAlgorithm = 9;
                        imCrl.stackElementInt64("signatureAlgorithm", valueSignatureAlgorithm);
                        fds.stackElementString("sg", "SHA and RSA encryption of issuer");
                    }
                    break;
                }
                else if (xds.getType() == "V")
                {
                    // データ
                    if (xds.getElement() == "SHA-1")
                    {
                        valueSignatureAlgorithm = 1;
                        imCrl.stackElementInt64("signatureAlgorithm", valueSignatureAlgorithm);
                        fds.stackElementString("sg", "SHA-1");
                    }
                    else if (xds.getElement() == "SHA-256")
                    {
                        valueSignatureAlgorithm = 2;
                        imCrl.stackElementInt64("signatureAlgorithm", valueSignatureAlgorithm);
                        fds.stackElementString("sg", "SHA-256");
                    }
                    else if (xds.getElement() == "SHA-384")
                    {
                        // SHA-384, SHA-224 and SHA-512 are stored and written to both stores but
                        // raise 51054. Only SHA-1 and SHA-256 pass without an error code.
                        valueSignatureAlgorithm = 3;
                        imCrl.stackElementInt64("signatureAlgorithm", valueSignatureAlgorithm);
                        fds.stackElementString("sg", "SHA-384");
                        if (errLocal < 51054) { errLocal = 51054; }
                        Module1.errorMessage(51054, "signatureAlgorithmタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getElement() == "SHA-224")
                    {
                        valueSignatureAlgorithm = 4;
                        imCrl.stackElementInt64("signatureAlgorithm", valueSignatureAlgorithm);
                        fds.stackElementString("sg", "SHA-224");
                        if (errLocal < 51054) { errLocal = 51054; }
                        Module1.errorMessage(51054, "signatureAlgorithmタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getElement() == "SHA-512")
                    {
                        valueSignatureAlgorithm = 5;
                        imCrl.stackElementInt64("signatureAlgorithm", valueSignatureAlgorithm);
                        fds.stackElementString("sg", "SHA-512");
                        if (errLocal < 51054) { errLocal = 51054; }
                        Module1.errorMessage(51054, "signatureAlgorithmタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else
                    {
                        // An unknown name leaves valueSignatureAlgorithm as it was (0 on first
                        // use) and stacks nothing.
                        if (errLocal < 53051) { errLocal = 53051; }
                        Module1.errorMessage(53051, "signatureAlgorithmタグの子要素には署名アルゴリズム名を指定してください。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    // A second valid value overwrites valueSignatureAlgorithm and stacks again, so
                    // the later name decides tagIssuer's comparison, and 51052 is added.
                    countElement++;
                    if (countElement > 1)
                    {
                        if (errLocal < 51052) { errLocal = 51052; }
                        Module1.errorMessage(51052, "signatureAlgorithmタグの子要素が二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" || xds.getType() == "E")
                {
                    // 規定要素以外
                    if (countElement == 0)
                    {
                        // Leaving on a foreign item with no value also falls back to code 9.
                        // backElement hands the item back to tagList's loop.
                        valueSignatureAlgorithm = 9;
                        imCrl.stackElementInt64("signatureAlgorithm", valueSignatureAlgorithm);
                        fds.stackElementString("sg", "SHA and RSA encryption of issuer");
                    }
                    xds.backElement();
                    break;
                }
                else
                {
                    if (errLocal < 5005) { errLocal = 5005; }
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            } while (xds.nextElement());
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  issuerタグ
    //---------------------------------------------------------------
    private int tagIssuer()
    {
        int errLocal = 0;
        Int64 valuecheck;
        // fmt selects the radix for the serial number. format="hex" parses base 16, and no
        // attribute parses base 10. A wrong attribute reports 53069 but still reads the value as
        // decimal.
        bool fmt;
        // issuerタグの記述が正しいか確認する
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            fmt = false;        // 10進数
        }
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "hex"))
        {
            fmt = true;
        }
        else
        {
            fmt = false;
            errLocal = 53069;
            Module1.errorMessage(53069, "issuerタグの属性に間違いがあります。");
        }
        // 順序の確認
        if (countVersion == 0 || countSignatureAlgorithm == 0 || countThisUpdate != 0
            || countNextUpdate != 0 || countSubject != 0 || countExtensions != 0)
        {
            // issuer needs version and signatureAlgorithm before it, and no thisUpdate,
            // nextUpdate, subject or extensions yet.
            if (errLocal < 51018) { errLocal = 51018; }
            Module1.errorMessage(51018, "issuerタグの順番が間違っています。");
        }
        // 個数確認のためカウント
        countIssuer++;
        int countElement = 0;
        // Unlike version, this loop advances before its first test, and an empty issuer element is
        // an error (51063) rather than a default.
        while(xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "issuer")
            {
                // 終了タグ
                if (countElement == 0)
                {
                    if (errLocal < 51063) { errLocal = 51063; }
                    Module1.errorMessage(51063, "issuerタグの子要素が指定されていません。");
                }
                break;
            }
            else if (xds.getType() == "V")
            {
                // データ
                try
                {
                    // Worked example: "1A" with format="hex" gives 26. The same text without the
                    // attribute throws a FormatException, which the catch below reports with
                    // 53061.
                    if (fmt)
                    {
                        valuecheck = Convert.ToInt64(xds.getElement(), 16);
                    }
                    else
                    {
                        valuecheck = Convert.ToInt64(xds.getElement());
                    }
                    // Zero and negative values skip the lookup and are reported with 53061.
                    if (valuecheck > 0)
                    {
                        bool flagExist = false;
                        // The serial number must appear in fds.getAuthorityList(). With a null
                        // list, flagExist stays false and the issuer is reported as not found.
                        long[] authorityID = fds.getAuthorityList();
                        if (authorityID != null)
                        {
                            for (int i = 0; i < authorityID.Length; i++)
                            {
                                if (authorityID[i] == valuecheck)
                                {
                                    flagExist = true;
                                    break;
                                }
                            }
                            authorityID = null;
                        }
                        if (flagExist)
                        {
                            // Only a found authority is stored and stacked, into imCrl and into
                            // fds under "is". Every check that follows reads that authority's
                            // entries from fds by valueIssuer.
                            valueIssuer = valuecheck;
                            imCrl.stackElementInt64("issuer", valueIssuer);
                            fds.stackElementInt64("is", valueIssuer);

                            //--------------------
                            // 使用法 と criticalを調べる
                            string cs;
                            string cc;
                            // If the "ku" entry is empty or lacks the text cRLSign, the "k-" entry
                            // decides the outcome. Exactly "critical" raises 53632. Any other
                            // content prints the 51632 message without changing errLocal, so the
                            // run can still return 0.
                            cc = fds.getString(valueIssuer, "ku");
                            cs = fds.getString(valueIssuer, "k-");
                            if (string.IsNullOrEmpty(cc) || (cc.IndexOf("cRLSign") < 0))
                            {
                                // 失効リストに署名できる権限なし
                                if (!string.IsNullOrEmpty(cs) && cs == "critical")
                                {
                                    // 署名できない。たすけて。
                                    if (errLocal < 53632) { errLocal = 53632; }
                                    Module1.errorMessage(53632, "issuerタグで指定された認証局は cRLSign がありません。");
                                    Module1.errorMessage2("失効リストを発行する権限がありません。");
                                }
                                else
                                {
                                    // criticalではないので警告のみ
                                    Module1.errorMessage(51632, "警告：issuerタグで指定された認証局は cRLSign がありません。");
                                    Module1.errorMessage2("criticalが指定されていないのでこのまま継続します。");
                                }
                            }
                            //--------------------
                            // 有効期間 を調べる
                            string tz;
                            DateTime authB;
                            DateTime authA;
                            // The authority's nb and na strings are parsed with
                            // Convert.ToDateTime. A string that cannot be parsed throws into the
                            // catch below and is reported as a bad issuer value with 53061. By
                            // then the issuer is already stacked, and the validity, revocation and
                            // algorithm checks are skipped.
                            authB = Convert.ToDateTime(fds.getString(valueIssuer, "nb"));
                            authA = Convert.ToDateTime(fds.getString(valueIssuer, "na"));
                            tz = fds.getString(valueIssuer, "nt");      // xmlに記載されてないと現状空白
                            // When nt is exactly JST, both bounds move back nine hours: a bound of
                            // 09:00 becomes 00:00. Any other nt value, including empty, leaves
                            // them unchanged.
                            if (!string.IsNullOrEmpty(tz) && tz == "JST")
                            {
                                // 日本時間なのでGMTに変換する
                                authB = authB.AddHours(-9);
                                authA = authA.AddHours(-9);
                            }
                            // The period is checked against the local clock from DateTime.Now. On
                            // success, the bounds are kept as ToBinary values for tagThisUpdate.
                            // Otherwise valueAuthNotBefore keeps its earlier value (0 from the
                            // constructor) and 51633 is raised.
                            DateTime dtNow = DateTime.Now;
                            if (authB <= dtNow && DateTime.Now <= authA)
                            {
                                // 有効期間に入っている
                                valueAuthNotBefore = authB.ToBinary();
                                valueAuthNotAfter = authA.ToBinary();
                            }
                            else
                            {
                                // 有効期間外
                                if (errLocal < 51633) { errLocal = 51633; }
                                Module1.errorMessage(51633, "issuerタグで指定された認証局は有効期間外です。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }
                            //--------------------
                            // 失効 を調べる
                            if (!string.IsNullOrEmpty(fds.getString(valueIssuer, "rc")))
                            {
                                // 失効してる
                                if (errLocal < 51634) { errLocal = 51634; }
                                // Reached when the authority's rc entry is non-empty. Its content
                                // is not inspected, so any text marks the authority as revoked
                                // with 51634.
                                Module1.errorMessage(51634, "issuerタグで指定された認証局は失効しています。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }
                            //--------------------
                            // 署名 を調べる
                            if (valueSignatureAlgorithm != 9)
                            {
                                // Code 9 skips this check. Otherwise the authority's sg string
                                // must name the hash of the chosen code: sg "SHA-256" needs code
                                // 2. If issuer precedes signatureAlgorithm, the code is still 0,
                                // and any of the five names gives 51636. An sg outside those five
                                // names passes without a message.
                                string sac;
                                sac = fds.getString(valueIssuer, "sg");
                                if (sac == "SHA-1")
                                {
                                    if (valueSignatureAlgorithm == 1)
                                    {
                                        valueAuthSignaAlgorithm = valueSignatureAlgorithm;
                                    }
                                    else
                                    {
                                        if (errLocal < 51636) { errLocal = 51636; }
                                        Module1.errorMessage(51636, "issuerタグで指定された認証局と署名アルゴリズムが異なります。");
                                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                                    }
                                }
                                else if (sac == "SHA-256")
                                {
                                    if (valueSignatureAlgorithm == 2)
                                    {
                                        valueAuthSignaAlgorithm = valueSignatureAlgorithm;
                                    }
                                    else
                                    {
                                        if (errLocal < 51636) { errLocal = 51636; }
                                        Module1.errorMessage(51636, "issuerタグで指定された認証局と署名アルゴリズムが異なります。");
                                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                                    }
                                }
                                else if (sac == "SHA-384")
                                {
                                    if (valueSignatureAlgorithm == 3)
                                    {
                                        valueAuthSignaAlgorithm = valueSignatureAlgorithm;
                                    }
                                    else
                                    {
                                        if (errLocal < 51636) { errLocal = 51636; }
                                        Module1.errorMessage(51636, "issuerタグで指定された認証局と署名アルゴリズムが異なります。");
                                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                                    }
                                }
                                else if (sac == "SHA-224")
                                {
                                    if (valueSignatureAlgorithm == 4)
                                    {
                                        valueAuthSignaAlgorithm = valueSignatureAlgorithm;
                                    }
                                    else
                                    {
                                        if (errLocal < 51636) { errLocal = 51636; }
                                        Module1.errorMessage(51636, "issuerタグで指定された認証局と署名アルゴリズムが異なります。");
                                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                                    }
                                }
                                else if (sac == "SHA-512")
                                {
                                    if (valueSignatureAlgorithm == 5)
                                    {
                                        valueAuthSignaAlgorithm = valueSignatureAlgorithm;
                                    }
                                    else
                                    {
                                        if (errLocal < 51636) { errLocal = 51636; }
                                        Module1.errorMessage(51636, "issuerタグで指定された認証局と署名アルゴリズムが異なります。");
                                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                                    }
                                }
                            }
                        }
                        else
                        {
                            // A positive number missing from the authority list gets the same
                            // code, 53061, as an unparsable or non-positive one.
                            if (errLocal < 53061) { errLocal = 53061; }
                            Module1.errorMessage(53061, "issuerタグで指定された認証局が見つかりませんでした。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                        }
                        authorityID = null;
                    }
                    else
                    {
                        if (errLocal < 53061) { errLocal = 53061; }
                        Module1.errorMessage(53061, "issuerタグの子要素には正の整数値を指定してください。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                }
                catch (Exception e)
                {
                    // All parse failures land here, including those from the authority date
                    // strings above. The exception text is written to the console unless
                    // Module1.silentMode is set.
                    if (errLocal < 53061) { errLocal = 53061; }
                    Module1.errorMessage(53061, "issuerタグの子要素には認証局のシリアル番号を指定してください。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                    if (!Module1.silentMode) { System.Console.WriteLine(e.Message); }
                }
                // Every value is counted, valid or not. A second value repeats all checks, may
                // replace valueIssuer and stack again, and adds 51062.
                countElement++;
                if (countElement > 1)
                {
                    if (errLocal < 51062) { errLocal = 51062; }
                    Module1.errorMessage(51062, "issuerタグの子要素が二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T")
            {
                // エラー終了
                if (errLocal < 53060) { errLocal = 53060; }
                // A new tag before the end element means issuer was left open, so 53060 is raised
                // and the tag is handed back with backElement. An end element with another name
                // falls to the 5005 branch instead.
                Module1.errorMessage(53060, "issuerタタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                if (errLocal < 5005) { errLocal = 5005; }
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return errLocal;
    }


    //---------------------------------------------------------------
    //  thisUpdateタグ
    //---------------------------------------------------------------
    private int tagThisUpdate()
    {
        int errLocal = 0;
        int countElement = 0;
        // thisUpdateタグの記述が正しいか確認する
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            // The timezone attribute sets the hour shift for the parsed time: JST gives -9, and
            // GMT, UTC or no attribute give 0. With no attribute, imCrl records GMT, but nothing
            // is written to fds under "ru".
            valueThisUpdateTimeDiff = 0;
            imCrl.stackElementString("thisUpdate", "GMT");
        }
        else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "JST"))
        {
            valueThisUpdateTimeDiff = -9;
            imCrl.stackElementString("thisUpdate", "JST");
            fds.stackElementString("ru", "JST");
        }
        else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "GMT"))
        {
            valueThisUpdateTimeDiff = 0;
            imCrl.stackElementString("thisUpdate", "GMT");
            fds.stackElementString("ru", "GMT");
        }
        else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "UTC"))
        {
            valueThisUpdateTimeDiff = 0;
            imCrl.stackElementString("thisUpdate", "UTC");
            fds.stackElementString("ru", "UTC");
        }
        else
        {
            // An unknown attribute uses shift 0 and stacks no zone in either store.
            valueThisUpdateTimeDiff = 0;
            errLocal = 53089;
            Module1.errorMessage(53089, "thisUpdateタグの属性に間違いがあります。");
        }
        // 順序の確認
        if (countVersion == 0 || countSignatureAlgorithm == 0 || countIssuer == 0 ||
           countNextUpdate != 0 || countSubject != 0 || countExtensions != 0)
        {
            // thisUpdate needs version, signatureAlgorithm and issuer before it, and must come
            // before nextUpdate, subject and extensions.
            if (errLocal < 51018) { errLocal = 51018; }
            Module1.errorMessage(51018, "thisUpdateタグの順番が間違っています。");
        }
        // 个数确认のためカウント
        countThisUpdate++;
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "thisUpdate")
            {
                // 终了タグ
                if (countElement == 0)
                {
                    if (errLocal < 51083) { errLocal = 51083; }
                    Module1.errorMessage(51083, "thisUpdateタグの子要素が指定されていません。");
                }
                break;
            }
            else if(xds.getType() == "V")
            {
                // データ
                try
                {
                    // Worked example: value "10:00" with timezone="JST" parses and shifts to 01:00
                    // before ToBinary. The unshifted text is what gets stacked below.
                    DateTime dtchek;
                    dtchek = Convert.ToDateTime(xds.getElement());
                    dtchek = dtchek.AddHours(valueThisUpdateTimeDiff);
                    valueThisUpdate = dtchek.ToBinary();
                    if (valueThisUpdate < valueAuthNotBefore)
                    {
                        // 認証局のよりタイムスタンプが昔
                        if (errLocal < 51084) { errLocal = 51084; }
                        // The shifted time is compared with the authority start kept by tagIssuer.
                        // If no issuer was accepted, that start is still 0. An earlier time raises
                        // 51084, but the value is stacked anyway.
                        Module1.errorMessage(51084, "thisUpdateタグの日時が認証局より前になっています。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    // The original text goes to both stores, not the shifted value. The zone was
                    // stacked separately above, so a reader of imCrl gets the text and its zone as
                    // two entries.
                    imCrl.stackElementString("thisUpdate", xds.getElement());
                    fds.stackElementString("rt", xds.getElement());             // Vヘッダファイル用
                }
                catch (Exception e)
                {
                    // A value that fails to parse stacks nothing and adds the exception message as
                    // a second line.
                    if (errLocal < 53081) { errLocal = 53081; }
                    Module1.errorMessage(53081, "thisUpdateタグの子要素には日時を指定してください。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                    Module1.errorMessage2(e.Message);
                }
                // A second value is parsed and stacked again, overwriting valueThisUpdate, and
                // adds 51082.
                countElement++;
                if (countElement > 1)
                {
                    if (errLocal < 51082) { errLocal = 51082; }
                    Module1.errorMessage(51082, "thisUpdateタグの子要素が二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T")
            {
                // エラー終了
                if (errLocal < 53080) { errLocal = 53080; }
                // A new tag inside thisUpdate is treated as an unclosed element and is handed back
                // with backElement. A foreign end element falls to 5005 instead.
                Module1.errorMessage(53080, "thisUpdateタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                if (errLocal < 5005) { errLocal = 5005; }
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return errLocal;
    }


    //---------------------------------------------------------------
    //  nextUpdateタグ
    //---------------------------------------------------------------
    private int tagNextUpdate()
    {
        // Same rules as thisUpdate, but nextUpdate must come after thisUpdate and is not compared
        // with the authority's period. fds gets rm and rn, the keys the listing reads.
        int errLocal = 0;
        int countElement = 0;
        // nextUpdateタグの記述が正しいか確認する
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            valueNextUpdateTimeDiff = 0;
            imCrl.stackElementString("nextUpdate", "GMT");
        }
        else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "JST"))
        {
            // The JST shift of -9 changes valueNextUpdate only. The text stacked below stays
            // exactly as written.
            valueNextUpdateTimeDiff = -9;
            imCrl.stackElementString("nextUpdate", "JST");
            fds.stackElementString("rm", "JST");
        }
        else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "GMT"))
        {
            valueNextUpdateTimeDiff = 0;
            imCrl.stackElementString("nextUpdate", "GMT");
            fds.stackElementString("rm", "GMT");
        }
        else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "UTC"))
        {
            valueNextUpdateTimeDiff = 0;
            imCrl.stackElementString("nextUpdate", "UTC");
            fds.stackElementString("rm", "UTC");
        }
        else
        {
            valueNextUpdateTimeDiff = 0;
            errLocal = 53099;
            Module1.errorMessage(53099, "nextUpdateタグの属性に間違いがあります。");
        }
        // 順序の確認
        if (countVersion == 0 || countSignatureAlgorithm == 0 || countIssuer == 0 ||
              countThisUpdate == 0 || countSubject != 0 || countExtensions != 0)
        {
            // The order test also requires version, signatureAlgorithm and issuer, and rejects
            // nextUpdate once subject or extensions has been seen.
            if (errLocal < 51018) { errLocal = 51018; }
            Module1.errorMessage(51018, "nextUpdateタグの順番が間違っています。");
        }
        // 个数确认のためカウント
        countNextUpdate++;
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "nextUpdate")
            {
                // 终了タグ
                if (countElement == 0)
                {
                    if (errLocal < 51093) { errLocal = 51093; }
                    Module1.errorMessage(51093, "nextUpdateタグの子要素が指定されていません。");
                }
                break;
            }
            else if (xds.getType() == "V")
            {
                // データ
                try
                {
                    // A value that parses is accepted as it is. A parse failure stacks nothing and
                    // reports 53091 with the exception text on a second line.
                    DateTime dtchek;
                    dtchek = Convert.ToDateTime(xds.getElement());
                    dtchek = dtchek.AddHours(valueNextUpdateTimeDiff);
                    valueNextUpdate = dtchek.ToBinary();
                    imCrl.stackElementString("nextUpdate", xds.getElement());
                    fds.stackElementString("rn", xds.getElement());             // Vヘッダファイル用
                }
                catch (Exception e)
                {
                    if (errLocal < 53091) { errLocal = 53091; }
                    Module1.errorMessage(53091, "nextUpdateタグの子要素には日時を指定してください。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                    Module1.errorMessage2(e.Message);
                }
                // A second value overwrites valueNextUpdate, stacks again and adds 51092.
                countElement++;
                if (countElement > 1)
                {
                    if (errLocal < 51092) { errLocal = 51092; }
                    Module1.errorMessage(51092, "nextUpdateタグの子要素が二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T")
            {
                // エラー終了
                if (errLocal < 53090) { errLocal = 53090; }
                // An unclosed nextUpdate returns the new tag with backElement. A foreign end
                // element ends with 5005.
                Module1.errorMessage(53090, "nextUpdateタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                if (errLocal < 5005) { errLocal = 5005; }
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return errLocal;
    }


    //---------------------------------------------------------------
    //  subjectタグ
    //---------------------------------------------------------------
    private int tagSubject()
    {
        // subject must stay empty. Text is an error. An originalData child is reported with 51104
        // but still parsed through tagOriginalData, with imCrl first marked "originalData" under
        // subject.
        int errLocal = 0;
        int countElement = 0;
        // subjectタグの記述が正しいか確認する
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            //--------------------
            // 属性 エラー
            errLocal = 53109;
            Module1.errorMessage(53109, "subjectタグに属性は指定できません。");
        }
        // 順序の確認
        if (countVersion == 0 || countSignatureAlgorithm == 0 || countIssuer == 0 ||
              countThisUpdate == 0 || countNextUpdate == 0 || countExtensions != 0)
        {
            // subject needs all five earlier list children and must come before extensions.
            if (errLocal < 51018) { errLocal = 51018; }
            Module1.errorMessage(51018, "subjectタグの順番が間違っています。");
        }
        // 个数确认のためカウント
        countSubject++;
        if (xds.nextElement())
        {
            do
            {
                // The proper end element stacks the subject flag false. No opening flag true is
                // stacked for subject, unlike list and extensions.
                if (xds.getType() == "E" && xds.getElement() == "subject")
                {
                    // 正常终了タグ
                    imCrl.stackElementFlag("subject", false);
                    break;
                }
                else if (xds.getType() == "V")
                {
                    // データ
                    countElement++;
                    // countElement counts the forbidden children. It matters only for the unclosed
                    // test below.
                    if (errLocal < 53101) { errLocal = 53101; }
                    Module1.errorMessage(53101, "subjectタグに子要素は指定できません。");
                }
                else
                {
                    if (xds.getType() == "T" && xds.getElement() == "originalData")
                    {
                        if (errLocal < 51104) { errLocal = 51104; }
                        Module1.errorMessage(51104, "subjectタグの子要素にoriginalDataタグは指定できません。");
                        imCrl.stackElementString("subject", "originalData");
                        int tagErrCode = tagOriginalData();
                        if (errLocal < tagErrCode) { errLocal = tagErrCode; }
                        countElement++;
                    }
                    else if (xds.getType() == "T" || xds.getType() == "E")
                    {
                        // エラー終了
                        if (xds.getType() == "T" && countElement > 0)
                        {
                            // A new tag after forbidden content counts as an unclosed subject
                            // (53100). A new tag right after the opening tag, with nothing inside,
                            // is accepted as if subject had been self-closed, and the tag goes
                            // back to tagList.
                            if (errLocal < 53100) { errLocal = 53100; }
                            Module1.errorMessage(53100, "subjectタグが閉じていません。");
                        }
                        imCrl.stackElementFlag("subject", false);
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                }
            } while (xds.nextElement());
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  authorityKeyIdentifierタグ
    //---------------------------------------------------------------
    private int tagAuthorityKeyIdentifier()
    {
        // The attribute picks one of three modes. No attribute, critical="critical" or
        // critical="non-critical" stack that mode word ("defualt" for none) and accept only the
        // child tags issuerKeyHash, issuerSubject and issuerSerialNumber. format="file", "base64"
        // or "hex" report 51309 but still accept one value of that form. Anything else reports
        // 53309 and only skips to the end.
        int errLocal = 0;
        int countElement = 0;
        int returnErrCode;
        // authorityKeyIdentifierタグの記述が正しいか確認する
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            // 属性無し遺伝子
            countAuthorityKeyIdentifier++;
            // The mode word is stacked before any child, so the child entries that follow in imCrl
            // come after it. The end element, or a foreign tag, stacks the closing flag false.
            imCrl.stackElementString("authorityKeyIdentifier", "defualt");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        // 正常终了タグ
                        imCrl.stackElementFlag("authorityKeyIdentifier", false);
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // データ
                        if (errLocal < 53301) { errLocal = 53301; }
                        // Text directly inside is rejected, and parsing continues with the next
                        // item.
                        Module1.errorMessage(53301, "authorityKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else
                    {
                        // 下級タグ(規定タグのみ)
                        if (xds.getType() == "T" && xds.getElement() == "issuerKeyHash")
                        {
                            // Each child method raises its own counter before returning, so a
                            // repeated child shows up here as a count of 2. These counters are
                            // instance fields that are never reset, so they cover every
                            // authorityKeyIdentifier in the run.
                            returnErrCode = tagIssuerKeyHash();
                            if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                            if (countIssuerKeyHash > 1)
                            {
                                // エラー
                                if (errLocal < 51302) { errLocal = 51302; }
                                Module1.errorMessage(51302, "issuerKeyHashタグが二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T" && xds.getElement() == "issuerSubject")
                        {
                            returnErrCode = tagIssuerSubject();
                            if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                            if (countIssuerSubject > 1)
                            {
                                // エラー
                                if (errLocal < 51302) { errLocal = 51302; }
                                Module1.errorMessage(51302, "issuerSubjectタグが二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T" && xds.getElement() == "issuerSerialNumber")
                        {
                            returnErrCode = tagIssuerSirialNumber();
                            if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                            if (countIssuerSirialNumber > 1)
                            {
                                // エラー
                                if (errLocal < 51302) { errLocal = 51302; }
                                Module1.errorMessage(51302, "issuerSirialNumberタグが二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T" || xds.getType() == "E")
                        {
                            // エラー終了
                            imCrl.stackElementFlag("authorityKeyIdentifier", false);
                            xds.backElement();
                            break;
                        }
                        else
                        {
                            // Any other item type ends with 5005, without the closing flag.
                            if (errLocal < 5005) { errLocal = 5005; }
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                            break;
                        }
                    }
                } while (xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "critical") && string.Equals(xds.getAttrValue(), "critical"))
        {
            // critical 属性
            countAuthorityKeyIdentifier++;
            // Same loop as the no-attribute case; only the stacked mode word differs.
            imCrl.stackElementString("authorityKeyIdentifier", "critical");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        // 正常终了タグ
                        imCrl.stackElementFlag("authorityKeyIdentifier", false);
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // データ
                        if (errLocal < 53301) { errLocal = 53301; }
                        Module1.errorMessage(53301, "authorityKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else
                    {
                        // 下級タグ(規定タグのみ)
                        if (xds.getType() == "T" && xds.getElement() == "issuerKeyHash")
                        {
                            returnErrCode = tagIssuerKeyHash();
                            if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                            if (countIssuerKeyHash > 1)
                            {
                                // エラー
                                if (errLocal < 51302) { errLocal = 51302; }
                                Module1.errorMessage(51302, "issuerKeyHashタグが二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T" && xds.getElement() == "issuerSubject")
                        {
                            returnErrCode = tagIssuerSubject();
                            if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                            if (countIssuerSubject > 1)
                            {
                                // エラー
                                if (errLocal < 51302) { errLocal = 51302; }
                                Module1.errorMessage(51302, "issuerSubjectタグが二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T" && xds.getElement() == "issuerSerialNumber")
                        {
                            returnErrCode = tagIssuerSirialNumber();
                            if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                            if (countIssuerSirialNumber > 1)
                            {
                                // エラー
                                if (errLocal < 51302) { errLocal = 51302; }
                                Module1.errorMessage(51302, "issuerSirialNumberタグが二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T" || xds.getType() == "E")
                        {
                            // エラー終了
                            imCrl.stackElementFlag("authorityKeyIdentifier", false);
                            xds.backElement();
                            break;
                        }
                        else
                        {
                            if (errLocal < 5005) { errLocal = 5005; }
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                            break;
                        }
                    }
                } while (xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "critical") && string.Equals(xds.getAttrValue(), "non-critical"))
        {
            // non-critical 属性
            countAuthorityKeyIdentifier++;
            // Same loop again, with the mode word "non-critical".
            imCrl.stackElementString("authorityKeyIdentifier", "non-critical");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        // 正常终了タグ
                        imCrl.stackElementFlag("authorityKeyIdentifier", false);
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // データ
                        if (errLocal < 53301) { errLocal = 53301; }
                        Module1.errorMessage(53301, "authorityKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else
                    {
                        // 下級タグ(規定タグのみ)
                        if (xds.getType() == "T" && xds.getElement() == "issuerKeyHash")
                        {
                            returnErrCode = tagIssuerKeyHash();
                            if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                            if (countIssuerKeyHash > 1)
                            {
                                // エラー
                                if (errLocal < 51302) { errLocal = 51302; }
                                Module1.errorMessage(51302, "issuerKeyHashタグが二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T" && xds.getElement() == "issuerSubject")
                        {
                            returnErrCode = tagIssuerSubject();
                            if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                            if (countIssuerSubject > 1)
                            {
                                // エラー
                                if (errLocal < 51302) { errLocal = 51302; }
                                Module1.errorMessage(51302, "issuerSubjectタグが二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T" && xds.getElement() == "issuerSerialNumber")
                        {
                            returnErrCode = tagIssuerSirialNumber();
                            if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                            if (countIssuerSirialNumber > 1)
                            {
                                // エラー
                                if (errLocal < 51302) { errLocal = 51302; }
                                Module1.errorMessage(51302, "issuerSirialNumberタグが二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T" || xds.getType() == "E")
                        {
                            // エラー終了
                            imCrl.stackElementFlag("authorityKeyIdentifier", false);
                            xds.backElement();
                            break;
                        }
                        else
                        {
                            if (errLocal < 5005) { errLocal = 5005; }
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                            break;
                        }
                    }
                } while (xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "file"))
        {
            // file 属性(エラー終了だけど、指定できていれば生成する)
            if (errLocal < 51309) { errLocal = 51309; }
            // The file form is reported with 51309. If the value names a readable, non-empty file,
            // imCrl still gets "file" followed by the file name. The bytes are read only to test
            // whether the file exists and whether it has content.
            Module1.errorMessage(51309, "authorityKeyIdentifierタグの属性に間違いがあります。");
            countAuthorityKeyIdentifier++;
            // タグの終わり or 不要タグ まで処理
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        // 正常终了タグ
                        if (countElement == 0)
                        {
                            // An empty element in file mode gives 53305. The base64 and hex modes
                            // use 51307 for the same case.
                            if (errLocal < 53305) { errLocal = 53305; }
                            Module1.errorMessage(53305, "authorityKeyIdentifierタグの子要素が指定されていません。");
                        }
                        break;
                    }
                    // This plain if follows an end-element test that always breaks, so it acts as
                    // an else-if.
                    if (xds.getType() == "V")
                    {
                        // データ
                        byte[] b;
                        // Module1.file2byte returning null is treated as a missing file, and an
                        // empty array as an empty file. Both give 53306, with different messages.
                        b = Module1.file2byte(xds.getElement());
                        if (b != null)
                        {
                            if (b.Length != 0)
                            {
                                // 空でない かつ ファイル存在
                                imCrl.stackElementString("authorityKeyIdentifier", "file");
                                imCrl.stackElementString("authorityKeyIdentifier", xds.getElement());
                            }
                            else
                            {
                                if (errLocal < 53306) { errLocal = 53306; }
                                Module1.errorMessage(53306, "authorityKeyIdentifierタグので指定されたファイルが空になってます。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }
                        }
                        else
                        {
                            // ファイルが見つからない
                            if (errLocal < 53306) { errLocal = 53306; }
                            Module1.errorMessage(53306, "authorityKeyIdentifierタグの子要素にはファイル名を指定してください。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                        }
                        // Only the file mode reports a repeated value, using 51302. The base64 and
                        // hex modes count values only for the empty-element test.
                        countElement++;
                        if (countElement > 1)
                        {
                            if (errLocal < 51302) { errLocal = 51302; }
                            Module1.errorMessage(51302, "authorityKeyIdentifierタグの子要素が二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T")
                    {
                        // エラー終了フェイズ
                        if (errLocal < 53300) { errLocal = 53300; }
                        // A new tag means the element was left open: 53300 is raised and the tag
                        // is handed back. An end element with another name gives 5005 here, unlike
                        // the first three modes.
                        Module1.errorMessage(53300, "authorityKeyIdentifierタグが閉じていません。");
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "base64"))
        {
            // base64 属性(エラー終了だけど、指定できていれば生成する)
            if (errLocal < 51309) { errLocal = 51309; }
            Module1.errorMessage(51309, "authorityKeyIdentifierタグの属性に間違いがあります。");
            countAuthorityKeyIdentifier++;
            // タグの終わり or 不要タグ まで処理
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        // 正常终了タグ
                        if (countElement == 0)
                        {
                            if (errLocal < 51307) { errLocal = 51307; }
                            Module1.errorMessage(51307, "authorityKeyIdentifierタグの子要素が指定されていません。");
                        }
                        break;
                    }
                    if (xds.getType() == "V")
                    {
                        // データ
                        bool flag;
                        flag = true;
                        // The value may contain only base64 alphabet characters, '=', space,
                        // newline and carriage return. It is scanned character by character, not
                        // decoded. For example, "QUJD" passes and "QU-J" fails at the '-'.
                        string str = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/= \n\r";
                        for (int i = 0; i < xds.getElement().Length; i++)
                        {
                            if (str.IndexOf(xds.getElement()[i]) < 0)
                            {
                                flag = false;
                                break;
                            }
                        }
                        // An empty string passes the scan trivially, so the Length test is what
                        // rejects it.
                        if (xds.getElement().Length > 0 && flag)
                        {
                            // Accepted text is stacked as the word "base64" followed by the text
                            // itself, the same two-entry pattern used by the file and hex forms.
                            imCrl.stackElementString("authorityKeyIdentifier", "base64");
                            imCrl.stackElementString("authorityKeyIdentifier", xds.getElement());
                        }
                        else
                        {
                            if (errLocal < 53308) { errLocal = 53308; }
                            Module1.errorMessage(53308, "authorityKeyIdentifierタグの子要素に指定できない文字がありました。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                        }

                        countElement++;
                    }
                    else if (xds.getType() == "T")
                    {
                        // エラー終了フェイズ
                        if (errLocal < 53300) { errLocal = 53300; }
                        Module1.errorMessage(53300, "authorityKeyIdentifierタグが閉じていません。");
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "hex"))
        {
            // hex 属性(エラー終了だけど、指定できていれば生成する)
            if (errLocal < 51309) { errLocal = 51309; }
            Module1.errorMessage(51309, "authorityKeyIdentifierタグの属性に間違いがあります。");
            countAuthorityKeyIdentifier++;
            // タグの終わり or 不要タグ まで処理
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        // 正常终了タグ
                        if (countElement == 0)
                        {
                            if (errLocal < 51307) { errLocal = 51307; }
                            Module1.errorMessage(51307, "authorityKeyIdentifierタグの子要素が指定されていません。");
                        }
                        break;
                    }
                    if (xds.getType() == "V")
                    {
                        // データ
                        bool flag;
                        flag = true;
                        // Only hex digits of either case, space, newline and carriage return are
                        // allowed. For example, "0A 1b" passes and "0x1F" fails at the 'x'.
                        string str = "0123456789abcdefABCDEF \n\r";
                        for (int i = 0; i < xds.getElement().Length; i++)
                        {
                            if (str.IndexOf(xds.getElement()[i]) < 0)
                            {
                                flag = false;
                                break;
                            }
                        }
                        if (xds.getElement().Length > 0 && flag)
                        {
                            imCrl.stackElementString("authorityKeyIdentifier", "hex");
                            imCrl.stackElementString("authorityKeyIdentifier", xds.getElement());
                        }
                        else
                        {
                            if (errLocal < 53308) { errLocal = 53308; }
                            Module1.errorMessage(53308, "authorityKeyIdentifierタグの子要素に指定できない文字がありました。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                        }

                        countElement++;
                    }
                    else if (xds.getType() == "T")
                    {
                        // エラー終了フェイズ
                        if (errLocal < 53300) { errLocal = 53300; }
                        Module1.errorMessage(53300, "authorityKeyIdentifierタグが閉じていません。");
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else
        {
            // 属性 エラー (エラー終了だけど、指定できていれば生成する)
            errLocal = 53309;
            // With an unknown attribute, 53309 is assigned directly because errLocal is still 0.
            // Nothing is stacked. The loop only skips to the end, rejecting text with 53301 and
            // handing back a foreign tag or end element without an error of its own.
            Module1.errorMessage(53309, "authorityKeyIdentifierタグの属性に間違いがあります。");
            countAuthorityKeyIdentifier++;
            // タグの終わり or 不要タグ まで処理
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // エラー 使用してはいけない
                        if (errLocal < 53301) { errLocal = 53301; }
                        Module1.errorMessage(53301, "authorityKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T" || xds.getType() == "E")
                    {
                        // エラー終了フェイズ
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  issuerKeyHashタグ
    //---------------------------------------------------------------
    private int tagIssuerKeyHash()
    {   // 設計書無し
        // issuerKeyHash has no content; the method attribute only decides what is stacked. No
        // attribute stacks flag true. SHA-1 and SHA-256 stack the name. SHA-384, SHA-224 and
        // SHA-512 stack the name and report 51469. Any other attribute gives 53469 and stacks
        // nothing. The counter rises in every case for the caller's duplicate test.
        int errLocal = 0;
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            // 属性無し遺伝子
            countIssuerKeyHash++;
            imCrl.stackElementFlag("issuerKeyHash", true);      // non-critical
            // Every branch then runs the same scan. Text is rejected with 53461, the matching end
            // element closes quietly, and any other tag or end element is handed back with
            // backElement for tagAuthorityKeyIdentifier.
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash")
                    {
                        // 正常终了タグ
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // データ
                        if (errLocal < 53461) { errLocal = 53461; }
                        Module1.errorMessage(53461, "issuerKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T" || xds.getType() == "E")
                    {
                        // エラー終了フェイズ
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "method") && string.Equals(xds.getAttrValue(), "SHA-1"))
        {
            // method SHA-1 属性
            countIssuerKeyHash++;
            imCrl.stackElementString("issuerKeyHash", "SHA-1");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash")
                    {
                        // 正常终了タグ
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // データ
                        if (errLocal < 53461) { errLocal = 53461; }
                        Module1.errorMessage(53461, "issuerKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T" || xds.getType() == "E")
                    {
                        // エラー終了フェイズ
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "method") && string.Equals(xds.getAttrValue(), "SHA-256"))
        {
            // method SHA-256 属性
            countIssuerKeyHash++;
            imCrl.stackElementString("issuerKeyHash", "SHA-256");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash")
                    {
                        // 正常终了タグ
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // データ
                        if (errLocal < 53461) { errLocal = 53461; }
                        Module1.errorMessage(53461, "issuerKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T" || xds.getType() == "E")
                    {
                        // エラー終了フェイズ
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "method") && string.Equals(xds.getAttrValue(), "SHA-384"))
        {
            // method SHA-384 属性(エラー終了だけど、有効にする)
            errLocal = 51469;
            // errLocal is still 0 at this point, so assigning 51469 directly gives the same result
            // as the max rule used elsewhere.
            Module1.errorMessage(51469, "issuerKeyHashタグの属性に間違いがあります。");
            countIssuerKeyHash++;
            imCrl.stackElementString("issuerKeyHash", "SHA-384");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash")
                    {
                        // 正常终了タグ
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // データ
                        if (errLocal < 53461) { errLocal = 53461; }
                        Module1.errorMessage(53461, "issuerKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T" || xds.getType() == "E")
                    {
                        // エラー終了フェイズ
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "method") && string.Equals(xds.getAttrValue(), "SHA-224"))
        {
            // method SHA-224 属性(エラー終了だけど、有効にする)
            errLocal = 51469;
            Module1.errorMessage(51469, "issuerKeyHashタグの属性に間違いがあります。");
            countIssuerKeyHash++;
            imCrl.stackElementString("issuerKeyHash", "SHA-224");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash")
                    {
                        // 正常终了タグ
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // データ
                        if (errLocal < 53461) { errLocal = 53461; }
                        Module1.errorMessage(53461, "issuerKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T" || xds.getType() == "E")
                    {
                        // エラー終了フェイズ
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "method") && string.Equals(xds.getAttrValue(), "SHA-512"))
        {
            // method SHA-512 属性(エラー終了だけど、有効にする)
            errLocal = 51469;
            Module1.errorMessage(51469, "issuerKeyHashタグの属性に間違いがあります。");
            countIssuerKeyHash++;
            imCrl.stackElementString("issuerKeyHash", "SHA-512");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash")
                    {
                        // 正常终了タグ
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // データ
                        if (errLocal < 53461) { errLocal = 53461; }
                        Module1.errorMessage(53461, "issuerKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T" || xds.getType() == "E")
                    {
                        // エラー終了フェイズ
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else
        {
            // 属性 エラー (エラー終了だけど、有効にする)
            errLocal = 53469;
            // The unknown-attribute case still counts the tag, so a repeated issuerKeyHash is
            // reported by the caller even when both copies are rejected.
            Module1.errorMessage(53469, "issuerKeyHashタグの属性に間違いがあります。");
            // タグの終わり or 不要タグ まで処理
            countIssuerKeyHash++;
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash")
                    {
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // エラー 使用してはいけない
                        if (errLocal < 53461) { errLocal = 53461; }
                        Module1.errorMessage(53461, "issuerKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T" || xds.getType() == "E")
                    {
                        // エラー終了フェイズ
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  issuerSubjectタグ
    //---------------------------------------------------------------
    private int tagIssuerSubject()
    {   // 設計書無し
        // Accepts only an empty element: an attribute gives 53479 and text gives 53471. The flag
        // false is stacked at the start rather than at the end, and the counter rises even when
        // the attribute is wrong.
        int errLocal = 0;
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            //--------------------
            // 属性 エラー
            errLocal = 53479;
            Module1.errorMessage(53479, "issuerSubjectタグに属性は指定できません。");
        }
        // 个数确认のためカウント
        countIssuerSubject++;
        // 出力バッファの記述追加
        imCrl.stackElementFlag("issuerSubject", false);      // critical
        if (xds.nextElement())
        {
            do
            {
                // The matching end element closes quietly. A foreign tag or end element goes back
                // to tagAuthorityKeyIdentifier without an error here.
                if (xds.getType() == "E" && xds.getElement() == "issuerSubject")
                {
                    // 正常终了タグ
                    break;
                }
                else if (xds.getType() == "V")
                {
                    // データ
                    if (errLocal < 53471) { errLocal = 53471; }
                    Module1.errorMessage(53471, "issuerSubjectタグの子要素に指定できない記述があります。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T" || xds.getType() == "E")
                {
                    // エラー終了フェイズ
                    xds.backElement();
                    break;
                }
                else
                {
                    if (errLocal < 5005) { errLocal = 5005; }
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            } while (xds.nextElement());
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  issuerSirialNumberタグ
    //---------------------------------------------------------------
    private int tagIssuerSirialNumber()
    {   // 設計書無し
        // Same rules as issuerSubject, with codes 53489 for an attribute and 53481 for text. The
        // element name checked and stacked is issuerSerialNumber.
        int errLocal = 0;
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            //--------------------
            // 属性 エラー
            errLocal = 53489;
            Module1.errorMessage(53489, "issuerSirialNumberタグに属性は指定できません。");
        }
        // 个数确认のためカウント
        countIssuerSirialNumber++;
        // 出力バッファの記述追加
        imCrl.stackElementFlag("issuerSerialNumber", false);      // critical
        if (xds.nextElement())
        {
            do
            {
                if (xds.getType() == "E" && xds.getElement() == "issuerSerialNumber")
                {
                    // 正常终了タグ
                    break;
                }
                else if (xds.getType() == "V")
                {
                    // データ
                    if (errLocal < 53481) { errLocal = 53481; }
                    Module1.errorMessage(53481, "issuerSirialNumberタグの子要素に指定できない記述があります。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T" || xds.getType() == "E")
                {
                    // エラー終了フェイズ
                    xds.backElement();
                    break;
                }
                else
                {
                    if (errLocal < 5005) { errLocal = 5005; }
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            } while (xds.nextElement());
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  cRLNumberタグ
    //---------------------------------------------------------------
    private int tagCrlNumber()
    {
        int errLocal = 0;
        Int64 valuecheck;
        // Each attribute form stacks one mode word first. No attribute stacks "defualt".
        // format="hex" stacks "hex". critical="critical" or "non-critical" stacks that word. Only
        // hex changes the radix, so a critical cRLNumber is always decimal. An unknown attribute
        // stacks no mode word and reports 53049.
        bool fmt;
        int countElement = 0;
        // cRLNumberタグの記述が正しいか確認する
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            fmt = false;        // 10進数
            imCrl.stackElementString("cRLNumber", "defualt");
        }
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "hex"))
        {
            fmt = true;
            imCrl.stackElementString("cRLNumber", "hex");
        }
        else if (string.Equals(xds.getAttribute(), "critical") && string.Equals(xds.getAttrValue(), "critical"))
        {
            fmt = false;
            imCrl.stackElementString("cRLNumber", "critical");
        }
        else if (string.Equals(xds.getAttribute(), "critical") && string.Equals(xds.getAttrValue(), "non-critical"))
        {
            fmt = false;
            imCrl.stackElementString("cRLNumber", "non-critical");
        }
        else
        {
            fmt = false;
            errLocal = 53049;
            Module1.errorMessage(53049, "cRLNumberタグの属性に間違いがあります。");
        }
        // 个数确认のためカウント
        countCrlNumber++;
        // As with issuer, an empty element is an error (51043) rather than a default.
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "cRLNumber")
            {
                // 终了タグ
                if (countElement == 0)
                {
                    if (errLocal < 51043) { errLocal = 51043; }
                    Module1.errorMessage(51043, "cRLNumberタグの子要素が指定されていません。");
                }
                break;
            }
            else if (xds.getType() == "V")
            {
                // データ
                try
                {
                    // Worked example: "ff" with format="hex" gives 255. "0" or "-3" parse but fail
                    // the positive test with 53041. "1.5" throws and reaches the catch with the
                    // same code.
                    if (fmt)
                    {
                        valuecheck = Convert.ToInt64(xds.getElement(), 16);
                    }
                    else
                    {
                        valuecheck = Convert.ToInt64(xds.getElement());
                    }
                    if (valuecheck > 0)
                    {
                        bool occupation = false;
                        // The number must not already be in fds.getSerialNumberList(). A match
                        // gives 51042 and nothing is stacked. A null list leaves nothing to
                        // collide with, so the value is stacked directly.
                        long[] serialNumList = fds.getSerialNumberList();
                        if (serialNumList != null)
                        {
                            for (int i = 0; i < serialNumList.Length; i++)
                            {
                                if (serialNumList[i] == valuecheck)
                                {
                                    occupation = true;
                                    break;
                                }
                            }
                            serialNumList = null;
                            if (occupation)
                            {
                                // すでに使用
                                if (errLocal < 51042) { errLocal = 51042; }
                                Module1.errorMessage(51042, "cRLNumberタグで指定された値はすでに使用されています。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }
                            else
                            {
                                // An accepted number goes to imCrl as cRLNumber and to fds under
                                // "sn".
                                imCrl.stackElementInt64("cRLNumber", valuecheck);
                                fds.stackElementInt64("sn", valuecheck);
                            }
                        }
                        else
                        {
                            imCrl.stackElementInt64("cRLNumber", valuecheck);
                            fds.stackElementInt64("sn", valuecheck);
                        }
                    }
                    else
                    {
                        if (errLocal < 53041) { errLocal = 53041; }
                        Module1.errorMessage(53041, "cRLNumberタグの子要素には正の整数値を指定してください。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                }
                catch (Exception e)
                {
                    if (errLocal < 53041) { errLocal = 53041; }
                    Module1.errorMessage(53041, "cRLNumberタグの子要素には正の整数値を指定してください。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                    Module1.errorMessage2(e.Message);
                }
                countElement++;
                if (countElement > 1)
                {
                    // A repeated value also uses code 51042; only the message text tells it apart
                    // from a number already in use.
                    if (errLocal < 51042) { errLocal = 51042; }
                    Module1.errorMessage(51042, "cRLNumberタグの子要素が二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T")
            {
                // エラー終了
                if (errLocal < 53040) { errLocal = 53040; }
                // A new tag inside cRLNumber counts as unclosed and is handed back with
                // backElement. A foreign end element gives 5005.
                Module1.errorMessage(53040, "cRLNumberタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                if (errLocal < 5005) { errLocal = 5005; }
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return errLocal;
    }


    //---------------------------------------------------------------
    //  extensionsタグ
    //---------------------------------------------------------------
    private int tagExtensions()
    {
        // extensions must be the last list child: the order test requires all six earlier
        // siblings. It stacks flag true on entry and false at its own end element, and in between
        // accepts authorityKeyIdentifier, cRLNumber and originalData in any order.
        int errLocal = 0;
        int returnErrCode;

        // extensionsタグの記述が正しいか確認する
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            //--------------------
            // 属性 エラー
            errLocal = 53289;
            Module1.errorMessage(53289, "extensionsタグに属性は指定できません。");
        }
        // 順序の確認
        if (countVersion == 0 || countSignatureAlgorithm == 0 || countIssuer == 0 ||
              countThisUpdate == 0 || countNextUpdate == 0 || countSubject == 0)
        {
            if (errLocal < 51018) { errLocal = 51018; }
            Module1.errorMessage(51018, "extensionsタグの順番が間違っています。");
        }
        // 个数确认のためカウント
        countExtensions++;
        imCrl.stackElementFlag("extensions", true);
        if (xds.nextElement())
        {
            do
            {
                // The required children are judged from the instance counters at the end element,
                // so the check sees the totals from every nested call.
                if (xds.getType() == "E" && xds.getElement() == "extensions")
                {
                    // 正常终了タグ
                    if (countAuthorityKeyIdentifier < 1 || countCrlNumber < 1)
                    {
                        // 必須の子要素が足らない
                        if (errLocal < 51283) { errLocal = 51283; }
                        Module1.errorMessage(51283, "extensionsタグの子要素に不足があります。");
                        Module1.errorMessage2("authorityKeyIdentifier,cRLNumberタグは必須です。");
                    }
                    imCrl.stackElementFlag("extensions", false);
                    break;
                }
                else if (xds.getType() == "T" && xds.getElement() == "authorityKeyIdentifier")
                {
                    // 下級タグ(規定タグのみ)
                    returnErrCode = tagAuthorityKeyIdentifier();
                    if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                    // The counter was raised inside tagAuthorityKeyIdentifier whatever the
                    // attribute, so a second occurrence of any form makes it 2 here.
                    if (countAuthorityKeyIdentifier > 1)
                    {
                        // エラー
                        if (errLocal < 51282) { errLocal = 51282; }
                        Module1.errorMessage(51282, "authorityKeyIdentifierタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" && xds.getElement() == "cRLNumber")
                {   // 順不同
                    returnErrCode = tagCrlNumber();
                    if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                    if (countCrlNumber > 1)
                    {
                        // エラー
                        if (errLocal < 51282) { errLocal = 51282; }
                        Module1.errorMessage(51282, "cRLNumberタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" && xds.getElement() == "originalData")
                {   // 順不同
                    // originalData is optional here. Its counter is shared with the originalData
                    // under subject.
                    returnErrCode = tagOriginalData();
                    if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                    if (countOriginalData > 1)
                    {
                        // エラー
                        if (errLocal < 51282) { errLocal = 51282; }
                        Module1.errorMessage(51282, "originalDataタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "V")
                {
                    // エラー 使用してはいけない
                    if (errLocal < 53281) { errLocal = 53281; }
                    Module1.errorMessage(53281, "extensionsタグの子要素に指定できない記述があります。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T")
                {
                    // エラー終了
                    if (errLocal < 53280) { errLocal = 53280; }
                    // Any other tag stops extensions with 53280 without backElement. Neither the
                    // required-children check nor the closing flag false runs, and tagList's loop
                    // continues from the item after that tag.
                    Module1.errorMessage(53280, "extensionsタグの子要素に指定できないタグがあります。");
                    Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                    break;
                }
                else
                {
                    if (errLocal < 5005) { errLocal = 5005; }
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            } while (xds.nextElement());
        }

        return errLocal;
    }


    //---------------------------------------------------------------
    //  listタグ
    //---------------------------------------------------------------
    private int tagList()
    {
        // list must carry no attribute. Without one, it stacks flag true, passes each of the seven
        // known children to its method, checks at its end element that each child was seen, and
        // stacks flag false. With an attribute it gives 53019 and returns without reading the
        // children, so xmlCheck meets the first child tag next and stops with 53000.
        int errLocal = 0;
        int returnErrCode;

        // listタグの記述が正しいか確認する
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            countList++;
            // 出力バッファの記述追加
            imCrl.stackElementFlag("list", true);
            if (xds.nextElement())
            {
                do
                {
                    // Each missing required child adds its own message line. issuer uses 53015
                    // while the others use 51013, so a missing issuer outranks the rest in the
                    // returned code.
                    if (xds.getType() == "E" && xds.getElement() == "list")
                    {
                        // ↓下の要素チェック
                        if (countVersion < 1)
                        {
                            // versionが足らない
                            if (errLocal < 51013) { errLocal = 51013; }
                            Module1.errorMessage(51013, "listタグの子要素に不足があります。");
                            Module1.errorMessage2("versionタグは必須です。");
                        }
                        if (countSignatureAlgorithm < 1)
                        {
                            // signatureAlgorithmが足らない
                            if (errLocal < 51013) { errLocal = 51013; }
                            Module1.errorMessage(51013, "listタグの子要素に不足があります。");
                            Module1.errorMessage2("signatureAlgorithmタグは必須です。");
                        }
                        if (countIssuer < 1)
                        {
                            // issuerが足らない
                            if (errLocal < 53015) { errLocal = 53015; }
                            Module1.errorMessage(53015, "listタグの子要素に不足があります。");
                            Module1.errorMessage2("issuerタグは必須です。");
                        }
                        if (countThisUpdate < 1)
                        {
                            // thisUpdateが足らない
                            if (errLocal < 51013) { errLocal = 51013; }
                            Module1.errorMessage(51013, "listタグの子要素に不足があります。");
                            Module1.errorMessage2("thisUpdateタグは必須です。");
                        }
                        if (countNextUpdate < 1)
                        {
                            // nextUpdateが足らない
                            if (errLocal < 51013) { errLocal = 51013; }
                            Module1.errorMessage(51013, "listタグの子要素に不足があります。");
                            Module1.errorMessage2("nextUpdateタグは必須です。");
                        }
                        if (countSubject < 1)
                        {
                            // subjectが足らない
                            if (errLocal < 51013) { errLocal = 51013; }
                            Module1.errorMessage(51013, "listタグの子要素に不足があります。");
                            Module1.errorMessage2("subjectタグは必須です。");
                        }
                        if (countExtensions < 1)
                        {
                            // extensionsが足らない
                            if (errLocal < 51013) { errLocal = 51013; }
                            Module1.errorMessage(51013, "listタグの子要素に不足があります。");
                            Module1.errorMessage2("extensionsタグは必須です。");
                        }
                        imCrl.stackElementFlag("list", false);
                        break;
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "version")
                    {
                        // Each child method leaves the cursor on its end element, or just before a
                        // foreign item, and raises its counter before returning, so the duplicate
                        // test right after the call sees the new count. Repeated issuer uses
                        // 53016; the others use 51012.
                        returnErrCode = tagVersion();
                        if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                        if (countVersion > 1)
                        {
                            // エラー
                            if (errLocal < 51012) { errLocal = 51012; }
                            Module1.errorMessage(51012, "versionタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "signatureAlgorithm")
                    {
                        returnErrCode = tagSignatureAlgorithm();
                        if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                        if (countSignatureAlgorithm > 1)
                        {
                            // エラー
                            if (errLocal < 51012) { errLocal = 51012; }
                            Module1.errorMessage(51012, "signatureAlgorithmタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "issuer")
                    {
                        returnErrCode = tagIssuer();
                        if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                        if (countIssuer > 1)
                        {
                            // エラー
                            if (errLocal < 53016) { errLocal = 53016; }
                            Module1.errorMessage(53016, "issuerタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "thisUpdate")
                    {
                        returnErrCode = tagThisUpdate();
                        if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                        if (countThisUpdate > 1)
                        {
                            // エラー
                            if (errLocal < 51012) { errLocal = 51012; }
                            Module1.errorMessage(51012, "thisUpdateタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "nextUpdate")
                    {
                        returnErrCode = tagNextUpdate();
                        if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                        if (countNextUpdate > 1)
                        {
                            // エラー
                            if (errLocal < 51012) { errLocal = 51012; }
                            Module1.errorMessage(51012, "nextUpdateタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "subject")
                    {
                        returnErrCode = tagSubject();
                        if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                        if (countSubject > 1)
                        {
                            // エラー
                            if (errLocal < 51012) { errLocal = 51012; }
                            Module1.errorMessage(51012, "subjectタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "extensions")
                    {
                        returnErrCode = tagExtensions();
                        if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                        if (countExtensions > 1)
                        {
                            // エラー
                            if (errLocal < 51012) { errLocal = 51012; }
                            Module1.errorMessage(51012, "extensionsタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "V")
                    {
                        // エラー
                        if (errLocal < 53011) { errLocal = 53011; }
                        // Text directly inside list is reported, and parsing continues with the
                        // next item.
                        Module1.errorMessage(53011, "listタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T")
                    {
                        // エラー終了フェイズ
                        if (errLocal < 53010) { errLocal = 53010; }
                        // An unknown tag ends list with 53010. The required-children checks and
                        // the closing flag false are both skipped.
                        Module1.errorMessage(53010, "listタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                        break;
                    }
                    else
                    {
                        if (errLocal < 5005) { errLocal = 5005; }
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        else
        {
            //--------------------
            // 属性 エラー
            errLocal = 53019;
            Module1.errorMessage(53019, "listタグに属性は指定できません。");
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  originalDataタグ
    //---------------------------------------------------------------
    private int tagOriginalData()
    {
        // Three attribute forms name the content format. format="file", "base64" or "hex" report
        // 1709 but still accept one value of that form and stack the format word and the value.
        // Another attribute pair reports 3709 and reads nothing. Without a complete pair, the
        // content must be child tags, each handled by a new tagOriginal that checks the tag and
        // writes it into imCrl.
        int errLocal = 0;
        int countElement = 0;

        // originalDataタグの記述が正しいか確認する
        if (!string.IsNullOrEmpty(xds.getAttribute()) && !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            // This branch needs both the attribute name and the value to be non-empty. If only one
            // is present, the element is handled as the child-tag form below.
            if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "file"))
            {
                // ファイル属性(エラー終了だけど、指定できていれば生成する)
                errLocal = 1709;
                Module1.errorMessage(1709, "originalDataタグの属性に間違いがあります。");
                countOriginalData++;
                // タグの終わり or 不要タグ まで処理
                if (xds.nextElement())
                {
                    do
                    {
                        if (xds.getType() == "E" && xds.getElement() == "originalData")
                        {
                            // 正常终了タグ
                            if (countElement == 0)
                            {
                                if (errLocal < 1703) { errLocal = 1703; }
                                Module1.errorMessage(1703, "originalDataタグの子要素が指定されていません。");
                            }
                            break;
                        }
                        if (xds.getType() == "V")
                        {
                            // データ
                            byte[] b;
                            // A null result from Module1.file2byte is treated as a missing file,
                            // and an empty array as an empty file. Both give 3706.
                            b = Module1.file2byte(xds.getElement());
                            if (b != null)
                            {
                                if (b.Length != 0)
                                {
                                    // 空でない かつ ファイル存在
                                    imCrl.stackElementString("originalData", "file");
                                    imCrl.stackElementString("originalData", xds.getElement());
                                }
                                else
                                {
                                    if (errLocal < 3706) { errLocal = 3706; }
                                    Module1.errorMessage(3706, "originalDataタグので指定されたファイルが空になってます。");
                                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                                }
                            }
                            else
                            {
                                // ファイルが見つからない
                                if (errLocal < 3706) { errLocal = 3706; }
                                Module1.errorMessage(3706, "originalDataタグの子要素にはファイル名を指定してください。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }
                            countElement++;
                            if (countElement > 1)
                            {
                                // Only the file form reports a repeated value, using 1702. The
                                // base64 and hex forms below count values only for the
                                // empty-element test.
                                if (errLocal < 1702) { errLocal = 1702; }
                                Module1.errorMessage(1702, "originalDataタグの子要素が二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T")
                        {
                            // エラー終了フェイズ
                            if (errLocal < 3700) { errLocal = 3700; }
                            Module1.errorMessage(3700, "originalDataタグが閉じていません。");
                            xds.backElement();
                            break;
                        }
                        else
                        {
                            if (errLocal < 5005) { errLocal = 5005; }
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                            break;
                        }
                    } while (xds.nextElement());
                }
            }
            else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "base64"))
            {
                // base64 属性(エラー終了だけど、指定できていれば生成する)
                errLocal = 1709;
                Module1.errorMessage(1709, "originalDataタグの属性に間違いがあります。");
                countOriginalData++;
                // タグの終わり or 不要タグ まで処理
                if (xds.nextElement())
                {
                    do
                    {
                        if (xds.getType() == "E" && xds.getElement() == "originalData")
                        {
                            // 正常终了タグ
                            if (countElement == 0)
                            {
                                if (errLocal < 1703) { errLocal = 1703; }
                                Module1.errorMessage(1703, "originalDataタグの子要素が指定されていません。");
                            }
                            break;
                        }
                        if (xds.getType() == "V")
                        {
                            // データ
                            bool flag;
                            flag = true;
                            // The same base64 character scan as in tagAuthorityKeyIdentifier. An
                            // empty value passes the scan but is rejected by the Length test.
                            string str = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/= \n\r";
                            for (int i = 0; i < xds.getElement().Length; i++)
                            {
                                if (str.IndexOf(xds.getElement()[i]) < 0)
                                {
                                    flag = false;
                                    break;
                                }
                            }
                            if (xds.getElement().Length > 0 && flag)
                            {
                                imCrl.stackElementString("originalData", "base64");
                                imCrl.stackElementString("originalData", xds.getElement());
                            }
                            else
                            {
                                if (errLocal < 3708) { errLocal = 3708; }
                                Module1.errorMessage(3708, "originalDataタグの子要素に指定できない文字がありました。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }
                            countElement++;
                        }
                        else if (xds.getType() == "T")
                        {
                            // エラー終了フェイズ
                            if (errLocal < 3700) { errLocal = 3700; }
                            Module1.errorMessage(3700, "originalDataタグが閉じていません。");
                            xds.backElement();
                            break;
                        }
                        else
                        {
                            if (errLocal < 5005) { errLocal = 5005; }
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                            break;
                        }
                    } while (xds.nextElement());
                }
            }
            else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "hex"))
            {
                // hex 属性(エラー終了だけど、指定できていれば生成する)
                errLocal = 1709;
                Module1.errorMessage(1709, "originalDataタグの属性に間違いがあります。");
                countOriginalData++;
                // タグの終わり or 不要タグ まで処理
                if (xds.nextElement())
                {
                    do
                    {
                        if (xds.getType() == "E" && xds.getElement() == "originalData")
                        {
                            // 正常终了タグ
                            if (countElement == 0)
                            {
                                if (errLocal < 1703) { errLocal = 1703; }
                                Module1.errorMessage(1703, "originalDataタグの子要素が指定されていません。");
                            }
                            break;
                        }
                        if (xds.getType() == "V")
                        {
                            // データ
                            bool flag;
                            flag = true;
                            // The same hex character scan. For example, "0A ff" is accepted and
                            // stacked after the word "hex".
                            string str = "0123456789abcdefABCDEF \n\r";
                            for (int i = 0; i < xds.getElement().Length; i++)
                            {
                                if (str.IndexOf(xds.getElement()[i]) < 0)
                                {
                                    flag = false;
                                    break;
                                }
                            }
                            if (xds.getElement().Length > 0 && flag)
                            {
                                imCrl.stackElementString("originalData", "hex");
                                imCrl.stackElementString("originalData", xds.getElement());
                            }
                            else
                            {
                                if (errLocal < 3708) { errLocal = 3708; }
                                Module1.errorMessage(3708, "originalDataタグの子要素に指定できない文字がありました。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }
                            countElement++;
                        }
                        else if (xds.getType() == "T")
                        {
                            // エラー終了フェイズ
                            if (errLocal < 3700) { errLocal = 3700; }
                            Module1.errorMessage(3700, "originalDataタグが閉じていません。");
                            xds.backElement();
                            break;
                        }
                        else
                        {
                            if (errLocal < 5005) { errLocal = 5005; }
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                            break;
                        }
                    } while (xds.nextElement());
                }
            }
            else
            {
                // 属性 エラー (エラー終了だけど、指定できていれば生成する)
                errLocal = 3709;
                // With an unknown format, the cursor stays on the originalData tag and
                // countOriginalData is not raised. The caller's loop then reads the element's
                // content itself, so text inside it reaches the caller as stray text.
                Module1.errorMessage(3709, "originalDataタグに属性は指定できません。");
            }
        }
        else
        {
            // inChildTagなら終了タグが下記に存在。 個数カウントで処理が行われている
            countOriginalData++;
            // The marker "inChildTag" is stacked before the children so their entries in imCrl
            // follow it. The flag false closes the group at the end element.
            imCrl.stackElementString("originalData", "inChildTag");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "originalData")
                    {
                        // 正常终了タグ
                        if (countElement == 0)
                        {
                            // inChltagは子タグ必須
                            if (errLocal < 1703) { errLocal = 1703; }
                            // At least one accepted child tag is required; an element with no
                            // accepted child gives 1703.
                            Module1.errorMessage(1703, "originalDataタグの子タグに不足があります。");
                            Module1.errorMessage2("子タグは必須です。");
                        }
                        imCrl.stackElementFlag("originalData", false);
                        break;
                    }
                    else if (xds.getType() == "T")
                    {
                        // 子要素関数
                        tagOriginal tg;
                        // A new tagOriginal is created for each child tag. tagDefines inspects the
                        // current tag, and only when it returns true does tagAsn1 read that child
                        // into imCrl and return its error code. The object is disposed in both
                        // outcomes.
                        tg = new tagOriginal();
                        if (tg.tagDefines(xds))
                        {
                            int returnErrCode = tg.tagAsn1(xds, imCrl);
                            if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                            if (tg != null) { tg.Dispose(); }
                            countElement++;
                        }
                        else
                        {
                            // 指定された子要素はありません エラー終了フェイズ
                            if (errLocal < 3700) { errLocal = 3700; }
                            // A child tag that tagDefines rejects ends originalData with 3700,
                            // without backElement and without the closing flag false.
                            Module1.errorMessage(3700, "originalDataタグの子要素に指定できないタグがあります。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                            if (tg != null) { tg.Dispose(); }
                            break;
                        }
                    }
                    else if (xds.getType() == "V")
                    {
                        // エラー 使用してはいけない
                        if (errLocal < 3701) { errLocal = 3701; }
                        // Text between child tags is rejected, and parsing continues.
                        Module1.errorMessage(3701, "originalDataタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else
                    {
                        // エラー終了フェイズ
                        if (errLocal < 5005) { errLocal = 5005; }
                        // An end element with another name also ends here with 5005, since only T
                        // and V items have their own branches.
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  filenameタグ
    //---------------------------------------------------------------
    private int tagFilename()
    {
        // Copies the filename text into imOut, the only place imOut is written. The attribute test
        // fires only when both the attribute name and its value are non-empty. An empty element
        // gives 51613 and a second value 51612. Every value is stacked, so a repeated value leaves
        // two filename entries.
        int errLocal = 0;
        int countElement = 0;
        // filenameタグの記述が正しいか確認する
        if (!string.IsNullOrEmpty(xds.getAttribute()) && !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            //--------------------
            // 属性 エラー
            errLocal = 53619;
            Module1.errorMessage(53619, "filenameタグに属性は指定できません。");
        }
        // 个数确认のためカウント
        countFilename++;
        if (xds.nextElement())
        {
            do
            {
                if (xds.getType() == "E" && xds.getElement() == "filename")
                {
                    // 正常终了タグ
                    if (countElement == 0)
                    {
                        if (errLocal < 51613) { errLocal = 51613; }
                        Module1.errorMessage(51613, "filenameタグの子要素が指定されていません。");
                    }
                    break;
                }
                // This plain if follows an end-element test that always breaks, so it acts as an
                // else-if.
                if (xds.getType() == "V")
                {
                    // データ
                    imOut.stackElementString("filename", xds.getElement());
                    countElement++;
                    if (countElement > 1)
                    {
                        if (errLocal < 51612) { errLocal = 51612; }
                        Module1.errorMessage(51612, "filenameタグの子要素が二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T")
                {
                    // エラー終了フェイズ
                    if (errLocal < 53610) { errLocal = 53610; }
                    // A new tag inside filename counts as unclosed and is handed back to tagOutput
                    // with backElement.
                    Module1.errorMessage(53610, "filenameタグが閉じていません。");
                    xds.backElement();
                    break;
                }
                else
                {
                    if (errLocal < 5005) { errLocal = 5005; }
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            } while (xds.nextElement());
        }
        return errLocal;
    }


    //---------------------------------------------------------------
    //  outputタグ
    //---------------------------------------------------------------
    private int tagOutput()
    {
        // output takes no attribute and needs one filename child. Text is rejected with 53601, and
        // another tag ends output with 53600. The filename requirement is checked only when
        // output's own end element is reached.
        int errLocal = 0;
        int returnErrCode;
        // outputタグの記述が正しいか確認する
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            //--------------------
            // 属性 エラー
            errLocal = 53609;
            Module1.errorMessage(53609, "outputタグの属性に間違いがあります。");
        }
        // 个数确认のためカウント
        countOutput++;
        if (xds.nextElement())
        {
            do
            {
                if (xds.getType() == "E" && xds.getElement() == "output")
                {
                    // 正常终了タグ
                    if (countFilename < 1)
                    {
                        if (errLocal < 51603) { errLocal = 51603; }
                        Module1.errorMessage(51603, "outputタグの子要素に不足があります。");
                        Module1.errorMessage2("filenameタグは必須です。");
                    }
                    break;
                }
                if (xds.getType() == "T" && xds.getElement() == "filename")
                {   // 下級タグ解析
                    returnErrCode = tagFilename();
                    if (errLocal < returnErrCode) { errLocal = returnErrCode; }
                    // countFilename is raised inside tagFilename even when its attribute is wrong,
                    // so a second filename gives 2 here and adds 51602.
                    if (countFilename > 1)
                    {
                        if (errLocal < 51602) { errLocal = 51602; }
                        Module1.errorMessage(51602, "filenameタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "V")
                {
                    // エラー 使用してはいけない
                    if (errLocal < 53601) { errLocal = 53601; }
                    Module1.errorMessage(53601, "outputタグの子要素に指定できない記述があります。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T")
                {
                    // エラー終了フェイズ
                    if (errLocal < 53600) { errLocal = 53600; }
                    Module1.errorMessage(53600, "outputタグの子要素に指定できないタグがあります。");
                    Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                    break;
                }
                else
                {
                    if (errLocal < 5005) { errLocal = 5005; }
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            } while (xds.nextElement());
        }
        return errLocal;
    }


    //-------------------------------
    // IDisposable
    //-------------------------------
    protected virtual void Dispose(bool disposing)
    {
        // Only the disposing path calls lq, which does nothing. The stores passed to xmlCheck are
        // left to the caller.
        if (disposing) { lq(); }
    }

    /// <summary>
    /// The public Dispose forwards to the virtual overload so a subclass can add its own cleanup by
    /// overriding Dispose(bool).
    /// </summary>
    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
