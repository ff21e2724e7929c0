/*
 * Keeps a CA's registration records in an append-only file where each line is one DES-encrypted,
 * Base64-encoded record "serial,type,index,id,value", with '=' swapped for '&'. setName sets paths
 * and key, then readFile decrypts every line into five parallel static buffers and raises
 * currentNum past the highest serial read. The getters find the record group whose "sn" value
 * matches a serial and return an element of that group. Writers push id/value pairs onto a static
 * stack; stackWrite appends them under currentNum and currentType, plus a trailing "ed" timestamp
 * line. Buffers, stack, paths and the DES provider are static, so every instance shares them.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Runtime.InteropServices;
using System.Security.Cryptography.X509Certificates;

namespace OpenCA
{
  class fileManagement : IDisposable
  {
    public static string baseDir;                                  //[SYS]管理ファイルの相対パス    
    public static string manDir;                                   //[SYS]指定された管理ファイルのディレクトリ    
    public static string manName;                                  //[SYS]指定された管理ファイルの名前    
    public static DESCryptoServiceProvider decProvider;            //[SYS]DESの暗号・復号クラスのインスタンス    
    public static Boolean buffering;                               //[SYS]管理ファイルをバッファリング済みか

    //バッファ
    public static Int64 buffSize;                                  //[SYS]バッファに入っているレコード数    
    /// <summary>
    /// Serial field (first column) of each buffered record; every getter uses it to tie an "sn"
    /// record to the other elements written in the same group.
    /// </summary>
    public static string[] numBuff;                                //[SYS]バッファの連番表示    
    public static string[] typeBuff;                               //[SYS]バッファに読み込まれた登録種別    
    /// <summary>
    /// Third column, which stackWrite fills with the element's position within its own write (0, 1,
    /// 2, ...).
    /// </summary>
    public static string[] offsetBuff;                             //[SYS]バッファに読み込まれた使用割合    
    public static string[] idBuff;                                 //[SYS]バッファに読み込まれた要素ID    
    public static string[] dataBuff;                               //[SYS]バッファに読み込まれた値

    //現在登録中の情報
    public static Int64 currentNum;                                //[SYS]現在登録中の情報のシリアルナンバー
    public static string currentType;                              //[SYS]現在登録中の情報の登録種別

    //スタック
    public static Int64 stackCount;                                //[SYS]スタックされているレコードないし、削除情報の数   
    public static string[] idStack;                                //[SYS]スタックされた要素ID
    public static string[] dataStack;                              //[SYS]スタックされた値

    //RSAオブジェクト(ファイル登録または更新の際に、CSP分の公開鍵・秘密鍵
    RSACryptoServiceProvider RSAprovider;
    /// <summary>
    /// Holds a boxed copy of the full key parameters, private part included, exported from this
    /// instance's freshly generated RSA key.
    /// </summary>
    ValueType rsaParams;

    /// <summary>
    /// The static block runs only while setup is false, so later instances reuse the shared
    /// buffers, paths and DES provider. The RSA key pair is created anew for every instance.
    /// </summary>
    public fileManagement()
    {
      if (!setup)
      {
        baseDir = Environment.CurrentDirectory;
        manDir = baseDir + @"\files\";
        manName = "Serial";
        decProvider = new DESCryptoServiceProvider();
        buffering = false;

        buffSize = -1;
        numBuff = null;
        typeBuff = null;
        offsetBuff = null;
        idBuff = null;
        dataBuff = null;
        setup = true;

        currentNum = 1;
        currentType = null;

        // Ends in the same placeholder shape that stackCancel restores: count 0 and a single "-1"
        // entry in each stack array.
        stackCount = -1;
        idStack = null;
        dataStack = null;
        stackCount = 0;
        string[] initStr = { "-1" };
        idStack = initStr;
        string[] initStr2 = { "-1" };
        dataStack = initStr2;
      }

      //RSAオブジェクト
      RSACryptoServiceProvider RSA = new RSACryptoServiceProvider();
      RSAprovider = RSA;
      RSAParameters par = RSA.ExportParameters(true);
      rsaParams = par;
    }

    //インスタンスのクリーンアップ
    private void cleanUp()
    {
      if (numBuff != null) numBuff = null;
      if (typeBuff != null) typeBuff = null;
      if (offsetBuff != null) offsetBuff = null;
      if (idBuff != null) idBuff = null;
      if (dataBuff != null) dataBuff = null;
      if (idStack != null) idStack = null;
      if (dataStack != null) dataStack = null;
      stackCount = 0;
      if (decProvider != null) decProvider.Dispose();
      if (RSAprovider != null) RSAprovider.Dispose();
      if (rsaParams != null)
      {
        if (rsaParams is IDisposable)
          ((IDisposable)rsaParams).Dispose();
      }

      setup = false;
      numBuff = null;
      typeBuff = null;
      offsetBuff = null;
      idBuff = null;
      dataBuff = null;
      idStack = null;
      dataStack = null;
      decProvider = null;
      RSAprovider = null;
      rsaParams = null;
    }

    //[mFN]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //①管理ファイル文字列の設定
    //[arg1] BD 管理ファイルのベースディレクトリ
    //[arg2] MD 管理ファイルのディレクトリ
    //[arg3] MN 管理ファイルの名前
    //[arg4] IV fileManagementクラスのIV
    //[arg5] KEY fileManagementクラスのKEY
    //[ret 1] ture/false
    [return: MarshalAs(UnmanagedType.U1)]
    public Boolean setName(string BD, string MD, string MN, byte[] IV, byte[] KEY)
    {
      // Sets the paths and DES IV and key, loads the file, then compares the newest "ed" timestamp
      // with the file's last write time. It returns false when they differ by more than five
      // minutes, and true when nothing was loaded (no file or an empty one).
      int k;
      string stamp = "2000/01/01 00:00:00 dummy";
      baseDir = BD;
      manDir = MD;
      manName = MN;
      // DES takes an 8-byte IV and an 8-byte key; any other length makes these setters throw a
      // CryptographicException.
      decProvider.IV = IV;
      decProvider.Key = KEY;
      // readFile does nothing while buffering is true, so a second setName without a stackWrite in
      // between keeps the old buffers even if the path or key changed.
      readFile();

      //稼働時間の確認
      if (buffSize > 0)
      {
        // Every match overwrites stamp, so the last "ed" line wins; stackWrite appends one at the
        // end of each write, which makes it the stamp of the latest write.
        for (k = 0; k < buffSize; k++)
        {
          if (typeBuff[k] == "00" && idBuff[k] == "ed")
          {
            stamp = dataBuff[k];
          }
        }

        // Reads the 14-digit yyyyMMddHHmmss text that stackWrite writes: characters 0-3 are the
        // year, then two each for month, day, hour and minute. Seconds are dropped, so the window
        // is measured from the start of the stamped minute.
        DateTime target = new DateTime(Convert.ToInt16(stamp.Substring(0, 4)),
                                       Convert.ToInt16(stamp.Substring(4, 2)),
                                       Convert.ToInt16(stamp.Substring(6, 2)),
                                       Convert.ToInt16(stamp.Substring(8, 2)),
                                       Convert.ToInt16(stamp.Substring(10, 2)),
                                       0);

        //取り敢えず、チェックは-5min～5minとしている。
        DateTime chk1 = target.AddMinutes(-5);
        DateTime chk2 = target.AddMinutes(+5);

        //確認のためマネージャーファイルのタイムスタンプチェック
        FileInfo file = new FileInfo(baseDir + manDir + manName);
        DateTime edTime = file.LastWriteTime;

        // Both bounds are inclusive. For a stamp at minute M, any write time from M-5 to M+5
        // minutes passes.
        if ((chk1 > edTime) || (edTime > chk2)) return false;
      }
      return true;
    }

    //[mFT]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //①種別の設定
    //[arg1] TP 登録種別
    //[ret 1] void
    public void setType(string TP)
    {
      // The stored tag goes into the type column of every line of the next stackWrite; the list
      // getters look for "CA", "ET" and "cl" there.
      currentType = TP;
    }

    //[mSS]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //①データをセットする
    //[arg1] ID 要素名          
    //[arg2] VL 値              
    //[ret 1] void              
    //[arg  ] string            
    public void stackElementString(string ID, string VL)
    {
      // Each push grows both arrays by exactly one, copying them each time. pos is the old count,
      // so the first push after a reset lands at index 0.
      long pos = stackCount;
      stackCount++;
      Array.Resize(ref idStack, (int)stackCount);                 //idBufferを確保される
      Array.Resize(ref dataStack, (int)stackCount);               //valBufferを確保される                    
      idStack[pos] = ID;
      // The value is kept verbatim; if it contains commas, readFile rejoins columns 4 onward, so
      // it still reads back whole.
      dataStack[pos] = VL;
    }

    //[mSI]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //①データをセットする
    //[arg1] ID 要素名
    //[arg2] VL 値
    //[ret 1] void
    //[arg  ] Int64
    public void stackElementInt64(string ID, Int64 VL)
    {
      long pos = stackCount;
      stackCount++;
      Array.Resize(ref idStack, (int)stackCount);                 //idBufferを確保される
      Array.Resize(ref dataStack, (int)stackCount);               //valBufferを確保される                    
      idStack[pos] = ID;
      // Stored as decimal text, which getInt64 turns back into a number with Convert.ToInt64.
      dataStack[pos] = VL.ToString();
    }

    //[mSA]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //①データをセットする
    //[arg1] ID 要素名
    //[arg2] VL 値
    //[ret 1] void
    //[arg  ] byte[]
    public void stackElementArray(string ID, byte[] VL)
    {
      long pos = stackCount;
      stackCount++;
      Array.Resize(ref idStack, (int)stackCount);                 //idBufferを確保される
      Array.Resize(ref dataStack, (int)stackCount);               //valBufferを確保される                    
      idStack[pos] = ID;
      // Base64 text holds no commas, so byte values survive the comma split in readFile. The
      // getters that return bytes decode them with Convert.FromBase64String.
      dataStack[pos] = Convert.ToBase64String(VL);
    }

    //[mSW]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //①スタックされた情報をファイルに書き出して、スタック・バッファをクリアする。
    //[ret 1] void
    public void stackWrite()
    {
      //管理ディレクトリが存在するかチェックする
      DirectoryInfo di = new DirectoryInfo(baseDir + manDir);

      // The file is opened in append mode, which also creates it when missing, so earlier records
      // are never rewritten.
      if (di.Exists != true)
      {
        di.Create();
      }
      //管理ファイルを追記モードで開く
      StreamWriter fs = new StreamWriter(baseDir + manDir + manName, true);

      //スタック情報を暗号化して書き込む
      Int64 i;
      // Every record is encrypted with its own encryptor into its own buffer. Each line is
      // therefore a complete ciphertext that readFile can decrypt alone.
      for (i = 0; i < stackCount; i++)
      {
        MemoryStream ms = new MemoryStream();
        CryptoStream cs = new CryptoStream(ms, decProvider.CreateEncryptor(), CryptoStreamMode.Write);
        StreamWriter sw = new StreamWriter(cs);
        // Example: with currentNum 7, currentType "ET" and a first pushed pair ("sn", "12"), the
        // plaintext is "7,ET,0,sn,12".
        string outBuffer = string.Format("{0},{1},{2},{3},{4}", currentNum, currentType, i, idStack[i], dataStack[i]);
        sw.WriteLine(outBuffer);
        // Closing the writer and the CryptoStream flushes the final padded DES block. ms.ToArray
        // still returns the bytes after the stream is closed.
        sw.Close();
        cs.Close();
        string outActual = Convert.ToBase64String(ms.ToArray());
        // The '=' padding characters become '&'; readFile reverses this before decoding.
        fs.WriteLine(outActual.Replace('=', '&'));
        if (sw != null) sw.Dispose();
        if (cs != null) cs.Dispose();
        if (ms != null) ms.Dispose();
      }

      //最終行に日時情報を暗号化して書き込む
      MemoryStream ms2 = new MemoryStream();
      CryptoStream cs2 = new CryptoStream(ms2, decProvider.CreateEncryptor(), CryptoStreamMode.Write);
      StreamWriter sw2 = new StreamWriter(cs2);
      DateTime curTime = System.DateTime.Now;
      // The timestamp record uses serial 0, type "00", index 0 and id "ed", the exact pair setName
      // searches for. It is taken from local time.
      string outBuffer2 = string.Format("0,00,0,ed,{0}", curTime.ToString("yyyyMMddHHmmss"));
      sw2.WriteLine(outBuffer2);
      sw2.Close();
      cs2.Close();
      string outActual2 = Convert.ToBase64String(ms2.ToArray());
      // After this line the file is closed, buffering is cleared so the next readFile reloads, and
      // stackCount returns to 0. The in-memory buffers are not updated here, and currentNum is not
      // advanced.
      fs.WriteLine(outActual2.Replace('=', '&'));

      //管理ファイルを閉じる
      fs.Close();

      //管理ファイルのバッファリングを止める
      buffering = false;

      //スタック情報をクリアする
      stackCount = 0;
    }

    //[mSC]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //①スタックされた情報をクリアする。
    //[ret 1] void
    public void stackCancel()
    {
      // Drops all pending pairs without writing anything; currentNum and currentType are left as
      // they were.
      idStack = null;
      dataStack = null;
      stackCount = 0;
      string[] initStr = { "-1" };
      idStack = initStr;
      string[] initStr2 = { "-1" };
      dataStack = initStr2;
    }

    //[gFA]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //IDENTITYのシリアルナンバーリストを返す
    //[ret 1]シリアルナンバーリスト
    //[arg] long
    public long[] getAuthorityList()
    {
      // Returns the "sn" values of records tagged "CA", in file order with duplicates kept, or
      // null when none match. The initial single 0 is overwritten by the first match, because the
      // first resize keeps the length at 1. A non-numeric value makes Convert.ToInt64 throw a
      // FormatException.
      long cnt;
      long cnt2;
      int k;
      long nextSize;
      long[] buff = { 0 };

      cnt2 = 0;

      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if ((idBuff[k] == "sn") && (typeBuff[k] == "CA"))
        {
          nextSize = cnt2 + 1;
          Array.Resize(ref buff, (int)nextSize);
          buff[cnt2] = Convert.ToInt64(dataBuff[k]);
          cnt2 = nextSize;
        }
      }
      if (cnt2 == 0) return null;
      return buff;
    }

    //[gFE]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //IDENTITYのシリアルナンバーリストを返す
    //[ret 1]シリアルナンバーリスト
    //[arg] long
    public long[] getEndentityList()
    {
      // Same scan as getAuthorityList, but for records whose type is "ET".
      long cnt;
      long cnt2;
      int k;
      long nextSize;
      long[] buff = { 0 };

      cnt2 = 0;

      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if ((idBuff[k] == "sn") && (typeBuff[k] == "ET"))
        {
          nextSize = cnt2 + 1;
          Array.Resize(ref buff, (int)nextSize);
          buff[cnt2] = Convert.ToInt64(dataBuff[k]);
          cnt2 = nextSize;
        }
      }
      if (cnt2 == 0) return null;
      return buff;
    }

    //[gFR]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //RevocateのシリアルナンバーリストをINT[]で返す
    //[ret 1]RevocateのシリアルナンバーリストをINT[]
    //[arg] long
    public long[] getCertRevoList()
    {
      // Same scan as getAuthorityList, but for records whose type is "cl".
      long cnt;
      long cnt2;
      int k;
      long nextSize;
      long[] buff = { 0 };

      cnt2 = 0;

      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if ((idBuff[k] == "sn") && (typeBuff[k] == "cl"))
        {
          nextSize = cnt2 + 1;
          Array.Resize(ref buff, (int)nextSize);
          buff[cnt2] = Convert.ToInt64(dataBuff[k]);
          cnt2 = nextSize;
        }
      }
      if (cnt2 == 0) return null;
      return buff;
    }

    //[gSA]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //①シリアルナンバーリストを返す
    //[ret 1]シリアルナンバーリスト
    //[arg] long
    public long[] getSerialNumberList()
    {
      // Collects every "sn" value whatever its type; Array.Resize on the null buff allocates the
      // first element.
      long cnt;
      long cnt2;
      int k;
      long nextSize;
      long[] buff = null;

      cnt2 = 0;

      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if (idBuff[k] == "sn")
        {
          nextSize = cnt2 + 1;
          Array.Resize(ref buff, (int)nextSize);
          buff[cnt2] = Convert.ToInt64(dataBuff[k]);
          cnt2 = nextSize;
        }
      }
      if (cnt2 == 0) return null;
      return buff;
    }

    //[gSS]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //①SubjectInfomationを返す
    //[arg 1] NUM シリアルナンバー
    //[ret 1] 値
    //[arg] long
    public byte[] getSubject(long NUM)
    {
      // First pass: find the group serial of the last "sn" record whose text equals NUM's decimal
      // form; "012" would not match 12. Second pass: return the last "SB" element in that group,
      // Base64-decoded, or null. Example: the line "7,ET,0,sn,12" makes getSubject(12) search
      // group "7".
      long cnt;
      int k, kk;
      string numStr;
      byte[] ans = null;

      numStr = null;
      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if (idBuff[k] == "sn")
        {
          if (dataBuff[k] == NUM.ToString())
          {
            numStr = numBuff[k];
          }
        }
      }

      if (numStr != null)
      {
        for (cnt = 0; cnt < buffSize; cnt++)
        {
          kk = (int)cnt;
          if (numStr == numBuff[kk])
          {
            if (idBuff[kk] == "SB")
            {
              ans = Convert.FromBase64String(dataBuff[kk]);
            }
          }
        }
      }
      return ans;
    }

    //[gSK]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //SubjectKeyを取得する
    //[arg 1] NUM シリアルナンバー
    //[ret 1] 値（SubjectKeyのバイナリ）
    //[arg] long
    public byte[] getSubjectKeyID(long NUM)
    {
      // Same two-pass lookup as getSubject, returning the "sk" element.
      long cnt;
      int k, kk;
      string numStr;
      byte[] ans = null;

      numStr = null;
      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if (idBuff[k] == "sn")
        {
          if (dataBuff[k] == NUM.ToString())
          {
            numStr = numBuff[k];
          }
        }
      }

      if (numStr != null)
      {
        for (cnt = 0; cnt < buffSize; cnt++)
        {
          kk = (int)cnt;
          if (numStr == numBuff[kk])
          {
            if (idBuff[kk] == "sk")
            {
              ans = Convert.FromBase64String(dataBuff[kk]);
            }
          }
        }
      }
      return ans;
    }

    //[gAK]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //AuthorityKeyを取得する
    //[arg 1] NUM シリアルナンバー
    //[ret 1] 値（AuthorityKeyのバイナリ）
    //[arg] long
    public byte[] getAuthorityKeyID(long NUM)
    {
      // Same two-pass lookup as getSubject, returning the "ak" element.
      long cnt;
      int k, kk;
      string numStr;
      byte[] ans = null;

      numStr = null;
      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if (idBuff[k] == "sn")
        {
          if (dataBuff[k] == NUM.ToString())
          {
            numStr = numBuff[k];
          }
        }
      }

      if (numStr != null)
      {
        for (cnt = 0; cnt < buffSize; cnt++)
        {
          kk = (int)cnt;
          if (numStr == numBuff[kk])
          {
            if (idBuff[kk] == "ak")
            {
              ans = Convert.FromBase64String(dataBuff[kk]);
            }
          }
        }
      }
      return ans;
    }

    //[gFP]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //CSPのアトリビュート値を取得する
    //[arg 1] NUM シリアルナンバー
    //[ret 1] CSPアトリビュートXMLブロック
    //[arg] long
    public byte[] getRSAprovider(long NUM)
    {
      // Same two-pass lookup as getSubject, returning the "RP" element.
      long cnt;
      int k, kk;
      string numStr;
      byte[] ans = null;

      numStr = null;
      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if (idBuff[k] == "sn")
        {
          if (dataBuff[k] == NUM.ToString())
          {
            numStr = numBuff[k];
          }
        }
      }

      if (numStr != null)
      {
        for (cnt = 0; cnt < buffSize; cnt++)
        {
          kk = (int)cnt;
          if (numStr == numBuff[kk])
          {
            if (idBuff[kk] == "RP")
            {
              ans = Convert.FromBase64String(dataBuff[kk]);
            }
          }
        }
      }
      return ans;
    }

    //[gFN]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //RSAパラメータを取得する
    //[arg 1] NUM シリアルナンバー
    //[ret 1] RSA PUBLIC-PRIVATE KEY XMLブロック
    //[arg] long
    public byte[] getRsaParams(long NUM)
    {
      // Same two-pass lookup as getSubject, returning the "RM" element.
      long cnt;
      int k, kk;
      string numStr;
      byte[] ans = null;

      numStr = null;
      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if (idBuff[k] == "sn")
        {
          if (dataBuff[k] == NUM.ToString())
          {
            numStr = numBuff[k];
          }
        }
      }
      if (numStr != null)
      {
        for (cnt = 0; cnt < buffSize; cnt++)
        {
          kk = (int)cnt;
          if (numStr == numBuff[kk])
          {
            if (idBuff[kk] == "RM")
            {
              ans = Convert.FromBase64String(dataBuff[kk]);
            }
          }
        }
      }
      return ans;
    }

    //[gFS]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //任意の文字列を取得する
    //[arg 1] NUM シリアルナンバー
    //[arg 2] ID  要素名
    //[ret 1] 値
    public string getString(long NUM, string ID)
    {
      // Same group lookup with a caller-chosen id. The last match wins, so a later write into the
      // same group overrides an earlier value; null when either pass finds nothing.
      long cnt;
      int k, kk;
      string numStr;
      string val = null;

      numStr = null;
      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if (idBuff[k] == "sn")
        {
          if (dataBuff[k] == NUM.ToString())
          {
            numStr = numBuff[k];
          }
        }
      }
      if (numStr != null)
      {
        for (cnt = 0; cnt < buffSize; cnt++)
        {
          kk = (int)cnt;
          if ((numStr == numBuff[kk]) && (idBuff[kk] == ID))
          {
            val = dataBuff[kk];
          }
        }
      }
      return val;
    }

    //[gFI]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //整数を取得する
    //[arg 1] NUM シリアルナンバー
    //[arg 2] ID  要素名
    //[ret 1] 値
    public Int64 getInt64(long NUM, string ID)
    {
      // Returns -1 when the serial or id is missing, which cannot be told apart from a stored -1.
      long cnt;
      int k, kk;
      string numStr;
      Int64 val = -1;

      numStr = null;

      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if (idBuff[k] == "sn")
        {
          if (dataBuff[k] == NUM.ToString())
          {
            numStr = numBuff[k];
          }
        }
      }

      if (numStr != null)
      {
        for (cnt = 0; cnt < buffSize; cnt++)
        {
          kk = (int)cnt;
          if ((numStr == numBuff[kk]) && (idBuff[kk] == ID))
          {
            val = Convert.ToInt64(dataBuff[kk]);
          }
        }
      }
      return val;
    }

    //[gFY]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //バイナリをBase64文字列から取得する
    //[arg 1] NUM シリアルナンバー
    //[arg 2] ID  要素名
    //[ret 1] 値
    public byte[] getArray(long NUM, string ID)
    {
      // Base64-decodes the last matching value; null when none is found.
      long cnt;
      int k, kk;
      string numStr;
      byte[] val = null;

      numStr = null;

      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if (idBuff[k] == "sn")
        {
          if (dataBuff[k] == NUM.ToString())
          {
            numStr = numBuff[k];
          }
        }
      }

      if (numStr != null)
      {
        for (cnt = 0; cnt < buffSize; cnt++)
        {
          kk = (int)cnt;
          if ((numStr == numBuff[kk]) && (idBuff[kk] == ID))
          {
            val = Convert.FromBase64String(dataBuff[kk]);
          }
        }
      }
      return val;
    }

    //[mFR]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //revocate値を登録する
    //[arg 1] NUM シリアルナンバー
    //[arg 2] CD  値
    //[ret 1] void
    public void setRevocate(long NUM, int CD)
    {
      // Finds the group and type of the record whose "sn" equals NUM and pushes ("rc", CD) onto
      // the stack. It then points currentNum and currentType at that group, so the next stackWrite
      // appends the code to the existing group, where getInt64(NUM, "rc") finds it. Any pairs
      // already pushed are written into that group too. If NUM is not found, nothing changes.
      long cnt;
      int k;
      string numStr, typeStr;

      numStr = null;
      typeStr = null;
      for (cnt = 0; cnt < buffSize; cnt++)
      {
        k = (int)cnt;
        if (idBuff[k] == "sn")
        {
          if (dataBuff[k] == NUM.ToString())
          {
            numStr = numBuff[k];
            typeStr = typeBuff[k];
          }
        }

      }

      if ((numStr != null) && (typeStr != null))
      {
        long pos = stackCount;
        stackCount++;
        Array.Resize(ref idStack, (int)stackCount);                 //idBufferを確保される
        Array.Resize(ref dataStack, (int)stackCount);               //valBufferを確保される                    
        string idStr = "rc";
        idStack[pos] = idStr;
        dataStack[pos] = CD.ToString();

        currentNum = Convert.ToInt16(numStr);
        currentType = typeStr;
      }
    }

    //[hFR]
    //CSにて定義された、「ファイル管理」クラスのインスタンスメソッド
    //管理ファイルの中身を解析し、バッファに格納する
    //[ret ]void
    private void readFile()
    {
      // Runs only while buffering is false. If the file can't be opened, buffering stays false and
      // the buffers are reset to empty, so getters return null or -1. Each line has '&' turned
      // back into '=', is Base64-decoded and DES-decrypted, and its first line is split on commas.
      string[] brk;
      StreamReader fs = null;
      CryptoStream cs;
      MemoryStream ms;
      int k;
      string buffer;
      char[] spl = null;
      byte[] br = null;
      long curNum;
      Exception e1 = null;
      string manFileFullName;
      string inBuffer = null;
      string inBuffer2 = null;
      string dataBuffer = null;
      System.Security.Cryptography.CryptographicException e2 = null;
      brk = null;
      buffer = null;

      //connect file
      if (buffering != true)
      {
        manFileFullName = baseDir + manDir + manName;
        try
        {
          fs = new StreamReader(manFileFullName);
          buffering = true;
        }
        catch (DirectoryNotFoundException)
        {
          // A missing directory is logged and created at manDir; the file itself appears on the
          // next stackWrite.
          Module1.logout("管理ファイル ディレクトリが見つかりません。");
          Module1.logout("管理ファイル ディレクトリを作成します。");
          DirectoryInfo di = new DirectoryInfo(manDir);
          if (di.Exists != true)
          {
            di.Create();
          }
        }
        catch (FileNotFoundException)
        {
          Module1.logout("管理ファイルが見つかりません。");
          Module1.logout("管理ファイルを作成します。");
        }
        catch (Exception e0)
        {
          e1 = e0;
          // Any other open failure is reported through Module1 and reading is skipped.
          Module1.errorMessage(11, "管理ファイルに異常が見つかりました。");
          Module1.errorMessage2(e1.Message);
        }

        //バッファを解除する
        buffSize = 0;
        // Each buffer restarts as a one-entry "-1" placeholder with buffSize 0; the first record
        // read overwrites index 0.
        string[] initStr = { "-1" };
        numBuff = initStr;
        string[] initStr1 = { "-1" };
        typeBuff = initStr1;
        string[] initStr2 = { "-1" };
        offsetBuff = initStr2;
        string[] initStr3 = { "-1" };
        idBuff = initStr3;
        string[] initStr4 = { "-1" };
        dataBuff = initStr4;

        if (buffering == true)
        {
          while (fs.EndOfStream != true)
          {
            // Only CryptographicException is caught per line, so a line that fails to decrypt is
            // logged and skipped. Bad Base64 or a record with fewer than five columns throws out
            // of readFile and setName.
            try
            {
              inBuffer = fs.ReadLine();
              inBuffer2 = inBuffer.Replace('&', '=');
              br = Convert.FromBase64String(inBuffer2);
              ms = new MemoryStream(br);
              cs = new CryptoStream(ms, decProvider.CreateDecryptor(), CryptoStreamMode.Read);
              StreamReader sr = new StreamReader(cs);
              dataBuffer = sr.ReadLine();
              sr.Close();
              cs.Close();
              ms.Close();
              if (sr != null) sr.Dispose();
              if (cs != null) cs.Dispose();
              if (ms != null) ms.Dispose();
              br = null;
              spl = new char[1];
              spl[0] = ',';
              brk = dataBuffer.Split(spl);
              // Columns 4 onward are rejoined with commas; for example "7,ET,0,SB,a,b" stores the
              // value "a,b".
              buffer = brk[4];
              for (k = 5; k < brk.Length; k++)
              {
                buffer += "," + brk[k];
              }

              long sizePosition = buffSize;
              buffSize++;
              Array.Resize(ref numBuff, (int)buffSize);        //numBufferを確保される
              Array.Resize(ref typeBuff, (int)buffSize);       //typeBufferを確保される
              Array.Resize(ref offsetBuff, (int)buffSize);     //offsetBufferを確保される
              Array.Resize(ref idBuff, (int)buffSize);         //idBufferを確保される
              Array.Resize(ref dataBuff, (int)buffSize);       //valBufferを確保される
              k = (int)sizePosition;
              numBuff[k] = brk[0];
              typeBuff[k] = brk[1];
              offsetBuff[k] = brk[2];
              idBuff[k] = brk[3];
              dataBuff[k] = buffer;
              brk = null;
              spl = null;

              // currentNum is only ever raised here. With serials up to 7 in the file it becomes
              // 8, unless it was already higher.
              curNum = Convert.ToInt64(numBuff[k]) + 1;   //現在登録中情報の連番インクリメント
              if (curNum > currentNum) currentNum = curNum;
            }
            catch (System.Security.Cryptography.CryptographicException e3)
            {
              e2 = e3;
              Module1.errorMessage(11, "管理ファイルに異常が見つかりました。");
              Module1.errorMessage2(e2.Message);
            }
          }
          //ファイルハンドル開放
          fs.Close();
        }
      }
    }

    #region IDisposable メンバ
    /// <summary>
    /// Only managed cleanup is done, and only when disposing is true.
    /// </summary>
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      if (disposing)
      {
        cleanUp();
      }
    }

    /// <summary>
    /// Runs cleanUp, which resets the shared static state, so the next instance starts again from
    /// the default "files" directory and the name "Serial".
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    }
    #endregion IDisposable member

    /// <summary>
    /// Gates the one-time static setup in the constructor; cleanUp clears it.
    /// </summary>
    public static Boolean setup = false;
  }
}
