/*
 * Checks and records the subjectKeyIdentifier element and its subjectKeyHash child. It reads
 * tokens from the xds stream, stores the accepted settings in imCer and fds, reports each problem
 * through Module1.errorMessage/errorMessage2, and returns the highest error code it saw.
 * tagSubjectKeyIdentifier picks a branch from the element's attribute name and value. It then
 * walks tokens until the closing tag, and hands each subjectKeyHash start tag to
 * tagSubjectKeyHash, which reads up to its own closing tag. Both methods update the shared
 * counters countSubjectKeyIdentifier and countSubjectHash, and expect xds to be positioned on the
 * element's start tag when called.
 */
using System;
internal partial class beginCertificateIssuePh1 : IDisposable
{
    /*<xs:element name="subjectKeyIdentifier">공개키 설정-------------*/
    private int tagSubjectKeyIdentifier()
    {
        // Holds the largest code reported so far, and 0 means no problem. Most steps raise it with
        // a max test rather than overwriting it. For example, 1293 followed by a child returning
        // 3451 gives 3451, and a later 1292 leaves it at 3451.
        int warnFlag = 0;
        // Receives the code returned by tagSubjectKeyHash, so it can be merged into warnFlag with
        // the same max rule.
        int tmpFlag;
        // Counts the text values seen inside the file and base64 branches. It is used to spot an
        // empty element (n == 0) or, in the file branch, a repeated value (n > 1).
        int n = 0;

        /*<xs:attribute name="critical" default="non-critical">---------*/
        if (string.IsNullOrEmpty(xds.getAttribute())  &&  string.IsNullOrEmpty(xds.getAttrValue()))
        {
            // The occurrence counter is raised in every branch, including the attribute-error
            // branches, so each subjectKeyIdentifier start tag handled here is counted once.
            countSubjectKeyIdentifier++;
            // The same marker is pushed to imCer under the element name and to fds under the key
            // "s-". Any code that reads these stacks compares against these exact strings.
            imCer.stackElementString("subjectKeyIdentifier", "defualt");
            fds.stackElementString("s-", "defualt");

            /*하위 태그 탐색------------------*/
            if (xds.nextElement())
            {
                // The loop pattern is: read one token, classify it by getType() ("T" start tag,
                // "E" end tag, "V" text), and continue with nextElement() until a branch breaks.
                // If the stream runs out first, the loop just ends and the code gathered so far is
                // returned.
                do
                {
                    /*</subjectKeyIdentifier>----------------------9ok*/
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyIdentifier")
                    {
                        // countSubjectHash is a class field that tagSubjectKeyHash increments and
                        // this method never resets, so the test depends on its value when this
                        // element began. With 0 at the closing tag, code 1293 is reported because
                        // the required subjectKeyHash child was not seen.
                        if (countSubjectHash < 1)
                        {
                            warnFlag = (warnFlag < 1293) ? 1293 : warnFlag;
                            Module1.errorMessage(1293, "subjectKeyIdentifierタグの子要素に不足があります。");
                            Module1.errorMessage2("subjectKeyHashタグは必須です。");
                        }
                        // On a proper closing tag, imCer gets a false flag for the element before
                        // the loop stops. The three attribute-valid branches (none, critical,
                        // non-critical) do this, while the format and error branches do not.
                        imCer.stackElementFlag("subjectKeyIdentifier", false);
                        break;
                    }
                    /*잘못 된 문자열입니다. 이 태그에는 child 태그 만 들어간다.----------*/
                    else if (xds.getType() == "V")
                    {
                        // Text directly inside the element is reported as 3291, but there is no
                        // break, so the following tokens are still checked and further errors can
                        // be reported.
                        warnFlag = (warnFlag < 3291) ? 3291 : warnFlag;
                        Module1.errorMessage(3291, "subjectKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    /*<subjectKeyHash>---------------------------*/
                    else if (xds.getType() == "T"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        // tagSubjectKeyHash reads tokens up to </subjectKeyHash> or steps back one
                        // token. When this loop's while condition calls nextElement again, it
                        // continues from the token after the child.
                        tmpFlag = tagSubjectKeyHash();
                        warnFlag = (warnFlag < tmpFlag) ? tmpFlag : warnFlag;
                        // A second subjectKeyHash makes the counter 2, so 1292 is raised. The
                        // child is still fully handled by tagSubjectKeyHash first, so its values
                        // are stacked again.
                        if (countSubjectHash > 1)
                        {
                            warnFlag = (warnFlag < 1292) ? 1292 : warnFlag;
                            Module1.errorMessage(1292, "subjectKeyHashタグが二回以上指定されています。");
                        }
                    }
                    /*또다른 child 오류---------------*/
                    else if (xds.getType() == "T")
                    {
                        // Any other start tag ends the scan with 3290 and no backElement call. The
                        // unexpected tag has already been read when this method returns.
                        warnFlag = (warnFlag < 3290) ? 3290 : warnFlag;
                        Module1.errorMessage(3290, "subjectKeyIdentifierタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                        break;
                    }
                    else
                    {
                        // Any token that is not a matching end tag, text, or start tag is reported
                        // as 5005 with its text and type, and parsing stops.
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }

        }
        /*keyIdentifier로써 critical 속성이 있습니다------------------------------------------9ok*/
        else if (string.Equals(xds.getAttribute(), "critical") && string.Equals(xds.getAttrValue(), "critical"))
        {
            // The critical="critical" form is handled exactly like the no-attribute form. Only the
            // marker pushed to imCer and fds differs.
            countSubjectKeyIdentifier++;
            imCer.stackElementString("subjectKeyIdentifier", "critical");
            fds.stackElementString("s-", "critical");

            /*하위 태그 탐색------------------*/
            if (xds.nextElement())
            {
                do
                {
                    // Same closing-tag handling as the default branch: the hash child is required,
                    // and the imCer flag is cleared before leaving.
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyIdentifier")
                    {
                        if (countSubjectHash < 1)
                        {
                            warnFlag = (warnFlag < 1293) ? 1293 : warnFlag;
                            Module1.errorMessage(1293, "subjectKeyIdentifierタグの子要素に不足があります。");
                            Module1.errorMessage2("subjectKeyHashタグは必須です。");
                        }
                        imCer.stackElementFlag("subjectKeyIdentifier", false);
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        warnFlag = (warnFlag < 3291) ? 3291 : warnFlag;
                        Module1.errorMessage(3291, "subjectKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    /*<subjectKeyHash>-------------------------------*/
                    else if (xds.getType() == "T"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        // The child's own return code is merged first, then the duplicate test.
                        // For example, a second subjectKeyHash with method="SHA-384" yields
                        // max(1459, 1292) = 1459.
                        tmpFlag = tagSubjectKeyHash();
                        warnFlag = (warnFlag < tmpFlag) ? tmpFlag : warnFlag;
                        if (countSubjectHash > 1)
                        {
                            warnFlag = (warnFlag < 1292) ? 1292 : warnFlag;
                            Module1.errorMessage(1292, "subjectKeyHashタグが二回以上指定されています。");
                        }
                    }
                    /*또다른 child 오류---------------*/
                    else if (xds.getType() == "T")
                    {
                        warnFlag = (warnFlag < 3290) ? 3290 : warnFlag;
                        Module1.errorMessage(3290, "subjectKeyIdentifierタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                        break;
                    }
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        /*keyIdentifier로써 non-critical 속성이 있습니다------------------*/
        else if (string.Equals(xds.getAttribute(), "critical") && string.Equals(xds.getAttrValue(), "non-critical"))
        {
            // critical="non-critical" is accepted like the no-attribute case and pushes the
            // "non-critical" marker. The attribute-less form pushes a separate default marker
            // rather than this one.
            countSubjectKeyIdentifier++;
            imCer.stackElementString("subjectKeyIdentifier", "non-critical");
            fds.stackElementString("s-", "non-critical");

            /*하위 태그 탐색------------------*/
            if (xds.nextElement())
            {
                do
                {
                    // Closing-tag handling is identical to the other valid-attribute branches.
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyIdentifier")
                    {
                        if (countSubjectHash < 1)
                        {
                            warnFlag = (warnFlag < 1293) ? 1293 : warnFlag;
                            Module1.errorMessage(1293, "subjectKeyIdentifierタグの子要素に不足があります。");
                            Module1.errorMessage2("subjectKeyHashタグは必須です。");
                        }
                        imCer.stackElementFlag("subjectKeyIdentifier", false);
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        warnFlag = (warnFlag < 3291) ? 3291 : warnFlag;
                        Module1.errorMessage(3291, "subjectKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    /*<subjectKeyHash>---------------------------*/
                    else if (xds.getType() == "T"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        // Same delegation and duplicate check as in the other valid-attribute
                        // branches.
                        tmpFlag = tagSubjectKeyHash();
                        warnFlag = (warnFlag < tmpFlag) ? tmpFlag : warnFlag;
                        if (countSubjectHash > 1)
                        {
                            warnFlag = (warnFlag < 1292) ? 1292 : warnFlag;
                            Module1.errorMessage(1292, "subjectKeyHashタグが二回以上指定されています。");
                        }
                    }
                    /*또다른 child 오류---------------*/
                    else if (xds.getType() == "T")
                    {
                        warnFlag = (warnFlag < 3290) ? 3290 : warnFlag;
                        Module1.errorMessage(3290, "subjectKeyIdentifierタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                        break;
                    }
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        /*"format"으로 "file"이 왔습니다------------------*/
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "file"))
        {
            // The format attribute reports 1299 straight away. warnFlag is still 0 here, so plain
            // assignment equals the max rule. The element is still read, so its value is stacked
            // and later problems are reported too.
            warnFlag = 1299; Module1.errorMessage(1299, "subjectKeyIdentifierタグの属性に間違いがあります。");
            countSubjectKeyIdentifier++;
            if (xds.nextElement())
            {
                do
                {
                    /*</subjectkeyidentifier>-------------------*/
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyIdentifier")
                    {
                        // n is still 0 only if no text token came before the closing tag, which is
                        // reported as 3295.
                        if (n == 0)
                        {
                            warnFlag = (warnFlag < 3295) ? 3295 : warnFlag;
                            Module1.errorMessage(3295, "subjectKeyIdentifierタグの子要素が指定されていません。");
                        }
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        /*문자열에 대한 이진화------------------------*/
                        byte[] b1 = Module1.file2byte(xds.getElement());
                        // Module1.file2byte is given the element text. A null result is reported
                        // as 3296 with a request for a file name. A non-null result is checked for
                        // length next.
                        if (b1 != null)
                        {
                            // An empty byte array is reported as 3296 for an empty file, and
                            // nothing is stacked.
                            if (b1.Length != 0)
                            {
                                // imCer receives two entries, the format word then the file name.
                                // Readers of that stack must take them in this order.
                                imCer.stackElementString("subjectKeyIdentifier", "file"); //중간변수에 SubjectKeyIdentifier 형식 삽입
                                imCer.stackElementString("subjectKeyIdentifier", xds.getElement()); //중간변수에 파일 이름 삽입
                                // fds receives the format word and then the file's bytes under the
                                // key "sk", in that order.
                                fds.stackElementString("sk", "file");  fds.stackElementArray("sk", b1);
                            }
                            else {
                                warnFlag = (warnFlag < 3296) ? 3296 : warnFlag;
                                Module1.errorMessage(3296, "subjectKeyIdentifierタグので指定されたファイルが空になってます。");
                                Module1.errorMessage2(xds.getElement() + "は無効です。");
                            }
                        } else {
                            warnFlag = (warnFlag < 3296) ? 3296 : warnFlag;
                            Module1.errorMessage(3296, "subjectKeyIdentifierタグの子要素にはファイル名を指定してください。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                        }

                        // n is raised even when the file failed to load, so a bad value still
                        // counts toward the duplicate test.
                        n++;
                        // A second text token inside the element makes n 2 and adds 1292. Both
                        // values, if valid, have already been stacked.
                        if (n > 1) {
                            warnFlag = (warnFlag < 1292) ? 1292 : warnFlag;
                            Module1.errorMessage(1292, "subjectKeyIdentifierタグの子要素が二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T")
                    {
                        warnFlag = (warnFlag < 3290) ? 3290 : warnFlag;
                        Module1.errorMessage(3290, "subjectKeyIdentifierタグが閉じていません。");
                        // A start tag here means the element was not closed. backElement puts the
                        // tag back so the caller can read it again, and 3290 is reported.
                        xds.backElement();
                        break;
                    } else {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }

        }
        /*format으로 base64가 왔습니다------------------*/
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "base64"))
        {
            // The base64 format also reports 1299 immediately but still checks and stacks the
            // value.
            warnFlag = 1299; Module1.errorMessage(1299, "subjectKeyIdentifierタグの属性に間違いがあります。");
            countSubjectKeyIdentifier++;
            if (xds.nextElement())
            {
                do
                {
                    /*</subjectkeyidentifier>--------------------9*/
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyIdentifier")
                    {
                        // An element with no text before its closing tag is reported here as 1297,
                        // a different code from the file branch's 3295.
                        if (n == 0)
                        {
                            warnFlag = (warnFlag < 1297) ? 1297 : warnFlag;
                            Module1.errorMessage(1297, "subjectKeyIdentifierタグの子要素が指定されていません。");
                        }
                        break;
                    }
                    /*문자열에 대한 확인------------------------*/
                    else if (xds.getType() == "V")
                    {
                        // q starts true and turns false at the first character outside the allowed
                        // set, which ends the scan early.
                        bool q = true;
                        // Besides the base64 alphabet and '=' padding, space, newline and carriage
                        // return are allowed, so wrapped or indented text passes. For example,
                        // "QUJD\n" passes, while "QU*D" fails at '*'.
                        string base64 = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/= \n\r";

                        for (int i = 0;  i < xds.getElement().Length;  i++)
                        {
                            if (base64.IndexOf(xds.getElement()[i]) < 0) {
                                q = false;
                                break;
                            }
                        }

                        // Length > 0 rejects an empty text token even though the character loop
                        // would leave q true for it.
                        if (xds.getElement().Length > 0  &&  q == true)
                        {
                            imCer.stackElementString("subjectKeyIdentifier", "base64"); //중간변수에 SubjectKeyIdentifier 형식 삽입
                            imCer.stackElementString("subjectKeyIdentifier", xds.getElement());
                            // fds receives the bytes from Module1.base642byte, after only the
                            // character check above. A string made of allowed characters but of
                            // bad length or padding is handed on unchanged.
                            fds.stackElementString("sk", "base64"); fds.stackElementArray("sk", Module1.base642byte(xds.getElement()));
                        } else {
                            warnFlag = (warnFlag < 3298) ? 3298 : warnFlag;
                            Module1.errorMessage(3298, "subjectKeyIdentifierタグの子要素に指定できない文字がありました。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                        }

                        // n is counted for valid and invalid text alike. This branch uses it only
                        // for the empty-element test at the closing tag and does not check for
                        // duplicates.
                        n++;
                    }
                    /*<tag>가 나왔을 때 (str == tag)-----------------*/
                    else if (xds.getType() == "T")
                    {
                        // As in the file branch, an unexpected start tag is put back with
                        // backElement and reported as an unclosed element.
                        warnFlag = (warnFlag < 3290) ? 3290 : warnFlag;
                        Module1.errorMessage(3290, "subjectKeyIdentifierタグが閉じていません。");
                        xds.backElement();
                        break;
                    }
                    /*그외 에러*/
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }

        }
        /*format"으로 hex가 왔습니다---------------------*/
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "hex"))
        {
            // The hex format reports 1299 immediately and then validates and stacks the text like
            // the other format branches.
            warnFlag = 1299; Module1.errorMessage(1299, "subjectKeyIdentifierタグの属性に間違いがあります。");
            countSubjectKeyIdentifier++;
            if (xds.nextElement())
            {
                do
                {
                    /*</subjectkeyidentifier>---------------------*/
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyIdentifier")
                    {
                        // In this branch the closing tag tests countSubjectHash rather than n, so
                        // 1293 is reported when no subjectKeyHash has been counted.
                        if (countSubjectHash < 1)
                        {
                            warnFlag = (warnFlag < 1293) ? 1293 : warnFlag;
                            Module1.errorMessage(1293, "subjectKeyIdentifierタグの子要素に不足があります。");
                            Module1.errorMessage2("subjectKeyHashタグは必須です。");
                        }
                        break;
                    }
                    /*text가 있을 때 (obj == String)-----------------------*/
                    else if (xds.getType() == "V")
                    {
                        /*특정 문자인지 확인-------------*/
                        bool q = true;
                        // The allowed characters are hex digits in either case plus space, newline
                        // and carriage return. For example, "0a FF" passes, while "0g" stops the
                        // scan at 'g'.
                        string str = "0123456789abcdefABCDEF \n\r";

                        for (int i = 0;  i < xds.getElement().Length;  i++)
                        {
                            if (str.IndexOf(xds.getElement()[i]) < 0) {
                                q = false;
                                break;
                            }
                        }

                        // An empty text token or one with any other character gives 3298, and
                        // nothing is stacked for it.
                        if (xds.getElement().Length > 0  &&  q == true)
                        {
                            imCer.stackElementString("subjectKeyIdentifier", "hex"); //중간변수에 SubjectKeyIdentifier 형식 삽입
                            imCer.stackElementString("subjectKeyIdentifier", xds.getElement());
                            // fds receives the format word and the output of Module1.hex2byte for
                            // the raw text, which may still contain the allowed whitespace.
                            fds.stackElementString("sk", "hex");  fds.stackElementArray("sk", Module1.hex2byte(xds.getElement()));
                        } else {
                            warnFlag = (warnFlag < 3298) ? 3298 : warnFlag;
                            Module1.errorMessage(3298, "subjectKeyIdentifierタグの子要素に指定できない文字がありました。");
                            Module1.errorMessage2(xds.getElement() + "は無効です。");
                        }
                    }
                    /*<tag>가 나왔을 때 (str == tag)-----------------*/
                    else if (xds.getType() == "T")
                    {
                        // An unexpected start tag is pushed back for the caller and reported as
                        // 3290, the same as in the other format branches.
                        warnFlag = (warnFlag < 3290) ? 3290 : warnFlag;
                        Module1.errorMessage(3290, "subjectKeyIdentifierタグが閉じていません。");
                        xds.backElement();
                        break;
                    }
                    /*그외 에러--------------------------*/
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }

        }
        /*---subjectkeyidentifier의 속성의 에러--------------------9*/
        else
        {
            // Any other attribute name or value reports 3299, but the element is still counted and
            // its children read. This keeps the token stream in step and lets child errors be
            // reported.
            warnFlag = 3299; Module1.errorMessage(3299, "subjectKeyIdentifierタグの属性に間違いがあります。");
            countSubjectKeyIdentifier++;

            if (xds.nextElement())
            {
                do
                {
                    /*</subjectkeyidentifier>---------------------*/
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyIdentifier")
                    {
                        // In this branch the closing tag only ends the loop. There is no
                        // missing-hash check and no imCer flag.
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        warnFlag = (warnFlag < 3291) ? 3291 : warnFlag;
                        Module1.errorMessage(3291, "subjectKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    /*<subjectKeyHash>---------------------------*/
                    else if (xds.getType() == "T"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        // A subjectKeyHash inside an element with a bad attribute is still handled
                        // and stacked by tagSubjectKeyHash, with its code merged.
                        tmpFlag = tagSubjectKeyHash();
                        warnFlag = (warnFlag < tmpFlag) ? tmpFlag : warnFlag;
                        if (countSubjectHash > 1)
                        {
                            warnFlag = (warnFlag < 1292) ? 1292 : warnFlag;
                            Module1.errorMessage(1292, "subjectKeyHashタグが二回以上指定されています。");
                        }
                    }
                    /*또다른 child 오류---------------*/
                    else if (xds.getType() == "T")
                    {
                        warnFlag = (warnFlag < 3290) ? 3290 : warnFlag;
                        Module1.errorMessage(3290, "subjectKeyIdentifierタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
                        break;
                    }
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }

        // The result is the largest code raised on any path. A caller can treat 0 as clean and
        // compare against its own limits.
        return warnFlag;
    }


    /*---</subjectKeyHash>-------------------------------*/
    private int tagSubjectKeyHash()
    {
        // Starts at 0 and, apart from the direct assignments in the non-accepted method branches,
        // is raised only by the max rule.
        int warnFlag = 0;

        // With no attribute, the default is stored. imCer gets a true flag instead of a method
        // name, while fds still gets "SHA-1" under "sh".
        if (string.IsNullOrEmpty(xds.getAttribute())  &&  string.IsNullOrEmpty(xds.getAttrValue()))
        {
            #region 성공
            // Every branch increments countSubjectHash, including the error branch, so
            // tagSubjectKeyIdentifier's duplicate and missing checks count every subjectKeyHash
            // start tag.
            countSubjectHash++;
            imCer.stackElementFlag("subjectKeyHash", true);
            fds.stackElementString("sh", "SHA-1");

            /*하위 태그 탐색-----------------------------------*/
            if (xds.nextElement())
            {
                do
                {
                    // Only the element's own closing tag ends normally. In this branch, any other
                    // end tag falls through to the final else and is reported as 5005.
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // Text inside subjectKeyHash is reported as 3451 without stopping, so more
                        // tokens can still be checked.
                        warnFlag = (warnFlag < 3451) ? 3451 : warnFlag;
                        Module1.errorMessage(3451, "subjectKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T") {
                        // A start tag here ends the element early without an error code.
                        // backElement returns it to the stream, so the caller's while condition
                        // reads it again and classifies it itself.
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        // Any unrecognised token type ends this element with 5005 and its
                        // description.
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;

                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
            #endregion
        }
        /*"해시값 생성 방식"이 "SHA-1"으로 왔을 때--------------------9*/
        else if (string.Equals(xds.getAttribute(), "method") && string.Equals(xds.getAttrValue(), "SHA-1"))
        {
            #region 성공
            // method="SHA-1" stores the method name as a string in imCer, unlike the
            // attribute-less form's flag. fds gets the same "SHA-1" entry either way.
            countSubjectHash++;
            imCer.stackElementString("subjectKeyHash", "SHA-1");
            fds.stackElementString("sh", "SHA-1");

            if (xds.nextElement())
            {
                do
                {
                    // In the method branches the loop has an extra end-tag case below, so a
                    // foreign end tag is handed back rather than reported.
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        warnFlag = (warnFlag < 3451) ? 3451 : warnFlag;
                        Module1.errorMessage(3451, "subjectKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T") {
                        xds.backElement();
                        break;
                    }
                    else if (xds.getType() == "E") {
                        // Another element's end tag, such as </subjectKeyIdentifier> with no
                        // </subjectKeyHash>, is pushed back without an error. The caller's loop
                        // then meets it and can close its own element.
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
            #endregion
        }
        /*"hash선택"이 "SHA-256"으로 왔을 때--------------------------9*/
        else if (string.Equals(xds.getAttribute(), "method") && string.Equals(xds.getAttrValue(), "SHA-256"))
        {
            // SHA-256 is stored in imCer and fds with no error code, handled the same as SHA-1.
            countSubjectHash++;
            imCer.stackElementString("subjectKeyHash", "SHA-256");
            fds.stackElementString("sh", "SHA-256");

            /*하위 태그 탐색---------------------------------*/
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        warnFlag = (warnFlag < 3451) ? 3451 : warnFlag;
                        Module1.errorMessage(3451, "subjectKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T") {
                        xds.backElement();
                        break;
                    }
                    else if (xds.getType() == "E") {
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        /*"해시값 생성 방식"이 "SHA-384"으로 왔을 때-------------------*/
        else if (string.Equals(xds.getAttribute(), "method") && string.Equals(xds.getAttrValue(), "SHA-384"))
        {
            // SHA-384 reports 1459 but still counts the element and stores the method, so the
            // values appear in both stacks alongside the error.
            warnFlag = 1459; Module1.errorMessage(1459, "subjectKeyHashタグの属性に間違いがあります。");
            countSubjectHash++;
            imCer.stackElementString("subjectKeyHash", "SHA-384");
            fds.stackElementString("sh", "SHA-384");

            /*하위 태그 탐색--------------------------*/
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        warnFlag = (warnFlag < 3451) ? 3451 : warnFlag;
                        Module1.errorMessage(3451, "subjectKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T") {
                        xds.backElement();
                        break;
                    }
                    else if (xds.getType() == "E") {
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        /*"해시값 생성 방식"이 "SHA-224"으로 왔을 때------------------*/
        else if (string.Equals(xds.getAttribute(), "method") && string.Equals(xds.getAttrValue(), "SHA-224"))
        {
            // SHA-224 follows the same pattern as SHA-384: it reports 1459 and still stores the
            // method.
            warnFlag = 1459; Module1.errorMessage(1459, "subjectKeyHashタグの属性に間違いがあります。");
            countSubjectHash++;
            imCer.stackElementString("subjectKeyHash", "SHA-224");
            fds.stackElementString("sh", "SHA-224");

            /*하위 태그 탐색--------------------*/
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        warnFlag = (warnFlag < 3451) ? 3451 : warnFlag;
                        Module1.errorMessage(3451, "subjectKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T") {
                        xds.backElement();
                        break;
                    }
                    else if (xds.getType() == "E") {
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        /*"해시값 생성 방식"이 "SHA-512"으로 왔을 때-------------------*/
        else if (string.Equals(xds.getAttribute(), "method") && string.Equals(xds.getAttrValue(), "SHA-512"))
        {
            // SHA-512 also reports 1459 while storing the method name in both stacks.
            warnFlag = 1459; Module1.errorMessage(1459, "subjectKeyHashタグの属性に間違いがあります。");
            countSubjectHash++;
            imCer.stackElementString("subjectKeyHash", "SHA-512");
            fds.stackElementString("sh", "SHA-512");

            /*하위 태그 탐색------------------*/
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        warnFlag = (warnFlag < 3451) ? 3451 : warnFlag;
                        Module1.errorMessage(3451, "subjectKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T") {
                        xds.backElement();
                        break;
                    }
                    else if (xds.getType() == "E") {
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }
        /*"해시값 생성 방식"이 "SHA"가 아닌 다른 값이 왔을 때--------------*/
        else
        {
            // Any other attribute or method value reports 3459 and stores nothing, but the element
            // is counted, so tagSubjectKeyIdentifier will not also report it as missing.
            warnFlag = 3459; Module1.errorMessage(3459, "subjectKeyHashタグの属性に間違いがあります。");
            countSubjectHash++;

            // Tokens are still read up to the closing tag, so the caller continues after this
            // element rather than inside it.
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E"  &&  xds.getElement() == "subjectKeyHash")
                    {
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        warnFlag = (warnFlag < 3451) ? 3451 : warnFlag;
                        Module1.errorMessage(3451, "subjectKeyHashタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement() + "は無効です。");
                    }
                    else if (xds.getType() == "T") {
                        xds.backElement();
                        break;
                    }
                    else if (xds.getType() == "E") {
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        warnFlag = (warnFlag < 5005) ? 5005 : warnFlag;
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
                        break;
                    }
                } while (xds.nextElement());
            }
        }

        // The code returned here is merged into tagSubjectKeyIdentifier's warnFlag by the max
        // rule, so the caller keeps the higher of its own and this code.
        return warnFlag;
    }
}
