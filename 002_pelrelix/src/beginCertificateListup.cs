/*
 * Reads a beginCertificate request through an xmlDesign element cursor and collects the
 * certificate type, the serial numbers and the output file name it asks for. It then writes a
 * listing drawn from a fileManagement store as a CSV or XML file. xmlProcess drives the run:
 * listupCertificate walks the top-level children and hands certificate and output start tags to
 * tagCertificate and tagOutput, which call tagSirialNumber and tagFilename. These parsers share
 * their results through instance fields rather than return values, and each returns the highest
 * code it met. Only when that code is zero does xmlProcess pick one of six writers, by extension,
 * by whether any serial numbers were kept, and by whether the type is CRL.
 */
using System;
using System.Collections.Generic;
using System.IO;

/// <summary>
/// Holds the parse state of one request between xmlProcess, the private tag parsers and the
/// writers; Dispose only drops the serial number array.
/// </summary>
class beginCertificateListup : IDisposable
{
    /// <summary>
    /// Code returned by xmlProcess: zero on success, otherwise the code from parsing or from the
    /// chosen writer.
    /// </summary>
    private int        errCode;            // processing's errorCode
    /// <summary>
    /// Number of serialNumber start tags met in the request; tagCertificate adds 63012 once this
    /// passes 1000.
    /// </summary>
    private int        countSirialNumber;  // count
    /// <summary>
    /// Counted once per start tag met; listupCertificate aborts when certificate or output passes 1
    /// and reports 63003 when either is still 0 at the closing tag.
    /// </summary>
    private int        countCertificate;   // count
    /// <summary>
    /// Counted across every filename tag; tagOutput uses it for both the missing-filename check and
    /// the duplicate check.
    /// </summary>
    private int        countFilename;      // count
    private int        countOutput;        // count
    /// <summary>
    /// Base name of the output file, taken from the last text value inside filename; each writer
    /// appends .csv or .xml to it.
    /// </summary>
    private string     valueFileName;      // filename
    /// <summary>
    /// 0 until tagFilename reads a valid extend attribute, then 3 for csv or 4 for xml; xmlProcess
    /// writes CSV only for 3, so any other value gives XML.
    /// </summary>
    private int        valueFileExtend;    // file's extend
    /// <summary>
    /// -1 when certificate has no attribute, 0 CA, 1 endEntity, 2 CRL; set by tagCertificate and
    /// used both to pick the store list and to pick the writer.
    /// </summary>
    private int        valueCertificateType;   // certificateType
    /// <summary>
    /// Serial numbers from the request that are positive and exist in the store, in request order,
    /// at most 1000; slots from sNumInd on are unused.
    /// </summary>
    private Int64[]    valueSirialNumberList;  // SirialNumberList
    /// <summary>
    /// Count of filled slots in valueSirialNumberList and index of the next free one; zero sends
    /// xmlProcess to the number-only listings.
    /// </summary>
    private int        sNumInd;                // SirialNumberIndex

    /// <summary>
    /// Element cursor over the request; every parser advances it with nextElement and reads the
    /// current node's type, name or text, and attribute pair.
    /// </summary>
    private xmlDesign       xds;           // design's class
    /// <summary>
    /// Certificate store, queried for whole lists of serial numbers and for single fields of one
    /// serial number by two-letter key.
    /// </summary>
    private fileManagement  fds;           // data's class


    /// <summary>
    /// Extension 0 and type 0 are the starting values; tagFilename and tagCertificate overwrite
    /// them only when their attributes parse.
    /// </summary>
    public beginCertificateListup()	// constructor
    {
        errCode = 0;
        countSirialNumber = 0;
        countCertificate = 0;
        countFilename = 0;
        countOutput = 0;
        valueFileName = null;
        valueFileExtend = 0;// undefined
        valueCertificateType = 0;//CA
        valueSirialNumberList = null;
        sNumInd = 0;
        xds = null;
        fds = null;
    }

