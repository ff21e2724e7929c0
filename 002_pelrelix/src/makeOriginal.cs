/*
 * Rebuilds asn1 values from the flat entry list that an intermediate cursor walks through.
 * makeAsn1 starts on an element's opening entry, whose string names how the content was given:
 * "none" for plain text values or nested child tags, or a format name such as file, base64 or hex.
 * Nested children are built by recursive makeAsn1 calls on fresh instances that share the same
 * cursor. Each call stops on its own closing entry, which has the same item name and the string
 * "0", and the caller then steps past it. Concatenated child encodings and decoded bytes are
 * handed to setAsn1, which picks the asn1 setter by tag name.
 */
using System;

/// <summary>
/// Has no fields. A new instance is created for every nested element, and all shared state lives in
/// the intermediate cursor passed in.
/// </summary>
class makeOriginal : IDisposable
{

    public makeOriginal()
    {

    }

    /// <summary>
    /// Empty. Dispose(bool) calls it when disposing is true.
    /// </summary>
    private void freeResources()
    {

    }
    /// <summary>
    /// Builds valChild from the entries starting at imOrg's current position, which must be an
    /// element's opening entry. Returns true once that element's closing entry is reached with
    /// every value accepted. Returns false on a setter failure, a parse error, a type that cannot
    /// take a plain value, more than 20 children or a failing child. On return the cursor rests
    /// where processing stopped, normally on the closing entry.
    /// </summary>
    public bool makeAsn1(intermediate imOrg, asn1 valChild)
    {
        bool funcReturnValue = false;
        // The closing entry is recognised by this name. A nested child with the same name is still
        // safe, because its own recursive call consumes its closing entry before this loop can see
        // it.
        string itemValue= imOrg.getItem();

        // The opening entry's string selects one of the two main branches: "none" when no format
        // attribute was given, otherwise the format name.
        if (imOrg.getString() == "none")
        {

            // Moves to the entry after the opening one, which decides between the child-tag path
            // and the plain-value path.
            imOrg.nextIndex();
            // An "inChildTag" entry straight after the opening entry means the content is made of
            // child tags rather than a text value.
            if (imOrg.getItem() == itemValue && imOrg.getString() == "inChildTag")
            {

                // Holds at most 20 built children. The i >= 20 check below stops before a 21st
                // would be written.
                asn1[] containItems = new asn1[20];
                int i = 0;
                imOrg.nextIndex();
                // If the list ends right after the marker, the loop is skipped and false is
                // returned.
                if (imOrg.getItem() != null)
                {
                    do
                    {
                        // Closing entry reached, so the children's encodings are joined in order
                        // into one buffer. For example, children of sizes 3 and 5 give volLen 8:
                        // the first is copied to offsets 0 to 2 and the second to offsets 3 to 7.
                        if (imOrg.getItem() == itemValue && imOrg.getString() == "0")
                        {
                            long volLen = 0;
                            for (int ii = 0; ii <= i - 1; ii++)
                            {
                                volLen += containItems[ii].getSize();
                            }
                            // With no children, volLen is 0, so an empty array is passed on and
                            // the copy loop is skipped.
                            byte[] containValue= new byte[(int)volLen];
                            if (volLen > 0)
                            {
                                long jj;
                                jj = 0;
                                for (int ii = 0; ii <= i - 1; ii++)
                                {
                                    // jj is the running write offset. It advances by each child's
                                    // size after that child is copied.
                                    Array.ConstrainedCopy(containItems[ii].getByte(), 0, containValue, (int)jj, (int)containItems[ii].getSize());
                                    jj = (long)(jj + containItems[ii].getSize());
                                }
                            }
                            // On this path the unused-bit count is always 0.
                            setAsn1(itemValue, valChild, containValue, 0);
                            funcReturnValue = true;
                            break;
                        }
                        else if (i >= 20)
                        {
                            // This test runs only after the closing test, so exactly 20 children
                            // are accepted. A 21st reports the error and returns false.
                            Module1.errorMessage(3701, itemValue + "タグの子要素が多すぎます。");
                            Module1.errorMessageI(21, "ヶ以上の子要素は使用できません。");
                            funcReturnValue = false;
                            break;
                        }
                        // Each child gets a fresh asn1 and a fresh makeOriginal. The recursive
                        // call moves the shared cursor through the whole child and stops on the
                        // child's closing entry.
                        containItems[i] = new asn1();
                        funcReturnValue = new makeOriginal().makeAsn1(imOrg, containItems[i]);
                        // A failing child ends this element too, so false propagates upward.
                        if (funcReturnValue != true)
                        {

                            break;
                        }
                        i += 1;
                        // Steps past the child's closing entry to either the next child's opening
                        // entry or this element's closing entry.
                        imOrg.nextIndex();
                    }
                    while (imOrg.getItem() != null);
                }

                // Children are disposed once their bytes have been copied into containValue. This
                // runs on success and on every break path and covers entries 0 to i-1, the
                // children counted so far.
                for (int j = 0; j <= i - 1; j++)
                {
                    asn1 temp = containItems[j];
                    if (temp != null)
                        temp.Dispose();
                }

            }
            else {
                // Plain-value path. Each value entry goes to the setter for this element's type
                // until the closing entry arrives. An element with no value, such as an empty
                // null, meets its closing entry on the first pass and returns true without any
                // setter being called.
                while (imOrg.getItem() != null)
                {

                    if (imOrg.getItem() == itemValue && imOrg.getString() == "0")
                    {
                        funcReturnValue = true;
                        break;
                    }
                    else {
                        // Any string other than "TRUE" or "true" is stored as false.
                        if (itemValue == "boolean")
                        {
                            if (imOrg.getString() == "TRUE" || imOrg.getString() == "true")
                            {
                                funcReturnValue = valChild.setBoolean(true);
                                if (funcReturnValue != true)
                                    break;
                            }
                            else {
                                funcReturnValue = valChild.setBoolean(false);
                                if (funcReturnValue != true)
                                    break;
                            }
                        }
                        else if (itemValue == "int")
                        {
                            try
                            {
                                // Text that is not a valid Int64, or is out of its range, throws
                                // here. The catch turns that into a false result.
                                Int64 int64temp = System.Convert.ToInt64(imOrg.getString());
                                funcReturnValue = valChild.setInteger(int64temp);
                                if (funcReturnValue != true)
                                    break;
                            }
                            catch (Exception er)
                            {
                                funcReturnValue = false;
                                break;
                            }
                        }
                        else if (itemValue == "bitString")
                        {
                            // bitString and octetString get their bytes only through a format
                            // attribute, so a text value on this path fails.
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "octetString")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "null")
                        {
                            // null takes no value, so any value entry fails.
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "oid")
                        {
                            // The oid and string setters receive the raw text. Whether it fits the
                            // type is decided inside asn1, and a false result ends the loop.
                            funcReturnValue = valChild.setOID(imOrg.getString());
                            if (funcReturnValue != true)
                                break;
                        }
                        else if (itemValue == "enumerated")
                        {
                            try
                            {
                                // Uses the same Int64 parse and failure handling as int, but
                                // passes the value to setEnumerated.
                                Int64 int64temp = System.Convert.ToInt64(imOrg.getString());
                                funcReturnValue = valChild.setEnumerated(int64temp);
                                if (funcReturnValue != true)
                                    break;
                            }
                            catch (Exception er)
                            {
                                funcReturnValue = false;
                                break;
                            }
                        }
                        else if (itemValue == "utf8String")
                        {
                            funcReturnValue = valChild.setUTF8String(imOrg.getString());
                            if (funcReturnValue != true)
                                break;
                        }
                        else if (itemValue == "printableString")
                        {
                            funcReturnValue = valChild.setPrintableString(imOrg.getString());
                            if (funcReturnValue != true)
                                break;
                        }
                        else if (itemValue == "ia5String")
                        {
                            funcReturnValue = valChild.setIA5String(imOrg.getString());
                            if (funcReturnValue != true)
                                break;
                        }
                        else if (itemValue == "bmpString")
                        {
                            funcReturnValue = valChild.setBMPString(imOrg.getString());
                            if (funcReturnValue != true)
                                break;
                        }
                        else if (itemValue == "utcTime")
                        {
                            try
                            {
                                // Convert.ToDateTime parses with the current culture's rules.
                                // Unparsable text gives false.
                                DateTime timeValue = System.Convert.ToDateTime(imOrg.getString());
                                funcReturnValue = valChild.setUTCTime(timeValue);
                                if (funcReturnValue != true)
                                    break;
                            }
                            catch (Exception er)
                            {
                                funcReturnValue = false;
                                break;
                            }
                        }
                        else if (itemValue == "sequence")
                        {
                            // sequence, set, choice and the cs and csA tags only take child tags,
                            // so a text value fails.
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "set")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "choice")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "cs80")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "cs81")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "cs82")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "cs83")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "cs84")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "cs85")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "cs86")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "csA0")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "csA1")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "csA2")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "csA3")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "csA4")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "csA5")
                        {
                            funcReturnValue = false;
                            break;
                        }
                        else if (itemValue == "csA6")
                        {
                            funcReturnValue = false;
                            break;
                        }
                    }
                    // A tag name outside the list above falls through, and the loop just moves on
                    // to the next entry.
                    imOrg.nextIndex();
                }
            }
        }
        else {

            // Format path. Value entries are decoded into bytes, but the bytes reach setAsn1 only
            // at the closing entry. If no value entry comes before it, utf8Value is still null
            // when passed.
            byte[] utf8Value = null;
            // The format name from the opening entry, such as file, base64 or hex. Any other name
            // yields empty bytes.
            string type = imOrg.getString();
            int bitUnuse = 0;

            imOrg.nextIndex();
            while (imOrg.getItem() != null)
            {
                // Each value entry overwrites utf8Value and bitUnuse, so only the last one before
                // the closing entry is used.
                if (imOrg.getItem() == itemValue && imOrg.getString() == "0")
                {
                    // Calls the string overload of setAsn1, the one that passes bitUnuse on to
                    // setBitString.
                    setAsn1(itemValue, valChild, utf8Value, bitUnuse);
                    funcReturnValue = true;
                    break;
                }
                else if (itemValue == "bitString")
                {
                    try
                    {
                        // A bitString value has the form "count,data". For example, "3,0AFF" with
                        // type hex gives bitUnuse 3 plus whatever hex2byte returns for "0AFF". A
                        // missing data part, a non-numeric count or a count outside Int16 throws,
                        // and each of these is reported and gives false.
                        string[] workValue = imOrg.getString().Split(new Char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                        bitUnuse = System.Convert.ToInt16(workValue[0].Trim());

                        if (type == "file")
                        {
                            utf8Value = Module1.file2byte(workValue[1].Trim());
                        }
                        else if (type == "base64")
                        {
                            utf8Value = Module1.base642byte(workValue[1].Trim());
                        }
                        else if (type == "hex")
                        {
                            utf8Value = Module1.hex2byte(workValue[1].Trim());
                        }
                        else
                        {
                            // An unrecognised format yields an empty array rather than null.
                            utf8Value = new byte[0];
                        }
                        workValue = null;
                    }
                    catch (System.Exception er)
                    {
                        Module1.errorMessage(3701, itemValue + "タグの未使用ビット数に間違いがあります。");
                        Module1.errorMessage2(er.Message);
                        funcReturnValue = false;
                        break;
                    }

                }
                else {
                    // Types other than bitString decode the whole trimmed value with the same
                    // format rules.
                    if (type == "file")
                    {
                        utf8Value = Module1.file2byte(imOrg.getString().Trim());
                    }
                    else if (type == "base64")
                    {
                        utf8Value = Module1.base642byte(imOrg.getString().Trim());
                    }
                    else if (type == "hex")
                    {
                        utf8Value = Module1.hex2byte(imOrg.getString().Trim());
                    }
                    else
                    {
                        utf8Value = new byte[0];
                    }

                }
                imOrg.nextIndex();
            }
        }


        return funcReturnValue;
    }

    /// <summary>
    /// Byte-keyed counterpart of the string overload. Each listed tag byte selects the asn1 setter
    /// beside it and passes the bytes unchanged. It returns true for every listed byte whatever the
    /// setter reports. Any other byte returns false and leaves valChild untouched.
    /// </summary>
    private bool setAsn1(byte tagType, asn1 valChild, byte[] charTemp, int bitUnuse)
    {
        bool funcReturnValue = true;
        if (tagType == 0x01)
        {
            valChild.setBoolean(charTemp);
        }
        else if (tagType == 0x02)
        {
            valChild.setInteger(charTemp);
        }
        else if (tagType == 0x03)
        {
            valChild.setBitString(charTemp);
        }
        else if (tagType == 0x04)
        {
            valChild.setOctetString(charTemp);
        }
        else if (tagType == 0x05)
        {
            valChild.setNull();
        }
        else if (tagType == 0x06)
        {
            valChild.setOID(charTemp);
        }
        else if (tagType == 0x0a)
        {
            valChild.setEnumerated(charTemp);
        }
        else if (tagType == 0x0c)
        {
            valChild.setUTF8String(charTemp);
        }
        else if (tagType == 0x13)
        {
            valChild.setPrintableString(charTemp);
        }
        else if (tagType == 0x16)
        {
            valChild.setIA5String(charTemp);
        }
        else if (tagType == 0x1e)
        {
            valChild.setBMPString(charTemp);
        }
        else if (tagType == 0x17)
        {
            valChild.setUTCTime(charTemp);
        }
        else if (tagType == 0x30)
        {
            valChild.setSequence(charTemp);
        }
        else if (tagType == 0x31)
        {
            valChild.setSet(charTemp);
        }
        else if (tagType == 0x80)
        {
            valChild.setChoice(charTemp);
        }
        else if (tagType == 0x81)
        {
            valChild.setCS81(charTemp);
        }
        else if (tagType == 0x82)
        {
            valChild.setCS82(charTemp);
        }
        else if (tagType == 0x83)
        {
            valChild.setCS83(charTemp);
        }
        else if (tagType == 0x84)
        {
            valChild.setCS84(charTemp);
        }
        else if (tagType == 0x85)
        {
            valChild.setCS85(charTemp);
        }
        else if (tagType == 0x86)
        {
            valChild.setCS86(charTemp);
        }
        else if (tagType == 0xa0)
        {
            valChild.setCSA0(charTemp);
        }
        else if (tagType == 0xa1)
        {
            valChild.setCSA1(charTemp);
        }
        else if (tagType == 0xa2)
        {
            valChild.setCSA2(charTemp);
        }
        else if (tagType == 0xa3)
        {
            valChild.setCSA3(charTemp);
        }
        else if (tagType == 0xa4)
        {
            valChild.setCSA4(charTemp);
        }
        else if (tagType == 0xa5)
        {
            valChild.setCSA5(charTemp);
        }
        else if (tagType == 0xa6)
        {
            valChild.setCSA6(charTemp);
        }
        else{
            funcReturnValue = false;
        }

        return funcReturnValue;
    }

    /// <summary>
    /// Called by makeAsn1 at an element's closing entry with either the joined child encodings or
    /// the decoded format bytes. The tag name picks the setter, and only bitString also receives
    /// bitUnuse. Returns true for every listed name regardless of the setter's own result. An
    /// unknown name returns false and leaves valChild untouched.
    /// </summary>
    private bool setAsn1(string tagName, asn1 valChild, byte[] charTemp, int bitUnuse)
    {
        bool funcReturnValue = true;
        if (tagName == "boolean")
        {
            valChild.setBoolean(charTemp);
        }
        else if (tagName == "int")
        {
            valChild.setInteger(charTemp);
        }
        else if (tagName == "bitString")
        {
            valChild.setBitString(bitUnuse, charTemp);
        }
        else if (tagName == "octetString")
        {
            valChild.setOctetString(charTemp);
        }
        else if (tagName == "null")
        {
            valChild.setNull();
        }
        else if (tagName == "oid")
        {
            valChild.setOID(charTemp);
        }
        else if (tagName == "enumerated")
        {
            valChild.setEnumerated(charTemp);
        }
        else if (tagName == "utf8String")
        {
            valChild.setUTF8String(charTemp);
        }
        else if (tagName == "printableString")
        {
            valChild.setPrintableString(charTemp);
        }
        else if (tagName == "ia5String")
        {
            valChild.setIA5String(charTemp);
        }
        else if (tagName == "bmpString")
        {
            valChild.setBMPString(charTemp);
        }
        else if (tagName == "utcTime")
        {
            valChild.setUTCTime(charTemp);
        }
        else if (tagName == "sequence")
        {
            valChild.setSequence(charTemp);
        }
        else if (tagName == "set")
        {
            valChild.setSet(charTemp);
        }
        else if (tagName == "choice")
        {
            valChild.setChoice(charTemp);
        }
        else if (tagName == "cs80")
        {
            valChild.setCS80(charTemp);
        }
        else if (tagName == "cs81")
        {
            valChild.setCS81(charTemp);
        }
        else if (tagName == "cs82")
        {
            valChild.setCS82(charTemp);
        }
        else if (tagName == "cs83")
        {
            valChild.setCS83(charTemp);
        }
        else if (tagName == "cs84")
        {
            valChild.setCS84(charTemp);
        }
        else if (tagName == "cs85")
        {
            valChild.setCS85(charTemp);
        }
        else if (tagName == "cs86")
        {
            valChild.setCS86(charTemp);
        }
        else if (tagName == "csA0")
        {
            valChild.setCSA0(charTemp);
        }
        else if (tagName == "csA1")
        {
            valChild.setCSA1(charTemp);
        }
        else if (tagName == "csA2")
        {
            valChild.setCSA2(charTemp);
        }
        else if (tagName == "csA3")
        {
            valChild.setCSA3(charTemp);
        }
        else if (tagName == "csA4")
        {
            valChild.setCSA4(charTemp);
        }
        else if (tagName == "csA5")
        {
            valChild.setCSA5(charTemp);
        }
        else if (tagName == "csA6")
        {
            valChild.setCSA6(charTemp);
        }
        else{
            funcReturnValue = false;
        }

        return funcReturnValue;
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
    /// Lets instances be used in using blocks. Calling it again only reruns the empty cleanup.
    /// </summary>
    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }


}
