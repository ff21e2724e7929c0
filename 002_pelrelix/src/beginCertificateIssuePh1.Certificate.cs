/*
 * Validates the children of a certificate tag, an originalData tag, serialNumber inside
 * withCertificate, keySize and HSMtype, reading them one element at a time from xds. Each method
 * starts with the reader on its opening tag: it checks the attributes, then loops on nextElement.
 * Each step is classed by getType: "T" is a tag, "V" is a text value and "E" is a closing tag.
 * Accepted values are pushed into imCer, imWit, imKey or fds, and every problem is reported
 * through Module1. The methods share class-level counters and the xds cursor, and each returns the
 * largest error code it met, or 0.
 */
using System;

partial class beginCertificateIssuePh1 : System.IDisposable
{
    /// <summary>
    /// Walks the children of certificate until its closing tag. It hands each known child tag to
    /// its own handler and keeps the highest returned code. Once the tag is properly closed, it
    /// checks that all eight children were given.
    /// </summary>
    private int tagCertificate()
    {
        int ecode = 0;
        int ecode1;
        bool closed = false;

        // Any attribute name or value on certificate is reported as 3019, but parsing of the
        // children still goes on.
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ecode = 3019;
            Module1.errorMessage(3019, "certificateタグに属性は指定できません。");
        }
        countCertificate++;
        // The "certificate" flag set here is cleared at the end only on the path where the closing
        // tag was reached.
        imCer.stackElementFlag("certificate", true);

