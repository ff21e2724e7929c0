/*
 * Parses the children of a subject element and the subjectPublickeyInfo element in a
 * certificate-issue request, walking a token cursor held in xds where each token has a type of "T"
 * for a start tag, "V" for a text value or "E" for an end tag. tagSubject checks its placement
 * against counters for the sibling sections, then hands each child start tag to a leaf parser,
 * which reads the text value, copies it into both imCer and fds, and returns at its closing tag.
 * Every method returns the largest error code it met, with 0 meaning none, and reports each
 * problem through Module1 as it goes. The per-tag counters are class fields shared across the
 * partial class, so the caller checks them for repeats after each leaf parser returns.
 */
using System;
using System.Xml.Xsl;

internal partial class beginCertificateIssuePh1 : IDisposable
{
    #region 各タグの解析

    // Issue》subject》commonNameタグ
    private int tagCommonName()
    {
        // ret holds the most severe code seen so far; each later error is merged with a max, so an
        // early attribute error of 3169 outlasts a later 1162 for a duplicate value.
        int ret = 0;
        // count tallies text values inside this one element, whereas countCommonName tallies how
        // many commonName elements have been opened.
        int count = 0;

        // 属性チェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            // ret is still 0 at this point, so a plain assignment is enough; parsing continues so
            // that later problems in the same element are still reported.
            ret = 3169;
            Module1.errorMessage(3169, "commonNameタグに属性は指定できません。");
        }

        // Incremented before the body is read, so tagSubject sees the new total as soon as this
        // returns and can flag a second commonName element with 1102.
        countCommonName++;