    /// <summary>
    /// Only drops the reference so the array can be collected; both assignments leave the field
    /// null.
    /// </summary>
    private void releaseList()
    {
        if (valueSirialNumberList != null) {
            	valueSirialNumberList = null;
        }
        valueSirialNumberList = null;
    }
    /// <summary>
    /// Returns the text unchanged unless it holds a comma, quote, CR or LF; then it wraps it in
    /// quotes and doubles inner quotes, e.g. Acme, Inc. becomes "Acme, Inc." and say "hi" becomes
    /// "say ""hi""". Null is returned as null.
    /// </summary>
    private static string csvField(string s)
    {
        if (s == null || s.IndexOfAny(new char[] { ',', '"', '\r', '\n' }) < 0) return s;
        return "\"" + s.Replace("\"", "\"\"") + "\"";
    }
    /// <summary>
    /// Expects the reader placed so that the next nextElement yields the first child of
    /// beginCertificate, since listupCertificate advances before looking and rejects a
    /// beginCertificate start tag as unknown.
    /// </summary>
    public int xmlProcess(xmlDesign XD, fileManagement FD)
    {
        // Only errCode and the two references are reset here; the counters, sNumInd and the parsed
        // values keep whatever an earlier call on the same instance left.
        errCode = 0;
        xds = XD;
        fds = FD;

        // A fresh 1000-slot array for each call; tagSirialNumber stops with 63044 at the 1001st
        // accepted number.
        valueSirialNumberList = new Int64[1000];

        int ret;
        // Any nonzero code from parsing, including codes the parsers label as warnings, skips the
        // writers and is returned as the error.
        ret=listupCertificate();				// beginCertificate analysis
        if (ret == 0)
        {
            // For example extend csv, type CRL and two known serial numbers go to listupCSVcrl,
            // while the same request with no accepted serialNumber values goes to listupCSVnumber
            // and lists every CRL number in the store.
            if (valueFileExtend == 3)           // csv
            {
                if(sNumInd == 0) {              // when sirial-number void
                    ret=listupCSVnumber();
                } else if (valueCertificateType == 2) { // when Certificate's CRL
                    ret=listupCSVcrl();
                } else {                        // when other
                    ret=listupCSVcertificate();
                }

            }
            else                                // xml
            {
                if(sNumInd == 0) {              // when sirial-number void
                    ret=listupXMLnumber();
                } else if (valueCertificateType == 2) { // when Certificate's CRL
                    ret=listupXMLcrl();
                } else {                        // when other
                    ret=listupXMLcertificate();
                }

            }
            // The writers return 63008 only when no numbers were kept; exceptions from opening or
            // writing the file are not caught here and leave the method.
            if ( ret == 0) {
                Module1.infoMessage("指定された情報をリストアップしました。");
            } else {
                Module1.infoMessage("エラーが発生しました。処理を中止します。");
                errCode = ret;
            }
        } else {
            Module1.infoMessage("エラーが発生しました。処理を中止します。");
            errCode = ret;
        }

        return errCode;
    }
    /// <summary>
    /// Parses one serialNumber element whose start tag is current: reads its optional format
    /// attribute, then its text values up to the closing tag, and appends each number that is
    /// positive and in the store to valueSirialNumberList. Returns the largest code met, except
    /// that the overflow past 1000 returns 63044 at once, replacing any earlier code.
    /// </summary>
    private int tagSirialNumber()
    {
        int ret = 0;
        int ix;
        Int64[] itr;
        Int64 by;
        int elementFlag=0;
        Boolean hexFlag;

        // No attribute means decimal and format="hex" means base 16; any other pair records 63049,
        // and the values are then still read as decimal.
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue())) {
            hexFlag  =  false;
        } else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "hex"))
        {
            hexFlag = true;
        } else {
            hexFlag = false;
            ret = 63049;      // error
            Module1.errorMessage(63049, "sirialNumberタグの属性に間違いがあります。");
        }
        // Counted before the body is read, so a malformed tag still counts toward the 1000-tag
        // check in tagCertificate.
        countSirialNumber=countSirialNumber+1;

        while(true)
        {
            // Input ended before the closing tag: return what was gathered, without the
            // unclosed-tag report given after the loop.
            if (xds.nextElement() == false)
            {
                return ret;
            }
            // The closing tag is matched by the name serialNumber; reaching it with no text value
            // before it records 63043.
            if (xds.getType() == "E" && xds.getElement() == "serialNumber")       // E is end tag
            {
                if (elementFlag == 0)
                {
                    if (ret < 63043) ret=63043;  //  warning not have childEementTag
                    Module1.errorMessage(63043, "sirialNumberタグの子要素が指定されていません。");
                }
                return ret;	                // serialNumber is end
            }
            // A start tag or any other node type leaves the loop for the checks after it.
            if (xds.getType() != "V")
            {
                break;                      // not a value
            }
            try
            {
                // For example ff gives 255 with format="hex" but throws under decimal parsing and
                // lands in the catch; in hex, sixteen F digits parse to -1 and are rejected below
                // as not positive.
                if (hexFlag == true)
                {
                    by = Convert.ToInt64(xds.getElement(), 16);
                } else {
                    by = Convert.ToInt64(xds.getElement());
                }
                // Zero and negatives fail here and, like parse failures, record 63041 with the
                // offending text.
                if (by > 0)             // plus integer
                {
                    int Flag;
                    Flag=0;
                    // The number must appear in the store's full serial number list, found by a
                    // linear scan per value; the type chosen on certificate is not checked here.
                    itr=fds.getSerialNumberList();
                    if (itr != null ) {
                        for (ix = 0; ix < itr.Length ; ix++)
                        {
                            if (itr[ix] == by) {
                                Flag=1;
                                break;
                            }
                        }
                        itr=null;
                    }
                    // A number given twice is stored twice, as valueSirialNumberList itself is not
                    // searched.
                    if (Flag == 1 ) {
                        ix=sNumInd;
                        // Slots 0 to 999 fill in order; the 1001st accepted number returns 63044
                        // and leaves the first 1000 stored.
                        if (ix < 1000 ) {
                            valueSirialNumberList[ix]=by;
                            sNumInd++;
                        } else {
                            Module1.errorMessage(63044, "sirialNumberタグの指定が多すぎます。"); // error
                            Module1.errorMessageI(1000, "ヶ以上の指定はできません。");
                            ret = 63044;      // error
                            return ret;	                // error-abort
                        }
                    } else {
                        if (ret < 63042) ret=63042;  // warning specify value not exist
                        Module1.errorMessage(63042, "sirialNumberタグで指定された値は存在しません。");
                        Module1.errorMessage2(xds.getElement()+"は無効です。");
                    }
                }
                else {
                    if (ret < 63041) ret=63041;  // warning is not plus value sirial number
                    Module1.errorMessage(63041, "sirialNumberタグの子要素には正の整数値を指定してください。");
                    Module1.errorMessage2(xds.getElement()+"は無効です。");
                }
            }
            catch (Exception ex)
            {
                // Parse failures, such as non-digits or a value beyond Int64, give the same 63041
                // as non-positive numbers, followed by the exception text.
                if (ret < 63041) ret=63041;  // warning is not plus value sirial number
                Module1.errorMessage(63041, "sirialNumberタグの子要素には正の整数値を指定してください。");
                Module1.errorMessage2(xds.getElement()+"は無効です。");
                Module1.errorMessage2(ex.Message);
            }
            // Counts every text value, valid or not; from the second one on each adds 63042, yet
            // valid ones are still stored.
            elementFlag++;

            if (elementFlag >1)
            {
                if (ret < 63042 ) ret = 63042;//warning duplicate childElement's Tag
                Module1.errorMessage(63042, "sirialNumberタグの子要素が二回以上指定されています。" );
            }
        } // loopWhile nextElement

        // Reached only through the break above. A start tag here means serialNumber was never
        // closed: record 63040 and step back with backElement, leaving that start tag to the
        // caller's loop.
        if (xds.getType() == "T")       // T is start tag
        {
            if (ret < 63040) ret=63040;  //  not have closed tag error
            Module1.errorMessage(63040, "sirialNumberタグが閉じていません。");
            xds.backElement();          // child-tag(start) is look over 

        } else {
            // Any other node type, such as a closing tag of a different name, is reported as
            // unparsable with 5005.
            if (ret < 5005) ret=5005;     // error Xml Analysis
            Module1.errorMessage(5005, "タグの解析ができません。");
            Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
        }
        return ret;
    }
    // tagCertificate --------------------------------------
    private int tagCertificate()
    {
        // Parses the certificate element whose start tag is current, setting valueCertificateType
        // from its type attribute and passing each serialNumber child to tagSirialNumber; returns
        // the largest code met.
        int ret;
        // No attribute selects -1, which the number listings treat as every serial number and the
        // detailed writers handle like CA or endEntity; an unknown pair records 63019 and leaves
        // the earlier type.
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret=0;// none
            valueCertificateType = -1;
        } else if (string.Equals(xds.getAttribute(), "type")
              &&   string.Equals(xds.getAttrValue(), "CA"))
        {
            ret=0;// ok CA
            valueCertificateType = 0;
        } else if (string.Equals(xds.getAttribute(), "type")
               &&  string.Equals(xds.getAttrValue(), "endEntity"))
        {
            ret=0;// OK endEntity
            valueCertificateType = 1;
        } else if (string.Equals(xds.getAttribute(),"type")
               &&  string.Equals(xds.getAttrValue(), "CRL"))
        {
            ret=0;// OK CRL
            valueCertificateType = 2;
        } else {
            ret = 63019;// ERROR incorrect certificate's attribute
            Module1.errorMessage(63019, "certificateタグの属性に間違いがあります。");
        }
        // Counted on entry; listupCertificate aborts once this exceeds 1, after this method has
        // already run.
        countCertificate=countCertificate+1;
        // If no node follows the start tag, only the attribute result is returned.
        if (xds.nextElement())
        {
            while(true)
            {
                if (xds.getType() == "E" && xds.getElement() == "certificate")
                {
                    break;	//  certificate is end.
                }

                else if (xds.getType() == "T" && xds.getElement() == "serialNumber")
                {
                    // Child codes merge by keeping the larger, e.g. 63019 from the attribute and
                    // 63041 from the child give 63041.
                    int cs;
                    cs=tagSirialNumber();
                    if (ret < cs) ret = cs;
                    // Counts tags, not numbers: the 1001st serialNumber tag and each one after it
                    // add another 63012 report.
                    if (countSirialNumber > 1000) {
                        if (ret < 63012) ret = 63012;    // warning duplicate sirialNumber
                        Module1.errorMessage(63012, "sirialNumberタグが"+1000+"回以上指定されています。");
                    }
                }

                else if (xds.getType() == "V" )  // No end for Child-tag
                {
                    // Loose text directly inside certificate is reported and skipped, and the loop
                    // continues.
                    if (ret < 63011) ret = 63011;  // warning is not childElementTag(sirialNumber or several Tag.)
                    Module1.errorMessage(63011, "certificateタグの子要素に指定できない記述があります。");
                    Module1.errorMessage2(xds.getElement()+"は無効です。");
                } else
                {
                    // Any other start tag ends certificate parsing; stepping back leaves it for
                    // listupCertificate, which handles it as output if it is one and otherwise
                    // stops with 63001.
                    if (xds.getType()=="T")
                    {
                        xds.backElement();          // Child-tag(start) is look over end tag.child is all skip.
                    } else { // ? no tag
                        // Other node types, such as a closing tag of a different name, give 5005.
                        if (ret < 5005) ret = 5005;  // ERROR XmlAnalysisNG
                        Module1.errorMessage(5005, "タグの解析ができません。");
                        Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
                    }
                    break;
                }
                // Input ending before the closing certificate tag ends the loop without a separate
                // report.
                if (xds.nextElement()==false) {
                    break;
                }
            }
        }
        return ret;
    }
    // tagFilename ---------------------------
    private int tagFilename()
    {
        // Parses the filename element whose start tag is current: the extend attribute picks CSV
        // or XML and the text becomes valueFileName; returns the largest code met.
        int ret;
        int filenameValueFlag =0;

        // A missing and an unknown attribute both give 63619 and leave valueFileExtend as it was.
        if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
        {
            ret=63619; // ERROR xml file name's tag's attribute not exist
            Module1.errorMessage(63619, "filenameタグの属性が指定されていません。");
        } else if (string.Equals(xds.getAttribute(), "extend")
              &&   string.Equals(xds.getAttrValue(), "csv"))
        {
            ret=0;// OK  csv file
            valueFileExtend = 3;

        } else if (string.Equals(xds.getAttribute(), "extend")
               &&  string.Equals(xds.getAttrValue(), "xml"))
        {
            ret=0;// OK  xml file
            valueFileExtend = 4;

        } else {
            ret = 63619; // ERROR xml file name's tag's attribute is incorrect
            Module1.errorMessage(63619, "filenameタグの属性に間違いがあります。");
        }
        countFilename=countFilename+1;
        if (xds.nextElement())
        {
            while(true)
            {
                // Closing filename with no text before it records 63613 and leaves valueFileName
                // unchanged, which is null if no earlier filename set it.
                if (xds.getType() == "E" && xds.getElement() == "filename")
                {
                    if (filenameValueFlag == 0) // no value
                    {
                        if (ret < 63613) ret=63613;  // warning is no value
                        Module1.errorMessage(63613, "filenameタグの子要素が指定されていません。");

                    }
                    break;	//  filename is end.
                }

                else if (xds.getType() == "V" )
                {
                    // Each value replaces the previous one, so with two values the second is used
                    // and 63612 is recorded.
                    valueFileName = xds.getElement();
                    filenameValueFlag++;
                    if (filenameValueFlag > 1)
                    {
                            if (ret < 63612) ret=63612;     // warning filename taags' value duplicate
                            Module1.errorMessage(63612, "filenameタグの子要素が二回以上指定されています。");
                    }
                } else if (xds.getType() == "T")       // T is Tag. filename is no end tag
                {
                    // A start tag inside filename counts as a missing closing tag; stepping back
                    // returns it to tagOutput, which accepts it only if it is another filename and
                    // otherwise stops with 63600.
                    if (ret < 63610) ret=63610;  // not have closedTAG
                    Module1.errorMessage(63610, "filenameタグが閉じていません。");
                    xds.backElement();// child-tag(start) is look over end tag.child is all skip.
                    break;

                } else   {                         // ? no tag
                    // Other node types give 5005 and end the element.
                    if (ret < 5005) ret=5005;//	ERROR XmlAnalisisNG
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
                    break;
                }
                if (xds.nextElement()==false)  {
                    break;                      // is not endTAG
                }
            }
        }
        return ret;
    }

    // tagOutput ---------------------------
    private int tagOutput()
    {
        // Parses the output element whose start tag is current; it takes no attributes and only
        // filename children, and returns the largest code met.
        int ret = 0;

        // Any attribute name or value present records 63609, and the children are still parsed.
        if (!(string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue())))
        {
            ret=63609;// ERROR specify tag's attribute
            Module1.errorMessage(63609, "outputタグに属性は指定できません。");
        }
        countOutput=countOutput+1;
        if (xds.nextElement())
        {
            while(true)
            {
                if (xds.getType() == "E" && xds.getElement() == "output")
                {
                    // With no filename read, valueFileName is still null, so 63603 is recorded.
                    if (countFilename < 1 ) {
                        if (ret < 63603) ret = 63603;  // warning is not filenameTag
                        Module1.errorMessage(63603, "outputタグの子要素に不足があります。");
                        Module1.errorMessage2("filenameタグは必須です。");
                    }
                    break;	//  endTag output
                }
                else if (xds.getType() == "T" && xds.getElement() == "filename")
                {
                    int cs = tagFilename();
                    if (ret < cs) ret = cs;
                    // A second filename records 63602, while its values still replace
                    // valueFileName.
                    if (countFilename > 1) {
                        if (ret < 63602) ret = 63602;     // warning duplicate childTag
                        Module1.errorMessage(63602, "filenameタグが二回以上指定されています。");
                    }
                }
                else if (xds.getType() == "V" )
                {
                    // Loose text inside output is reported with 63601 and skipped.
                    if (ret < 63601) ret = 63601;  // warning is not childElementTag(filename)
                    Module1.errorMessage(63601, "outputタグの子要素に指定できない記述があります。");
                    Module1.errorMessage2(xds.getElement()+"は無効です。");
                } else  if (xds.getType() == "T") { // T is Tag. not allowed child tag
                    // Any other start tag ends output parsing with 63600 and, unlike in
                    // tagCertificate, is not stepped back.
                    if (ret < 63600) ret = 63600; // error  not allowed tag
                    Module1.errorMessage(63600, "outputタグの子要素に指定できないタグがあります。");
                    Module1.errorMessage2(xds.getElement()+"タグは指定できません。");
                    break;
                } else   {                         // ? no tag
                    if (ret < 5005) ret = 5005;// ERROR XmlAnalisisNG
                    Module1.errorMessage(5005, "タグの解析ができません。");
                    Module1.errorMessage2(xds.getElement()+"("+xds.getType()+")に問題があります。");
                    break;
                }
                // Input ending early stops the loop without a missing-tag report.
                if ( xds.nextElement()==false ) break;  // is not endTAG
            }
        }
        return ret;
    }

    // listupCSVnumber =====================
    private int listupCSVnumber()
    {
        // Writes the store's serial numbers of the chosen type to valueFileName.csv: a title line,
        // then one line per number. Used when no serial numbers were accepted, and always returns
        // 0.
        string        lineWork;
        Int64[]       numberList;
        System.IO.StreamWriter fw;
        Int64         ix;

        lineWork = "sirial number list of ";
        // Type -1 falls to the default case and lists every serial number in the store.
        switch(valueCertificateType) {
            case 0: // CA
                lineWork=lineWork+"CA";
                numberList = fds.getAuthorityList();
                break;
            case 1: // endEntity
                lineWork=lineWork+"endEntity";
                numberList = fds.getEndentityList();
                break;
            case 2: // Certification Revocate List
                lineWork=lineWork+"Certification Revocate List";
                numberList = fds.getCertRevoList();
                break;
            default: // All
                lineWork=lineWork+"ALL";
                numberList = fds.getSerialNumberList();
                break;
        }
        // The false argument opens without appending, so an existing file of that name is
        // overwritten.
        fw = new StreamWriter(valueFileName+".csv",false);
        fw.WriteLine(lineWork);
        // A null list leaves only the title line; for CA numbers 5 and 12 the file reads sirial
        // number list of CA, sirial number,5, sirial number,12 on three lines.
        if (numberList != null ) {
            for (ix = 0; ix < numberList.Length; ix++) {
                lineWork = "sirial number,"+numberList[ix];
                fw.WriteLine(lineWork);
            }
        }
        fw.Close();
        fw = null;
        return 0;
    }
    // listupXMLnumber --------------------
    private int listupXMLnumber()
    {
        // XML form of listupCSVnumber: writes valueFileName.xml with a beginCertificate root, one
        // certificate element whose type attribute names the chosen type (left out for -1), and a
        // serialNumber element per number; always returns 0.
        string        lineWork;
        Int64[]       numberList;
        System.IO.StreamWriter fw;
        Int64         ix;

        // Starts null; appending a string to null in C# yields just that string.
        lineWork = null;
        switch(valueCertificateType)
        {
            case 0:// CA
                lineWork=lineWork+ "  <certificate type=\"CA\">";
                numberList=fds.getAuthorityList();
                break;
            case 1:// endEntity
                lineWork=lineWork+ "  <certificate type=\"endEntity\">";
                numberList=fds.getEndentityList();
                break;
            case 2:// CRL
                lineWork=lineWork+ "  <certificate type=\"CRL\">";
                numberList=fds.getCertRevoList();
                break;
            default: // All
                lineWork=lineWork+ "  <certificate>";
                numberList=fds.getSerialNumberList();
                break;
        }
        fw = new StreamWriter(valueFileName+".xml",false);
        fw.WriteLine("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
        fw.WriteLine("<beginCertificate>");
        fw.WriteLine(lineWork);
        // For CRL numbers 3 and 7 the certificate type="CRL" element holds serialNumber elements
        // with 3 and 7.
        if (numberList != null ) {
            for (ix = 0; ix < numberList.Length; ix++) {
                lineWork="    <serialNumber>"+numberList[ix]+"</serialNumber>";
                fw.WriteLine(lineWork);
            }
        }
        fw.WriteLine("  </certificate>");
        fw.WriteLine("</beginCertificate>");
        fw.Close();
        fw = null;
        return 0;
    }
    // listupCSVcertificate --------------------
    private int listupCSVcertificate()
    {
        // Writes one CSV row per kept serial number, in request order, to valueFileName.csv, with
        // each field fetched from fds by two-letter key for that number; returns 63008 if none
        // were kept.
        System.IO.StreamWriter fw;
        Int32         ix;
        Int64         teint;
        Int64         jx;
        int           ret = 0;

        if(sNumInd != 0) {      // if record exits
            // A title line comes first, then a header of 28 names; each data row writes 28 fields
            // in the same order.
            fw = new System.IO.StreamWriter(valueFileName+".csv",false);
            fw.WriteLine("selected for certificate");
            fw.Write("{0},","version");
            fw.Write("{0},","serialNumber");
            fw.Write("{0},","signatureAlgorithm");
            fw.Write("{0},","issuer");
            fw.Write("{0},","notBefore");
            fw.Write("{0},","notAfter");
            fw.Write("{0},","timezone");
            fw.Write("{0},","countryName");
            fw.Write("{0},","stateOrProvinceName");
            fw.Write("{0},","localityName");
            fw.Write("{0},","organizationName");
            fw.Write("{0},","organizationUnitName");
            fw.Write("{0},","commonName");
            fw.Write("{0},","eMail");
            fw.Write("{0},","postalCode");
            fw.Write("{0},","streetAddress");
            fw.Write("{0},","jurisdictionOfIncorporationCountryName");
            fw.Write("{0},","jurisdictionOfIncorporationStateOrProvinceName");
            fw.Write("{0},","jurisdictionOfIncorporationLocalityName");
            fw.Write("{0},","jurisdictionOfIncorporationNumber");
            fw.Write("{0},","cA");
            fw.Write("{0},","keySize");
            fw.Write("{0},","cryptographicProviderNames");
            fw.Write("{0},","reasonCode");
            fw.Write("{0},","revocateDate");
            fw.Write("{0},","timezone");
            fw.Write("{0},","filename");
            fw.WriteLine("csr");
            // jx only holds ix as an Int64 index; both have the same value.
            for (ix=0; ix < sNumInd; ix++) {
                jx=ix;
                // Version, serial number, algorithm, issuer and key size are written as they come;
                // the text fields from notBefore on pass through csvField, so a comma or quote
                // stays inside one cell.
                fw.Write(fds.getString(valueSirialNumberList[jx],"vs")+",");// version list
                teint=fds.getInt64(valueSirialNumberList[jx],"sn");
                fw.Write(teint+",");// serialNumber list
                fw.Write(fds.getString(valueSirialNumberList[jx],"sg")+",");// signatureAlgorithm list
                // An issuer of 0 is written as mySelf; any other value is written as the issuer's
                // number.
                if((teint=fds.getInt64(valueSirialNumberList[jx],"is"))!= 0) { // issuer list
                    fw.Write(teint+",");
                } else {
                    fw.Write("mySelf"+",");
                }
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"nb"))+",");// notBefore list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"na"))+",");// notAfter list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx], "nt"))+",");//timezone list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"C_"))+",");// countryName list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"S_"))+",");// stateOrProvinceName list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"L_"))+",");// localityName list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"O_"))+",");// organizationName list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"OU"))+",");// organizationUnitName list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"CN"))+",");// commonName list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"EM"))+",");// eMail list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"PO"))+",");// postalCode list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"ST"))+",");// streetAddress list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"JC"))+",");// jcn
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"JS"))+",");// jsn
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"JL"))+",");// jln
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"JN"))+",");// number
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"be"))+",");// basicConstraints
                teint=fds.getInt64(valueSirialNumberList[jx],"Ks");
                fw.Write(teint+",");// keySize list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"Pn"))+",");// providerName list
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"rc"))+",");// reasonCode
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"rd"))+",");// revocateDate
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"rz"))+",");// revocateTimezone
                fw.Write(csvField(fds.getString(valueSirialNumberList[jx],"Of"))+",");// outputFile list 
                fw.WriteLine(csvField(fds.getString(valueSirialNumberList[jx],"cn")));// csr list
            }
            fw.Close();
            fw = null;
        } else {  //  certificate record does not exist
            ret=63008;
            Module1.errorMessage(63008, "証明書記録が取得できませんでした。");
        }
        return ret;
    }

    // listupCSVcrl --------------------
    private int listupCSVcrl()
    {
        // Writes one CSV row per kept serial number to valueFileName.csv for CRL records: version,
        // algorithm, issuer number, this and next update with their timezones, the sn value as
        // cRLNumber, and output file name; returns 63008 if none were kept.
        System.IO.StreamWriter fw;
        Int32         ix;
        Int64         teint;
        Int64         jx;
        int           ret = 0;

        if(sNumInd != 0) {      // if record exits
            fw = new System.IO.StreamWriter(valueFileName+".csv",false);
            fw.WriteLine("selected for certificate revocate list");
            fw.Write("{0},","version");
            fw.Write("{0},","signatureAlgorithm");
            fw.Write("{0},","issuer");
            fw.Write("{0},","thisUpdate");
            fw.Write("{0},","timezone");
            fw.Write("{0},","nextUpdate");
            fw.Write("{0},","timezone");
            fw.Write("{0},","cRLNumber");
            fw.Write("{0},","filename");
            // The header and every data row end with a single space before the line break.
            fw.WriteLine(" ");
            for (ix=0; ix < sNumInd; ix++) {
                jx=ix;
                // No field here goes through csvField, and an issuer of 0 is written as 0.
                fw.Write(fds.getString(valueSirialNumberList[jx],"vs")+",");// version list
                fw.Write(fds.getString(valueSirialNumberList[jx],"sg")+",");// signatureAlgorithm list
                teint=fds.getInt64(valueSirialNumberList[jx],"is");// issuer list
                fw.Write(teint+",");
                fw.Write(fds.getString(valueSirialNumberList[jx],"rt")+",");// thisUpdate list
                fw.Write(fds.getString(valueSirialNumberList[jx],"ru") + ",");// thisUpdate timezone list
                fw.Write(fds.getString(valueSirialNumberList[jx],"rn")+",");// nextUpdate list
                fw.Write(fds.getString(valueSirialNumberList[jx],"rm") + ",");// nextUpdate timezone list
                teint=fds.getInt64(valueSirialNumberList[jx],"sn");
                fw.Write(teint+",");// crlNumber list
                fw.Write(fds.getString(valueSirialNumberList[jx],"Of"));// output file list 
                fw.WriteLine(" ");
            }
            fw.Close();
            fw = null;
        } else {  //  revocation list record does not exist
            ret=63008;
            Module1.errorMessage(63008, "失効リスト記録が取得できませんでした。");
        }
        return ret;
    }

    // listupXMLcertificate ======
    private int listupXMLcertificate()
    {
        // Writes valueFileName.xml with a beginCertificate root holding one certificate element
        // per kept serial number, in request order, grouping fields into validity, subject,
        // extensions, subjectPrivatekey, revocate, output and OTHER; returns 63008 if none were
        // kept.
        System.IO.StreamWriter fw;
        Int32         ix;
        Int64         teint;
        Int64         jx;
        String        tetes;
        String        tetls;
        int           ret = 0;

        if(sNumInd != 0) {      // if record exits
            fw = new System.IO.StreamWriter(valueFileName+".xml",false);
            fw.WriteLine("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
            fw.WriteLine("<{0}>","beginCertificate");
            for (ix=0; ix < sNumInd; ix++) {
                fw.WriteLine("  <{0}>","certificate");
                fw.Write("    <{0}>","version");
                jx=ix;
                fw.Write(fds.getString(valueSirialNumberList[jx],"vs"));// version
                fw.WriteLine("</{0}>","version");
                fw.Write("    <{0}>","serialNumber");
                teint=fds.getInt64(valueSirialNumberList[jx],"sn");
                fw.Write(teint);// serialNumber
                fw.WriteLine("</{0}>","serialNumber");
                fw.Write("    <{0}>","signatureAlgorithm");
                fw.Write(fds.getString(valueSirialNumberList[jx],"sg"));// signatureAlgorithm
                fw.WriteLine("</{0}>","signatureAlgorithm");
                fw.Write("    <{0}>","issuer");
                // An issuer of 0 is written as mySelf, as in the CSV writer.
                if((teint=fds.getInt64(valueSirialNumberList[jx],"is"))!= 0){// issuer
                    fw.Write(teint);
                } else {
                    fw.Write("mySelf");
                }
                fw.WriteLine("</{0}>","issuer");
                // validity carries a timezone attribute only when the nt field is non-empty;
                // indexing by ix here is the same as by jx.
                tetes=fds.getString(valueSirialNumberList[ix],"nt");
                if (string.IsNullOrEmpty(tetes)) {
                    fw.WriteLine("    <{0}>","validity");           // timezone
                } else {
                    fw.WriteLine("    <{0} {1}=\"{2}\">", "validity", "timezone", tetes);           // timezone
                }
                fw.Write("      <{0}>","notBefore"); // notBefore
                fw.Write(fds.getString(valueSirialNumberList[jx],"nb"));
                fw.WriteLine("</{0}>","notBefore");
                fw.Write("      <{0}>","notAfter"); // notAfter
                fw.Write(fds.getString(valueSirialNumberList[jx],"na"));
                fw.WriteLine("</{0}>","notAfter");
                fw.WriteLine("    </{0}>","validity");
                fw.WriteLine("    <{0}>","subject");
                fw.Write("      <{0}>","countryName");// countryName
                // Subject fields pass through SecurityElement.Escape, which turns <, >, &, quotes
                // and apostrophes into entities, e.g. A&B becomes A&amp;B; the other fields in
                // this method are written unescaped.
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"C_")));
                fw.WriteLine("</{0}>","countryName");
                fw.Write("      <{0}>","stateOrProvinceName");// stateOrProvinceName
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"S_")));
                fw.WriteLine("</{0}>","stateOrProvinceName");
                fw.Write("      <{0}>","localityName");// localityName
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"L_")));
                fw.WriteLine("</{0}>","localityName");
                fw.Write("      <{0}>","organizationName");// organizationName
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"O_")));
                fw.WriteLine("</{0}>","organizationName");
                fw.Write("      <{0}>","organizationUnitName");// organizationUnitName
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"OU")));
                fw.WriteLine("</{0}>","organizationUnitName");
                fw.Write("      <{0}>","commonName");//commonName
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"CN")));
                fw.WriteLine("</{0}>","commonName");
                fw.Write("      <{0}>","eMail");// eMail
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"EM")));
                fw.WriteLine("</{0}>","eMail");
                fw.Write("      <{0}>","postalCode");// postalCode
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"PO")));
                fw.WriteLine("</{0}>","postalCode");
                fw.Write("      <{0}>","streetAddress");// streetAddress
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"ST")));
                fw.WriteLine("</{0}>","streetAddress");
                fw.Write("      <{0}>", "jurisdictionOfIncorporationCountryName");// jurisdictionOfIncorporationCountryName
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"JC")));
                fw.WriteLine("</{0}>", "jurisdictionOfIncorporationCountryName");
                fw.Write("      <{0}>", "jurisdictionOfIncorporationStateOrProvinceName");// jurisdictionOfIncorporationStateOrProvinceName
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"JS")));
                fw.WriteLine("</{0}>", "jurisdictionOfIncorporationStateOrProvinceName");
                fw.Write("      <{0}>", "jurisdictionOfIncorporationLocalityName");// jurisdictionOfIncorporationLocalityName
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx],"JL")));
                fw.WriteLine("</{0}>", "jurisdictionOfIncorporationLocalityName");
                fw.Write("      <{0}>", "jurisdictionOfIncorporationNumber");// jurisdictionOfIncorporationNumber
                fw.Write(System.Security.SecurityElement.Escape(fds.getString(valueSirialNumberList[jx], "JN")));
                fw.WriteLine("</{0}>", "jurisdictionOfIncorporationNumber");
                fw.WriteLine("    </{0}>","subject");
                fw.WriteLine("    <{0}>","extensions");
                fw.WriteLine("      <{0}>","basicConstraints");
                fw.Write("        <{0}>","cA");// basicConstraints
                fw.Write(fds.getString(valueSirialNumberList[jx],"be"));
                fw.WriteLine("</{0}>","cA");
                fw.WriteLine("      </{0}>","basicConstraints");
                fw.WriteLine("    </{0}>","extensions");
                fw.WriteLine("    <{0}>","subjectPrivatekey");
                fw.Write("      <{0}>","keySize");// keySize
                teint=fds.getInt64(valueSirialNumberList[jx],"Ks");
                fw.Write(teint);
                fw.WriteLine("</{0}>","keySize");
                fw.Write("      <{0}>","cryptographicProviderNames");// cryptographicProviders
                fw.Write(fds.getString(valueSirialNumberList[jx],"Pn"));
                fw.WriteLine("</{0}>","cryptographicProviderNames");
                fw.WriteLine("    </{0}>","subjectPrivatekey");
                fw.WriteLine("    <{0}>","revocate");
                fw.Write("      <{0}>","reasonCode");// reasonCode
                fw.Write(fds.getString(valueSirialNumberList[jx],"rc"));
                fw.WriteLine("</{0}>","reasonCode");
                // revocateDate gets a timezone attribute only when rz is non-empty; the date text
                // is the same in both branches.
                tetls=fds.getString(valueSirialNumberList[jx], "rz");
                if(string.IsNullOrEmpty(tetls)) {
                    fw.Write("      <{0}>","revocateDate");// revocateDate
                    fw.Write(fds.getString(valueSirialNumberList[jx],"rd"));
                    fw.WriteLine("</{0}>","revocateDate");
                } else {
                    fw.Write("      <{0} {1}=\"{2}\">","revocateDate", "timezone", tetls);// revocateTimezone
                    fw.Write(fds.getString(valueSirialNumberList[jx],"rd"));// revocateDate
                    fw.WriteLine("</{0}>","revocateDate");
                }
                fw.WriteLine("    </{0}>","revocate");
                fw.WriteLine("    <{0}>","output");
                fw.Write("      <{0}>","filename");// output file name
                fw.Write(fds.getString(valueSirialNumberList[jx],"Of"));
                fw.WriteLine("</{0}>","filename");
                fw.WriteLine("    </{0}>","output");
                // The csr value sits in an OTHER wrapper element.
                fw.WriteLine("    <OTHER>");
                fw.Write("      <{0}>","csr");// csr
                fw.Write(fds.getString(valueSirialNumberList[jx],"cn"));
                fw.WriteLine("</{0}>","csr");
                fw.WriteLine("    </OTHER>");
                fw.WriteLine("  </{0}>","certificate");
            }
            fw.WriteLine("</{0}>","beginCertificate");
            fw.Close();
            fw = null;
        } else {     //  certificate record does not exist
            ret=63008;
            Module1.errorMessage(63008, "証明書記録が取得できませんでした。");
        }
        return ret;
    }

    // listupXMLcrl ======
    private int listupXMLcrl()
    {
        // Writes valueFileName.xml with a beginX509crl root and one list element per kept serial
        // number, in request order; returns 63008 if none were kept.
        System.IO.StreamWriter fw;
        Int32         ix;
        Int64         teint;
        Int64         jx;
        String        tetes;
        String        tetms;
        int           ret = 0;

        if(sNumInd != 0) {      // if record exits
            fw = new System.IO.StreamWriter(valueFileName+".xml",false);
            fw.WriteLine("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
            fw.WriteLine("<{0}>", "beginX509crl");
            for (ix=0; ix < sNumInd; ix++) {
                fw.WriteLine("  <{0}>", "list");
                fw.Write("    <{0}>", "version");
                jx=ix;
                fw.Write(fds.getString(valueSirialNumberList[jx],"vs"));// version
                fw.WriteLine("</{0}>", "version");
                fw.Write("    <{0}>", "signatureAlgorithm");
                fw.Write(fds.getString(valueSirialNumberList[jx],"sg"));// signatureAlgorithm
                fw.WriteLine("</{0}>", "signatureAlgorithm");
                fw.Write("    <{0}>", "issuer");
                // The issuer is written as its number even when 0, unlike in listupXMLcertificate.
                teint=fds.getInt64(valueSirialNumberList[jx],"is");// issuer
                fw.Write(teint);
                fw.WriteLine("</{0}>", "issuer");
                // thisUpdate and nextUpdate each get a timezone attribute only when ru or rm is
                // non-empty.
                tetes=fds.getString(valueSirialNumberList[ix],"ru");
                if (string.IsNullOrEmpty(tetes)) {
                    fw.Write("    <{0}>","thisUpdate");// thisUpdate
                    fw.Write(fds.getString(valueSirialNumberList[jx],"rt"));
                    fw.WriteLine("</{0}>","thisUpdate");
                } else {
                    fw.Write("    <{0} {1}=\"{2}\">","thisUpdate", "timezone", tetes);// thisUpdate
                    fw.Write(fds.getString(valueSirialNumberList[jx],"rt"));
                    fw.WriteLine("</{0}>","thisUpdate");
                }
                tetms=fds.getString(valueSirialNumberList[jx],"rm");
                if (string.IsNullOrEmpty(tetms)) {
                    fw.Write("    <{0}>","nextUpdate");// nextUpdate
                    fw.Write(fds.getString(valueSirialNumberList[jx],"rn"));
                    fw.WriteLine("</{0}>","nextUpdate");
                } else {
                    fw.Write("    <{0} {1}=\"{2}\">", "nextUpdate", "timezone", tetms);// nextUpdate
                    fw.Write(fds.getString(valueSirialNumberList[jx],"rn"));
                    fw.WriteLine("</{0}>","nextUpdate");
                }
                fw.Write("    <{0}>", "cRLNumber");// crlNumber
                // cRLNumber is the value stored under sn for this serial number.
                teint=fds.getInt64(valueSirialNumberList[jx],"sn");
                fw.Write(teint);
                fw.WriteLine("</{0}>", "cRLNumber");
                fw.Write("    <{0}>", "filename");// output file name
                fw.Write(fds.getString(valueSirialNumberList[jx],"Of"));
                fw.WriteLine("</{0}>", "filename");
                fw.WriteLine("  </{0}>", "list");
            }
            fw.WriteLine("</{0}>","beginX509crl");
            fw.Close();
            fw = null;
        } else {     //  revocation list record does not exist
            ret=63008;
            Module1.errorMessage(63008, "失効リスト記録が取得できませんでした。");
        }
        return ret;
    }

    private int listupCertificate()		// beginCertificate analysis
    {
        // Walks the children of beginCertificate, sending certificate and output start tags to
        // their parsers. Child codes merge by keeping the larger, but the duplicate, unknown-tag
        // and missing-tag codes are assigned outright and replace any earlier code.
        int ret = 0;
        if (xds.nextElement()) {
            while(true) {
                // Required tags are checked only on reaching the closing beginCertificate tag; if
                // both are missing, only certificate is named.
                if(xds.getType() == "E" && xds.getElement() == "beginCertificate")//beginCertificate end
                {
                    if (countCertificate < 1 ) {
                        ret=63003;  // ERROR not exist must Tag.
                        Module1.errorMessage(63003, "beginCertificateタグの子要素に不足があります。");
                        Module1.errorMessage2("certificateタグは必須です。");
                    } else if (countOutput < 1 ) {
                        ret=63003;  // ERROR not exist must Tag.
                        Module1.errorMessage(63003, "beginCertificateタグの子要素に不足があります。");
                        Module1.errorMessage2("outputタグは必須です。");
                    }
                    break;      // end
                } else if (xds.getType() == "T" && xds.getElement() == "certificate") {
                    int cs;
                    cs = tagCertificate();
                    if (ret < cs) ret=cs;
                    // A second certificate is fully parsed first, so its numbers may already be
                    // stored and its type set before 63002 ends the walk.
                    if (countCertificate > 1) {
                        ret = 63002;   // ERROR exist duplicate tag
                        Module1.errorMessage(63002, "certificateタグが二回以上指定されています。");
                        break;	            // error-abort
                    }
                } else if (xds.getType() == "T" && xds.getElement() == "output") {
                    int cs;
                    cs = tagOutput();
                    if (ret < cs) ret=cs;
                    // As with certificate, a second output has already run tagOutput, and may have
                    // replaced valueFileName, before 63002 ends the walk.
                    if (countOutput > 1) {
                        ret = 63002;    // ERROR exist duplicate tag
                        Module1.errorMessage(63002, "outputタグが二回以上指定されています。");
                        break;	            // error-abort
                    }
                } else {
                    // Text and unmatched closing tags at this level also land here, as only the
                    // three cases above are recognised.
                    ret = 63001;    // ERROR don't analysis in exist tag
                    Module1.errorMessage(63001, "処理できないタグが見つかりました。");
                    Module1.errorMessage2(xds.getElement()+"は無効です。");
                    break;	            // error-abort
                }
                // Input ending before the closing tag ends the walk without the required-tag
                // checks.
                if (xds.nextElement()==false) {
                    break;
                }
            } // loopWhile
        }
        return ret;
    }

    //----------
    protected virtual void Dispose(Boolean disposing)
    {
        // Dispose() passes true; with false nothing is released.
        if (disposing) {
            releaseList();
        }
    }
    public void Dispose() // implements IDisposable.Dispose
    {
        // SuppressFinalize tells the runtime not to run a finalizer for this object once it has
        // been disposed.
        Dispose(true);
        GC.SuppressFinalize(this);
    }
    //----------
}
