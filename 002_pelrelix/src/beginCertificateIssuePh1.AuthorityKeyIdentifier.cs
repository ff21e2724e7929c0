/*
 * Reads the authorityKeyIdentifier element of an issuance description from the element cursor xds,
 * one token at a time, and returns the highest error code found, or 0. The attribute on the
 * opening tag selects one of seven branches. The plain tag and the critical=critical and
 * critical=non-critical tags parse the issuerKeyHash, issuerSubject and issuerSerialNumber child
 * tags through their own tag methods, while format=file, base64 and hex each take a text value
 * that becomes bytes. Accepted data is pushed as text onto imCer, and as a marker string onto fds,
 * plus a byte array for the format values. Errors are reported through Module1.errorMessage and
 * errorMessage2 as they are found, and each loop stops on the closing element, on an error, or
 * after stepping xds back onto a following tag.
 */
using System;

//
//ファイル名 : beginCertificateIssuePh1.cs
//処理概要 : 証明書発行のパスその１の発行情報作成のクラス
//
partial class beginCertificateIssuePh1 : IDisposable
{
    //
    // 機能   : authorityKeyIdentifierタグの解析
    // 引数   : なし
    // 返り値 : エラーコード 正常時は０
    //
    int tagAuthorityKeyIdentifier()
    {
        // errCode only grows through the max pattern below, so the return value is the largest
        // code raised. i counts value tokens in the format branches, and j indexes characters
        // during the base64 and hex checks.
        int errCode = 0,errCode2=0,i=0,j;
        // The attribute name and value are read from the current token before any nextElement
        // call, so xds must be on the opening authorityKeyIdentifier tag. Both being empty means a
        // plain tag with no attribute.
        if(string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            // The counter is raised in every branch, including the ones that report an attribute
            // error.
            countAuthorityKeyIdentifier=countAuthorityKeyIdentifier+1;
            imCer.stackElementString("authorityKeyIdentifier", "defualt");
            // fds gets the marker under the key "ak" here, while the two critical branches below
            // use "a-".
            fds.stackElementString("ak","defualt");
            // The do/while form handles the token after the opening tag first. It stops when
            // nextElement returns false, or when a break leaves on the closing tag or on an error.
            if (xds.nextElement())
            {
                do
                {
                    // Type "E" with this element name is the closing tag, and only at this point
                    // is the presence of at least one child checked.
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        // The three counters are class fields read as they stand, so the check
                        // passes if any of them is at least 1.
                        if(countIssuerKeyHash<1 && countIssuerSubject<1 && countIssuerSirialNumber<1)
                        {
                            // Keeps the larger of the current code and 1303: from 3301 the result
                            // stays 3301, and from 0 it becomes 1303. The same max form is used
                            // for every code below except the plain 1309 and 3309 assignments.
                            errCode = (errCode>=1303)?errCode:1303;
                            Module1.errorMessage(1303, "authorityKeyIdentifierタグの子要素に不足があります。");
                            Module1.errorMessage2("issuerKeyHash,issuerSubject,issuerSirialNumberタグのうち、一つ以上指定してください。");
                        }
                        // The flag is set to false whether or not the 1303 error was raised.
                        imCer.stackElementFlag("authorityKeyIdentifier", false);
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // A bare text value is not valid directly inside this element, so it is
                        // reported, and the loop goes on to the next token instead of stopping.
                        errCode = (errCode>=3301)?errCode:3301;
                        Module1.errorMessage(3301, "authorityKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement()+"は無効です。");
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "issuerKeyHash")
                    {
                        // The child method parses the issuerKeyHash tag itself, and its return
                        // joins errCode by the same max rule.
                        errCode2 = tagIssuerKeyHash();
                        errCode = (errCode>=errCode2)?errCode:errCode2;
                        // The counter is read after the child method returns, so a second
                        // issuerKeyHash in the same element gives 1302 in addition to whatever the
                        // child returned.
                        if(countIssuerKeyHash>1)
                        {
                            errCode = (errCode>=1302)?errCode:1302;
                            Module1.errorMessage(1302, "issuerKeyHashタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "issuerSubject")
                    {
                        errCode2 = tagIssuerSubject();
                        errCode = (errCode>=errCode2)?errCode:errCode2;
                        if(countIssuerSubject>1)
                        {
                            errCode = (errCode>=1302)?errCode:1302;
                            Module1.errorMessage(1302, "issuerSubjectタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "issuerSerialNumber")
                    {
                        errCode2 = tagIssuerSirialNumber();
                        errCode = (errCode>=errCode2)?errCode:errCode2;
                        if(countIssuerSirialNumber>1)
                        {
                            errCode = (errCode>=1302)?errCode:1302;
                            Module1.errorMessage(1302, "issuerSirialNumberタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T")
                    {
                        // Any other tag name ends parsing of this element with 3300. No
                        // backElement is called in this branch, so xds stays on the rejected tag.
                        errCode = (errCode>=3300)?errCode:3300;
                        Module1.errorMessage(3300, "authorityKeyIdentifierタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2(xds.getElement()+"タグは指定できません。");
                        break;
                    }
                    else
                    {
                        // Token types other than E, V and T stop the loop, and the message shows
                        // the element text with its type in brackets.
                        errCode = (errCode>=5005)?errCode:5005;
                        Module1.errorMessage(5005,"タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
                        break;
                    }
                }while(xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "critical") && string.Equals(xds.getAttrValue(), "critical"))
        {
            // Same as the no-attribute branch, except that imCer receives "critical" and fds
            // receives "critical" under "a-".
            countAuthorityKeyIdentifier=countAuthorityKeyIdentifier+1;
            imCer.stackElementString("authorityKeyIdentifier", "critical");
            fds.stackElementString("a-","critical");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        if(countIssuerKeyHash<1 && countIssuerSubject<1 && countIssuerSirialNumber<1)
                        {
                            errCode = (errCode>=1303)?errCode:1303;
                            Module1.errorMessage(1303, "authorityKeyIdentifierタグの子要素に不足があります。");
                            Module1.errorMessage2("issuerKeyHash,issuerSubject,issuerSirialNumberタグのうち、一つ以上指定してください。");
                        }
                        imCer.stackElementFlag("authorityKeyIdentifier", false);
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        errCode = (errCode>=3301)?errCode:3301;
                        Module1.errorMessage(3301, "authorityKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement()+"は無効です。");
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "issuerKeyHash")
                    {
                        errCode2 = tagIssuerKeyHash();
                        errCode = (errCode>=errCode2)?errCode:errCode2;
                        if(countIssuerKeyHash>1)
                        {
                            errCode = (errCode>=1302)?errCode:1302;
                            Module1.errorMessage(1302, "issuerKeyHashタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "issuerSubject")
                    {
                        errCode2 = tagIssuerSubject();
                        errCode = (errCode>=errCode2)?errCode:errCode2;
                        if(countIssuerSubject>1)
                        {
                            errCode = (errCode>=1302)?errCode:1302;
                            Module1.errorMessage(1302, "issuerSubjectタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "issuerSerialNumber")
                    {
                        errCode2 = tagIssuerSirialNumber();
                        errCode = (errCode>=errCode2)?errCode:errCode2;
                        if(countIssuerSirialNumber>1)
                        {
                            errCode = (errCode>=1302)?errCode:1302;
                            Module1.errorMessage(1302, "issuerSirialNumberタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T")
                    {
                        errCode = (errCode>=3300)?errCode:3300;
                        Module1.errorMessage(3300, "authorityKeyIdentifierタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2(xds.getElement()+"タグは指定できません。");
                        break;
                    }
                    else
                    {
                        errCode = (errCode>=5005)?errCode:5005;
                        Module1.errorMessage(5005,"タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
                        break;
                    }
                }while(xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "critical") && string.Equals(xds.getAttrValue(), "non-critical"))
        {
            // Same handling again, recording "non-critical" in imCer and under "a-" in fds.
            countAuthorityKeyIdentifier=countAuthorityKeyIdentifier+1;
            imCer.stackElementString("authorityKeyIdentifier", "non-critical");
            fds.stackElementString("a-","non-critical");
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        if(countIssuerKeyHash<1 && countIssuerSubject<1 && countIssuerSirialNumber<1)
                        {
                            errCode = (errCode>=1303)?errCode:1303;
                            Module1.errorMessage(1303, "authorityKeyIdentifierタグの子要素に不足があります。");
                            Module1.errorMessage2("issuerKeyHash,issuerSubject,issuerSirialNumberタグのうち、一つ以上指定してください。");
                        }
                        imCer.stackElementFlag("authorityKeyIdentifier", false);
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        errCode = (errCode>=3301)?errCode:3301;
                        Module1.errorMessage(3301, "authorityKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement()+"は無効です。");
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "issuerKeyHash")
                    {
                        errCode2 = tagIssuerKeyHash();
                        errCode = (errCode>=errCode2)?errCode:errCode2;
                        if(countIssuerKeyHash>1)
                        {
                            errCode = (errCode>=1302)?errCode:1302;
                            Module1.errorMessage(1302, "issuerKeyHashタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "issuerSubject")
                    {
                        errCode2 = tagIssuerSubject();
                        errCode = (errCode>=errCode2)?errCode:errCode2;
                        if(countIssuerSubject>1)
                        {
                            errCode = (errCode>=1302)?errCode:1302;
                            Module1.errorMessage(1302, "issuerSubjectタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T" && xds.getElement() == "issuerSerialNumber")
                    {
                        errCode2 = tagIssuerSirialNumber();
                        errCode = (errCode>=errCode2)?errCode:errCode2;
                        if(countIssuerSirialNumber>1)
                        {
                            errCode = (errCode>=1302)?errCode:1302;
                            Module1.errorMessage(1302, "issuerSirialNumberタグが二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T")
                    {
                        errCode = (errCode>=3300)?errCode:3300;
                        Module1.errorMessage(3300, "authorityKeyIdentifierタグの子要素に指定できないタグがあります。");
                        Module1.errorMessage2(xds.getElement()+"タグは指定できません。");
                        break;
                    }
                    else
                    {
                        errCode = (errCode>=5005)?errCode:5005;
                        Module1.errorMessage(5005,"タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
                        break;
                    }
                }while(xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "file"))
        {
            // Plain assignment, not the max form, so 1309 is the starting code of this branch and
            // is reported before any child is read. The value is still parsed and stored below.
            errCode=1309;
            Module1.errorMessage(1309,"authorityKeyIdentifierタグの属性に間違いがあります。");
            countAuthorityKeyIdentifier=countAuthorityKeyIdentifier+1;
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        // i is still 0 when no text value came before the closing tag, which gives
                        // 3305 here.
                        if(i==0)
                        {
                            errCode = (errCode>=3305)?errCode:3305;
                            Module1.errorMessage(3305, "authorityKeyIdentifierタグの子要素が指定されていません。");
                        }
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        // The value text is passed to file2byte as a file name. A null result and
                        // an empty array are told apart below, and both give 3306 with different
                        // messages.
                        byte[] vs = Module1.file2byte(xds.getElement());
                        if (vs != null)
                        {
                            if (vs.Length != 0)
                            {
                                // These pushes store the mode and then the file name in imCer,
                                // while fds gets the mode and the loaded bytes.
                                imCer.stackElementString("authorityKeyIdentifier", "file");
                                imCer.stackElementString("authorityKeyIdentifier", xds.getElement());
                                fds.stackElementString("ak", "file");
                                fds.stackElementArray("ak",vs);
                            }
                            else
                            {
                                errCode = (errCode>=3306)?errCode:3306;
                                Module1.errorMessage(3306, "authorityKeyIdentifierタグので指定されたファイルが空になってます。");
                                Module1.errorMessage2(xds.getElement()+"は無効です。");
                            }
                        }
                        else
                        {
                            errCode = (errCode>=3306)?errCode:3306;
                            Module1.errorMessage(3306, "authorityKeyIdentifierタグの子要素にはファイル名を指定してください。");
                            Module1.errorMessage2(xds.getElement()+"は無効です。");
                        }
                        // i is raised for every value token, valid or not, so a second value in
                        // the element gives 1302 even if the first was rejected.
                        i++;
                        if (i > 1)
                        {
                            errCode = (errCode>=1302)?errCode:1302;
                            Module1.errorMessage(1302, "authorityKeyIdentifierタグの子要素が二回以上指定されています。");
                        }
                    }
                    else if (xds.getType() == "T")
                    {
                        errCode = (errCode>=3300)?errCode:3300;
                        Module1.errorMessage(3300, "authorityKeyIdentifierタグが閉じていません。");
                        // A new tag before the closing element means the element was left open.
                        // backElement steps xds back so the next reader sees that tag instead of
                        // skipping it.
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        errCode = (errCode>=5005)?errCode:5005;
                        Module1.errorMessage(5005,"タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
                        break;
                    }
                }while(xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "base64"))
        {
            // Same start as the file branch: 1309 is set outright, and the value is still checked
            // and stored.
            errCode=1309;
            Module1.errorMessage(1309,"authorityKeyIdentifierタグの属性に間違いがあります。");
            countAuthorityKeyIdentifier=countAuthorityKeyIdentifier+1;
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        if(i==0)
                        {
                            // With no value before the closing tag, the code here is 1307, unlike
                            // 3305 in the file branch.
                            errCode = (errCode>=1307)?errCode:1307;
                            Module1.errorMessage(1307, "authorityKeyIdentifierタグの子要素が指定されていません。");
                        }
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        bool ff=true;
                        // The allowed characters are the base64 alphabet, the '=' pad, space,
                        // newline and carriage return.
                        string chk = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/= \n\r";
                        // ff goes false at the first character not found in chk, so "AB+/" passes
                        // and "AB-C" fails at index 2.
                        for (j = 0; j < xds.getElement().Length; j++)
                        {
                            if (chk.IndexOf(xds.getElement()[j]) < 0)
                            {
                                ff = false;
                                break;
                            }
                        }
                        // Only the membership of each character is checked, so a string such as
                        // "=A" passes. An empty value fails on the length test, even though the
                        // loop leaves ff true.
                        if (xds.getElement().Length > 0 && ff )
                        {
                            imCer.stackElementString("authorityKeyIdentifier", "base64");
                            imCer.stackElementString("authorityKeyIdentifier", xds.getElement());
                            fds.stackElementString("ak", "base64");
                            // The raw text goes to base642byte, including any spaces or line
                            // breaks the check allowed.
                            fds.stackElementArray("ak", Module1.base642byte(xds.getElement()));
                        }
                        else
                        {
                            errCode = (errCode>=3308)?errCode:3308;
                            Module1.errorMessage(3308, "authorityKeyIdentifierタグの子要素に指定できない文字がありました。");
                            Module1.errorMessage2(xds.getElement()+"は無効です。");
                        }
                        // Here i only feeds the empty check at the closing tag, so a second value
                        // is stored again without a 1302 error.
                        i++;
                    }
                    else if (xds.getType() == "T")
                    {
                        errCode = (errCode>=3300)?errCode:3300;
                        Module1.errorMessage(3300, "authorityKeyIdentifierタグが閉じていません。");
                        // As in the file branch, the stray tag is stepped back for the caller,
                        // with 3300.
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        errCode = (errCode>=5005)?errCode:5005;
                        Module1.errorMessage(5005,"タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
                        break;
                    }
                }while(xds.nextElement());
            }
        }
        else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "hex"))
        {
            // Hex works like base64, with the same 1309 start, 1307 for no value and 3308 for bad
            // characters.
            errCode=1309;
            Module1.errorMessage(1309,"authorityKeyIdentifierタグの属性に間違いがあります。");
            countAuthorityKeyIdentifier=countAuthorityKeyIdentifier+1;
            if (xds.nextElement())
            {
                do
                {
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                    {
                        if(i==0)
                        {
                            errCode = (errCode>=1307)?errCode:1307;
                            Module1.errorMessage(1307, "authorityKeyIdentifierタグの子要素が指定されていません。");
                        }
                        break;
                    }
                    else if (xds.getType() == "V")
                    {
                        bool ff=true;
                        // The allowed characters are decimal digits, a to f in either case, space,
                        // newline and carriage return.
                        string chk = "0123456789abcdefABCDEF \n\r";
                        for (j = 0; j < xds.getElement().Length; j++)
                        {
                            if (chk.IndexOf(xds.getElement()[j]) < 0)
                            {
                                ff = false;
                                break;
                            }
                        }
                        // "0a 1F" passes the character check, while "0x1F" fails at index 1 on
                        // 'x'. An empty value fails on length.
                        if (xds.getElement().Length > 0 && ff )
                        {
                            imCer.stackElementString("authorityKeyIdentifier", "hex");
                            imCer.stackElementString("authorityKeyIdentifier", xds.getElement());
                            fds.stackElementString("ak", "hex");
                            // hex2byte receives the text as entered, whitespace included.
                            fds.stackElementArray("ak", Module1.hex2byte(xds.getElement()));
                        }
                        else
                        {
                            errCode = (errCode>=3308)?errCode:3308;
                            Module1.errorMessage(3308, "authorityKeyIdentifierタグの子要素に指定できない文字がありました。");
                            Module1.errorMessage2(xds.getElement()+"は無効です。");
                        }
                        i++;
                    }
                    else if (xds.getType() == "T")
                    {
                        errCode = (errCode>=3300)?errCode:3300;
                        Module1.errorMessage(3300, "authorityKeyIdentifierタグが閉じていません。");
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        errCode = (errCode>=5005)?errCode:5005;
                        Module1.errorMessage(5005,"タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
                        break;
                    }
                }while(xds.nextElement());
            }
        }
        else
        {
            // Any other attribute name or value pair lands here, with 3309 set outright.
            errCode=3309;
            Module1.errorMessage(3309,"authorityKeyIdentifierタグの属性に間違いがあります。");
            // The content is then skipped: values are reported with 3301, and a tag ends the
            // element.
            countAuthorityKeyIdentifier=countAuthorityKeyIdentifier+1;
            if (xds.nextElement())
            {
                do
                {
                    // A closing tag ends the loop with no check for children, since this branch
                    // stores nothing for the element.
                    if (xds.getType() == "E" && xds.getElement() == "authorityKeyIdentifier")
                        break;
                    else if (xds.getType() == "V")
                    {
                        errCode = (errCode>=3301)?errCode:3301;
                        Module1.errorMessage(3301, "authorityKeyIdentifierタグの子要素に指定できない記述があります。");
                        Module1.errorMessage2(xds.getElement()+"は無効です。");
                    }
                    else if (xds.getType() == "T")
                    {
                        // A tag is not reported here, but it is stepped back so the caller can
                        // read it.
                        xds.backElement();
                        break;
                    }
                    else
                    {
                        errCode = (errCode>=5005)?errCode:5005;
                        Module1.errorMessage(5005,"タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
                        break;
                    }
                }while(xds.nextElement());
            }
        }
        // 0 means every token passed, and otherwise the result is the largest code raised. For
        // example, 1309 followed by 3308 returns 3308, while 1309 followed by 1307 returns 1309.
        return (errCode);
    }
}