        // The loop also ends without any message if the cursor runs out of tokens, and then
        // returns whatever ret holds at that moment.
        while (xds.nextElement())
        {
            if (xds.getType() == "E")
            {
                // An end token for some other element does not break here; it falls past the "V"
                // and "T" checks into the final else and is reported as 5005.
                if (xds.getElement() == "commonName")
                {
                    // Example: an empty <commonName></commonName> reaches its end token with count
                    // still 0 and yields 1163.
                    if (count == 0)
                    {
                        ret = (ret < 1163) ? 1163 : ret;
                        Module1.errorMessage(1163, "commonNameタグの子要素が指定されていません。");
                    }
                    break;
                }
            }
            if (xds.getType() == "V")
            {
                // Each value is stored twice, under the full element name in imCer and under a
                // two-letter key in fds; a duplicate value is stored as well before it is flagged.
                imCer.stackElementString("commonName", xds.getElement());

                fds.stackElementString("CN", xds.getElement());

                count++;
                // Example: two text tokens before the end tag make count 2, so ret becomes at
                // least 1162 while both values have already been stacked.
                if (count > 1)
                {
                    ret = (ret < 1162) ? 1162 : ret;
                    Module1.errorMessage(1162, "commonNameタグの子要素が二回以上指定されています。");
                }

            }
            else if (xds.getType() == "T")
            {
                // A start tag here means this element was never closed.
                ret = (ret < 3160) ? 3160 : ret;
                Module1.errorMessage(3160, "commonNameタグが閉じていません。");
                // Stepping back leaves the start tag unread, so tagSubject dispatches it on its
                // next pass instead of losing it.
                xds.backElement();
                break;
            }
            else
            {
                // Reached by any other token type, including an end token whose name is not
                // commonName, and stops parsing this element.
                ret = (ret < 5005) ? 5005 : ret;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        // 0 means no attributes, exactly one value and a matching closing tag.
        return ret;
    }

    // Issue》subject》eMailタグ
    private int tagEmail()
    {
        // Follows the same steps as tagCommonName, with its own codes 3179, 1173, 1172 and 3170
        // and the fds key "EM".
        int ret = 0;
        int count = 0;

        // 属性チェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret = 3179;
            Module1.errorMessage(3179, "eMailタグに属性は指定できません。");
        }

        // tagSubject compares this counter against 1 after the call, so a second eMail element
        // adds 1102 there rather than here.
        countEmail++;

        while (xds.nextElement())
        {
            if (xds.getType() == "E")
            {
                if (xds.getElement() == "eMail")
                {
                    if (count == 0)
                    {
                        ret = (ret < 1173) ? 1173 : ret;
                        Module1.errorMessage(1173, "eMailタグの子要素が指定されていません。");
                    }
                    // Only an end token named eMail ends the element normally; the counter stays
                    // raised either way.
                    break;
                }
            }
            if (xds.getType() == "V")
            {
                imCer.stackElementString("eMail", xds.getElement());

                // Stored only after imCer, so both stores see the same value in the same order.
                fds.stackElementString("EM", xds.getElement());

                count++;
                if (count > 1)
                {
                    ret = (ret < 1172) ? 1172 : ret;
                    Module1.errorMessage(1172, "eMailタグの子要素が二回以上指定されています。");
                }

            }
            else if (xds.getType() == "T")
            {
                ret = (ret < 3170) ? 3170 : ret;
                Module1.errorMessage(3170, "eMailタグが閉じていません。");
                // The start tag that exposed the missing close is returned to the cursor for the
                // caller.
                xds.backElement();
                break;
            }
            else
            {
                ret = (ret < 5005) ? 5005 : ret;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return ret;
    }

    // Issue》subject》postalCodeタグ
    private int tagPostalCode()
    {
        // Same structure as the other leaf parsers; its codes are 3189 for attributes, 1183 for no
        // value, 1182 for a repeated value and 3180 for no closing tag.
        int ret = 0;
        int count = 0;

        // 属性チェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret = 3189;
            Module1.errorMessage(3189, "postalCodeタグに属性は指定できません。");
        }

        // Counted once per postalCode element, regardless of how many values it holds.
        countPostalCode++;

        while (xds.nextElement())
        {
            if (xds.getType() == "E")
            {
                if (xds.getElement() == "postalCode")
                {
                    if (count == 0)
                    {
                        ret = (ret < 1183) ? 1183 : ret;
                        Module1.errorMessage(1183, "postalCodeタグの子要素が指定されていません。");
                    }
                    break;
                }
            }
            if (xds.getType() == "V")
            {
                imCer.stackElementString("postalCode", xds.getElement());

                fds.stackElementString("PO", xds.getElement());

                count++;
                // Value repeats inside one element give 1182, while repeated postalCode elements
                // are caught by tagSubject as 1102.
                if (count > 1)
                {
                    ret = (ret < 1182) ? 1182 : ret;
                    Module1.errorMessage(1182, "postalCodeタグの子要素が二回以上指定されています。");
                }

            }
            else if (xds.getType() == "T")
            {
                ret = (ret < 3180) ? 3180 : ret;
                Module1.errorMessage(3180, "postalCodeタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                ret = (ret < 5005) ? 5005 : ret;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return ret;
    }

    // Issue》subject》streetAddressタグ
    private int tagStreetAddress()
    {
        // Same structure as the other leaf parsers, writing to imCer under "streetAddress" and to
        // fds under "ST".
        int ret = 0;
        int count = 0;

        // 属性チェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret = 3199;
            Module1.errorMessage(3199, "streetAddressタグに属性は指定できません。");
        }

        // The caller checks this counter once this returns; no limit is applied inside the method.
        countStreetAddress++;

        while (xds.nextElement())
        {
            if (xds.getType() == "E")
            {
                if (xds.getElement() == "streetAddress")
                {
                    if (count == 0)
                    {
                        ret = (ret < 1193) ? 1193 : ret;
                        Module1.errorMessage(1193, "streetAddressタグの子要素が指定されていません。");
                    }
                    break;
                }
            }
            if (xds.getType() == "V")
            {
                imCer.stackElementString("streetAddress", xds.getElement());

                fds.stackElementString("ST", xds.getElement());

                count++;
                if (count > 1)
                {
                    ret = (ret < 1192) ? 1192 : ret;
                    Module1.errorMessage(1192, "streetAddressタグの子要素が二回以上指定されています。");
                }

            }
            else if (xds.getType() == "T")
            {
                ret = (ret < 3190) ? 3190 : ret;
                Module1.errorMessage(3190, "streetAddressタグが閉じていません。");
                // Without this step back, the unclosed element's following sibling tag would be
                // consumed and skipped.
                xds.backElement();
                break;
            }
            else
            {
                ret = (ret < 5005) ? 5005 : ret;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return ret;
    }

    // Issue》subject》jurisdictionOfIncorporationCountryNameタグ
    private int tagJurisdictionOfIncorporationCountryName()
    {
        // Same structure as the other leaf parsers; codes 3209, 1203, 1202 and 3200 identify this
        // element in the messages.
        int ret = 0;
        int count = 0;

        // 属性チェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret = 3209;
            Module1.errorMessage(3209, "jurisdictionOfIncorporationCountryNameタグに属性は指定できません。");
        }

        // Allowed once per subject; tagSubject reports 1102 when this exceeds 1.
        countJurisdictionOfIncorporationCountryName++;

        while (xds.nextElement())
        {
            if (xds.getType() == "E")
            {
                if (xds.getElement() == "jurisdictionOfIncorporationCountryName")
                {
                    if (count == 0)
                    {
                        ret = (ret < 1203) ? 1203 : ret;
                        Module1.errorMessage(1203, "jurisdictionOfIncorporationCountryNameタグの子要素が指定されていません。");
                    }
                    break;
                }
            }
            if (xds.getType() == "V")
            {
                // Stored under the full element name in imCer and the short key "JC" in fds.
                imCer.stackElementString("jurisdictionOfIncorporationCountryName", xds.getElement());

                fds.stackElementString("JC", xds.getElement());

                count++;
                if (count > 1)
                {
                    ret = (ret < 1202) ? 1202 : ret;
                    Module1.errorMessage(1202, "jurisdictionOfIncorporationCountryNameタグの子要素が二回以上指定されています。");
                }

            }
            else if (xds.getType() == "T")
            {
                ret = (ret < 3200) ? 3200 : ret;
                Module1.errorMessage(3200, "jurisdictionOfIncorporationCountryNameタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                ret = (ret < 5005) ? 5005 : ret;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return ret;
    }

    // Issue》subject》jurisdictionOfIncorporationStateOrProvinceNameタグ
    private int tagJurisdictionOfIncorporationStateOrProvinceName()
    {
        // Same structure as the other leaf parsers; codes 3219, 1213, 1212 and 3210, with fds key
        // "JS".
        int ret = 0;
        int count = 0;

        // 属性チェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret = 3219;
            Module1.errorMessage(3219, "jurisdictionOfIncorporationStateOrProvinceNameタグに属性は指定できません。");
        }

        // Checked by tagSubject against a limit of one after this returns.
        countJurisdictionOfIncorporationStateOrProvinceName++;

        while (xds.nextElement())
        {
            if (xds.getType() == "E")
            {
                if (xds.getElement() == "jurisdictionOfIncorporationStateOrProvinceName")
                {
                    if (count == 0)
                    {
                        ret = (ret < 1213) ? 1213 : ret;
                        Module1.errorMessage(1213, "jurisdictionOfIncorporationStateOrProvinceNameタグの子要素が指定されていません。");
                    }
                    break;
                }
            }
            if (xds.getType() == "V")
            {
                imCer.stackElementString("jurisdictionOfIncorporationStateOrProvinceName", xds.getElement());

                fds.stackElementString("JS", xds.getElement());

                count++;
                if (count > 1)
                {
                    ret = (ret < 1212) ? 1212 : ret;
                    Module1.errorMessage(1212, "jurisdictionOfIncorporationStateOrProvinceNameタグの子要素が二回以上指定されています。");
                }

            }
            else if (xds.getType() == "T")
            {
                ret = (ret < 3210) ? 3210 : ret;
                Module1.errorMessage(3210, "jurisdictionOfIncorporationStateOrProvinceNameタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                ret = (ret < 5005) ? 5005 : ret;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return ret;
    }

    // Issue》subject》jurisdictionOfIncorporationLocalityNameタグ
    private int tagJurisdictionOfIncorporationLocalityName()
    {
        // Same structure as the other leaf parsers; codes 3229, 1223, 1222 and 3220, with fds key
        // "JL".
        int ret = 0;
        int count = 0;

        // 属性チェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret = 3229;
            Module1.errorMessage(3229, "jurisdictionOfIncorporationLocalityNameタグに属性は指定できません。");
        }

        // Checked by tagSubject against a limit of one after this returns.
        countJurisdictionOfIncorporationLocalityName++;

        while (xds.nextElement())
        {
            if (xds.getType() == "E")
            {
                if (xds.getElement() == "jurisdictionOfIncorporationLocalityName")
                {
                    if (count == 0)
                    {
                        ret = (ret < 1223) ? 1223 : ret;
                        Module1.errorMessage(1223, "jurisdictionOfIncorporationLocalityNameタグの子要素が指定されていません。");
                    }
                    break;
                }
            }
            if (xds.getType() == "V")
            {
                imCer.stackElementString("jurisdictionOfIncorporationLocalityName", xds.getElement());

                fds.stackElementString("JL", xds.getElement());

                count++;
                if (count > 1)
                {
                    ret = (ret < 1222) ? 1222 : ret;
                    Module1.errorMessage(1222, "jurisdictionOfIncorporationLocalityNameタグの子要素が二回以上指定されています。");
                }

            }
            else if (xds.getType() == "T")
            {
                ret = (ret < 3220) ? 3220 : ret;
                Module1.errorMessage(3220, "jurisdictionOfIncorporationLocalityNameタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                ret = (ret < 5005) ? 5005 : ret;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return ret;
    }

    // Issue》subject》jurisdictionOfIncorporationNumberタグ
    private int tagJurisdictionOfIncorporationNumber()
    {
        // Same structure as the other leaf parsers; codes 3239, 1233, 1232 and 3230, with fds key
        // "JN".
        int ret = 0;
        int count = 0;

        // 属性チェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret = 3239;
            Module1.errorMessage(3239, "jurisdictionOfIncorporationNumberタグに属性は指定できません。");
        }

        // Checked by tagSubject against a limit of one after this returns.
        countJurisdictionOfIncorporationNumber++;

        while (xds.nextElement())
        {
            if (xds.getType() == "E")
            {
                if (xds.getElement() == "jurisdictionOfIncorporationNumber")
                {
                    if (count == 0)
                    {
                        ret = (ret < 1233) ? 1233 : ret;
                        Module1.errorMessage(1233, "jurisdictionOfIncorporationNumberタグの子要素が指定されていません。");
                    }
                    break;
                }
            }
            if (xds.getType() == "V")
            {
                imCer.stackElementString("jurisdictionOfIncorporationNumber", xds.getElement());

                fds.stackElementString("JN", xds.getElement());

                count++;
                if (count > 1)
                {
                    ret = (ret < 1232) ? 1232 : ret;
                    Module1.errorMessage(1232, "jurisdictionOfIncorporationNumberタグの子要素が二回以上指定されています。");
                }

            }
            else if (xds.getType() == "T")
            {
                ret = (ret < 3230) ? 3230 : ret;
                Module1.errorMessage(3230, "jurisdictionOfIncorporationNumberタグが閉じていません。");
                xds.backElement();
                break;
            }
            else
            {
                ret = (ret < 5005) ? 5005 : ret;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        return ret;
    }

    // Issue》「subject」タグ
    private int tagSubject()
    {
        // ret keeps the highest code from this element and from every child parser; rez holds each
        // child's result before it is merged.
        int ret = 0;
        int rez;

        // 属性チェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret = 3109;
            Module1.errorMessage(3109, "subjectタグに属性は指定できません。");
        }

        // 順番チェック
        if (countVersion == 0 || countSirialNumber == 0 || countSignatureAlgorithm == 0 || countIssuer == 0 || countValidity == 0 || countSubjectPublickeyInfo != 0 || countExtensions != 0)
        {
            // subject must come after version, serial number, signature algorithm, issuer and
            // validity, and before subjectPublickeyInfo and extensions; a wrong order is reported
            // but parsing still goes on.
            ret = (ret < 1018) ? 1018 : ret;
            Module1.errorMessage(1018, "subjectタグの順番が間違っています。");
        }

        countSubject++;
        // Marks subject as open in imCer; only the closing subject tag below sets it back to
        // false.
        imCer.stackElementFlag("subject", true);

        while (xds.nextElement())
        {
            if (xds.getType() == "E")
            {
                // The required-child check runs only on this closing tag, after all children have
                // been counted.
                if (xds.getElement() == "subject")
                {
                    // Example: a subject with countryName and commonName but no organizationName
                    // leaves countOrganizationName at 0 and yields 1103.
                    if ((countCountryName < 1) || (countOrganizationName < 1) || (countCommonName < 1))
                    {
                        ret = (ret < 1103) ? 1103 : ret;
                        Module1.errorMessage(1103, "subjectタグの子要素に不足があります。");
                        Module1.errorMessage2("countryName,organizationName,commonNameタグは必須です。");
                    }

                    // Cleared before leaving so imCer records the end of the subject block.
                    imCer.stackElementFlag("subject", false);
                    break;
                }
            }
            if (xds.getType() == "T" && xds.getElement() == "countryName") // subject》countryName（national）
            {
                // The child parser returns with the cursor on its own end tag, or just before an
                // unexpected start tag it stepped back over.
                rez = tagCountryName();
                ret = (ret < rez) ? rez : ret;
                // Checked after the call because the counter is raised inside the child parser.
                if (countCountryName > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "countryNameタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "stateOrProvinceName") // subject》stateOrProvinceName（state）
            {
                rez = tagStateOrProvinceName();
                ret = (ret < rez) ? rez : ret;
                if (countStateOrProvinceName > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "stateOrProvinceNameタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "localityName") // subject》localityName（locality）
            {
                rez = tagLocalityName();
                ret = (ret < rez) ? rez : ret;
                if (countLocalityName > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "localityNameタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "organizationName") // subject》organizationName（organization）
            {
                rez = tagOrganizationName();
                ret = (ret < rez) ? rez : ret;
                if (countOrganizationName > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "organizationNameタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "organizationUnitName") // subject》organizationUnitName[≤3]（organizationalUnit）
            {
                rez = tagOrganizationUnitName();
                ret = (ret < rez) ? rez : ret;
                // organizationUnitName may appear up to three times; the fourth raises the counter
                // to 4 and yields 1102.
                if (countOrganizationUnitName > 3)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "organizationUnitNameタグが四回以上指定されています。");
                    Module1.errorMessage2("organizationUnitNameタグは三回までしか指定できません。");
                }

            }
            else if (xds.getType() == "T" && xds.getElement() == "commonName") // subject》commonName（commonName）
            {
                rez = tagCommonName();
                ret = (ret < rez) ? rez : ret;
                if (countCommonName > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "commonNameタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "eMail") // subject》eMail[≤1]
            {
                rez = tagEmail();
                ret = (ret < rez) ? rez : ret;
                if (countEmail > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "eMailタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "postalCode") // subject》postalCode[≤1]
            {
                rez = tagPostalCode();
                ret = (ret < rez) ? rez : ret;
                if (countPostalCode > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "postalCodeタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "streetAddress") // subject》streetAddress[≤1]
            {
                rez = tagStreetAddress();
                ret = (ret < rez) ? rez : ret;
                if (countStreetAddress > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "streetAddressタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "jurisdictionOfIncorporationCountryName") // subject》jurisdictionOfIncorporationCountryName[≤1]
            {
                rez = tagJurisdictionOfIncorporationCountryName();
                ret = (ret < rez) ? rez : ret;
                if (countJurisdictionOfIncorporationCountryName > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "jurisdictionOfIncorporationCountryNameタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "jurisdictionOfIncorporationStateOrProvinceName") // subject》jurisdictionOfIncorporationStateOrProvinceName[≤1]
            {
                rez = tagJurisdictionOfIncorporationStateOrProvinceName();
                ret = (ret < rez) ? rez : ret;
                if (countJurisdictionOfIncorporationStateOrProvinceName > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "jurisdictionOfIncorporationStateOrProvinceNameタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "jurisdictionOfIncorporationLocalityName") // subject》jurisdictionOfIncorporationLocalityName[≤1]
            {
                rez = tagJurisdictionOfIncorporationLocalityName();
                ret = (ret < rez) ? rez : ret;
                if (countJurisdictionOfIncorporationLocalityName > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "jurisdictionOfIncorporationLocalityNameタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "jurisdictionOfIncorporationNumber") // subject》jurisdictionOfIncorporationNumber[≤1]
            {
                rez = tagJurisdictionOfIncorporationNumber();
                ret = (ret < rez) ? rez : ret;
                if (countJurisdictionOfIncorporationNumber > 1)
                {
                    ret = (ret < 1102) ? 1102 : ret;
                    Module1.errorMessage(1102, "jurisdictionOfIncorporationNumberタグが二回以上指定されています。");
                }
            }
            else if (xds.getType() == "T" && xds.getElement() == "originalData") // subject》originalData（指定不可）
            {
                // originalData is not allowed inside subject, but it is still parsed so its tokens
                // are consumed and the loop resumes after it.
                ret = (ret < 1104) ? 1104 : ret;
                Module1.errorMessage(1104, "subjectタグの子要素にoriginalDataタグは指定できません。");
                rez = tagOriginalData();
                // Its own result is merged in case it is more severe than 1104.
                ret = (ret < rez) ? rez : ret;
            }
            else if (xds.getType() == "V")
            {
                // A stray text value directly inside subject is reported and skipped, and the loop
                // carries on with the next token.
                ret = (ret < 3101) ? 3101 : ret;
                Module1.errorMessage(3101, "subjectタグの子要素に指定できない記述があります。");
                Module1.errorMessage2(xds.getElement() + "は無効です。");
            }
            else if (xds.getType() == "T")
            {
                // An unknown start tag ends the subject parse without being stepped back, so the
                // closing subject tag and the required-child check are not reached on this path.
                ret = (ret < 3100) ? 3100 : ret;
                Module1.errorMessage(3100, "subjectタグの子要素に指定できないタグがあります。");
                Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                break;
            }
            else
            {
                // Reached by an end token whose name is not subject, or by an unknown token type.
                ret = (ret < 5005) ? 5005 : ret;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        // Leaving through a path other than the closing subject tag returns with the subject flag
        // in imCer still true.
        return ret;
    }

    // Issue》「subjectPublickeyInfo」タグ
    private int tagSubjectPublickeyInfo()
    {
        // subjectPublickeyInfo takes no value and no children here; only its position and
        // attributes are checked.
        int ret = 0;

        // 属性チェック
        if (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret = 3249;
            Module1.errorMessage(3249, "subjectPublickeyInfoタグに属性は指定できません。");
        }

        // 順番チェック
        if (countVersion == 0 || countSirialNumber == 0 || countSignatureAlgorithm == 0 || countIssuer == 0 || countValidity == 0 || countSubject == 0 || countExtensions != 0)
        {
            // Needs every section up to and including subject before it, and no extensions yet.
            ret = (ret < 1018) ? 1018 : ret;
            Module1.errorMessage(1018, "subjectPublickeyInfoタグの順番が間違っています。");
        }

        // Raising this counter makes any later subject element fail its own order check with 1018.
        countSubjectPublickeyInfo++;
        // Only a false flag is stacked here, once, when the element opens.
        imCer.stackElementFlag("subjectPublickeyInfo", false);

        while (xds.nextElement())
        {
            if (xds.getType() == "E")
            {
                // The normal exit, on the matching closing tag.
                if (xds.getElement() == "subjectPublickeyInfo") break;
            }
            if (xds.getType() == "V")
            {
                // Text inside the element is reported and skipped, and the loop continues.
                ret = (ret < 3241) ? 3241 : ret;
                Module1.errorMessage(3241, "subjectPublickeyInfoタグの子要素に指定できない記述があります。");
                Module1.errorMessage2(xds.getElement() + "は無効です。");
            }
            else if (xds.getType() == "T")
            {
                // Any start tag ends the element without an error and is stepped back over so the
                // caller reads it next.
                xds.backElement();
                break;
            }
            else
            {
                // An end token for another element, or an unknown type, ends the parse with 5005.
                ret = (ret < 5005) ? 5005 : ret;
                Module1.errorMessage(5005, "タグの解析ができません。");
                Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                break;
            }
        }

        // 0 means correct order, no attributes and no text inside.
        return ret;
    }

    #endregion
}
