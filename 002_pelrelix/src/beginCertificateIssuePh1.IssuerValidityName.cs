/*
 * Parses the issuer tag, the validity tag with its notBefore and notAfter children, and five name
 * tags of a certificate description read through xds. Each value is checked against earlier input
 * and stored data, and accepted values are pushed into imCer and fds. Each tag method reads
 * elements until the "E" entry carrying its own tag name, reports every problem through
 * Module1.errorMessage as it goes, and returns the highest error code it raised (0 when none). The
 * methods share the class's count fields, which enforce tag order, and its value fields. tagIssuer
 * loads the chosen authority's period and algorithm, and tagValidity sets valueTimeDiff before
 * calling tagNotBefore and tagNotAfter, which compare their dates with what tagIssuer saved.
 */
using System;
using System.Collections; //コレクションクラス
using System.Diagnostics; //トレース
using System.Text; //StringBuilderクラス
using System.IO; //ストリーム
using System.Reflection; //リフレクションクラス

using System.Security.Cryptography; //RSA暗号

using System.Data; //データテーブル

    internal partial class beginCertificateIssuePh1 : IDisposable
    {

        /// <summary>
        /// Handles the issuer tag, whose single value is either mySelf or the serial number of an
        /// authority held in fds. A chosen authority must be a CA, valid at this moment, not marked
        /// in "rc", and signing with the same hash as valueSignatureAlgorithm. For example, with
        /// format="hex" the value 1A is read as 26 and searched for in fds.getSerialNumberList().
        /// </summary>
        private int tagIssuer()
        {
            // Every failure below keeps the larger of the current and new code, so the result is
            // the highest code raised, not the first or last one.
            int error = 0;
            // Counts values seen, valid or not: 0 at the end tag means the tag was empty, and
            // above 1 means the value was repeated.
            int count2 = 0; //認証局指定の個数
            // True only for the exact attribute pair format="hex"; it switches serial parsing to
            // base 16 and makes mySelf invalid.
            bool error2 = false;

            //属性
            if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
            {
                error2 = false;
            }
            else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "hex"))
            {
                error2 = true;
            }
            else
            {
                // Any other attribute raises 3069, but parsing continues in decimal.
                error2 = false;
                error = 3069;
                Module1.errorMessage(3069, "issuerタグの属性に間違いがあります。");
            }

            //順番チェック
            if (countVersion == 0 || countSirialNumber == 0 || countSignatureAlgorithm == 0 || countValidity != 0 || countSubject != 0 || countSubjectPublickeyInfo != 0 || countExtensions != 0) { error = (error < 1018) ? 1018 : error; Module1.errorMessage(1018, "issuerタグの順番が間違っています。"); }

            //取得処理
            countIssuer += 1;
            // An "E" entry naming issuer ends the loop normally, and a "V" entry is the value. Any
            // other entry ends the loop with an error.
            while (xds.nextElement())
            {
                if (xds.getType() == "E" && xds.getElement() == "issuer")
                {
                    // An end tag before any value means the tag was empty, code 1063.
                    if (count2 == 0) { error = (error < 1063) ? 1063 : error; Module1.errorMessage(1063, "issuerタグの子要素が指定されていません。"); }
                    break;
                }
                else if (xds.getType() == "V")
                {
                    //自分が認証局になる場合の指定
                    if (xds.getElement() == "mySelf")
                    {
                        // mySelf stores 0 as the issuer. tagNotBefore and tagNotAfter only compare
                        // with the authority's period when valueIssuer is above 0, so they skip
                        // that check here.
                        valueIssuer = 0;
                        imCer.stackElementInt64("issuer", 0);
                        fds.stackElementInt64("is", 0);

                        // mySelf is still stored when the hex format was requested, but that
                        // combination raises 3061.
                        if (error2) { error = (error < 3061) ? 3061 : error; Module1.errorMessage(3061, "issuerタグの子要素に指定できない文字がありました。"); Module1.errorMessage2(xds.getElement() + "は無効です。"); ; }
                    }
                    else
                    {
                        // The try covers the whole lookup. A failure in number parsing, or in any
                        // call or date conversion inside it, is therefore reported as 3061 by the
                        // catch below.
                        try
                        {
                            //認証局指定
                            long value = (error2) ? Convert.ToInt64(xds.getElement(), 16) : Convert.ToInt64(xds.getElement());
                            // Zero and negative numbers are refused. In hex, FFFFFFFFFFFFFFFF
                            // converts to -1 and is refused here as well.
                            if (value > 0)
                            {
                                //認証局の存在チェック
                                bool check = false;
                                // Linear search through the serial numbers known to fds; a null
                                // list counts as not found.
                                long[] serialNumbers = fds.getSerialNumberList();
                                if (serialNumbers != null)
                                {
                                    for (int i = 0; i < serialNumbers.Length; i++)
                                    {
                                        if (serialNumbers[i] == value)
                                        {
                                            check = true;
                                            break;
                                        }
                                    }
                                    serialNumbers = null;
                                }

                                //認証局ありチェック
                                if (check)
                                {
                                    //認証局情報取得
                                    valueIssuer = value;
                                    // The issuer is recorded as soon as the serial exists, before
                                    // the CA, key usage, period, revocation and algorithm checks.
                                    // An authority that fails those checks is therefore still
                                    // stored in valueIssuer, imCer and fds.
                                    imCer.stackElementInt64("issuer", value);
                                    fds.stackElementInt64("is", valueIssuer);
                                    // Only an exact "CA" in the "be" entry passes, and then the
                                    // "bp" entry is cast to int into valueAuthPathlen. Any other
                                    // text raises 1630 and leaves valueAuthPathlen unchanged.
                                    if (fds.getString(value, "be") == "CA") //認証局
                                    {
                                        //パス長制限の取得
                                        valueAuthPathlen = (int)fds.getInt64(value, "bp");
                                    }
                                    else
                                    {
                                        error = (error < 1630) ? 1630 : error;
                                        Module1.errorMessage(1630, "issuerタグで指定された番号は認証局ではありません。");
                                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                                    }

                                    // keyCertSign and cRLSign are found by substring search in the
                                    // "ku" text, so any text containing them passes. The "k-"
                                    // entry decides how severe a missing one is.
                                    string ke_u = fds.getString(value, "ku");
                                    string ke_minus = fds.getString(value, "k-");
                                    if (string.IsNullOrEmpty(ke_u) || ke_u.IndexOf("keyCertSign") < 0)
                                    {
                                        // A missing keyCertSign raises 1631 only when "k-" is
                                        // exactly critical. Otherwise the same code is printed as
                                        // a warning and error is not changed.
                                        if (!string.IsNullOrEmpty(ke_minus) && ke_minus == "critical")
                                        {
                                            error = (error < 1631) ? 1631 : error;
                                            Module1.errorMessage(1631, "issuerタグで指定された認証局は keyCertSign がありません。");
                                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                                        }
                                        else
                                        {
                                            Module1.errorMessage(1631, "警告：issuerタグで指定された認証局は keyCertSign がありません。");
                                            Module1.errorMessage2("criticalが指定されていないのでこのまま継続します。");
                                        }
                                    }
                                    // A missing cRLSign never changes error; both branches only
                                    // print warning 1632, each with a different second line.
                                    if (string.IsNullOrEmpty(ke_u) || ke_u.IndexOf("cRLSign") < 0)
                                    {
                                        if (!string.IsNullOrEmpty(ke_minus) && ke_minus == "critical")
                                        {
                                            Module1.errorMessage(1632, "警告：issuerタグで指定された認証局は cRLSign がありません。");
                                            Module1.errorMessage2("CRLによる証明書の失効ができません。");
                                        }
                                        else
                                        {
                                            Module1.errorMessage(1632, "警告：issuerタグで指定された認証局は cRLSign がありません。");
                                            Module1.errorMessage2("criticalが指定されていないのでこのまま継続します。");
                                        }
                                    }

                                    // The authority's "nb" and "na" texts are parsed with
                                    // Convert.ToDateTime. When its "nt" entry is JST, both are
                                    // moved back 9 hours, so a stored 09:00 becomes 00:00 before
                                    // the comparison with DateTime.Now.
                                    DateTime dt2 = Convert.ToDateTime(fds.getString(value, "nb"));
                                    DateTime dt1 = Convert.ToDateTime(fds.getString(value, "na"));
                                    string time_diff = fds.getString(value, "nt");
                                    if (!string.IsNullOrEmpty(time_diff) && time_diff == "JST") { dt2 = dt2.AddHours(-9); dt1 = dt1.AddHours(-9); }
                                    DateTime dt3 = DateTime.Now;
                                    // The authority must be valid now, with both bounds included.
                                    // Only then are its limits saved as ToBinary longs for
                                    // tagNotBefore and tagNotAfter. Otherwise 1633 is raised and
                                    // any limits saved earlier stay as they were.
                                    if (dt2 <= dt3 && DateTime.Now <= dt1) //現在のみ許可する
                                    {
                                        // These longs are later compared directly with the
                                        // ToBinary form of the certificate's own dates.
                                        valueAuthNotBefore = dt2.ToBinary();
                                        valueAuthNotAfter = dt1.ToBinary();
                                    }
                                    else
                                    {
                                        error = (error < 1633) ? 1633 : error;
                                        Module1.errorMessage(1633, "issuerタグで指定された認証局は有効期間外です。");
                                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                                    }

                                    //単純な失効チェック
                                    if (string.IsNullOrEmpty(fds.getString(value, "rc")) == false)
                                    {
                                        // Any non-empty "rc" text counts as revoked, whatever it
                                        // holds.
                                        error = (error < 1634) ? 1634 : error;
                                        Module1.errorMessage(1634, "issuerタグで指定された認証局は失効しています。");
                                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                                    }

                                    // Each hash name maps to a number that must equal
                                    // valueSignatureAlgorithm: SHA-1 is 1, SHA-256 is 2, SHA-384
                                    // is 3, SHA-224 is 4 and SHA-512 is 5. On a match,
                                    // valueAuthSignaAlgorithm takes that number, and on a mismatch
                                    // 1636 is raised. Any other name leaves
                                    // valueAuthSignaAlgorithm unchanged and raises nothing.
                                    string algorm = fds.getString(value, "sg");
                                    if (algorm == "SHA-1")
                                    {
                                        if (valueSignatureAlgorithm == 1) { valueAuthSignaAlgorithm = 1; }
                                        else
                                        {
                                            error = (error < 1636) ? 1636 : error;
                                            Module1.errorMessage(1636, "issuerタグで指定された認証局と署名アルゴリズムが異なります。");
                                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                                        }
                                    }
                                    else if (algorm == "SHA-256")
                                    {
                                        if (valueSignatureAlgorithm == 2) { valueAuthSignaAlgorithm = 2; }
                                        else
                                        {
                                            error = (error < 1636) ? 1636 : error;
                                            Module1.errorMessage(1636, "issuerタグで指定された認証局と署名アルゴリズムが異なります。");
                                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                                        }
                                    }
                                    else if (algorm == "SHA-384")
                                    {
                                        if (valueSignatureAlgorithm == 3) { valueAuthSignaAlgorithm = 3; }
                                        else
                                        {
                                            error = (error < 1636) ? 1636 : error;
                                            Module1.errorMessage(1636, "issuerタグで指定された認証局と署名アルゴリズムが異なります。");
                                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                                        }
                                    }
                                    else if (algorm == "SHA-224")
                                    {
                                        if (valueSignatureAlgorithm == 4) { valueAuthSignaAlgorithm = 4; }
                                        else
                                        {
                                            error = (error < 1636) ? 1636 : error;
                                            Module1.errorMessage(1636, "issuerタグで指定された認証局と署名アルゴリズムが異なります。");
                                            Module1.errorMessage2(xds.getElement() + "は無効です。"); ;
                                        }
                                    }
                                    else if (algorm == "SHA-512")
                                    {
                                        if (valueSignatureAlgorithm == 5) { valueAuthSignaAlgorithm = 5; }
                                        else
                                        {
                                            error = (error < 1636) ? 1636 : error;
                                            Module1.errorMessage(1636, "issuerタグで指定された認証局と署名アルゴリズムが異なります。");
                                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                                        }
                                    }
                                }
                                else
                                {
                                    // A positive serial not held in fds leaves valueIssuer
                                    // untouched and raises 3061.
                                    error = (error < 3061) ? 3061 : error;
                                    Module1.errorMessage(3061, "issuerタグで指定された認証局が見つかりませんでした。");
                                    Module1.errorMessage2(xds.getElement() + "は無効です。"); ;
                                }
                            }
                            else
                            {
                                error = (error < 3061) ? 3061 : error;
                                // For example, 0 or -5 in decimal ends here.
                                Module1.errorMessage(3061, "issuerタグの子要素には正の整数値を指定してください。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。"); ;
                            }
                        }
                        catch (Exception e)
                        {
                            // Reached when Convert.ToInt64 rejects the text (not a number in the
                            // chosen base, or out of the Int64 range) or when anything later in
                            // the try throws. The exception text is printed only when silent mode
                            // is off.
                            error = (error < 3061) ? 3061 : error;
                            Module1.errorMessage(3061, "issuerタグの子要素には認証局のシリアル番号を指定してください。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。"); ;
                            if (!Module1.silentMode) Console.WriteLine(e.Message);
                        }
                    }
                }
                else
                {
                    // A "T" entry means another tag started before issuer closed, so 3060 is
                    // raised and backElement is called before leaving. Any other type cannot be
                    // parsed and raises 5005. Neither case increments count2.
                    if (xds.getType() == "T") { error = (error < 3060) ? 3060 : error; Module1.errorMessage(3060, "issuerタグが閉じていません。"); xds.backElement(); }
                    else { error = (error < 5005) ? 5005 : error; Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); }
                    break;
                }

                //回数チェック
                count2 += 1;
                // count2 grows for every value, valid or not. A second value raises 1062 and is
                // still fully processed, so its checks run again and valueIssuer can change.
                if (count2 > 1)
                {
                    error = (error < 1062) ? 1062 : error;
                    Module1.errorMessage(1062, "issuerタグの子要素が二回以上指定されています。");
                }
            }

            // The highest code raised. 0 means no error, though warnings may have been printed.
            return error;
        }


        /// <summary>
        /// Reads the single notBefore date, shifts it by valueTimeDiff hours and stores it in
        /// valueNotBefore as a ToBinary long. When a numbered authority was chosen, the date must
        /// not be earlier than the authority's start. imCer and fds receive the raw text, not the
        /// shifted time.
        /// </summary>
        private int tagNotBefore()
        {
            int error = 0;
            int count2 = 0; //指定回数

            //属性
            error = (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) ? 3089 : 0;
            // Any attribute name or value raises 3089. The assignment above replaces error, which
            // is still 0 at that point.
            if (error == 3089) { Module1.errorMessage(3089, "notBeforeタグに属性は指定できません。"); }

            //取得処理
            countNotBefore += 1;
            // The loop has the same shape as tagIssuer's: the notBefore end tag closes it, a value
            // is parsed, and anything else ends it with an error.
            while (xds.nextElement())
            {
                if (xds.getType() == "E" && xds.getElement() == "notBefore")
                {
                    // An end tag before any value raises 1083.
                    if (count2 == 0) { error = (error < 1083) ? 1083 : error; Module1.errorMessage(1083, "notBeforeタグの子要素が指定されていません。"); }
                    break;
                }

                else if (xds.getType() == "V")
                {
                    try
                    {
                        DateTime dt = Convert.ToDateTime(xds.getElement());
                        // valueTimeDiff is set by tagValidity and is -9 for JST, so 09:00 given in
                        // JST becomes 00:00. It must be set before this runs, which holds when
                        // notBefore is reached through tagValidity.
                        dt = dt.AddHours(valueTimeDiff);
                        valueNotBefore = dt.ToBinary();
                        // mySelf (valueIssuer 0) skips this check. The comparison is between two
                        // ToBinary longs, with the authority's start taken from tagIssuer.
                        if (valueIssuer > 0 && valueNotBefore < valueAuthNotBefore)
                        {
                            error = (error < 1084) ? 1084 : error;
                            Module1.errorMessage(1084, "notBeforeタグの日時が認証局より前になっています。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。"); ;
                        }
                        // Only reached when the date parsed. A failed parse stores nothing and
                        // goes to the catch, which raises 3081 and prints the exception text.
                        imCer.stackElementString("notBefore", xds.getElement());
                        fds.stackElementString("nb", xds.getElement());
                    }
                    catch (Exception e)
                    {
                        error = (error < 3081) ? 3081 : error;
                        Module1.errorMessage(3081, "notBeforeタグの子要素には日時を指定してください。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。"); ;
                        Module1.errorMessage2(e.Message); ;
                    }
                }
                else
                {
                    // A "T" entry means notBefore was not closed (3080), and backElement is called
                    // before leaving. Any other type raises 5005.
                    if (xds.getType() == "T") { error = (error < 3080) ? 3080 : error; Module1.errorMessage(3080, "notBeforeタグが閉じていません。"); xds.backElement(); }
                    else { error = (error < 5005) ? 5005 : error; Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); }
                    break;
                }

                //回数チェック
                count2 += 1;
                // A second date raises 1082 but still overwrites valueNotBefore and is stacked
                // again.
                if (count2 > 1)
                {
                    error = (error < 1082) ? 1082 : error;
                    Module1.errorMessage(1082, "notBeforeタグの子要素が二回以上指定されています。");
                }
            }

            return error;
        }



        /// <summary>
        /// Follows the same flow as tagNotBefore for notAfter. It also requires that notBefore has
        /// already been read, that the date does not pass the authority's end, and that the date is
        /// not already in the past.
        /// </summary>
        private int tagNotAfter()
        {
            int error = 0;
            int count2 = 0; //指定回数

            //属性
            error = (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) ? 3099 : 0;
            // Any attribute name or value raises 3099.
            if (error == 3099) { Module1.errorMessage(3099, "notAfterタグに属性は指定できません。"); }

            //順番チェック
            if (countNotBefore == 0) { error = (error < 1018) ? 1018 : error; Module1.errorMessage(1018, "notBefore,notAfterタグの順番が間違っています。"); }

            //取得処理
            countNotAfter += 1;
            while (xds.nextElement())
            {
                // An end tag before any value raises 1093.
                if (xds.getType() == "E" && xds.getElement() == "notAfter")
                {
                    if (count2 == 0) { error = (error < 1093) ? 1093 : error; Module1.errorMessage(1093, "notAfterタグの子要素が指定されていません。"); }
                    break;
                }
                else if (xds.getType() == "V")
                {
                    try
                    {
                        DateTime dt = Convert.ToDateTime(xds.getElement());
                        // The same valueTimeDiff shift as in tagNotBefore, so both dates share one
                        // zone before they are compared in tagValidity.
                        dt = dt.AddHours(valueTimeDiff);
                        valueNotAfter = dt.ToBinary();
                        // Compared with valueAuthNotAfter, which tagIssuer saved. mySelf skips
                        // this check.
                        if (valueIssuer > 0 && valueNotAfter > valueAuthNotAfter)
                        {
                            error = (error < 1094) ? 1094 : error;
                            Module1.errorMessage(1094, "notAfterタグの日時が認証局より後になっています。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。"); ;
                        }

                        //現在時刻より前はだめ
                        DateTime dt2 = DateTime.Now;
                        // The shifted time is compared with local DateTime.Now. A past date raises
                        // 3091 but is still stored below.
                        if (dt < dt2) { error = (error < 3091) ? 3091 : error; Module1.errorMessage(3091, "notAfterタグの日時が現在時刻より前になっています。"); Module1.errorMessage2(xds.getElement() + "は無効です。"); ; }

                        imCer.stackElementString("notAfter", xds.getElement());
                        fds.stackElementString("na", xds.getElement());
                    }
                    catch (Exception e)
                    {
                        // A parse failure reuses 3091, the same code as a past date, so the code
                        // alone does not tell the two cases apart.
                        error = (error < 3091) ? 3091 : error;
                        Module1.errorMessage(3091, "notAfterタグの子要素には日時を指定してください。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。"); ;
                        Module1.errorMessage2(e.Message); ;
                    }
                }
                else
                {
                    // A "T" entry means notAfter was not closed (3090), and backElement is called
                    // before leaving. Any other type raises 5005.
                    if (xds.getType() == "T") { error = (error < 3090) ? 3090 : error; Module1.errorMessage(3090, "notAfterタグが閉じていません。"); xds.backElement(); }
                    else { error = (error < 5005) ? 5005 : error; Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); }
                    break;
                }

                //回数チェック
                count2 += 1;
                // A second date raises 1092 and overwrites valueNotAfter.
                if (count2 > 1)
                {
                    error = (error < 1092) ? 1092 : error;
                    Module1.errorMessage(1092, "notAfterタグの子要素が二回以上指定されています。");
                }
            }

            return error;
        }


        /// <summary>
        /// Reads the validity tag's timezone attribute, then dispatches its notBefore and notAfter
        /// child tags. At its end tag it checks that both children appeared and, when each appeared
        /// once, that notBefore is strictly earlier than notAfter. The returned code is the highest
        /// of its own codes and those of the child methods.
        /// </summary>
        private int tagValidity()
        {
            int error = 0;

            //属性
            if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
            {
                // No attribute means GMT with no shift. Unlike the explicit GMT case, nothing is
                // pushed to fds under "nt".
                valueTimeDiff = 0;
                imCer.stackElementString("validity", "GMT");
            }
            else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "JST"))
            {
                // JST sets a -9 hour shift that tagNotBefore and tagNotAfter add to every date
                // they parse, and JST is recorded in fds under "nt". tagIssuer reads the same key
                // from a stored authority to move its dates back by 9 hours.
                valueTimeDiff = -9;
                imCer.stackElementString("validity", "JST");
                fds.stackElementString("nt", "JST");
            } //JST
            else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "GMT"))
            {
                valueTimeDiff = 0;
                imCer.stackElementString("validity", "GMT");
                fds.stackElementString("nt", "GMT");
            } //GMT
            else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "UTC"))
            {
                valueTimeDiff = 0;
                imCer.stackElementString("validity", "UTC");
                fds.stackElementString("nt", "UTC");
            } //UTC
            else
            {
                // An unknown attribute falls back to no shift and raises 3079, and parsing
                // continues.
                valueTimeDiff = 0;
                error = 3079;
                Module1.errorMessage(3079, "validityタグの属性に間違いがあります。");
            }

            //順番チェック
            if (countVersion == 0 || countSirialNumber == 0 || countSignatureAlgorithm == 0 || countIssuer == 0 || countSubject != 0 || countSubjectPublickeyInfo != 0 || countExtensions != 0) { error = (error < 1018) ? 1018 : error; Module1.errorMessage(1018, "validityタグの順番が間違っています。"); }

            //取得処理
            countValidity += 1;
            // The do-while reads one element per pass. A child tag is handed to its own method,
            // which reads through that child's end tag, and the validity end tag closes the block.
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "validity")
                    {
                        // Both children must appear. The order check runs only when each appears
                        // exactly once; repeats are reported as 1072 instead. For example, a
                        // notBefore and a notAfter both at 10:00 give equal longs and raise 1108.
                        if (countNotBefore >= 1 && countNotAfter >= 1)
                        {
                            if (countNotBefore == 1 && countNotAfter == 1 && valueNotBefore >= valueNotAfter)
                            {
                                error = (error < 1108) ? 1108 : error;
                                Module1.errorMessage(1108, "notAfterよりnotBeforeが後になっています。");
                            }
                        }
                        else
                        {
                            error = (error < 1073) ? 1073 : error;
                            Module1.errorMessage(1073, "validityタグの子要素に不足があります。");
                            Module1.errorMessage2("notBefore,notAfterタグは必須です。"); ;
                        }
                        // Reached at the validity end tag whether or not errors were raised above.
                        imCer.stackElementFlag("validity", false);
                        break;
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "notBefore")
                    {
                        // The child's code is merged by taking the larger value. A second
                        // notBefore tag is also reported here as 1072, on top of the child's own
                        // checks.
                        int result = tagNotBefore();
                        error = (error >= result) ? error : result;
                        if (countNotBefore > 1) { error = (error < 1072) ? 1072 : error; Module1.errorMessage(1072, "notBeforeタグが二回以上指定されています。"); }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "notAfter")
                    {
                        // Same merge for notAfter; tagNotAfter itself raises 1018 if no notBefore
                        // came first.
                        int result = tagNotAfter();
                        error = (error >= result) ? error : result;
                        if (countNotAfter > 1) { error = (error < 1072) ? 1072 : error; Module1.errorMessage(1072, "notAfterタグが二回以上指定されています。"); }
                    }
                    else if (xds.getType() == "V")
                    {
                        // A bare value directly inside validity raises 3071.
                        error = (error < 3071) ? 3071 : error; Module1.errorMessage(3071, "validityタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。"); ;
                        xds.nextElement();
                    }
                    else if (xds.getType() == "T") { error = (error < 3070) ? 3070 : error; Module1.errorMessage(3070, "validityタグの子要素に指定できないタグがあります。"); Module1.errorMessage2(xds.getElement() + "タグは指定できません。"); break; }
                    else { error = (error < 5005) ? 5005 : error; Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }

                } while (xds.nextElement());
            }

            return error;
        }


        /// <summary>
        /// Reads one countryName value and pushes it to imCer and to fds under "C_". It reports an
        /// attribute (3119), an empty tag (1113), a repeated value (1112), an unclosed tag (3110)
        /// or an entry that cannot be parsed (5005).
        /// </summary>
        private int tagCountryName()
        {
            int error = 0;
            int count2 = 0; //指定回数

            //属性
            error = (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) ? 3119 : 0;
            if (error == 3119) { Module1.errorMessage(3119, "countryNameタグに属性は指定できません。"); }

            //取得処理
            countCountryName += 1;
            if (xds.nextElement())
            {
                do
                {
                    // An end tag with no value before it raises 1113.
                    if (xds.getType() == "E" && xds.getElement() == "countryName")
                    {
                        if (count2 == 0) { error = (error < 1113) ? 1113 : error; Module1.errorMessage(1113, "countryNameタグの子要素が指定されていません。"); }
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // Each value is stacked before the repeat check, so a second value is also
                        // stored before 1112 is raised.
                        imCer.stackElementString("countryName", xds.getElement());
                        fds.stackElementString("C_", xds.getElement());
                        count2 += 1;
                        if (count2 > 1) { error = (error < 1112) ? 1112 : error; Module1.errorMessage(1112, "countryNameタグの子要素が二回以上指定されています。"); }
                    }
                    else if (xds.getType() == "T") { error = (error < 3110) ? 3110 : error; Module1.errorMessage(3110, "countryNameタグが閉じていません。"); xds.backElement(); break; }
                    else { error = (error < 5005) ? 5005 : error; Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
                } while (xds.nextElement());
            }

            return error;
        }


        /// <summary>
        /// Same pattern as tagCountryName for stateOrProvinceName, with fds key "S_" and codes
        /// 3129, 1123, 1122 and 3120.
        /// </summary>
        private int tagStateOrProvinceName()
        {
            int error = 0;
            int count2 = 0; //指定回数

            //属性
            error = (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) ? 3129 : 0;
            if (error == 3129) { Module1.errorMessage(3129, "stateOrProvinceNameタグに属性は指定できません。"); }

            //取得処理
            countStateOrProvinceName += 1;
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "stateOrProvinceName")
                    {
                        if (count2 == 0) { error = (error < 1123) ? 1123 : error; Module1.errorMessage(1123, "stateOrProvinceNameタグの子要素が指定されていません。"); }
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // Values are stacked before the repeat check, so a second value is stored
                        // as well.
                        imCer.stackElementString("stateOrProvinceName", xds.getElement());
                        fds.stackElementString("S_", xds.getElement());
                        count2 += 1;
                        if (count2 > 1) { error = (error < 1122) ? 1122 : error; Module1.errorMessage(1122, "stateOrProvinceNameタグの子要素が二回以上指定されています。"); }
                    }
                    else if (xds.getType() == "T") { error = (error < 3120) ? 3120 : error; Module1.errorMessage(3120, "stateOrProvinceNameタグが閉じていません。"); xds.backElement(); break; }
                    else { error = (error < 5005) ? 5005 : error; Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
                } while (xds.nextElement());
            }

            return error;
        }


        /// <summary>
        /// Same pattern as tagCountryName for localityName, with fds key "L_" and codes 3139, 1133,
        /// 1132 and 3130.
        /// </summary>
        private int tagLocalityName()
        {
            int error = 0;
            int count2 = 0; //指定回数

            //属性
            error = (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) ? 3139 : 0;
            if (error == 3139) { Module1.errorMessage(3139, "localityNameタグに属性は指定できません。"); }

            //取得処理
            countLocalityName += 1;
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "localityName")
                    {
                        if (count2 == 0) { error = (error < 1133) ? 1133 : error; Module1.errorMessage(1133, "localityNameタグの子要素が指定されていません。"); }
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // Values are stacked before the repeat check, so a second value is stored
                        // as well.
                        imCer.stackElementString("localityName", xds.getElement());
                        fds.stackElementString("L_", xds.getElement());
                        count2 += 1;
                        if (count2 > 1) { error = (error < 1132) ? 1132 : error; Module1.errorMessage(1132, "localityNameタグの子要素が二回以上指定されています。"); }
                    }
                    else if (xds.getType() == "T") { error = (error < 3130) ? 3130 : error; Module1.errorMessage(3130, "localityNameタグが閉じていません。"); xds.backElement(); break; }
                    else { error = (error < 5005) ? 5005 : error; Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
                } while (xds.nextElement());
            }

            return error;
        }


        /// <summary>
        /// Same pattern as tagCountryName for organizationName, with fds key "O_" and codes 3149,
        /// 1143, 1142 and 3140.
        /// </summary>
        private int tagOrganizationName()
        {
            int error = 0;
            int count2 = 0; //指定回数

            //属性
            error = (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) ? 3149 : 0;
            if (error == 3149) { Module1.errorMessage(3149, "organizationNameタグに属性は指定できません。"); }

            //取得処理
            countOrganizationName += 1;
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "organizationName")
                    {
                        if (count2 == 0) { error = (error < 1143) ? 1143 : error; Module1.errorMessage(1143, "organizationNameタグの子要素が指定されていません。"); }
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // Values are stacked before the repeat check, so a second value is stored
                        // as well.
                        imCer.stackElementString("organizationName", xds.getElement());
                        fds.stackElementString("O_", xds.getElement());
                        count2 += 1;
                        if (count2 > 1) { error = (error < 1142) ? 1142 : error; Module1.errorMessage(1142, "organizationNameタグの子要素が二回以上指定されています。"); }
                    }
                    else if (xds.getType() == "T") { error = (error < 3140) ? 3140 : error; Module1.errorMessage(3140, "organizationNameタグが閉じていません。"); xds.backElement(); break; }
                    else { error = (error < 5005) ? 5005 : error; Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
                } while (xds.nextElement());
            }

            return error;
        }


        /// <summary>
        /// Same pattern as tagCountryName for organizationUnitName, with fds key "OU" and codes
        /// 3159, 1153, 1152 and 3150.
        /// </summary>
        private int tagOrganizationUnitName()
        {
            int error = 0;
            int count2 = 0; //指定回数

            //属性
            error = (!string.IsNullOrEmpty(xds.getAttribute()) || !string.IsNullOrEmpty(xds.getAttrValue())) ? 3159 : 0;
            if (error == 3159) { Module1.errorMessage(3159, "organizationUnitNameタグに属性は指定できません。"); }

            //取得処理
            countOrganizationUnitName += 1;
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "organizationUnitName")
                    {
                        if (count2 == 0) { error = (error < 1153) ? 1153 : error; Module1.errorMessage(1153, "organizationUnitNameタグの子要素が指定されていません。"); }
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // Values are stacked before the repeat check, so a second value is stored
                        // as well.
                        imCer.stackElementString("organizationUnitName", xds.getElement());
                        fds.stackElementString("OU", xds.getElement());
                        count2 += 1;
                        if (count2 > 1) { error = (error < 1152) ? 1152 : error; Module1.errorMessage(1152, "organizationUnitNameタグの子要素が二回以上指定されています。"); }
                    }
                    else if (xds.getType() == "T") { error = (error < 3150) ? 3150 : error; Module1.errorMessage(3150, "organizationUnitNameタグが閉じていません。"); xds.backElement(); break; }
                    else { error = (error < 5005) ? 5005 : error; Module1.errorMessage(5005, "タグの解析ができません。"); Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。"); break; }
                } while (xds.nextElement());
            }

            return error;
        }



    }
