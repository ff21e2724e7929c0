/*
 * Checks one tag of an element stream read through xmlDesign and records it as entries in an
 * intermediate list, which makeOriginal later turns into asn1 values. tagAsn1 starts on an opening
 * tag and picks a branch from its format attribute: file, base64, hex or none. It validates each
 * text value and pushes entries: the format name first, then the accepted values, then a closing
 * entry when the matching end tag arrives. Nested known tags are handled by recursive tagAsn1
 * calls on fresh instances sharing the same reader and list. Most problems are reported through
 * Module1 and folded into the highest error code seen, so checking continues past them.
 */
using System;
using System.IO;

/// <summary>
/// Has no fields. All state lives in the xmlDesign reader and the intermediate list passed to each
/// call.
/// </summary>
class tagOriginal : IDisposable
{

    public tagOriginal()
    {

    }

    private void freeResources()
    {

    }
    /// <summary>
    /// True only when the reader sits on an opening tag (type "T") whose name tagNameCheck knows.
    /// tagAsn1 uses it to decide whether a nested tag may be recursed into.
    /// </summary>
    public bool tagDefines(xmlDesign XD)
    {
        bool funcReturnValue;

        if (XD.getType() == "T")
        {
            funcReturnValue = tagNameCheck(XD.getElement());
        }
        else
        {
            funcReturnValue = false;
        }
        return funcReturnValue;
    }