        if (xds.nextElement())
        {
            do
            {
                // Reaching the matching closing tag is the only way to set closed, and closed is
                // what lets the required-child checks below run.
                if (xds.getType() == "E" && xds.getElement() == "certificate")
                {
                    closed = true;
                    break;
                }
                else if (xds.getType() == "T" && xds.getElement() == "version")
                {
                    ecode1 = tagVersion();
                    // ecode keeps the largest code seen so far. For example, if it is 1012 and the
                    // handler returns 3010, it becomes 3010; a later 1013 would not lower it back.
                    ecode = ecode < ecode1 ? ecode1 : ecode;
                    // The counter is read right after its handler returns, so a second version tag
                    // is reported at once with 1012 while its content has still been handled.
                    if (countVersion > 1)
                    {
                        ecode = ecode < 1012 ? 1012 : ecode;
                        Module1.errorMessage(1012, "versionタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" && xds.getElement() == "serialNumber")
                {
                    ecode1 = tagSirialNumber();
                    ecode = ecode < ecode1 ? ecode1 : ecode;
                    if (countSirialNumber > 1)
                    {
                        ecode = ecode < 1012 ? 1012 : ecode;
                        Module1.errorMessage(1012, "serialNumberタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" && xds.getElement() == "signatureAlgorithm")
                {
                    ecode1 = tagSignatureAlgorithm();
                    ecode = ecode < ecode1 ? ecode1 : ecode;
                    if (countSignatureAlgorithm > 1)
                    {
                        ecode = ecode < 1012 ? 1012 : ecode;
                        Module1.errorMessage(1012, "signatureAlgorithmタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" && xds.getElement() == "issuer")
                {
                    ecode1 = tagIssuer();
                    ecode = ecode < ecode1 ? ecode1 : ecode;
                    if (countIssuer > 1)
                    {
                        ecode = ecode < 1012 ? 1012 : ecode;
                        Module1.errorMessage(1012, "issuerタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" && xds.getElement() == "validity")
                {
                    ecode1 = tagValidity();
                    ecode = ecode < ecode1 ? ecode1 : ecode;
                    if (countValidity > 1)
                    {
                        ecode = ecode < 1012 ? 1012 : ecode;
                        Module1.errorMessage(1012, "validityタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" && xds.getElement() == "subject")
                {
                    ecode1 = tagSubject();
                    ecode = ecode < ecode1 ? ecode1 : ecode;
                    if (countSubject > 1)
                    {
                        ecode = ecode < 1012 ? 1012 : ecode;
                        Module1.errorMessage(1012, "subjectタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" && xds.getElement() == "subjectPublickeyInfo")
                {
                    ecode1 = tagSubjectPublickeyInfo();
                    ecode = ecode < ecode1 ? ecode1 : ecode;
                    if (countSubjectPublickeyInfo > 1)
                    {
                        ecode = ecode < 1012 ? 1012 : ecode;
                        Module1.errorMessage(1012, "subjectPublickeyInfoタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T" && xds.getElement() == "extensions")
                {
                    ecode1 = tagExtensions();
                    ecode = ecode < ecode1 ? ecode1 : ecode;
                    if (countExtensions > 1)
                    {
                        ecode = ecode < 1012 ? 1012 : ecode;
                        Module1.errorMessage(1012, "extensionsタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "V")
                {
                    ecode = ecode < 3011 ? 3011 : ecode;
                    Module1.errorMessage(3011, "certificateタグの子要素に指定できない記述があります。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T")
                {
                    ecode = ecode < 3010 ? 3010 : ecode;
                    Module1.errorMessage(3010, "certificateタグの子要素に指定できないタグがあります。");
                    Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                    break;
                }
                else
                {
                    ecode = ecode < 5005 ? 5005 : ecode;
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            }
            while (xds.nextElement());

            // Without the closing tag, the required-child checks and the clearing of the
            // "certificate" flag are both skipped.
            if (!closed)
            {
                return ecode;
            }

            // Each missing child logs its own message pair, while ecode is raised to 1013 only if
            // it is lower. For example, with ecode at 1012 and both version and issuer missing,
            // ecode becomes 1013 and two messages are logged.
            if (countVersion < 1)
            {
                ecode = ecode < 1013 ? 1013 : ecode;
                Module1.errorMessage(1013, "certificateタグの子要素に不足があります。");
                Module1.errorMessage2("versionタグは必須です。");
            }
            if (countSirialNumber < 1)
            {
                ecode = ecode < 1013 ? 1013 : ecode;
                Module1.errorMessage(1013, "certificateタグの子要素に不足があります。");
                Module1.errorMessage2("serialNumberタグは必須です。");
            }
            if (countSignatureAlgorithm < 1)
            {
                ecode = ecode < 1013 ? 1013 : ecode;
                Module1.errorMessage(1013, "certificateタグの子要素に不足があります。");
                Module1.errorMessage2("signatureAlgorithmタグは必須です。");
            }
            if (countIssuer < 1)
            {
                ecode = ecode < 1013 ? 1013 : ecode;
                Module1.errorMessage(1013, "certificateタグの子要素に不足があります。");
                Module1.errorMessage2("issuerタグは必須です。");
            }
            if (countValidity < 1)
            {
                ecode = ecode < 1013 ? 1013 : ecode;
                Module1.errorMessage(1013, "certificateタグの子要素に不足があります。");
                Module1.errorMessage2("validityタグは必須です。");
            }
            if (countSubject < 1)
            {
                ecode = ecode < 1013 ? 1013 : ecode;
                Module1.errorMessage(1013, "certificateタグの子要素に不足があります。");
                Module1.errorMessage2("subjectタグは必須です。");
            }
            if (countSubjectPublickeyInfo < 1)
            {
                ecode = ecode < 1013 ? 1013 : ecode;
                Module1.errorMessage(1013, "certificateタグの子要素に不足があります。");
                Module1.errorMessage2("subjectPublickeyInfoタグは必須です。");
            }
            if (countExtensions < 1)
            {
                ecode = ecode < 1013 ? 1013 : ecode;
                Module1.errorMessage(1013, "certificateタグの子要素に不足があります。");
                Module1.errorMessage2("extensionsタグは必須です。");
            }
            imCer.stackElementFlag("certificate", false);
        }

        // If nextElement returns false at once, only the attribute code (0 or 3019) comes back.
        return ecode;
    }

    /// <summary>
    /// Parses originalData in one of two modes. A format attribute of file, base64 or hex means the
    /// content is one text value, checked for that format. With no attribute, the content is a
    /// sequence of child tags, each parsed through a tagOriginal object.
    /// </summary>
    private int tagOriginalData()
    {
        int ecode = 0;
        int ecode1;
        int count = 0, i;
        bool closed = false;

        // This branch needs both an attribute name and a value. If both are empty, control goes to
        // the child-tag mode at the bottom.
        if (!string.IsNullOrEmpty(xds.getAttribute()) && !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            if (string.Equals(xds.getAttribute(), "format")
                && string.Equals(xds.getAttrValue(), "file"))
            {
                ecode = 1709;
                Module1.errorMessage(1709, "originalDataタグの属性に間違いがあります。");
                // countOriginalData is incremented once per originalData tag, whichever mode is
                // chosen, except for an unknown attribute.
                countOriginalData++;

                if (xds.nextElement())
                {
                    do
                    {
                        if (xds.getType() == "E" && xds.getElement() == "originalData")
                        {
                            closed = true;
                            break;
                        }
                        else if (xds.getType() == "V")
                        {
                            // The text value is taken as a file name and passed to
                            // Module1.file2byte.
                            byte[] data = Module1.file2byte(xds.getElement());

                            // A null result and an empty file are both reported as 3706, each with
                            // its own message, and neither is stacked.
                            if (data != null)
                            {
                                if (data.Length > 0)
                                {
                                    // Two entries are stacked in order: first the format word,
                                    // then the value. The consumer of imCer relies on this pair
                                    // order.
                                    imCer.stackElementString("originalData", "file");
                                    imCer.stackElementString("originalData", xds.getElement());
                                }
                                else
                                {
                                    ecode = ecode < 3706 ? 3706 : ecode;
                                    Module1.errorMessage(3706, "originalDataタグので指定されたファイルが空になってます。");
                                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                                }
                            }
                            else
                            {
                                ecode = ecode < 3706 ? 3706 : ecode;
                                Module1.errorMessage(3706, "originalDataタグの子要素にはファイル名を指定してください。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }

                            // count also counts rejected values, so a second text value is
                            // reported as 1702 even if the first one failed.
                            count++;
                            if (count > 1)
                            {
                                ecode = ecode < 1702 ? 1702 : ecode;
                                Module1.errorMessage(1702, "originalDataタグの子要素が二回以上指定されています。");
                            }
                        }
                        else if (xds.getType() == "T")
                        {
                            // A child tag inside a text-only originalData is reported as 3700, and
                            // the reader is stepped back with backElement so that tag is left for
                            // the caller rather than consumed here.
                            ecode = ecode < 3700 ? 3700 : ecode;
                            Module1.errorMessage(3700, "originalDataタグが閉じていません。");
                            xds.backElement();
                            break;
                        }
                        else
                        {
                            ecode = ecode < 5005 ? 5005 : ecode;
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                            break;
                        }
                    }
                    while (xds.nextElement());

                    // The "no value given" check (1703) runs only when the closing tag was
                    // reached, so an unclosed tag reports only its loop error.
                    if (closed && count == 0)
                    {
                        ecode = ecode < 1703 ? 1703 : ecode;
                        Module1.errorMessage(1703, "originalDataタグの子要素が指定されていません。");
                    }
                }
            }
            else if (string.Equals(xds.getAttribute(), "format")
                && string.Equals(xds.getAttrValue(), "base64"))
            {
                ecode = 1709;
                Module1.errorMessage(1709, "originalDataタグの属性に間違いがあります。");
                countOriginalData++;

                if (xds.nextElement())
                {
                    do
                    {
                        if (xds.getType() == "E" && xds.getElement() == "originalData")
                        {
                            closed = true;
                            break;
                        }
                        else if (xds.getType() == "V")
                        {
                            bool bi64;
                            // Only characters are checked here, not length or padding. For
                            // example, "QUJD\n" passes, "QU*D" fails at '*', and "QUJ" passes even
                            // though it is not a multiple of four.
                            string allowedBase64 = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/= \n\r";
                            bi64 = true;
                            for (i = 0; i < xds.getElement().Length; i++)
                            {
                                if (allowedBase64.IndexOf(xds.getElement()[i]) < 0)
                                {
                                    bi64 = false;
                                    break;
                                }
                            }
                            // An empty value fails this test even though the character loop
                            // accepts it, so "" is reported as 3708.
                            if (xds.getElement().Length > 0 && bi64)
                            {
                                imCer.stackElementString("originalData", "base64");
                                imCer.stackElementString("originalData", xds.getElement());
                            }
                            else
                            {
                                ecode = ecode < 3708 ? 3708 : ecode;
                                Module1.errorMessage(3708, "originalDataタグの子要素に指定できない文字がありました。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }

                            // Unlike the file branch, base64 has no duplicate check: several text
                            // values are each validated and stacked.
                            count++;
                        }
                        else if (xds.getType() == "T")
                        {
                            ecode = ecode < 3700 ? 3700 : ecode;
                            Module1.errorMessage(3700, "originalDataタグが閉じていません。");
                            xds.backElement();
                            break;
                        }
                        else
                        {
                            ecode = ecode < 5005 ? 5005 : ecode;
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                            break;
                        }
                    }
                    while (xds.nextElement());

                    if (closed && count == 0)
                    {
                        ecode = ecode < 1703 ? 1703 : ecode;
                        Module1.errorMessage(1703, "originalDataタグの子要素が指定されていません。");
                    }
                }
            }
            else if (string.Equals(xds.getAttribute(), "format")
                && string.Equals(xds.getAttrValue(), "hex"))
            {
                ecode = 1709;
                Module1.errorMessage(1709, "originalDataタグの属性に間違いがあります。");
                countOriginalData++;

                if (xds.nextElement())
                {
                    do
                    {
                        if (xds.getType() == "E" && xds.getElement() == "originalData")
                        {
                            closed = true;
                            break;
                        }
                        else if (xds.getType() == "V")
                        {
                            bool bhx;
                            // Same character-only test for hex: "0a 1B" passes, "0x1B" fails at
                            // 'x', and an odd digit count such as "ABC" is not rejected.
                            string allowedHex = "0123456789abcdefABCDEF \n\r";
                            bhx = true;
                            for (i = 0; i < xds.getElement().Length; i++)
                            {
                                if (allowedHex.IndexOf(xds.getElement()[i]) < 0)
                                {
                                    bhx = false;
                                    break;
                                }
                            }
                            if (xds.getElement().Length > 0 && bhx)
                            {
                                imCer.stackElementString("originalData", "hex");
                                imCer.stackElementString("originalData", xds.getElement());
                            }
                            else
                            {
                                ecode = ecode < 3708 ? 3708 : ecode;
                                Module1.errorMessage(3708, "originalDataタグの子要素に指定できない文字がありました。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }

                            // As with base64, repeated hex values are each stacked with no 1702
                            // report.
                            count++;
                        }
                        else if (xds.getType() == "T")
                        {
                            ecode = ecode < 3700 ? 3700 : ecode;
                            Module1.errorMessage(3700, "originalDataタグが閉じていません。");
                            xds.backElement();
                            break;
                        }
                        else
                        {
                            ecode = ecode < 5005 ? 5005 : ecode;
                            Module1.errorMessage(5005, "タグの解析ができません。");
                            Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                            break;
                        }
                    }
                    while (xds.nextElement());

                    if (closed && count == 0)
                    {
                        ecode = ecode < 1703 ? 1703 : ecode;
                        Module1.errorMessage(1703, "originalDataタグの子要素が指定されていません。");
                    }
                }
            }
            else
            {
                // Any other attribute, or a format value other than file, base64 or hex, gives
                // 3709, and no child elements are read.
                ecode = 3709;
                Module1.errorMessage(3709, "originalDataタグに属性は指定できません。");
            }
        }
        else
        {
            countOriginalData++;
            // The marker "inChildTag" is stacked before any child, which tells it apart from the
            // file, base64 and hex pairs.
            imCer.stackElementString("originalData", "inChildTag");

            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "originalData")
                    {
                        closed = true;
                        break;
                    }
                    else if (xds.getType() == "T")
                    {
                        // A new tagOriginal is made for each child tag. tagDefines decides whether
                        // the tag is accepted, and tagAsn1 parses it into imCer and returns its
                        // own code, which is merged into ecode.
                        tagOriginal to = new tagOriginal();

                        if (to.tagDefines(xds))
                        {
                            ecode1 = to.tagAsn1(xds, imCer);
                            ecode = ecode < ecode1 ? ecode1 : ecode;
                            // Each tagOriginal is disposed right after use, on both the accepted
                            // path and the rejected path.
                            to.Dispose();

                            count++;
                        }
                        else
                        {
                            ecode = ecode < 3700 ? 3700 : ecode;
                            Module1.errorMessage(3700, "originalDataタグの子要素に指定できないタグがあります。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。");

                            if (to != null)
                            {
                                to.Dispose();
                            }
                            // A rejected child stops the loop with closed false, so the early
                            // return below skips the count check and the flag clearing.
                            break;
                        }
                    }
                    else if (xds.getType() == "V")
                    {
                        // Stray text between child tags is reported as 3701, but parsing continues
                        // with the next element.
                        ecode = ecode < 3701 ? 3701 : ecode;
                        Module1.errorMessage(3701, "originalDataタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else
                    {
                        ecode = ecode < 5005 ? 5005 : ecode;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                }
                while (xds.nextElement());

                if (!closed)
                {
                    return ecode;
                }

                // A closed originalData with no accepted child tag is reported as 1703. Rejected
                // children never raise count.
                if (count == 0)
                {
                    ecode = ecode < 1703 ? 1703 : ecode;
                    Module1.errorMessage(1703, "originalDataタグの子タグに不足があります。");
                    Module1.errorMessage2("子タグは必須です。");
                }
                // The "originalData" flag is set to false here only on the child-tag path after a
                // proper close; the text-format branches never touch it.
                imCer.stackElementFlag("originalData", false);
            }
        }

        return ecode;
    }

    /// <summary>
    /// Reads one serial number inside withCertificate, in decimal or, with format="hex", in
    /// hexadecimal. The number must be positive and must appear in fds.getSerialNumberList before
    /// it is pushed into imWit.
    /// </summary>
    private int tagSirialNumber2()
    {
        int ecode = 0;
        bool bhx;
        long[] list;
        int i;
        long val;
        int count = 0;

        // No attribute means decimal. Any other attribute, or only one of name and value present,
        // gives 3049 and falls back to decimal.
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            bhx = false;
        }
        else if (string.Equals(xds.getAttribute(), "format")
            && string.Equals(xds.getAttrValue(), "hex"))
        {
            bhx = true;
        }
        else
        {
            bhx = false;
            ecode = 3049;
            Module1.errorMessage(3049, "sirialNumberタグの属性に間違いがあります。");
        }
        // countSirialNumber2 counts per withCertificate, because tagWithCrtificate resets it.
        // countSirialNumber2total is never reset in this code.
        countSirialNumber2++;
        countSirialNumber2total++;

        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "serialNumber")
            {
                // A closing tag with no value before it gives 1043. This method does not track
                // closed, and if the input ends first, no 1043 is raised.
                if (count == 0)
                {
                    ecode = ecode < 1043 ? 1043 : ecode;
                    Module1.errorMessage(1043, "sirialNumberタグの子要素が指定されていません。");
                }
                break;
            }
            else if (xds.getType() == "V")
            {
                try
                {
                    if (bhx)
                    {
                        // With base 16, "1A" gives 26. Convert.ToInt64 reads 16-digit values as
                        // two's complement, so "FFFFFFFFFFFFFFFF" gives -1 and then fails the
                        // positive test below.
                        val = Convert.ToInt64(xds.getElement(), 16);
                    }
                    else
                    {
                        val = Convert.ToInt64(xds.getElement());
                    }
                    // Zero and negatives are reported as 3041, the same code used for text that
                    // cannot be parsed.
                    if (val > 0)
                    {
                        bool bEx = false;
                        // Linear search for an exact match. A null list leaves bEx false, so every
                        // serial is then reported as not found.
                        list = fds.getSerialNumberList();

                        if (list != null)
                        {
                            for (i = 0; i < list.Length; i++)
                            {
                                if (list[i] == val)
                                {
                                    bEx = true;
                                    break;
                                }
                            }
                            list = null;
                        }

                        // Only serials found in the list are stacked. A value not found gives
                        // 1042.
                        if (bEx)
                        {
                            imWit.stackElementInt64("serialNumber", val);
                        }
                        else
                        {
                            ecode = ecode < 1042 ? 1042 : ecode;
                            Module1.errorMessage(1042, "sirialNumberタグで指定された証明書が見つかりませんでした。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                        }
                        list = null;
                    }
                    else
                    {
                        ecode = ecode < 3041 ? 3041 : ecode;
                        Module1.errorMessage(3041, "sirialNumberタグの子要素には正の整数値を指定してください。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                }
                catch (Exception e)
                {
                    ecode = ecode < 3041 ? 3041 : ecode;
                    Module1.errorMessage(3041, "sirialNumberタグの子要素には正の整数値を指定してください。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                    Module1.errorMessage2(e.Message);
                }

                // count includes rejected values, and a repeated value reuses code 1042, the same
                // as a serial that was not found.
                count++;
                if (count > 1)
                {
                    ecode = ecode < 1042 ? 1042 : ecode;
                    Module1.errorMessage(1042, "sirialNumberタグの子要素が二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T")
            {
                // A tag before the closing tag gives 3040. The reader is stepped back so the
                // caller's loop meets that tag.
                ecode = ecode < 3040 ? 3040 : ecode;
                Module1.errorMessage(3040, "sirialNumberタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                ecode = ecode < 5005 ? 5005 : ecode;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return ecode;
    }

    /// <summary>
    /// Reads withCertificate, whose only allowed children are serialNumber tags. Each one is
    /// handled by tagSirialNumber2, and at least one is required once the tag is closed.
    /// </summary>
    private int tagWithCrtificate()
    {
        int ecode = 0;
        int ecode1;
        bool closed = false;

        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ecode = 3509;
            Module1.errorMessage(3509, "withCrtificateタグに属性は指定できません。");
        }
        countWithCrtificate++;
        // The count is reset per withCertificate so that the required-child check at the end sees
        // only this tag's serialNumber children.
        countSirialNumber2 = 0;

        if (xds.nextElement())
        {
            do
            {
                // The closing name compared here is "withCertificate", while the messages and
                // method name use "withCrtificate".
                if (xds.getType() == "E" && xds.getElement() == "withCertificate")
                {
                    closed = true;
                    break;
                }
                else if (xds.getType() == "T" && xds.getElement() == "serialNumber")
                {
                    // serialNumber may repeat here; each occurrence is parsed and stacked
                    // separately, with no limit on how many.
                    ecode1 = tagSirialNumber2();
                    if (ecode < ecode1)
                    {
                        ecode = ecode1;
                    }
                }
                else if (xds.getType() == "V")
                {
                    ecode = ecode < 3501 ? 3501 : ecode;
                    Module1.errorMessage(3501, "withCrtificateタグの子要素に指定できない記述があります。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                }
                else if (xds.getType() == "T")
                {
                    ecode = ecode < 3500 ? 3500 : ecode;
                    Module1.errorMessage(3500, "withCrtificateタグの子要素に指定できないタグがあります。");
                    Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                    // An unknown child tag ends the loop with closed false, which also skips the
                    // required serialNumber check.
                    break;
                }
                else
                {
                    ecode = ecode < 5005 ? 5005 : ecode;
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            }
            while (xds.nextElement());

            // Code 1503 is raised only if the tag closed properly and no serialNumber child was
            // handled.
            if (closed && countSirialNumber2 < 1)
            {
                ecode = ecode < 1503 ? 1503 : ecode;
                Module1.errorMessage(1503, "withCrtificateタグの子要素に不足があります。");
                Module1.errorMessage2("sirialNumberタグは必須です。");
            }
        }

        return ecode;
    }

    /// <summary>
    /// Reads one decimal key size, accepts only 1024, 2048 or 4096, and records it both in imKey
    /// under "keySize" and in fds under "Ks".
    /// </summary>
    private int tagKeySize()
    {
        int ecode = 0;
        long val;
        int count = 0;

        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ecode = 3269;
            // An attribute gives 3269 but does not stop the value from being read.
            Module1.errorMessage(3269, "keySizeタグに属性は指定できません。");
        }
        countKeySize++;

        while (xds.nextElement())
        {
            if (xds.getType() == "E" && xds.getElement() == "keySize")
            {
                if (count == 0)
                {
                    ecode = ecode < 1263 ? 1263 : ecode;
                    Module1.errorMessage(1263, "keySizeタグの子要素が指定されていません。");
                }
                break;
            }
            else if (xds.getType() == "V")
            {
                try
                {
                    val = Convert.ToInt64(xds.getElement());

                    // For example, "2048" is accepted, "3072" parses but gives 1264, and "2k"
                    // throws and is caught as 3261.
                    if (val != 1024L && val != 2048L && val != 4096L)
                    {
                        ecode = ecode < 1264 ? 1264 : ecode;
                        Module1.errorMessage(1264, "keySizeタグの子要素に範囲外の値が指定されました。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else
                    {
                        imKey.stackElementInt64("keySize", val);
                        fds.stackElementInt64("Ks", val);
                    }
                }
                catch (Exception e)
                {
                    ecode = ecode < 3261 ? 3261 : ecode;
                    Module1.errorMessage(3261, "keySizeタグの子要素には数値を指定してください。");
                    Module1.errorMessage2(xds.getElement() + "は無効です。");
                    Module1.errorMessage2(e.Message);
                }

                // A second valid value has already been stacked into imKey and fds when 1262 is
                // raised for it.
                count++;
                if (count > 1)
                {
                    ecode = ecode < 1262 ? 1262 : ecode;
                    Module1.errorMessage(1262, "keySizeタグの子要素が二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T")
            {
                ecode = ecode < 3260 ? 3260 : ecode;
                Module1.errorMessage(3260, "keySizeタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                ecode = ecode < 5005 ? 5005 : ecode;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return ecode;
    }

    /// <summary>
    /// Reads the text value of HSMtype and records it in imKey under "HSMtype" and in fds under
    /// "Ht", requiring exactly one value.
    /// </summary>
    private int tagHSMtype()
    {
        int ecode = 0;
        int count = 0;
        bool closed = false;

        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ecode = 3569;
            Module1.errorMessage(3569, "HSMtypeタグに属性は指定できません。");
        }
        countHsmType++;

        if (xds.nextElement())
        {
            do
            {
                if (xds.getType() == "E" && xds.getElement() == "HSMtype")
                {
                    closed = true;
                    break;
                }
                else if (xds.getType() == "V")
                {
                    // The text is stored as given; no set of allowed values is checked here.
                    imKey.stackElementString("HSMtype", xds.getElement());
                    fds.stackElementString("Ht", xds.getElement());

                    // A repeated value is still stacked before 1562 is reported, so both imKey and
                    // fds receive every occurrence.
                    count++;
                    if (count > 1)
                    {
                        ecode = ecode < 1562 ? 1562 : ecode;
                        Module1.errorMessage(1562, "HSMtypeタグの子要素が二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "T")
                {
                    ecode = ecode < 3560 ? 3560 : ecode;
                    Module1.errorMessage(3560, "HSMtypeタグが閉じていません。");
                    xds.backElement();
                    break;
                }
                else
                {
                    ecode = ecode < 5005 ? 5005 : ecode;
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                    break;
                }
            }
            while (xds.nextElement());

            // An empty HSMtype that is properly closed gives 1563. An unclosed one reports only
            // the loop's own error.
            if (closed && count == 0)
            {
                ecode = ecode < 1563 ? 1563 : ecode;
                Module1.errorMessage(1563, "HSMtypeタグの子要素が指定されていません。");
            }
        }

        return ecode;
    }
}
