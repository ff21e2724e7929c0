/*
 * Validates a tag-based description of certificate extension settings: the issuer key identifier,
 * key usage, basic constraints and certificate policy, with one handler method per tag. Each
 * handler is entered with the reader xds on an opening tag. It checks that tag's attribute pair,
 * increments a class-wide occurrence counter, and records accepted values into both imCer and fds.
 * It then walks xds with nextElement until the matching end tag, where type "T" is an opening tag,
 * "V" a value and "E" an end tag. Each handler prints problems through Module1.errorMessage and
 * returns an Int32 code: 0 when nothing was reported, otherwise usually the largest code raised.
 * tagBasicConstraints calls tagCa and tagPathLenConstraint for its nested tags and folds their
 * returned codes into its own.
 */
using System;



partial class beginCertificateIssuePh1 : IDisposable
{
    /// <summary>
    /// Chooses the hash named by the method attribute. No attribute means SHA-1; SHA-1 and SHA-256
    /// are accepted without error; SHA-384, SHA-224 and SHA-512 are still recorded but raise 1469;
    /// anything else raises 3469 and records nothing. Every branch then runs the same child scan,
    /// which accepts no value content.
    /// </summary>
    private Int32 tagIssuerKeyHash()
    {
        Int32 active = 0;
        //issuerKeyHashタグ判定
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            // With no attribute, imCer receives only a flag, while fds still gets SHA-1 under
            // "ih".
            countIssuerKeyHash++;
            imCer.stackElementFlag("issuerKeyHash", true);
            fds.stackElementString("ih", "SHA-1");

            //子要素が存在するかを調べる
            while (xds.nextElement())
            {
                // Stops on this tag's own end element. Another end tag or a new opening tag
                // belongs to the caller, so it is pushed back with backElement before leaving.
                if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash") { break; }
                else if (xds.getType() == "V")
                {
                    // Any value text inside the tag is an error. The message prints for each one,
                    // but the code rises to 3461 only if nothing higher is already held.
                    if (active < 3461) { active = 3461; } Module1.errorMessage(3461, "issuerKeyHashタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T") { xds.backElement(); break; }
                else if (xds.getType() == "E") { xds.backElement(); break; }
                else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
            }

        }
        else if (xds.getAttribute() == "method" && xds.getAttrValue() == "SHA-1")
        {
            countIssuerKeyHash++;
            imCer.stackElementString("issuerKeyHash", "SHA-1");
            fds.stackElementString("ih", "SHA-1");

            //子要素が存在するかを調べる
            while (xds.nextElement())
            {
                if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash") { break; }
                else if (xds.getType() == "V")
                {
                    if (active < 3461) { active = 3461; } Module1.errorMessage(3461, "issuerKeyHashタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T") { xds.backElement(); break; }
                else if (xds.getType() == "E") { xds.backElement(); break; }
                else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
            }

        }
        else if (xds.getAttribute() == "method" && xds.getAttrValue() == "SHA-256")
        {
            countIssuerKeyHash++;
            imCer.stackElementString("issuerKeyHash", "SHA-256");
            fds.stackElementString("ih", "SHA-256");

            //子要素が存在するかを調べる
            while (xds.nextElement())
            {
                if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash") { break; }
                else if (xds.getType() == "V")
                {
                    if (active < 3461) { active = 3461; } Module1.errorMessage(3461, "issuerKeyHashタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T") { xds.backElement(); break; }
                else if (xds.getType() == "E") { xds.backElement(); break; }
                else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
            }

        }else if (xds.getAttribute() == "method" && xds.getAttrValue() == "SHA-384")
        {
            // The code is assigned directly because active is still 0 here, and the hash is
            // stacked into imCer and fds despite the error.
            active = 1469;
            Module1.errorMessage(1469, "issuerKeyHashタグの属性に間違いがあります。");
            countIssuerKeyHash++;
            imCer.stackElementString("issuerKeyHash", "SHA-384");
            fds.stackElementString("ih", "SHA-384");

            //子要素が存在するかを調べる
            while (xds.nextElement())
            {
                if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash") { break; }
                else if (xds.getType() == "V")
                {
                    if (active < 3461) { active = 3461; } Module1.errorMessage(3461, "issuerKeyHashタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T") { xds.backElement(); break; }
                else if (xds.getType() == "E") { xds.backElement(); break; }
                else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
            }

        }else if (xds.getAttribute() == "method" && xds.getAttrValue() == "SHA-224")
        {
            active = 1469;
            Module1.errorMessage(1469, "issuerKeyHashタグの属性に間違いがあります。");
            countIssuerKeyHash++;
            imCer.stackElementString("issuerKeyHash", "SHA-224");
            fds.stackElementString("ih", "SHA-224");

            //子要素が存在するかを調べる
            while (xds.nextElement())
            {
                if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash") { break; }
                else if (xds.getType() == "V")
                {
                    if (active < 3461) { active = 3461; } Module1.errorMessage(3461, "issuerKeyHashタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T") { xds.backElement(); break; }
                else if (xds.getType() == "E") { xds.backElement(); break; }
                else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
            }

        }else if (xds.getAttribute() == "method" && xds.getAttrValue() == "SHA-512")
        {
            active = 1469;
            Module1.errorMessage(1469, "issuerKeyHashタグの属性に間違いがあります。");
            countIssuerKeyHash++;
            imCer.stackElementString("issuerKeyHash", "SHA-512");
            fds.stackElementString("ih", "SHA-512");

            //子要素が存在するかを調べる
            while (xds.nextElement())
            {
                if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash") { break; }
                else if (xds.getType() == "V")
                {
                    if (active < 3461) { active = 3461; } Module1.errorMessage(3461, "issuerKeyHashタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T") { xds.backElement(); break; }
                else if (xds.getType() == "E") { xds.backElement(); break; }
                else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
            }

        }
        else
        {
            // Unknown attribute or value: the counter still rises but nothing is stacked. Example:
            // a value child met afterwards leaves active at 3469 because 3461 is lower, though its
            // message is still printed.
            active = 3469;
            Module1.errorMessage(3469, "issuerKeyHashタグの属性に間違いがあります。");
            countIssuerKeyHash++;

            //子要素が存在するかを調べる
            while (xds.nextElement())
            {
                if (xds.getType() == "E" && xds.getElement() == "issuerKeyHash") { break; }
                else if (xds.getType() == "V")
                {
                    if (active < 3461) { active = 3461; } Module1.errorMessage(3461, "issuerKeyHashタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T") { xds.backElement(); break; }
                else if (xds.getType() == "E") { xds.backElement(); break; }
                else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
            }
        }

        
        return active;
    }

    /// <summary>
    /// Accepts the issuerSubject tag only without attributes and without content, and writes the
    /// class field valueIssuer to fds under "ib" while imCer gets a false flag. An attribute gives
    /// 3479 and value content gives 3471. The child scan ends the same way as in tagIssuerKeyHash.
    /// </summary>
    private Int32 tagIssuerSubject()
    {
        Int32 active = 0;

        //属性のチェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) { active = 3479; Module1.errorMessage(3479, "issuerSubjectタグに属性は指定できません。"); }

        countIssuerSubject++;
        imCer.stackElementFlag("issuerSubject", false);
        fds.stackElementInt64("ib", valueIssuer);

        //子要素が存在するかを調べる
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "issuerSubject") { break; }
            else if (xds.getType() == "V")
            {
                if (active < 3471) { active = 3471; } Module1.errorMessage(3471, "issuerSubjectタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。");
            }
            else if (xds.getType() == "T") { xds.backElement(); break; }
            else if (xds.getType() == "E") { xds.backElement(); break; }
            else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
        }

        
        return active;
    }

    /// <summary>
    /// Same shape as tagIssuerSubject for the serial number tag: 3489 for attributes, 3481 for
    /// value content, and valueIssuer goes to fds under "in". The end tag compared in the loop is
    /// issuerSerialNumber, the same name imCer receives.
    /// </summary>
    private Int32 tagIssuerSirialNumber()
    {
        Int32 active = 0;

        //属性のチェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) { active = 3489; Module1.errorMessage(3489, "issuerSirialNumberタグに属性は指定できません。"); }

        countIssuerSirialNumber++;
        imCer.stackElementFlag("issuerSerialNumber", false);
        fds.stackElementInt64("in", valueIssuer);

        //子要素が存在するかを調べる
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "issuerSerialNumber") { break; }
            else if (xds.getType() == "V")
            {
                if (active < 3481) { active = 3481; } Module1.errorMessage(3481, "issuerSirialNumberタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。");
            }
            else if (xds.getType() == "T") { xds.backElement(); break; }
            else if (xds.getType() == "E") { xds.backElement(); break; }
            else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
        }

        return active;
    }

    /// <summary>
    /// Checks the critical attribute, then treats each value child as a comma-separated list of
    /// usage names that must all come from the nine names in searchUsage. A fully valid list is
    /// stacked whole into imCer and into fds under "ku". Meeting keyCertSign or cRLSign also sets
    /// the class fields valueKeyCertSign and valueKeyCrlSign.
    /// </summary>
    private Int32 tagKeyUsage()
    {
        String[] searchUsage;
        // Holds the last name examined, so the error message can name the entry that failed the
        // lookup.
        String searchElement = null;
        Int32 active = 0;
        Int32 i, j;
        String[] inputUsage;
        String[] delim2 = { "," };

        // With no attribute only imCer is told; fds gets a "k-" entry only when critical or
        // non-critical is given explicitly.
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue())) { imCer.stackElementString("keyUsage", "defualt"); }
        else if (xds.getAttribute() == "critical" && xds.getAttrValue() == "critical") { imCer.stackElementString("keyUsage", "critical"); fds.stackElementString("k-", "critical"); }
        else if (xds.getAttribute() == "critical" && xds.getAttrValue() == "non-critical") { imCer.stackElementString("keyUsage", "non-critical"); fds.stackElementString("k-", "non-critical"); }
        else { active = 3319; Module1.errorMessage(3319, "keyUsageタグの属性に間違いがあります。"); }
        // The counter rises even when the attribute was rejected.
        countKeyUsage++;

        //子要素が存在するかを調べる
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "keyUsage") { break; }
            else if (xds.getType() == "V")
            {
                //keyUsageの対象となる文字列
                searchUsage = new String[9];
                searchUsage[0] = "digitalSignature";
                searchUsage[1] = "nonRepudiation";
                searchUsage[2] = "keyEncipherment";
                searchUsage[3] = "dataEncipherment";
                searchUsage[4] = "keyAgreement";
                searchUsage[5] = "keyCertSign";
                searchUsage[6] = "cRLSign";
                searchUsage[7] = "encipherOnly";
                searchUsage[8] = "decipherOnly";

                // RemoveEmptyEntries drops empty pieces, so "digitalSignature,,keyCertSign" yields
                // two names, not three.
                inputUsage = xds.getElement().Split(delim2, System.StringSplitOptions.RemoveEmptyEntries);
                Boolean flagUsage = true;
                i = 0;

                while (i < inputUsage.Length)
                {
                    searchElement = inputUsage[i];

                    j = 0;

                    //keyUsageの対象文字と一致するかをチェック
                    if (searchUsage.Length > 0)
                    {
                        // Linear search through the table. A name that is not found drives j to 9,
                        // which clears flagUsage and leaves the loop before searchUsage[j] is read
                        // past its end.
                        while (inputUsage[i] != searchUsage[j])
                        {
                            j++;
                            if (j >= (searchUsage.Length))
                            {
                                flagUsage = false;
                                break;
                            }
                        }
                    }
                    else { flagUsage = false; break; }

                    // The first unknown name ends the whole list check, so names after it are
                    // never examined.
                    if (flagUsage == false) { break; }

                    // The flags are set name by name as the list is walked. With
                    // "keyCertSign,bogus", valueKeyCertSign is already true by the time bogus
                    // fails.
                    if (inputUsage[i] == "keyCertSign") { valueKeyCertSign = true; }
                    if (inputUsage[i] == "cRLSign") { valueKeyCrlSign = true; }

                    i++;
                    if (i >= inputUsage.Length) { break; }
                }

                // Example: "digitalSignature,keyCertSign" passes and is stored exactly as written,
                // while "digitalSignature,foo" fails with 3311 naming foo. An empty value fails
                // the length test.
                if ((xds.getElement().Length > 0) && flagUsage == true) { imCer.stackElementString("keyUsage", xds.getElement()); fds.stackElementString("ku", xds.getElement()); }
                else { if (active < 3311) { active = 3311; } Module1.errorMessage(3311, "keyUsageタグの子要素に指定できない記述があります。"); Module1.errorMessage2(searchElement + "は無効です。"); }
            }
            else if (xds.getType() == "T") { if (active < 3310) { active = 3310; } Module1.errorMessage(3310, "keyUsageタグが閉じていません。"); xds.backElement(); break; }
            else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
        }

        return active;
    }

    /// <summary>
    /// Expects exactly one value child, CA or endEntity, and maps it to valueCa 0 or 1 while
    /// recording it in imCer and under "be" in fds. No value before the end tag gives 1333, a
    /// second value gives 1332, and an unknown value gives 3331. An opening tag before the end tag
    /// gives 3330 and is pushed back.
    /// </summary>
    private Int32 tagCa()
    {
        Int32 active = 0;
        // Counts value children, invalid ones included, for the missing and duplicate checks.
        Int32 tagCa = 0;

        //属性のチェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) { active = 3339; Module1.errorMessage(3339, "cAタグに属性は指定できません。"); }
        countCa++;

        //子要素が存在するかを調べる
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "cA")
            {
                if (tagCa == 0) { if (active < 1333) { active = 1333; } Module1.errorMessage(1333, "cAタグの子要素が指定されていません。"); }
                break;
            }
            else if (xds.getType() == "V")
            {
                if (xds.getElement() == "CA") { imCer.stackElementString("cA", "CA"); valueCa = 0; fds.stackElementString("be", "CA"); }
                else if (xds.getElement() == "endEntity") { imCer.stackElementString("cA", "endEntity"); valueCa = 1; fds.stackElementString("be", "endEntity"); }
                else { if (active < 3331) { active = 3331; } Module1.errorMessage(3331, "cAタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。"); }
                // Counted after validation, so an invalid value followed by CA still raises 1332.
                tagCa++;
                if (tagCa > 1) { if (active < 1332) { active = 1332; } Module1.errorMessage(1332, "cAタグの子要素が二回以上指定されています。"); }

            }
            else if (xds.getType() == "T") { if (active < 3330) { active = 3330; } Module1.errorMessage(3330, "cAタグが閉じていません。"); xds.backElement(); break; }
            else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
        }

        return active;
    }

    /// <summary>
    /// Parses one numeric value child into the class field valueMyPathlen and records it in imCer
    /// and under "bp" in fds. When valueIssuer is positive, the value is also compared against
    /// valueAuthPathlen. The missing, duplicate and unclosed cases mirror tagCa with codes 1343,
    /// 1342 and 3340.
    /// </summary>
    private Int32 tagPathLenConstraint()
    {
        Int32 active = 0;
        Int32 tagPathLenConstraint = 0;

        //属性のチェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) { active = 3349; Module1.errorMessage(3349, "pathLenConstraintタグに属性は指定できません。"); }
        countPathLenConstraint++;

        //子要素が存在するかを調べる
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "pathLenConstraint")
            {
                if (tagPathLenConstraint == 0) { if (active < 1343) { active = 1343; } Module1.errorMessage(1343, "pathLenConstraintタグの子要素が指定されていません。"); }
                break;
            }
            else if (xds.getType() == "V")
            {
                try
                {
                    // Convert.ToInt64 throws on text such as "abc", or on a number too large for
                    // Int64, which lands in the catch with 3341. A parsed value is then narrowed
                    // to Int32.
                    valueMyPathlen = (Int32)Convert.ToInt64(xds.getElement());
                    imCer.stackElementInt64("pathLenConstraint", valueMyPathlen);
                    fds.stackElementInt64("bp", valueMyPathlen);

                    // The comparison runs only when valueIssuer is above 0; otherwise any integer,
                    // negative included, is accepted.
                    if (valueIssuer > 0)
                    {
                        // A valueAuthPathlen of -1 disables the check. Otherwise the value must be
                        // non-negative and strictly below it: with 2 held there, 1 passes while 2,
                        // 3 or -1 give 1348.
                        if ((valueAuthPathlen != -1) && ((valueAuthPathlen <= valueMyPathlen) || (0 > valueMyPathlen))) { if (active < 1348) { active = 1348; } Module1.errorMessage(1348, "pathLenConstraintタグの値が親認証局の値と同じか大きくなっています。"); Module1.errorMessage2(xds.getElement() + "は無効です。"); }
                    }
                }
                catch (Exception e) { if (active < 3341) { active = 3341; } Module1.errorMessage(3341, "pathLenConstraintタグの子要素には数値を指定してください。"); Module1.errorMessage2(xds.getElement() + "は無効です。"); Module1.errorMessage2(e.Message); }
                // Counted whether or not parsing succeeded, so any second value triggers 1342.
                tagPathLenConstraint++;
                if (tagPathLenConstraint > 1) { if (active < 1342) { active = 1342; } Module1.errorMessage(1342, "pathLenConstraintタグの子要素が二回以上指定されています。"); }
            }
            else if (xds.getType() == "T") { if (active < 3340) { active = 3340; } Module1.errorMessage(3340, "pathLenConstraintタグが閉じていません。"); xds.backElement(); break; }
            else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
        }


        return active;
    }

    /// <summary>
    /// Handles the container for cA and pathLenConstraint. It checks the critical attribute as
    /// tagKeyUsage does, dispatches nested opening tags to tagCa and tagPathLenConstraint, and
    /// keeps the higher of the codes. Bare values inside give 3321 and the scan continues; any
    /// other tag gives 3320 and ends it.
    /// </summary>
    private Int32 tagBasicConstraints()
    {
        Int32 active = 0;

        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue())) { imCer.stackElementString("basicConstraints", "defualt"); }
        else if (xds.getAttribute() == "critical" && xds.getAttrValue() == "critical") { imCer.stackElementString("basicConstraints", "critical"); fds.stackElementString("b-", "critical"); }
        else if (xds.getAttribute() == "critical" && xds.getAttrValue() == "non-critical") { imCer.stackElementString("basicConstraints", "non-critical"); fds.stackElementString("b-", "non-critical"); }
        else { active = 3329; Module1.errorMessage(3329, "basicConstraintsタグの属性に間違いがあります。"); }
        countBasicConstraints++;


        //子要素が存在するかを調べる
        while (xds.nextElement())
        {
            // At the end tag the shared counter countCa must be at least 1. pathLenConstraint is
            // optional and is not checked here.
            if (xds.getType() == "E" && xds.getElement() == "basicConstraints")
            {
                if (countCa < 1) { if (active < 1323) { active = 1323; } Module1.errorMessage(1323, "basicConstraintsタグの子要素に不足があります。"); Module1.errorMessage2("cAタグは必須です。"); }
                // The false flag for basicConstraints is stacked into imCer only when the proper
                // end tag is reached.
                imCer.stackElementFlag("basicConstraints", false);
                break;
            }
            else if (xds.getType() == "T" && xds.getElement() == "cA") { Int32 r = tagCa(); if (active < r) { active = r; } if (countCa > 1) { if (active < 1322) { active = 1322; } Module1.errorMessage(1322, "cAタグが二回以上指定されています。"); } }
            else if (xds.getType() == "T" && xds.getElement() == "pathLenConstraint") { Int32 r = tagPathLenConstraint(); if (active < (Int32)r) { active = r; } if (countPathLenConstraint > 1) { if (active < 1322) { active = 1322; } Module1.errorMessage(1322, "pathLenConstraintタグが二回以上指定されています。"); } }
            else if (xds.getType() == "V") { if (active < 3321) { active = 3321; } Module1.errorMessage(3321, "basicConstraintsタグの子要素に指定できない記述があります。"); Module1.errorMessage2(xds.getElement() + "は無効です。"); }
            else if (xds.getType() == "T") { if (active < 3320) { active = 3320; } Module1.errorMessage(3320, "basicConstraintsタグの子要素に指定できないタグがあります。"); Module1.errorMessage2(xds.getElement() + "タグは指定できません。"); break; }
            else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
        }

        return active;
    }

    /// <summary>
    /// Accepts one value child of any text and stores it only in imCer, with no format check. Its
    /// codes follow the tagCa pattern: 3369 for an attribute, 1363 when missing, 1362 when repeated
    /// and 3360 when unclosed.
    /// </summary>
    private Int32 tagCPSuri()
    {
        Int32 active = 0;
        Int32 tagCpsUri = 0;

        //属性のチェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) { active = 3369; Module1.errorMessage(3369, "CPSuriタグに属性は指定できません。"); }
        countCPSuri++;

        //子要素が存在するかを調べる
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "CPSuri")
            {
                if (tagCpsUri == 0) { if (active < 1363) { active = 1363; } Module1.errorMessage(1363, "CPSuriタグの子要素が指定されていません。"); }
                break;
            }
            else if (xds.getType() == "V")
            {
                // Each value is stacked before the duplicate check, so a repeated value is both
                // recorded and reported.
                imCer.stackElementString("CPSuri", xds.getElement());
                tagCpsUri++;
                if (tagCpsUri > 1) { if (active < 1362) { active = 1362; } Module1.errorMessage(1362, "CPSuriタグの子要素が二回以上指定されています。"); }

            }
            else if (xds.getType() == "T") { if (active < 3360) { active = 3360; } Module1.errorMessage(3360, "CPSuriタグが閉じていません。"); xds.backElement(); break; }
            else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
        }


        return active;
    }

    /// <summary>
    /// Accepts one value child that is either anyPolicy or a string of digits and dots. anyPolicy
    /// goes to imCer and to fds under "co"; a dotted identifier goes to imCer only.
    /// </summary>
    private Int32 tagPolicyOID()
    {
        Int32 active = 0;
        Int32 i;
        Int32 tagPolicy = 0;

        //属性のチェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) { active = 3379; Module1.errorMessage(3379, "policyOIDタグに属性は指定できません。"); }
        countPolicyOID++;

        //子要素が存在するかを調べる
        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "policyOID")
            {
                if (tagPolicy == 0) { if (active < 1373) { active = 1373; } Module1.errorMessage(1373, "policyOIDタグの子要素が指定されていません。"); }
                break;
            }
            else if (xds.getType() == "V")
            {
                if (xds.getElement() == "anyPolicy") { imCer.stackElementString("policyOID", "anyPolicy"); fds.stackElementString("co", "anyPolicy"); }
                else
                {
                    Boolean flagOid = true;
                    for (i = 0; i < xds.getElement().Length; i++)
                    {
                        // Each character must be a digit according to Module1.isdigit, or a dot.
                        // Characters above 255 are rejected first, so the short-circuit means
                        // isdigit only sees codes up to 255.
                        if ((255 < xds.getElement()[i]) || ((Module1.isdigit(xds.getElement()[i]) == 0) && (xds.getElement()[i] != '.'))) { flagOid = false; break; }
                    }

                    // Example: "1.2.840" passes both tests and is stored, and "1.2a" fails the
                    // character test. ".1.2" or "1.2." passes the character test but fails the
                    // edge test; both failures are reported as 3371.
                    if ((xds.getElement().Length > 0) && (flagOid == true))
                    {
                        // Only reached with a non-empty value, so end is at least 0 and indexes
                        // the last character.
                        Int32 end = xds.getElement().Length - 1;
                         if ((xds.getElement()[0] != '.') && (xds.getElement()[end] != '.')) { imCer.stackElementString("policyOID", xds.getElement()); }
                        else { if (active < 3371) { active = 3371; } Module1.errorMessage(3371, "policyOIDタグの子要素の先頭または最後がIDではありません。"); Module1.errorMessage2(xds.getElement() + "は無効です。"); }

                    }
                    else { if (active < 3371) { active = 3371; } Module1.errorMessage(3371, "policyOIDタグの子要素に指定できない文字がありました。"); Module1.errorMessage2(xds.getElement() + "は無効です。"); }

                }
                
                tagPolicy++;
                // A repeated value here raises 3372 and is still processed, including stacking
                // when valid.
                if (tagPolicy > 1) { if (active < 3372) { active = 3372; } Module1.errorMessage(3372, "policyOIDタグの子要素が二回以上指定されています。"); }

            }
            else if (xds.getType() == "T") { if (active < 3370) { active = 3370; } Module1.errorMessage(3370, "policyOIDタグが閉じていません。"); xds.backElement(); break; }
            else { if (active < 5005) { active = 5005; } Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
        }

        return active;
    }
}
