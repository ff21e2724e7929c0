/*
 * Parses ASN.1 BER/DER-encoded bytes into a tree of elements, each holding its tag byte, content
 * length and a copy of its content. execAnalyze reads one tag-length-value header from the front
 * of the buffer and copies the content. For constructed or wrapping tags it then parses fresh
 * child instances over the content, stepping by each child's totalSize. Call execAnalyze before
 * the getters, which decode the stored content as a date, an object identifier or an unsigned
 * integer, or walk the children; Dispose releases the whole subtree.
 */
using System;
using System.Text;

internal class analyze : IDisposable{

    // インスタンス変数
    private Byte myType;
    private long mySize;
    /// <summary>
    /// Copy of the content bytes; stays null when the content length is 0.
    /// </summary>
    private Byte[] myData;
    private int childCount;
    /// <summary>
    /// Starts with 20 slots and doubles when full; only the first childCount entries are live
    /// children.
    /// </summary>
    private analyze[] childElement;
    /// <summary>
    /// For the indefinite form this is the index of the 00 00 terminator, not past it; other forms
    /// point just past the element.
    /// </summary>
    private long nextId;
    /// <summary>
    /// Whole encoded length: tag, length octets and content, plus the two terminator bytes in the
    /// indefinite form; a parent adds this to reach the next sibling.
    /// </summary>
    private long totalSize;