    /// <summary>
    /// XD must be on the element's opening tag. The method walks forward to the matching end tag
    /// (type "E" with the same name), pushing entries into ID, and returns the largest error code
    /// found, or 0 if there is none. It can also leave through an unknown nested tag, an unexpected
    /// node type, a nested tag inside a formatted element, or the end of input. In all those cases
    /// no closing entry is pushed.
    /// </summary>
    public int tagAsn1(xmlDesign XD, intermediate ID)
    {
        // i counts the values, and in the none branch also the child tags, seen so far. It drives
        // the missing-content and repeated-value checks.
        int errorCode = 0;
        int i = 0;
        string tagName;
        tagName = XD.getElement();

        // With format="file", each value must name a readable file. For bitString the value is
        // "count,path", and only the path part is opened.
        if (string.Equals(XD.getAttribute(), "format") && string.Equals(XD.getAttrValue(), "file"))
        {
            // Only the seven names in tagAttrCheck may carry a format attribute. For any other tag
            // the error is recorded, but the value is still checked and stored.
            if (tagAttrCheck(tagName) == false)
            {
                // Assigned directly because errorCode is still 0 at this point.
                errorCode = 1709;
                Module1.errorMessage(1709, tagName + "タグに属性は指定できません。");
            }
            // The format name is pushed first. makeAsn1 reads it from this opening entry to choose
            // how to decode.
            ID.stackElementString(tagName, "file");
            while (XD.nextElement() == true)
            {
                if (XD.getType() == "E" & XD.getElement() == tagName)
                {
                    // An end tag with no value before it reports the missing content but still
                    // closes the element normally.
                    if (i == 0)
                    {
                        // Math.Max keeps the larger of the current and new codes, so a later,
                        // smaller code never hides an earlier, larger one.
                        errorCode = System.Math.Max(errorCode, 3705);
                        Module1.errorMessage(3705, tagName + "タグの子要素が指定されていません。");
                    }
                    // Pushes the closing entry that ends this element's run in the list.
                    ID.stackElementFlag(tagName, false);
                    return errorCode;
                }
                else if (XD.getType() == "V")
                {
                    FileStream fs;
                    try
                    {
                        // The count before the comma only has to parse as Int16. Its value is
                        // discarded here and read again by makeAsn1. A missing path part throws
                        // and lands in the catch.
                        if (tagName == "bitString")
                        {
                            string[] workValue = XD.getElement().Split(new Char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                            System.Convert.ToInt16(workValue[0].Trim());
                            // The file is opened for reading and closed at once only to show it
                            // exists and can be read.
                            fs = new FileStream(workValue[1].Trim(), FileMode.Open, FileAccess.Read);
                            workValue = null;
                        }
                        else
                        {
                            fs = new FileStream(XD.getElement(), FileMode.Open, FileAccess.Read);
                        }
                        fs.Close();
                        fs = null;
                        // Stores the whole value text, not the file content, so a bitString keeps
                        // its "count,path" form for makeAsn1 to split.
                        ID.stackElementString(tagName, XD.getElement());
                    }
                    catch (Exception er)
                    {
                        errorCode = System.Math.Max(errorCode, 3706);
                        Module1.errorMessage(3706, tagName + "タグの子要素にはファイル名を指定してください。");
                        Module1.errorMessage2(XD.getElement() + "は無効です。");
                        Module1.errorMessage2(er.Message);
                    }
                    // Counted even when the file check failed, so a second value always raises the
                    // repeated-value error.
                    i += 1;
                    if (i > 1)
                    {
                        errorCode = System.Math.Max(errorCode, 1702);
                        Module1.errorMessage(1702, tagName + "タグの子要素が二回以上指定されています。");
                    }
                }
                else
                {
                    // Any other node ends the scan. A nested opening tag is not allowed inside a
                    // formatted element and is reported as an unclosed tag. The loop then stops
                    // without pushing a closing entry.
                    if (XD.getType() == "T")
                    {
                        errorCode = System.Math.Max(errorCode, 3700);
                        Module1.errorMessage(3700, tagName + "タグが閉じていません。");
                        XD.backElement();
                    }
                    break;
                }
            }
        }
        else if (string.Equals(XD.getAttribute(), "format") & string.Equals(XD.getAttrValue(), "base64") == true)
        {
            if (tagAttrCheck(tagName) == false)
            {
                errorCode = 1709;
                Module1.errorMessage(1709, tagName + "タグに属性は指定できません。");
            }
            ID.stackElementString(tagName, "base64");
            while (XD.nextElement())
            {
                if (XD.getType() == "E" & XD.getElement() == tagName)
                {
                    if (i == 0)
                    {
                        errorCode = System.Math.Max(errorCode, 1707);
                        Module1.errorMessage(1707, tagName + "タグの子要素が指定されていません。");
                    }
                    ID.stackElementFlag(tagName, false);
                    return errorCode;
                }
                else if (XD.getType() == "V")
                {
                    int j = 0;
                    bool flagValue = true;
                    // Allowed characters are the base64 alphabet with '=' padding, plus space, CR,
                    // LF and the comma that separates a bitString's count from its data. A value
                    // containing '*' fails at that character.
                    string errorChar = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/= \n\r" + ",";
                    while (j < XD.getElement().Length)
                    {
                        if (errorChar.IndexOf(XD.getElement()[j]) < 0)
                        {
                            flagValue = false;
                            break;
                        }
                        j += 1;
                    }
                    // An empty value is rejected as well as one with a disallowed character. There
                    // is no repeat check in this branch, so several accepted values are all
                    // pushed.
                    if (XD.getElement().Length > 0 && flagValue == true)
                    {
                        ID.stackElementString(tagName, XD.getElement());
                    }
                    else {
                        errorCode = System.Math.Max(errorCode, 3708);
                        Module1.errorMessage(3708, tagName + "タグの子要素に指定できない文字がありました。");
                        Module1.errorMessage2(XD.getElement() + "は無効です。");
                    }

                    i += 1;
                }
                else
                {
                    if (XD.getType() == "T")
                    {
                        errorCode = System.Math.Max(errorCode, 3700);
                        Module1.errorMessage(3700, tagName + "タグが閉じていません。");
                        XD.backElement();
                    }
                    break;
                }
            }
        }
        else if (string.Equals(XD.getAttribute(), "format") & string.Equals(XD.getAttrValue(), "hex") == true)
        {
            if (tagAttrCheck(tagName) == false)
            {
                errorCode = 1709;
                Module1.errorMessage(1709, tagName + "タグに属性は指定できません。");
            }
            ID.stackElementString(tagName, "hex");
            while (XD.nextElement())
            {
                if (XD.getType() == "E" & XD.getElement() == tagName)
                {
                    if (i == 0)
                    {
                        errorCode = System.Math.Max(errorCode, 1707);
                        Module1.errorMessage(1707, tagName + "タグの子要素が指定されていません。");
                    }
                    ID.stackElementFlag(tagName, false);
                    return errorCode;
                }
                else if (XD.getType() == "V")
                {
                    int j = 0;
                    bool flagValue = true;
                    // Allows hex digits in either case, plus space, CR, LF and the comma used by
                    // bitString values.
                    string errorChar = "0123456789abcdefABCDEF \n\r" + ",";
                    while (j < XD.getElement().Length)
                    {
                        if (errorChar.IndexOf(XD.getElement()[j]) < 0)
                        {
                            flagValue = false;
                            break;
                        }
                        j += 1;
                    }
                    if (XD.getElement().Length > 0 && flagValue == true)
                    {
                        ID.stackElementString(tagName, XD.getElement());
                    }
                    else
                    {
                        errorCode = System.Math.Max(errorCode, 3708);
                        Module1.errorMessage(3708, tagName + "タグの子要素に指定できない文字がありました。");
                        Module1.errorMessage2(XD.getElement() + "は無効です。");
                    }
                    i += 1;
                }
                else
                {
                    if (XD.getType() == "T")
                    {
                        errorCode = System.Math.Max(errorCode, 3700);
                        Module1.errorMessage(3700, tagName + "タグが閉じていません。");
                        XD.backElement();
                    }
                    break;
                }
            }
        }
        else
        {
            // With no format, both the attribute name and its value must be absent. Any other
            // attribute, or format with an unknown value, is reported and no opening entry is
            // pushed, but the content is still checked.
            if ((string.IsNullOrEmpty(XD.getAttribute()) && string.IsNullOrEmpty(XD.getAttrValue())) == true)
            {
                // The "none" opening entry tells makeAsn1 to look for a child-tag marker or plain
                // values next.
                ID.stackElementString(tagName, "none");
            }
            else {
                errorCode = 3709;
                Module1.errorMessage(3709, tagName + "タグの属性に間違いがあります。");
            }
            while (XD.nextElement() == true)
            {
                if (XD.getType() == "E" & XD.getElement() == tagName)
                {
                    // null is the only tag allowed to close with no value or child. Any other tag
                    // in that state is reported.
                    if (tagName != "null" && i == 0)
                    {
                        errorCode = System.Math.Max(errorCode, 3705);
                        Module1.errorMessage(3705, tagName + "タグの子要素が指定されていません。");
                    }
                    ID.stackElementFlag(tagName, false);
                    return errorCode;
                }
                else if (XD.getType() == "T")
                {
                    // Nested opening tag. A fresh tagOriginal checks the name, and a known tag is
                    // processed recursively on the same reader and list. The child's entries,
                    // including its closing entry, therefore land between this element's opening
                    // and closing entries.
                    using (tagOriginal childTag = new tagOriginal())
                    {
                        if (childTag.tagDefines(XD))
                        {
                            //tagName定義内に最初に子要素が記述された場合
                            if (i == 0)
                            {
                                // makeAsn1 checks the entry right after the opening entry for this
                                // marker to choose its child-building path. That is why the marker
                                // is pushed only when nothing has been counted yet.
                                ID.stackElementString(tagName, "inChildTag");
                            }
                            // The child's code is merged with Math.Max, so the highest code from
                            // anywhere below is what this call returns.
                            int subErrorCode = childTag.tagAsn1(XD, ID);
                            errorCode = System.Math.Max(errorCode, subErrorCode);
                            i += 1;
                            continue;
                        }
                        else
                        {
                            // An unknown tag name stops this element at once, without a closing
                            // entry.
                            errorCode = System.Math.Max(errorCode, 3700);
                            Module1.errorMessage(3700, tagName + "タグの子要素に指定できないタグがあります。");
                            Module1.errorMessage2(XD.getElement() + "は無効です。");
                            return errorCode;
                        }
                    }
                }
                else if (XD.getType() == "V")
                {
                    if (tagName == "boolean")
                    {
                        // Only these four exact spellings pass. "True" or "1" are rejected.
                        if (XD.getElement() != "TRUE" & XD.getElement() != "FALSE" & XD.getElement() != "true" & XD.getElement() != "false")
                        {
                            errorCode = System.Math.Max(errorCode, 3701);
                            Module1.errorMessage(3701, tagName + "タグの子要素に指定できない記述があります。");
                            Module1.errorMessage2(XD.getElement() + "は無効です。");
                        }
                        else {
                            ID.stackElementString(tagName, XD.getElement());
                        }
                    }
                    else if (tagName == "int")
                    {
                        try
                        {
                            // Parsed twice: the first result only validates, and the second is
                            // stored as an Int64. Non-numeric or out-of-range text throws, and the
                            // exception text is printed unless Module1.silentMode is set.
                            long intValue = System.Convert.ToInt64(XD.getElement());
                            ID.stackElementInt64(tagName, System.Convert.ToInt64(XD.getElement()));
                        }
                        catch (Exception er)
                        {
                            errorCode = System.Math.Max(errorCode, 3701);
                            Module1.errorMessage(3701, tagName + "タグの子要素には数値を指定してください。");
                            Module1.errorMessage2(XD.getElement() + "は無効です。");
                            if (Module1.silentMode == false)
                            {
                                Console.WriteLine(er.Message);
                            }
                        }
                    }
                    else if (tagName == "bitString" || tagName == "octetString")
                    {
                        // The value is stored but reported, because these types take bytes only
                        // through a format attribute. makeAsn1 then fails on such a plain value.
                        ID.stackElementString(tagName, XD.getElement());
                        errorCode = System.Math.Max(errorCode, 3709);
                        Module1.errorMessage(3709, tagName + "タグには属性を指定してください。");
                    }
                    else if (tagName == "null")
                    {
                        errorCode = System.Math.Max(errorCode, 3701);
                        Module1.errorMessage(3701, tagName + "タグに子要素は指定できません。");
                        Module1.errorMessage2(XD.getElement() + "は無効です。");
                    }
                    else if (tagName == "oid")
                    {
                        bool flagValue = true;
                        int j = 0;
                        while (j < XD.getElement().Length)
                        {
                            // Rejects a character above 255, or one for which isdigit returns 0
                            // that is not '.'. For example, "1.2.840" passes and "1.2a" fails at
                            // 'a'. Only characters are checked, so "1..2" also passes.
                            if (XD.getElement()[j] > 255 || Module1.isdigit(XD.getElement()[j]) == 0 && XD.getElement()[j] != '.')
                            {
                                flagValue = false;
                                break;
                            }
                            j += 1;
                        }
                        if (XD.getElement().Length > 0 && flagValue == true)
                        {
                            ID.stackElementString(tagName, XD.getElement());
                        }
                        else
                        {
                            errorCode = System.Math.Max(errorCode, 3701);
                            Module1.errorMessage(3701, tagName + "タグの子要素に指定できない文字がありました。");
                            Module1.errorMessage2(XD.getElement() + "は無効です。");
                        }
                    }
                    else if (tagName == "enumerated")
                    {
                        try
                        {
                            long intValue = System.Convert.ToInt64(XD.getElement());
                            ID.stackElementInt64(tagName, System.Convert.ToInt64(XD.getElement()));
                        }
                        catch (Exception er)
                        {
                            errorCode = System.Math.Max(errorCode, 3701);
                            Module1.errorMessage(3701, tagName + "タグの子要素には数値を指定してください。");
                            Module1.errorMessage2(XD.getElement() + "は無効です。");
                            if (Module1.silentMode == false)
                            {
                                Console.WriteLine(er.Message);
                            }
                        }
                    }
                    else if (tagName == "utf8String" || tagName == "printableString" || tagName == "ia5String" || tagName == "bmpString")
                    {
                        // No character checks are made for the four string types. The text is
                        // stored as it is.
                        ID.stackElementString(tagName, XD.getElement());
                    }
                    else if (tagName == "utcTime")
                    {
                        try
                        {
                            // Parsed with the current culture only to validate. The original text
                            // is stored, and makeAsn1 parses it again.
                            DateTime timeValue = System.Convert.ToDateTime(XD.getElement());
                            ID.stackElementString(tagName, XD.getElement());
                        }
                        catch (Exception er)
                        {
                            errorCode = System.Math.Max(errorCode, 3701);
                            Module1.errorMessage(3701, tagName + "タグの子要素に指定できない記述があります。");
                            Module1.errorMessage2(XD.getElement() + "は無効です。");
                            if (Module1.silentMode == false)
                            {
                                Console.WriteLine(er.Message);
                            }
                        }
                    }
                    else if (tagName == "sequence" || tagName == "set" || tagName == "choice")
                    {
                        // sequence, set and choice accept only nested tags, so any text value is
                        // an error. The cs and csA branches below apply the same rule.
                        errorCode = System.Math.Max(errorCode, 3701);
                        Module1.errorMessage(3701, tagName + "タグに子要素は指定できません。");
                        Module1.errorMessage2(XD.getElement() + "は無効です。");
                    }
                    else if (tagName == "cs80" || tagName == "cs81" || tagName == "cs82" || tagName == "cs83" || tagName == "cs84" || tagName == "cs85" || tagName == "cs86")
                    {
                        errorCode = System.Math.Max(errorCode, 3701);
                        Module1.errorMessage(3701, tagName + "タグに子要素は指定できません。");
                        Module1.errorMessage2(XD.getElement() + "は無効です。");
                    }
                    else if (tagName == "csA0" || tagName == "csA1" || tagName == "csA2" || tagName == "csA3" || tagName == "csA4" || tagName == "csA5" || tagName == "csA6")
                    {
                        errorCode = System.Math.Max(errorCode, 3701);
                        Module1.errorMessage(3701, tagName + "タグに子要素は指定できません。");
                        Module1.errorMessage2(XD.getElement() + "は無効です。");
                    }
                    else {
                        errorCode = System.Math.Max(errorCode, 3701);
                        Module1.errorMessage(3701, tagName + "タグに子要素は指定できません。");
                        Module1.errorMessage2(XD.getElement() + "は無効です。");
                    }
                    // Counted even for rejected values, so an element holding only bad text does
                    // not also get the missing-content error at its end tag.
                    i += 1;
                }
                else
                {
                    // Reached by node types other than T, E and V, and also by an end tag with a
                    // different name. Either one stops the scan with this error.
                    errorCode = System.Math.Max(errorCode, 5005);
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(XD.getElement() + "(" + XD.getType() + ")に問題があります。");
                    return errorCode;
                }
            }
        }
        

        return errorCode;
    }

    /// <summary>
    /// A case-sensitive list of the 29 tag names this code accepts. Any other name, including null,
    /// returns false.
    /// </summary>
    private bool tagNameCheck(string tagName)
    {
        if (tagName == "boolean")
        {
            return true;
        }
        else if (tagName == "int")
        {
            return true;
        }
        else if (tagName == "bitString")
        {
            return true;
        }
        else if (tagName == "octetString")
        {
            return true;
        }
        else if (tagName == "null")
        {
            return true;
        }
        else if (tagName == "oid")
        {
            return true;
        }
        else if (tagName == "enumerated")
        {
            return true;
        }
        else if (tagName == "utf8String")
        {
            return true;
        }
        else if (tagName == "printableString")
        {
            return true;
        }
        else if (tagName == "ia5String")
        {
            return true;
        }
        else if (tagName == "bmpString")
        {
            return true;
        }
        else if (tagName == "utcTime")
        {
            return true;
        }
        else if (tagName == "sequence")
        {
            return true;
        }
        else if (tagName == "set")
        {
            return true;
        }
        else if (tagName == "choice")
        {
            return true;
        }
        else if (tagName == "cs80")
        {
            return true;
        }
        else if (tagName == "cs81")
        {
            return true;
        }
        else if (tagName == "cs82")
        {
            return true;
        }
        else if (tagName == "cs83")
        {
            return true;
        }
        else if (tagName == "cs84")
        {
            return true;
        }
        else if (tagName == "cs85")
        {
            return true;
        }
        else if (tagName == "cs86")
        {
            return true;
        }
        else if (tagName == "csA0")
        {
            return true;
        }
        else if (tagName == "csA1")
        {
            return true;
        }
        else if (tagName == "csA2")
        {
            return true;
        }
        else if (tagName == "csA3")
        {
            return true;
        }
        else if (tagName == "csA4")
        {
            return true;
        }
        else if (tagName == "csA5")
        {
            return true;
        }
        else if (tagName == "csA6")
        {
            return true;
        }
        else
        {
            return false;
        }
    }

    /// <summary>
    /// The seven tags that may carry a format attribute: bitString, octetString, oid and the four
    /// string types. boolean, int, enumerated, null, utcTime and the constructed and context tags
    /// are not among them.
    /// </summary>
    private bool tagAttrCheck(string tagName)
    {
        if (tagName == "bitString")
        {
            return true;
        }
        else if (tagName == "octetString")
        {
            return true;
        }
        else if (tagName == "oid")
        {
            return true;
        }
        else if (tagName == "utf8String")
        {
            return true;
        }
        else if (tagName == "printableString")
        {
            return true;
        }
        else if (tagName == "ia5String")
        {
            return true;
        }
        else if (tagName == "bmpString")
        {
            return true;
        }
        else {
            return false;
        }

    }

    /// <summary>
    /// In this class the only caller is Dispose(), which always passes true.
    /// </summary>
    protected virtual void Dispose(bool disposing)
    {

        if (disposing)
        {
            freeResources();
        }
    }

    /// <summary>
    /// Runs at the end of the using block around each child tagOriginal in tagAsn1. The cleanup it
    /// triggers is empty.
    /// </summary>
    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }


}
