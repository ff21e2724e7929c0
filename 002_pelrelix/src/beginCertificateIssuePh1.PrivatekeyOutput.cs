/*
 * Validates the subjectPrivatekey and output sections of tagged input, read one element at a time
 * through xds, stacking accepted values on imKey and imOut and returning a severity code.
 * tagSubjectPrivatekey hands keySize, cryptographicProviderNames and HSMtype children to
 * tagKeySize, tagCryptographicProviderNames and tagHSMtype, while tagOutput hands filename and
 * password to tagFilename and tagPassword. Every method folds each problem into one result with
 * Math.Max, so the return carries the worst code while each problem is still reported through
 * Module1 as it is met. Counters and targetType are instance fields, and required children are
 * checked only at each closing tag, so children may appear in any order.
 */
using System;
using System.Linq;
using System.IO;

internal partial class beginCertificateIssuePh1 : IDisposable
{
    // This is for filter validate method

    #region "Filter Validate Method and Entity"

    /// <summary>
    /// subjectPrivatekeyタグが指定する鍵材料を指定する時の処理を実行します。
    /// </summary>
    /// <returns>処理結果を表す整数の降順で最大の値。 データを整合性のある状態で扱えると判断した場合には最も小さい0（つまり、0、1000〜3000番台のもの）のいずれかが返される。</returns>
    private int tagSubjectPrivatekey()
    {
        // Check keeps the highest code seen so far, and KeySP takes each child method's code
        // before it is folded in. A later, milder problem therefore never lowers an earlier, worse
        // one: 3551 followed by 1552 leaves 3551.
        int Check, KeySP;

        Check = 0;
        KeySP = 0;
        // The attribute name must be exactly "key" and its value create, file, base64, hex or
        // apply, compared ordinally and case-sensitively. Any other name or value, such as
        // "Create", falls to the final else.
        if ((string.Equals(this.xds.getAttribute(), "key") == true) && (string.Equals(this.xds.getAttrValue(), "create") == true))
        {
            // countSubjectPrivatekey is raised in every branch, including the bad-attribute one,
            // so it counts each subjectPrivatekey tag whatever its attribute.
            this.countSubjectPrivatekey += 1;
            // The mode string is stacked on imKey before any child is read, and
            // valuePrivatekeyAttr keeps the same mode as a field.
            this.imKey.stackElementString("subjectPrivatekey", "create");
            this.valuePrivatekeyAttr = "create";
            // If nextElement is false at once, the loop never runs and the closing-tag checks
            // never fire, so only codes already set are returned.
            if (this.xds.nextElement() == true)
            {
                do
                {
                    // Type "E" carrying this element's name is the closing tag. Required children
                    // are checked only here, after every child has been seen.
                    if ((this.xds.getType() == "E") && (this.xds.getElement() == "subjectPrivatekey"))
                    {
                        // End check.
                        if (this.countKeySize < 1)
                        {
                            // KeySize empty check.
                            Check = Math.Max(Check, 1553);
                            Module1.errorMessage(1553, "subjectPrivatekeyタグの子要素に不足があります。");
                            Module1.errorMessage2("keySizeタグは必須です。");
                        }
                        if (this.countCryptographicProviderNames < 1)
                        {
                            // CSP name empty check.
                            Check = Math.Max(Check, 1553);
                            Module1.errorMessage(1553, "subjectPrivatekeyタグの子要素に不足があります。");
                            Module1.errorMessage2("cryptographicProviderNamesタグは必須です。");
                        }
                        // Only the create, apply and bad-attribute branches, which allow child
                        // tags, call stackElementFlag at the close.
                        this.imKey.stackElementFlag("subjectPrivatekey", false);
                        break;
                    }

                    else if ((this.xds.getType() == "T") && (this.xds.getElement() == "cryptographicProviderNames"))
                    {
                        // CSP check.
                        KeySP = this.tagCryptographicProviderNames();
                        // countCryptographicProviderNames is read after the child method returns,
                        // and a value above 1 raises Check to at least 1552 on top of that
                        // method's own result.
                        Check = Math.Max(Check, KeySP);
                        if (this.countCryptographicProviderNames > 1)
                        {
                            Check = Math.Max(Check, 1552);
                            Module1.errorMessage(1552, "cryptographicProviderNamesタグが二回以上指定されています。");
                        }
                    }

                    else if ((this.xds.getType() == "T") && (this.xds.getElement() == "keySize"))
                    {
                        // Key length check.
                        KeySP = this.tagKeySize();
                        // The duplicate check reads countKeySize after tagKeySize returns, in the
                        // same way as the provider-name check above.
                        Check = Math.Max(Check, KeySP);
                        if (this.countKeySize > 1)
                        {
                            Check = Math.Max(Check, 1552);
                            Module1.errorMessage(1552, "keySizeタグが二回以上指定されています。");
                        }
                    }

                    else if ((this.xds.getType() == "T") && (this.xds.getElement() == "HSMtype"))
                    {
                        // Not Macth Check ( create - HSMtype )
                        KeySP = this.tagHSMtype();
                        // tagHSMtype still runs, so its own problems are reported. Under create
                        // the tag is then rejected with 3551 whatever that call returned.
                        Check = Math.Max(Check, KeySP);
                        Check = Math.Max(Check, 3551);
                        Module1.errorMessage(3551, "subjectPrivatekeyタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2("属性でcreateを指定した時は、HSMtypeタグは指定できません。");
                    }

                    else if (this.xds.getType() == "V")
                    {
                        // The text ( mismatch ) check
                        Check = Math.Max(Check, 3551);
                        // Bare text inside subjectPrivatekey is rejected with 3551, but the loop
                        // goes on reading, unlike the unknown-tag case below.
                        Module1.errorMessage(3551, "subjectPrivatekeyタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(this.xds.getElement() + "は無効です。");
                    }
                    else
                    {

                        // An another value  ( may be a mismatch tag )
                        if (this.xds.getType() == "T")
                        {
                            // An unknown child tag scores 3550 and ends the loop. The remaining
                            // children and the closing tag stay unread here, so the closing-tag
                            // checks are skipped.
                            Check = Math.Max(Check, 3550);
                            Module1.errorMessage(3550, "subjectPrivatekeyタグの子要素に指定できないタグがあります。");
                            Module1.errorMessage2(this.xds.getElement() + "タグは指定できません。");
                        }

                        else
                        {
                            // Any type other than E, T or V is a parse failure with code 5005, the
                            // highest value this method can return.
                            Check = Math.Max(Check, 5005);
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(this.xds.getElement() + "(" + this.xds.getType() + ")に問題があります。");
                        }
                        break;
                    }
                } while (this.xds.nextElement() == true);
            }

        }

        else if ((string.Equals(this.xds.getAttribute(), "key") == true) && (string.Equals(this.xds.getAttrValue(), "file") == true))
        {
            // countData counts the text values inside the tag, and countValue only copies it at
            // the close.
            int countValue, countData;

            countData = 0;
            this.countSubjectPrivatekey += 1;
            this.imKey.stackElementString("subjectPrivatekey", "file");
            this.valuePrivatekeyAttr = "file";
            // This plain while loop reads the first child before its first test, just as the if
            // plus do/while form of the other branches does.
            while (this.xds.nextElement() == true)
            {
                if ((this.xds.getType() == "E") && (this.xds.getElement() == "subjectPrivatekey"))
                {
                    // End check.
                    countValue = countData;
                    // With no text value at all, the file mode scores 3555, higher than the 1557
                    // that base64 and hex give for the same case.
                    if (countValue == 0)
                    {
                        Check = Math.Max(Check, 3555);
                        Module1.errorMessage(3555, "subjectPrivatekeyタグの子要素が指定されていません。");
                    }
                    break;
                }

                else if (this.xds.getType() == "V")
                {
                    try
                    {
                        // The file name value check.
                        StreamReader check = new StreamReader(this.xds.getElement());
                        check.Close();
                        // The path is stacked only when the open succeeds.
                        this.imKey.stackElementString("subjectPrivatekey", this.xds.getElement());
                    }
                    catch (Exception errorFile) when (errorFile is IOException || errorFile is UnauthorizedAccessException)
                    {
                        Check = Math.Max(Check, 3556);
                        Module1.errorMessage(3556, "subjectPrivatekeyタグの子要素にはファイル名を指定してください。");
                        Module1.errorMessage2(this.xds.getElement() + "は無効です。");
                        Module1.errorMessage2(errorFile.Message);
                    }
                    // countData rises even for a path that failed to open, so a single bad path
                    // gives 3556 but not 3555 at the close.
                    countData += 1;
                    // File number check.
                    if (countData > 1)
                    {
                        // With two readable paths, both are stacked and Check becomes at least
                        // 1552.
                        Check = Math.Max(Check, 1552);
                        Module1.errorMessage(1552, "subjectPrivatekeyタグの子要素が二回以上指定されています。");
                    }
                }

                else
                {

                    if (this.xds.getType() == "T")
                    {
                        // Subelement or not check.
                        Check = Math.Max(Check, 3550);
                        // A child tag here means subjectPrivatekey was never closed.
                        Module1.errorMessage(3550, "subjectPrivatekeyタグが閉じていません。");
                        // backElement is called before the loop ends, so that this tag is not
                        // consumed here.
                        this.xds.backElement();
                    }
                    else
                    {
                        Check = Math.Max(Check, 5005);
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(this.xds.getElement() + "(" + this.xds.getType() + ")に問題があります。");
                    }
                    break;
                }
            }

        }

        else if ((string.Equals(this.xds.getAttribute(), "key") == true) && (string.Equals(this.xds.getAttrValue(), "base64") == true))
        {
            int countValue, countData;
            string checkString;
            int column;
            bool checkFlag;

            // countData counts text values, whether or not they pass the character check.
            countData = 0;
            this.countSubjectPrivatekey += 1;
            this.imKey.stackElementString("subjectPrivatekey", "base64");
            this.valuePrivatekeyAttr = "base64";
            if (this.xds.nextElement() == true)
            {
                do
                {
                    if ((this.xds.getType() == "E") && (this.xds.getElement() == "subjectPrivatekey"))
                    {
                        // End Check.
                        countValue = countData;
                        if (countValue == 0)
                        {
                            // An empty base64 body scores 1557 at the close.
                            Check = Math.Max(Check, 1557);
                            Module1.errorMessage(1557, "subjectPrivatekeyタグの子要素が指定されていません。");
                        }
                        break;
                    }
                    else if (this.xds.getType() == "V")
                    {
                        checkFlag = true;
                        // The allowed set is the Base64 alphabet plus '=', space, CR and LF, so
                        // line-wrapped text passes. Only characters are checked, not length or
                        // padding position: "QUJD" passes, while "QU*D" fails at index 2.
                        checkString = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/= \n\r";
                        // Character check.
                        for (column = 0; column < this.xds.getElement().Length; column++)
                        {
                            // The scan stops at the first character not found in checkString and
                            // leaves checkFlag false.
                            if (checkString.IndexOf(this.xds.getElement()[column]) < 0)
                            {
                                checkFlag = false;
                                break;
                            }
                        }

                        // An empty value fails through the length test alone, because the loop
                        // never runs. Empty and bad values both score 3558.
                        if ((this.xds.getElement().Length > 0) && (checkFlag == true))
                        {
                            // Each valid value is stacked in turn, and no duplicate code is raised
                            // in this branch.
                            this.imKey.stackElementString("subjectPrivatekey", this.xds.getElement());
                        }
                        else
                        {
                            Check = Math.Max(Check, 3558);
                            Module1.errorMessage(3558, "subjectPrivatekeyタグの子要素に指定できない文字がありました。");
                            Module1.errorMessage2("指定された値は無効です。");
                        }
                        // countData rises for a rejected value too, so one bad value gives 3558
                        // but not 1557.
                        countData += 1;
                    }

                    else
                    {

                        if (this.xds.getType() == "T")
                        {
                            // Subelement or not check.
                            Check = Math.Max(Check, 3550);
                            Module1.errorMessage(3550, "subjectPrivatekeyタグが閉じていません。");
                            this.xds.backElement();
                        }
                        else
                        {
                            Check = Math.Max(Check, 5005);
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(this.xds.getElement() + "(" + this.xds.getType() + ")に問題があります。");
                        }
                        break;

                    }
                } while (this.xds.nextElement() == true);
            }
        }

        else if ((string.Equals(this.xds.getAttribute(), "key") == true) && (string.Equals(this.xds.getAttrValue(), "hex") == true))
        {
            int countValue, countData;
            string checkString;
            int column;
            bool checkFlag;

            // The hex branch repeats the base64 steps with a different allowed character set.
            countData = 0;
            this.countSubjectPrivatekey += 1;
            this.imKey.stackElementString("subjectPrivatekey", "hex");
            this.valuePrivatekeyAttr = "hex";
            if (this.xds.nextElement() == true)
            {
                do
                {
                    if ((this.xds.getType() == "E") && (this.xds.getElement() == "subjectPrivatekey"))
                    {
                        // End Check.
                        countValue = countData;
                        if (countValue == 0)
                        {
                            Check = Math.Max(Check, 1557);
                            Module1.errorMessage(1557, "subjectPrivatekeyタグの子要素が指定されていません。");
                        }
                        break;
                    }
                    else if (this.xds.getType() == "V")
                    {
                        checkFlag = true;
                        // Hex accepts digits, a to f in either case, space, CR and LF, and an odd
                        // digit count is not rejected. "0aF" passes, while "0aG" fails at index 2.
                        checkString = "0123456789abcdefABCDEF \n\r";
                        // Character check.
                        for (column = 0; column < this.xds.getElement().Length; column++)
                        {
                            if (checkString.IndexOf(this.xds.getElement()[column]) < 0)
                            {
                                checkFlag = false;
                                break;
                            }
                        }
                        // As in base64, an empty value and a value with a bad character both score
                        // 3558 and are not stacked.
                        if ((this.xds.getElement().Length > 0) && (checkFlag == true))
                        {
                            this.imKey.stackElementString("subjectPrivatekey", this.xds.getElement());
                        }
                        else
                        {
                            Check = Math.Max(Check, 3558);
                            Module1.errorMessage(3558, "subjectPrivatekeyタグの子要素に指定できない文字がありました。");
                            Module1.errorMessage2("指定された値は無効です。");
                        }
                        // A rejected value still counts, so it suppresses the 1557 empty-body
                        // code.
                        countData += 1;
                    }

                    else
                    {

                        if (this.xds.getType() == "T")
                        {
                            // Subelement or not check.
                            Check = Math.Max(Check, 3550);
                            Module1.errorMessage(3550, "subjectPrivatekeyタグが閉じていません。");
                            this.xds.backElement();
                        }
                        else
                        {
                            Check = Math.Max(Check, 5005);
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(this.xds.getElement() + "(" + this.xds.getType() + ")に問題があります。");
                        }
                        break;

                    }
                } while (this.xds.nextElement() == true);
            }
        }

        else if ((string.Equals(this.xds.getAttribute(), "key") == true) && (string.Equals(this.xds.getAttrValue(), "apply") == true))
        {
            // Apply mode requires cryptographicProviderNames, forbids keySize and allows HSMtype,
            // with a duplicate check.
            this.countSubjectPrivatekey += 1;
            this.imKey.stackElementString("subjectPrivatekey", "apply");
            this.valuePrivatekeyAttr = "apply";
            if (this.xds.nextElement() == true)
            {
                do
                {
                    if ((this.xds.getType() == "E") && (this.xds.getElement() == "subjectPrivatekey"))
                    {
                        // End check.
                        if (this.countCryptographicProviderNames < 1)
                        {
                            // CSP name empty check.
                            Check = Math.Max(Check, 1553);
                            Module1.errorMessage(1553, "subjectPrivatekeyタグの子要素に不足があります。");
                            Module1.errorMessage2("属性でapplyを指定した時は、cryptographicProviderNamesタグは必須です。");
                        }
                        this.imKey.stackElementFlag("subjectPrivatekey", false);
                        break;
                    }

                    else if ((this.xds.getType() == "T") && (this.xds.getElement() == "cryptographicProviderNames"))
                    {
                        // CSP check.
                        KeySP = this.tagCryptographicProviderNames();
                        Check = Math.Max(Check, KeySP);
                        if (this.countCryptographicProviderNames > 1)
                        {
                            Check = Math.Max(Check, 1552);
                            Module1.errorMessage(1552, "cryptographicProviderNamesタグが二回以上指定されています。");
                        }
                    }

                    else if ((this.xds.getType() == "T") && (this.xds.getElement() == "keySize"))
                    {
                        // Key length check.
                        KeySP = this.tagKeySize();
                        Check = Math.Max(Check, KeySP);
                        // keySize is still passed to tagKeySize, then rejected with 3551 whatever
                        // that call returned.
                        Check = Math.Max(Check, 3551);
                        Module1.errorMessage(3551, "subjectPrivatekeyタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2("属性でapplyを指定した時は、keySizeタグは指定できません。");
                    }

                    else if ((this.xds.getType() == "T") && (this.xds.getElement() == "HSMtype"))
                    {
                        // HSMtype check.
                        KeySP = this.tagHSMtype();
                        Check = Math.Max(Check, KeySP);
                        // countHsmType is read after tagHSMtype returns, and a value above 1 adds
                        // 1552.
                        if (this.countHsmType > 1)
                        {
                            Check = Math.Max(Check, 1552);
                            Module1.errorMessage(1552, "HSMtypeタグが二回以上指定されています。");
                        }
                    }

                    else if (this.xds.getType() == "V")
                    {
                        // The text ( mismatch ) check
                        Check = Math.Max(Check, 3551);
                        // Bare text in apply mode scores 3551, and the loop goes on reading.
                        Module1.errorMessage(3551, "subjectPrivatekeyタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(this.xds.getElement() + "は無効です。");
                    }

                    else
                    {

                        // An another value  ( may be a mismatch tag )
                        if (this.xds.getType() == "T")
                        {
                            // An unknown tag ends the loop, so the provider-name requirement at
                            // the close is not checked.
                            Check = Math.Max(Check, 3550);
                            Module1.errorMessage(3550, "subjectPrivatekeyタグの子要素に指定できないタグがあります。");
                            Module1.errorMessage2(this.xds.getElement() + "タグは指定できません。");
                        }

                        else
                        {
                            Check = Math.Max(Check, 5005);
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(this.xds.getElement() + "(" + this.xds.getType() + ")に問題があります。");
                        }
                        break;
                    }
                } while (this.xds.nextElement() == true);

            }

        }

        else
        {
            string cspname;

            // An unknown attribute or value sets Check to 3559 at once, and the children are then
            // validated as mode none. Only a 5005 parse failure can raise the result further: a
            // later 3550 or 3551 leaves it at 3559.
            Check = 3559;
            Module1.errorMessage(3559, "subjectPrivatekeyタグの属性に間違いがあります。");

            // subjectPrivatekey tag no attribute is equalized to key = 'none'.

            this.countSubjectPrivatekey += 1;
            // Both the stack and valuePrivatekeyAttr record none, not the attribute that was
            // given.
            this.imKey.stackElementString("subjectPrivatekey", "none");
            this.valuePrivatekeyAttr = "none";
            if (this.xds.nextElement() == true)
            {
                do
                {
                    if ((this.xds.getType() == "E") && (this.xds.getElement() == "subjectPrivatekey"))
                    {
                        // End check.
                        if (this.countKeySize < 1)
                        {
                            // KeySize empty check.
                            Check = Math.Max(Check, 1553);
                            Module1.errorMessage(1553, "subjectPrivatekeyタグの子要素に不足があります。");
                            Module1.errorMessage2("keySizeタグは必須です。");
                        }
                        // The provider-name comparison runs only when at least one
                        // cryptographicProviderNames tag was counted.
                        if (this.countCryptographicProviderNames >= 1)
                        {
                            // HSM unexpected check. 
                            cspname = this.valueCSPprovName;
                            // valueCSPprovName must equal one of eleven provider names exactly,
                            // with ordinal, case-sensitive comparison. "Microsoft Strong
                            // Cryptographic Provider" passes, but the same text in lower case
                            // fails every test and scores 1554.
                            if ((cspname != "Microsoft Enhanced RSA and AES Cryptographic Provider")
                            && (cspname != "Microsoft Enhanced RSA and AES Cryptographic Provider (Prototype)")
                             && (cspname != "Microsoft Base Cryptographic Provider v1.0")
                              && (cspname != "Microsoft Base DSS and Diffie-Hellman Cryptographic Provider")
                               && (cspname != "Microsoft Base DSS Cryptographic Provider")
                                && (cspname != "Microsoft Base Smart Card Crypto Provider")
                                && (cspname != "Microsoft DH SChannel Cryptographic Provider")
                                 && (cspname != "Microsoft Enhanced Cryptographic Provider v1.0")
                                  && (cspname != "Microsoft Enhanced DSS and Diffie-Hellman Cryptographic Provider")
                                   && (cspname != "Microsoft RSA SChannel Cryptographic Provider")
                                    && (cspname != "Microsoft Strong Cryptographic Provider"))
                            {
                                Check = Math.Max(Check, 1554);
                                Module1.errorMessage(1554, "subjectPrivatekeyタグの子要素に不足があります。");
                                Module1.errorMessage2("システム標準でない暗号プロバイダを指定する場合には、HSMtypeタグを指定してください。");
                            }
                        }
                        this.imKey.stackElementFlag("subjectPrivatekey", false);
                        break;
                    }

                    else if ((this.xds.getType() == "T") && (this.xds.getElement() == "cryptographicProviderNames"))
                    {
                        // CSP check.
                        KeySP = this.tagCryptographicProviderNames();
                        // The provider-name result is folded in, and a second tag adds 1552, as in
                        // create.
                        Check = Math.Max(Check, KeySP);
                        if (this.countCryptographicProviderNames > 1)
                        {
                            Check = Math.Max(Check, 1552);
                            Module1.errorMessage(1552, "cryptographicProviderNamesタグが二回以上指定されています。");
                        }
                    }

                    else if ((this.xds.getType() == "T") && (this.xds.getElement() == "keySize"))
                    {
                        // Key length check.
                        KeySP = this.tagKeySize();
                        // A repeated keySize tag adds 1552 after tagKeySize has reported its own
                        // result.
                        Check = Math.Max(Check, KeySP);
                        if (this.countKeySize > 1)
                        {
                            Check = Math.Max(Check, 1552);
                            Module1.errorMessage(1552, "keySizeタグが二回以上指定されています。");
                        }
                    }

                    else if ((this.xds.getType() == "T") && (this.xds.getElement() == "HSMtype"))
                    {
                        // HSMtype check.
                        KeySP = this.tagHSMtype();
                        // HSMtype is allowed in mode none, unlike create, and only a second one is
                        // flagged.
                        Check = Math.Max(Check, KeySP);
                        if (this.countHsmType > 1)
                        {
                            Check = Math.Max(Check, 1552);
                            Module1.errorMessage(1552, "HSMtypeタグが二回以上指定されています。");
                        }
                    }

                    else if (this.xds.getType() == "V")
                    {
                        // The text ( mismatch ) check
                        Check = Math.Max(Check, 3551);
                        // Bare text scores 3551, below the 3559 already set, so it changes the
                        // return only through the message it prints.
                        Module1.errorMessage(3551, "subjectPrivatekeyタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(this.xds.getElement() + "は無効です。");
                    }
                    else
                    {

                        // An another value  ( may be a mismatch tag )
                        if (this.xds.getType() == "T")
                        {
                            // An unknown tag ends the loop before the closing tag, so the keySize
                            // and provider checks do not run.
                            Check = Math.Max(Check, 3550);
                            Module1.errorMessage(3550, "subjectPrivatekeyタグの子要素に指定できないタグがあります。");
                            Module1.errorMessage2(this.xds.getElement() + "タグは指定できません。");
                        }
                        else
                        {
                            Check = Math.Max(Check, 5005);
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(this.xds.getElement() + "(" + this.xds.getType() + ")に問題があります。");
                        }
                        break;
                    }
                } while (this.xds.nextElement() == true);
            }
        }

        // The highest code collected is returned, or 0 if nothing was reported.
        return Check;
    }

    /// <summary>
    /// filenameタグが指定する出力データの形式、ファイル名を指定する処理を実行します。
    /// </summary>
    /// <returns>処理結果を表す整数の降順で最大の値。 データを整合性のある状態で扱えると判断した場合には最も小さい0（つまり、0、1000〜3000番台のもの）のいずれかが返される。</returns>
    private int tagFilename()
    {
        // tagValueCount counts the text values inside this filename tag.
        int Check, tagValueCount;

        Check = 0;
        tagValueCount = 0;
        // The extend attribute picks the output kind, p12 as 0, pfx as 1 and cer as 2. The kind is
        // kept in targetType, which tagOutput reads at its close, and stacked on imOut as Int64.
        if ((string.Equals(this.xds.getAttribute(), "extend") == true) && (string.Equals(this.xds.getAttrValue(), "p12") == true))
        {
            // p12
            this.targetType = 0;
            this.imOut.stackElementInt64("filename", 0);
        }
        else if ((string.Equals(this.xds.getAttribute(), "extend") == true) && (string.Equals(this.xds.getAttrValue(), "pfx") == true))
        {
            // pfx
            this.targetType = 1;
            this.imOut.stackElementInt64("filename", 1);
        }
        else if ((string.Equals(this.xds.getAttribute(), "extend") == true) && (string.Equals(this.xds.getAttrValue(), "cer") == true))
        {
            // cer
            this.targetType = 2;
            this.imOut.stackElementInt64("filename", 2);
        }
        else
        {
            // fail
            Check = 3619;
            // A bad extend value scores 3619 and leaves targetType untouched, so tagOutput's
            // password rule uses whatever value targetType already held. The body is still read
            // and stacked.
            Module1.errorMessage(3619, "filenameタグの属性に間違いがあります。");
        }
        // countFilename counts every filename tag, even one with a bad attribute. tagOutput reads
        // it right after this call to catch repeats, and again at its close to require one.
        this.countFilename += 1;
        if (this.xds.nextElement() == true)
        {
            do
            {
                if ((this.xds.getType() == "E") && (this.xds.getElement() == "filename"))
                {
                    if (tagValueCount == 0)
                    {
                        // filename element no value.
                        Check = Math.Max(Check, 1613);
                        // A filename tag with no text value scores 1613.
                        Module1.errorMessage(1613, "filenameタグの子要素が指定されていません。");
                    }
                    // End check.
                    break;
                }

                else if (this.xds.getType() == "V")
                {
                    // Link file -> Output element 
                    this.imOut.stackElementString("filename", this.xds.getElement());
                    tagValueCount += 1;
                    if (tagValueCount > 1)
                    {
                        Check = Math.Max(Check, 1612);
                        Module1.errorMessage(1612, "filenameタグの子要素が二回以上指定されています。");
                    }
                }

                else
                {

                    if (this.xds.getType() == "T")
                    {
                        // Subelement or not check.
                        Check = Math.Max(Check, 3610);
                        // A nested tag means filename was not closed, so it scores 3610.
                        Module1.errorMessage(3610, "filenameタグが閉じていません。");
                        // backElement is called before the loop ends, so that the tag is not
                        // consumed here.
                        this.xds.backElement();
                    }
                    else
                    {
                        Check = Math.Max(Check, 5005);
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(this.xds.getElement() + "(" + this.xds.getType() + ")に問題があります。");
                    }
                    break;
                }
            } while (this.xds.nextElement() == true);
        }


        return Check;
    }

    /// <summary>
    /// passwordタグが指定する出力する証明書の暗号用パスワードを指定する処理を実行します。
    /// </summary>
    /// <returns>処理結果を表す整数の降順で最大の値。 データを整合性のある状態で扱えると判断した場合には最も小さい0（つまり、0、1000〜3000番台のもの）のいずれかが返される。</returns>
    private int tagPassword()
    {
        // column indexes the character scan, and tagValueCount counts text values.
        int Check, column, tagValueCount;

        Check = 0;
        tagValueCount = 0;
        // A non-empty attribute name or value alone is enough to score 3629. The body is still
        // validated and stacked.
        if ((string.IsNullOrEmpty(this.xds.getAttribute()) == false) || (string.IsNullOrEmpty(this.xds.getAttrValue()) == false))
        {
            // passwordタグは属性を持たない。
            Check = 3629;
            Module1.errorMessage(3629, "passwordタグに属性は指定できません。");
        }
        // countPassword is raised here, so tagOutput can check it right after this call and again
        // at its close.
        this.countPassword += 1;
        if (this.xds.nextElement() == true)
        {
            do
            {
                if ((this.xds.getType() == "E") && (this.xds.getElement() == "password"))
                {
                    // End Check.
                    if (tagValueCount < 1)
                    {
                        Check = Math.Max(Check, 1623);
                        Module1.errorMessage(1623, "passwordタグの子要素が指定されていません。");
                    }
                    break;
                }
                else if (this.xds.getType() == "V")
                {
                    bool checkFlag = true;
                    // Allowed are ASCII letters and digits plus . , _ - + = ( ) [ ], so spaces,
                    // other symbols and non-ASCII letters fail. "Ab1_(x)" passes, while "Ab 1"
                    // fails at index 2.
                    string checkString = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ.,_-+=()[]";
                    // Character check.
                    for (column = 0; column < this.xds.getElement().Length; column++)
                    {
                        if (checkString.IndexOf(this.xds.getElement()[column]) < 0)
                        {
                            checkFlag = false;
                            break;
                        }
                    }

                    // Only non-empty values made of allowed characters are stacked on imOut.
                    if ((this.xds.getElement().Length > 0) && (checkFlag == true))
                    {
                        this.imOut.stackElementString("password", this.xds.getElement());
                    }
                    else
                    {
                        Check = Math.Max(Check, 1624);
                        Module1.errorMessage(1624, "passwordタグの子要素に指定できない文字がありました。");
                        Module1.errorMessage2("指定された値は無効です。");
                    }
                    // A rejected value still counts, so a lone bad password gives 1624 but not
                    // 1623.
                    tagValueCount += 1;
                    if (tagValueCount > 1)
                    {
                        // Two values inside one password tag score 1622, which differs from the
                        // 1602 that tagOutput gives for two password tags.
                        Check = Math.Max(Check, 1622);
                        Module1.errorMessage(1622, "passwordタグの子要素が二回以上指定されています。");
                    }
                }



                else
                {
                    if (this.xds.getType() == "T")
                    {
                        // Subelement or not check.
                        Check = Math.Max(Check, 3620);
                        // A nested tag means password was not closed; it scores 3620, and
                        // backElement is called before leaving.
                        Module1.errorMessage(3620, "passwordタグが閉じていません。");
                        this.xds.backElement();
                    }
                    else
                    {
                        Check = Math.Max(Check, 5005);
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(this.xds.getElement() + "(" + this.xds.getType() + ")に問題があります。");
                    }
                    break;
                }
            } while (this.xds.nextElement() == true);
        }
        return Check;
    }

    /// <summary>
    /// outputタグが指定する出力データの形式、出力データのファイル名、出力する証明書の暗号用パスワードを指定する処理を実行します。
    /// </summary>
    /// <returns>処理結果を表す整数の降順で最大の値。 データを整合性のある状態で扱えると判断した場合には最も小さい0（つまり、0、1000〜3000番台のもの）のいずれかが返される。</returns>
    private int tagOutput()
    {
        // KeyOP and KeyFP take the child results, and mode copies targetType at the close.
        int Check, KeyOP, KeyFP;
        int mode;

        Check = 0;
        // No attribute name and no value means none. With the name "with", only SSLRequire or MAP7
        // match, case-sensitively. Any other combination scores 3609, including a name without a
        // value, and nothing is stacked for output.
        if ((string.IsNullOrEmpty(this.xds.getAttribute()) == true) && (string.IsNullOrEmpty(this.xds.getAttrValue()) == true))
        {
            // none
            this.imOut.stackElementString("output", "none");
        }
        else if ((string.Equals(this.xds.getAttribute(), "with") == true) && (string.Equals(this.xds.getAttrValue(), "SSLRequire") == true))
        {
            // SSLRequire
            this.imOut.stackElementString("output", "SSLRequire");
        }
        else if ((string.Equals(this.xds.getAttribute(), "with") == true) && (string.Equals(this.xds.getAttrValue(), "MAP7") == true))
        {
            // MAP7
            this.imOut.stackElementString("output", "MAP7");
        }
        else
        {
            // fail
            Check = 3609;
            Module1.errorMessage(3609, "outputタグの属性に間違いがあります。");
        }
        // countOutput counts each output tag, even one whose attribute was rejected.
        this.countOutput += 1;
        if (this.xds.nextElement() == true)
        {
            do
            {
                if ((this.xds.getType() == "E") && (this.xds.getElement() == "output"))
                {
                    // End Check.
                    if (this.countFilename < 1)
                    {
                        Check = Math.Max(Check, 1603);
                        Module1.errorMessage(1603, "outputタグの子要素に不足があります。");
                        Module1.errorMessage2("filenameタグは必須です。");
                    }
                    mode = this.targetType;
                    // 0 - P12
                    // 1 - PFX
                    // 2 - X.509 CER
                    if ((mode == 0) || (mode == 1))
                    {
                        if (this.countPassword < 1)
                        {
                            Check = Math.Max(Check, 1603);
                            Module1.errorMessage(1603, "outputタグの子要素に不足があります。");
                            Module1.errorMessage2("P12またはPFX形式のとき、passwordタグは必須です。");
                        }
                    }
                    this.imOut.stackElementFlag("output", false);
                    break;

                }

                else if ((this.xds.getType() == "T") && (this.xds.getElement() == "filename"))
                {
                    // Value File.
                    KeyFP = this.tagFilename();
                    // tagFilename raises countFilename itself, so a value above 1 just after it
                    // means a second filename tag, scored 1602.
                    Check = Math.Max(Check, KeyFP);
                    if (this.countFilename > 1)
                    {
                        Check = Math.Max(Check, 1602);
                        Module1.errorMessage(1602, "filenameタグが二回以上指定されています。");
                    }
                }

                else if ((this.xds.getType() == "T") && (this.xds.getElement() == "password"))
                {
                    // Character password.
                    KeyOP = this.tagPassword();
                    // tagPassword raises countPassword itself, so a value above 1 here means a
                    // repeated password tag.
                    Check = Math.Max(Check, KeyOP);
                    if (this.countPassword > 1)
                    {
                        Check = Math.Max(Check, 1602);
                        Module1.errorMessage(1602, "passwordタグが二回以上指定されています。");
                    }
                }

                else if (this.xds.getType() == "V")
                {
                    // The text ( mismatch ) check
                    Check = Math.Max(Check, 3601);
                    // Bare text inside output scores 3601, and the loop goes on reading.
                    Module1.errorMessage(3601, "outputタグの子要素に指定できない記述があります。");
                    Module1.errorMessage2(this.xds.getElement() + "は無効です。");
                }

                else
                {

                    // An another value  ( may be a mismatch tag )
                    if (this.xds.getType() == "T")
                    {
                        // An unknown child tag scores 3600 and ends the loop before the closing
                        // tag, so the filename and password requirements are not checked for this
                        // output.
                        Check = Math.Max(Check, 3600);
                        Module1.errorMessage(3600, "outputタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2(this.xds.getElement() + "タグは指定できません。");
                    }

                    else
                    {
                        Check = Math.Max(Check, 5005);
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(this.xds.getElement() + "(" + this.xds.getType() + ")に問題があります。");
                    }
                    break;
                }
            } while (this.xds.nextElement() == true);

        }

        // The worst code found among the attribute, the children and the closing checks is
        // returned.
        return Check;
    }

    #endregion
}