    // メソッド
    public analyze(){
        myType = 0;
        mySize = 0;
        myData = null;
        childCount = 0;
        childElement = new analyze[20];
        totalSize = 0;
    }
    /// <summary>
    /// Disposes each live child first so the subtree is released recursively, then resets every
    /// field, leaving the child array null.
    /// </summary>
    private void releaseAll(){
        if (myData != null){
            myData = null;
        }
        
        for (int i = 0; i < childCount; i++){
            if (childElement[i] != null){
                childElement[i].Dispose();
            }
        }             
        myType = 0;
        mySize = 0;
        myData = null;
        childCount = 0;
        childElement = null;
        totalSize = 0;
    }                
    /// <summary>
    /// Returns false before setting any field when the buffer has under two bytes, the tag is not
    /// listed, or the stated length runs past the buffer. Bytes after the element are ignored,
    /// which lets a parent pass all its remaining content.
    /// </summary>
    public bool execAnalyze(Byte[] binTemp){    // バイナリデータを解析して子要素を全て生成する(メインロジック)

        long workSize = 0;    
        Byte[] wkChild;
        analyze wkAnalyze;
        bool ret = false;
        int wkCount;
        
        if (binTemp.Length <= 1){
            return ret; 
        }                             
        
        // Any first byte outside this list makes the parse fail.
        switch (binTemp[0]){                    
            case 0x01: // BOOLEAN
            case 0x02: // INTEGER
            case 0x03: // BIT STRING
            case 0x04: // OCTET STRING
            case 0x05: // NULL
            case 0x06: // OBJECT IDENTIFIER
            case 0x0c: // UTF8String
            case 0x13: // PrintableString
            case 0x14: // TeletexString
            case 0x15: // VideotexString
            case 0x16: // IA5String
            case 0x1e: // BMPString
            case 0x17: // UTCTime
            case 0x18: // GeneralizedTime
            case 0x30: // SEQUENCE
            case 0x31: // SET
            case 0x80: // [0]
            case 0x81: // [1]
            case 0x82: // [2]
            case 0x83: // [3]
            case 0x84: // [4]
            case 0x85: // [5]
            case 0x86: // [6]
            case 0xa0: // [0] constructed
            case 0xa1: // [1] constructed
            case 0xa2: // [2] constructed
            case 0xa3: // [3] constructed
            case 0xa4: // [4] constructed
            case 0xa5: // [5] constructed
            case 0xa6: // [6] constructed
                break;
            default:          
                return ret;
        }
        switch (binTemp[1]){
            // Zero length: a 2-byte element with no data and no children.
            case 0:
                workSize = 0;
                myType = binTemp[0];
                mySize = 0;
                totalSize = 2;
                nextId = 0;
                break;
            // Indefinite form: the first 00 00 pair found from index 2 ends the content, e.g. 30
            // 80 02 01 05 00 00 gives workSize 5, mySize 3, totalSize 7. With no pair the parse
            // fails.
            case 0x80:
                workSize = 2;
                while (workSize < binTemp.Length - 1){
                    if (binTemp[workSize] == 0 && binTemp[workSize+1] == 0){
                        break;
                    }                   
                    workSize++;
                }        
                if (workSize >= binTemp.Length - 1){
                    return ret;
                }   
                myType = binTemp[0];
                mySize = workSize - 2;            
                totalSize = (workSize + 2);
                nextId = workSize;                
                break;
            default:
                // Short form: the low 7 bits are the length, e.g. 30 03 … gives mySize 3 and
                // totalSize 5.
                if ((binTemp[1] & 0x80)== 0x00){
                    workSize = (binTemp[1] & 0x7f);                    
                    if (workSize + 2 > binTemp.Length){
                        return ret;
                    }
                    myType = binTemp[0];
                    mySize = workSize;
                    totalSize = (workSize + 2);
                    nextId = (workSize + 2);
                }else{
                    // Long form: the low 7 bits count big-endian length octets, e.g. 04 82 01 00
                    // gives lgLen 2, workSize 256, totalSize 260. Both the octets and the content
                    // must fit in the buffer.
                    int lgLen = (binTemp[1] & 0x7f);
                    int lgLoop;    
                    int lgMax = binTemp.Length;
                    if (lgLen + 2 > lgMax){
                        return ret;
                    }
                    workSize = 0;                    
                    for (lgLoop = 0; lgLoop < (lgLen); lgLoop++){
                        workSize = binTemp[lgLoop + 2] + (workSize * 256);
                    }
                    if (workSize + lgLen + 2 > lgMax){
                        return ret;
                    }
                    myType = binTemp[0];                    
                    mySize = workSize;                                         
                    totalSize = (workSize + lgLen + 2);
                    nextId = (workSize + lgLen + 2);
                }
                break;
        }
        if (totalSize <= 0){
            return ret;
        }
        if (mySize != 0){
            myData = new Byte[mySize];
            int i = 0;
            // Content starts at 2 for the short and indefinite forms (0x80 & 0x7f is 0) and at
            // lgLen + 2 for the long form.
            int dataStart = (int)(workSize == 0 ? 2 : (binTemp[1] & 0x80)== 0x00 ? 2 : (binTemp[1] & 0x7f) + 2);
            for (int j = dataStart; j < dataStart + mySize; j++){
                myData[i] = binTemp[j];               
                i++;
            }
        }
        switch (myType){
            case 0x04:  // OCTET STRING
            case 0x30:  // SEQUENCE
            case 0x31:  // SET
            case 0x80:  // [0]
            case 0x81:  // [1]
            case 0x82:  // [2]
            case 0x83:  // [3]
            case 0x84:  // [4]
            case 0x85:  // [5]
            case 0x86:  // [6]
            case 0xa0:  // [0] constructed
            case 0xa1:  // [1] constructed
            case 0xa2:  // [2] constructed
            case 0xa3:  // [3] constructed
            case 0xa4:  // [4] constructed
            case 0xa5:  // [5] constructed
            case 0xa6:  // [6] constructed
                // Each child receives everything from its offset to the end of this content and
                // parses one element from the front, so the loop moves by that child's totalSize
                // until the content is used up.
                for (long childLoop = 0; childLoop < mySize;){
                    wkCount = (int)(mySize - childLoop);
                    wkChild = new Byte[wkCount];
                    Array.ConstrainedCopy(myData, (int)childLoop, wkChild, 0, wkCount);
                    wkAnalyze = new analyze();
                    if (childCount >= childElement.Length){
                        Array.Resize(ref childElement, childElement.Length * 2);
                    }
                    childElement[childCount] = wkAnalyze;
                    // A failing child disposes the children parsed so far and ends the loop with
                    // childCount 0. This element still returns true, as a leaf with only its raw
                    // content, which is how content that is not itself encoded data ends up.
                    if (!wkAnalyze.execAnalyze(wkChild)){   
                        for (int i = 0; i < childCount; i++){    //こいつら持ってちゃだめだ
                            if (childElement[i] != null){
                                childElement[i].Dispose();
                            }
                        }            
                        childCount = 0;  
                        break;
                    }
                    childLoop = (long)(childLoop + childElement[childCount].totalSize);
                    childCount++;
                }
                break; 
            case 0x03:
                // The first BIT STRING content byte is the unused-bits count, so nested parsing
                // starts at offset 1.
                if (mySize != 0 && myData[0]== 0x00){  //内容によってはSEQUENCE等である場合もあるので、そのチェック
                    for (long childLoop = 1; childLoop < mySize;){
                        wkCount = (int)(mySize - childLoop);
                        wkChild = new Byte[wkCount];
                        Array.ConstrainedCopy(myData, (int)childLoop, wkChild, 0, wkCount);
                        wkAnalyze = new analyze();
                        if (childCount >= childElement.Length){
                            Array.Resize(ref childElement, childElement.Length * 2);
                        }
                        childElement[childCount] = wkAnalyze;
                        if (!wkAnalyze.execAnalyze(wkChild)){
                            for (int i = 0; i < childCount; i++){    //こいつら持ってちゃだめだ
                                if (childElement[i] != null){
                                    childElement[i].Dispose();
                                }
                            }            
                            childCount = 0;
                            break;
                        }
                        childLoop = (long)(childLoop + childElement[childCount].totalSize);
                        childCount++;
                    }    
                }
                break;
            default:
                break;
        }
        ret = true;
        return ret;
    }    
    public byte getType(){
        return myType;          
    }        
    public long getSize(){
        return mySize;
    }        
    public Byte[] getBinary(){
        return myData;
    }        
    /// <summary>
    /// 13-character UTCTime (YYMMDDhhmmssZ) gets century 20 prefixed and the Z dropped. Any other
    /// text is read as GeneralizedTime from its first 14 characters. Any failure, including short
    /// text or null content, returns 1970-01-01 00:00:00.
    /// </summary>
    public DateTime getDate(){                                                   
        string wkDate ;
        DateTime ret;
        try{
            ASCIIEncoding ascii= new ASCIIEncoding();
            wkDate = ascii.GetString(myData);                   
            if (wkDate.Length == 13){
                wkDate = "20" + wkDate.Substring(0, 2) + "/" + wkDate.Substring(2, 2) + "/" + wkDate.Substring(4, 2) + " " +
                        wkDate.Substring(6, 2) + ":" + wkDate.Substring(8, 2) + ":" + wkDate.Substring(10, 2);
            }else{
                wkDate = wkDate.Substring(0, 4) + "/" + wkDate.Substring(4, 2) + "/" + wkDate.Substring(6, 2) + " " +
                        wkDate.Substring(8, 2) + ":" + wkDate.Substring(10, 2) + ":" + wkDate.Substring(12, 2);
            }
            ret = Convert.ToDateTime(wkDate);
        }catch (Exception){
            ret = new System.DateTime(1970, 1, 1, 0, 0, 0);
        }
        return ret;
    }
    /// <summary>
    /// The first byte packs two arcs as 40*a+b, e.g. 0x2A (42) gives 1.2. Later arcs are base-128
    /// with the high bit marking continuation, so 0x86 0x48 gives 6*128+72 = 840.
    /// </summary>
    public string getOID(){
        string ret;
        if (mySize > 1){
            ret = ((int)(myData[0]/40)) +"."+ (byte)(myData[0]%40);
            long wkLong = 0;            
            for (long ctr = 1; ctr < mySize; ctr++){
                byte wkByte = myData[(int)ctr];      
                wkLong = (byte)(wkByte & 127) + (wkLong * 128);                
                if ((byte)(wkByte & 128) == 0){
                    long lgwk = wkLong;
                    ret = ret + ("."+lgwk); 
                    wkLong = 0;
                }        
            }
        }else{
            ret = "oid none";
        }
        return ret;
    }    
    /// <summary>
    /// Reads the content as an unsigned big-endian number, e.g. 01 00 gives 256. Empty content
    /// returns -1.
    /// </summary>
    public long getInt64(){
        long ret ;
        long wkRet = 0;
        long ii = 0;
        long lg = mySize;

        if (mySize <= 0){
            ret = (long)(- 1);
        }else{
            wkRet = 0;
            ii = 0;
            long ij = lg;
            while (ii < ij){
                wkRet = myData[(int)ii] + (wkRet * 256);
                ii++;
            }   
            ret = wkRet;
        }
        return ret;
    }        
    public int getChildCount(){
        return childCount;
    }        
    /// <summary>
    /// Valid indexes run from 0 to getChildCount() - 1.
    /// </summary>
    public analyze getChildElement(int ind){
        return childElement[ind];
    }        
    public long getNext(){
        return nextId;
    }        
    public long getTotalSize(){                          
        return totalSize;
    }
    protected virtual void Dispose(bool disposing){
        if (disposing){
            releaseAll();
        }
    }        
    public void Dispose(){
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
