/*
 * Holds the program's settings and key material: a base directory, the directory and name of a
 * database file and of the log, a log rotation cycle, an RSA key pair and three DES
 * initialization-vector/key pairs. The constructor fills in defaults, and setInit generates fresh
 * keys. writeFile stores everything as tagged Base64 lines in baseDir + myDir + myName, and
 * readFile parses those lines back into the fields. checkFile only tests whether that file can be
 * opened.
 */
using System;
using System.IO;
using System.Text;
using System.Security.Cryptography;

internal class fileDefines : IDisposable {
	/// <summary>
	/// Codes kept in logCycle and written as the "lr" line; setLogCycle and getLogCycle convert
	/// between them and the words none, year, month and days.
	/// </summary>
	private const int LOG_none = 0;
	private const int LOG_year = 1;
	private const int LOG_month = 2;
	private const int LOG_days = 3;

	private string baseDir;
	private string myDir;		// /files/
	private string myName;		// defines.db
	/// <summary>
	/// Built by setInit, or by readFile when the "q0" line completes rsaParams; rsaParams holds the
	/// exported key parts that writeFile serializes.
	/// </summary>
	private RSACryptoServiceProvider RSAprovider;
	private RSAParameters rsaParams;
	/// <summary>
	/// Written as the "ed" line; readFile compares it with the file's last write time to decide
	/// whether the file is accepted.
	/// </summary>
	private DateTime lastUpdate;	// last update time
	/// <summary>
	/// Each key field starts as a one-byte array so that Length checks work before real keys exist;
	/// readFile accepts the file only when all six IV and key arrays reach 8 bytes.
	/// </summary>
	private byte[] fileKey0;
	private byte[] fileKey1iv;		//                         第1キー配列
	private byte[] fileKey1key;	//                         第1キー配列
	private byte[] fileKey2iv;
	private byte[] fileKey2key;	//                         第2キー配列
	private byte[] fileKey3iv;
	private byte[] fileKey3key;	//                         第3キー配列

	private string manDir;		// データベース共通格納ディレクトリ
	private string manName;		// データベース共通ファイル名

	private string logDir;		// ログファイル格納ディレクトリ
	private string logName;		// ログファイル名
	private int logCycle;		// ログファイルの周期

	/// <summary>
	/// Derives baseDir from the first command-line argument, which is the program path, or from the
	/// current directory when that argument is the bare program name.
	/// </summary>
	public fileDefines() {
		string[] Args;
		string sgBuf;
		int i;
		byte[] byBuf = new byte[1];

		baseDir = null;
		Args = System.Environment.GetCommandLineArgs();
		if (Args[0] == "pelrelix.exe") {
			baseDir = System.Environment.CurrentDirectory;
			i = baseDir.Length;
			if (i > 0) {
				do {
					sgBuf = baseDir.Substring(baseDir.Length - 1, 1);
					if (sgBuf == @"\")
						baseDir.Remove(baseDir.Length - 1);
					if (sgBuf == "/")
						baseDir.Remove(baseDir.Length - 1);
					i--;
				} while (i > 0);
			}
		} else {
			// Scans backward from the last character for a backslash or slash and keeps what
			// precedes it, e.g. "C:\app\pelrelix.exe" finds '\' at index 6 and gives "C:\app";
			// index 0 is never examined.
			i = Args[0].Length - 1;
			if (i > 0) {
				do {
					sgBuf = Args[0].Substring(i, 1);
					if (@"\" == sgBuf) {
						baseDir = Args[0].Substring(0, i);
						break;
					}
					if ("/" == sgBuf) {
						baseDir = Args[0].Substring(0, i);
						break;
					}
					i--;
				} while (i > 0);
			}
		}
		// No separator found, or a separator only at index 0, leaves baseDir null, so paths fall
		// back to being relative to ".".
		if (string.IsNullOrEmpty(baseDir)) {
			baseDir = ".";
		}
		// The directory strings start and end with a backslash, because paths are built by plain
		// concatenation with no separator added.
		myDir = @"\files\";
		myName = "defines.db";
		DateTime sufDate = new DateTime(2000, 1, 1, 0, 0, 0);
		lastUpdate = sufDate;
		// The zero byte is cloned so that each field gets its own array; at one byte each, they
		// fail readFile's 8-byte check until real keys are loaded.
		byBuf[0] = 0;
		fileKey0 = (byte[])byBuf.Clone();
		fileKey1iv = (byte[])byBuf.Clone();	// $IV
		fileKey1key = (byte[])byBuf.Clone();	// KEY
		fileKey2iv = (byte[])byBuf.Clone();
		fileKey2key = (byte[])byBuf.Clone();
		fileKey3iv = (byte[])byBuf.Clone();
		fileKey3key = (byte[])byBuf.Clone();
		manDir = @"\files\";
		manName = "manage.db";
		logDir = @"\log\";
		logName = "pelrelix";
		logCycle = 0;		// none=0、year=1、month=2、days=3
	}
	public void Dispose() {
		Dispose(true);
		GC.SuppressFinalize(this);
	}
	/// <summary>
	/// Only the key-array references are cleared, so the key getters return null after disposal.
	/// </summary>
	protected virtual void Dispose(bool disposing) {
		if (disposing) {
			fileKey0 = null;
			fileKey1iv = null;	// $IV
			fileKey1key = null;	// KEY
			fileKey2iv = null;
			fileKey2key = null;
			fileKey3iv = null;
			fileKey3key = null;
		}
	}
	/// <summary>
	/// A missing directory or file gives false; other I/O errors propagate to the caller.
	/// </summary>
	public bool checkFile() {
		try {
			StreamReader Rs = new StreamReader(baseDir + myDir + myName);
			Rs.Close();
			return true;
		} catch (DirectoryNotFoundException) {
			return false;
		} catch (FileNotFoundException) {
			return false;
		}
	}
	/// <summary>
	/// Each line is a two-character tag followed by Base64 in which writeFile replaced '=' padding
	/// with '&amp;'; unknown tags are ignored. Returns true only when the file's write time is
	/// within five minutes of the stored "ed" stamp and all six DES arrays are at least 8 bytes.
	/// Opening the reader is outside any try, so a missing file throws.
	/// </summary>
	public bool readFile() {
		bool Status = false;
		string sgBuf = null, fileData = null;
		string fName = baseDir + myDir + myName;
		ASCIIEncoding arrAsc;
		UnicodeEncoding arrUni;
		byte[] bytData;
		StreamReader Rs = new StreamReader(fName);
		while (!Rs.EndOfStream) {
			try {
				fileData = Rs.ReadLine();
				// A line shorter than two characters throws here, which ends parsing of the
				// remaining lines; the stamp and key checks below still run.
				sgBuf = fileData.Substring(0, 2);
				fileData = fileData.Substring(2).Replace('&', '=');
			} catch (Exception) {
				break;
			}
			if (sgBuf == "ed") {
				// 書換えの年月日
				bytData = Convert.FromBase64String(fileData);
				arrAsc = new ASCIIEncoding();
				DateTime myDate = new DateTime(Convert.ToInt16(arrAsc.GetString(bytData, 0, 4)),
						Convert.ToInt16(arrAsc.GetString(bytData, 4, 2)),
						Convert.ToInt16(arrAsc.GetString(bytData, 6, 2)),
						Convert.ToInt16(arrAsc.GetString(bytData, 8, 2)),
						Convert.ToInt16(arrAsc.GetString(bytData, 10, 2)),
						0);
				lastUpdate = myDate;
				arrAsc = null;
			} else if (sgBuf == "d0") {
				// D(RSA Private Exponent) P
				try {
					rsaParams.D = Convert.FromBase64String(fileData);
				} catch (CryptographicException) {
				}
			} else if (sgBuf == "p1") {
				// DP(RSA Private Key Parameter
				try {
					rsaParams.DP = Convert.FromBase64String(fileData);
				} catch (CryptographicException) {
				}
			} else if (sgBuf == "q2") {
				// DQ(RSA Private Key Parameter
				try {
					rsaParams.DQ = Convert.FromBase64String(fileData);
				} catch (CryptographicException) {
				}
			} else if (sgBuf == "e0") {
				// Exponent(RSA Public Exponent) P
				try {
					rsaParams.Exponent = Convert.FromBase64String(fileData);
				} catch (CryptographicException) {
				}
			} else if (sgBuf == "i0") {
				// InverseQ(RSA Private Key Parameter
				try {
					rsaParams.InverseQ = Convert.FromBase64String(fileData);
				} catch (CryptographicException) {
				}
			} else if (sgBuf == "m0") {
				// Modulus(RSA Public Modulus) P
				try {
					rsaParams.Modulus = Convert.FromBase64String(fileData);
				} catch (CryptographicException) {
				}
			} else if (sgBuf == "p0") {
				// P(RSA Private Key Parameter
				try {
					rsaParams.P = Convert.FromBase64String(fileData);
				} catch (CryptographicException) {
				}
			} else if (sgBuf == "q0") {
				// Q(RSA Private Key Parameter
				try {
					rsaParams.Q = Convert.FromBase64String(fileData);
					// The provider is built only when "q0" arrives, so every other RSA part must
					// appear on an earlier line, as writeFile orders them; import errors are
					// swallowed.
					RSAprovider = new RSACryptoServiceProvider(1024);
					RSAprovider.ImportParameters(rsaParams);
				} catch (CryptographicException) {
				}
			} else if (sgBuf == "iv") {
				// 管理外の初期ベクトルを復号化
				fileKey1iv = Convert.FromBase64String(fileData);
			} else if (sgBuf == "ke") {
				// 管理外のキーを復号化
				fileKey1key = Convert.FromBase64String(fileData);
			} else if (sgBuf == "fk") {
				// 管理対象の初期ベクトルを復号化
				fileKey2iv = Convert.FromBase64String(fileData);
			} else if (sgBuf == "yd") {
				// 管理対象のキーを復号化
				fileKey2key = Convert.FromBase64String(fileData);
			} else if (sgBuf == "ey") {
				// 通常取引対象の初期ベクトルを復号化
				fileKey3iv = Convert.FromBase64String(fileData);
			} else if (sgBuf == "es") {
				// 通常取引対象のキーを復号化
				fileKey3key = Convert.FromBase64String(fileData);
			} else if (sgBuf == "ld") {
				// ログファイルディレクトリ
				bytData = Convert.FromBase64String(fileData);
				// String settings are UTF-16 little-endian bytes, matching the UnicodeEncoding
				// used by writeFile.
				arrUni = new System.Text.UnicodeEncoding();
				logDir = arrUni.GetString(bytData);
				arrUni = null;
			} else if (sgBuf == "lr") {
				// ログファイル更新周期
				bytData = Convert.FromBase64String(fileData);
				arrAsc = new ASCIIEncoding();
				// The payload is ASCII decimal digits written by writeFile.
				logCycle = Convert.ToInt16(arrAsc.GetString(bytData));
				arrAsc = null;
			} else if (sgBuf == "lf") {
				// ログファイル名
				bytData = Convert.FromBase64String(fileData);
				arrUni = new System.Text.UnicodeEncoding();
				logName = arrUni.GetString(bytData);
				arrUni = null;
			} else if (sgBuf == "cd") {
				// データベースディレクトリ
				bytData = Convert.FromBase64String(fileData);
				arrUni = new System.Text.UnicodeEncoding();
				manDir = arrUni.GetString(bytData);
				arrUni = null;
			} else if (sgBuf == "cf") {
				// データベースファイル名
				bytData = Convert.FromBase64String(fileData);
				arrUni = new System.Text.UnicodeEncoding();
				manName = arrUni.GetString(bytData);
				arrUni = null;
			}
		}
		Rs.Close();
		// The stamp has only minute precision, so a window is used: a stamp of 12:30 accepts write
		// times from 12:25 through 12:35 inclusive.
		DateTime sufDate = lastUpdate.AddMinutes(-5);	// n分前
		DateTime preDate = lastUpdate.AddMinutes(+5);	// n分後
		DateTime fileDate = new FileInfo(fName).LastWriteTime;
		if (sufDate <= fileDate && fileDate <= preDate) {
			// DES IVs and keys are 8 bytes, so this rejects the one-byte defaults left by missing
			// lines.
			if (fileKey1iv.Length >= 8 && fileKey1key.Length >= 8
				&& fileKey2iv.Length >= 8 && fileKey2key.Length >= 8
				&& fileKey3iv.Length >= 8 && fileKey3key.Length >= 8) {
				Status = true;
			}
		}
		return Status;
	}
	/// <summary>
	/// Creates the directory if needed and overwrites the file. lastUpdate is set to now before
	/// writing, so the stored stamp falls inside readFile's window. Lines follow a fixed order with
	/// "q0" after the other RSA parts.
	/// </summary>
	public void writeFile() {
		DirectoryInfo di = new DirectoryInfo(baseDir + myDir);
		if (!di.Exists) {
			di.Create();
		}
		StreamWriter Ws = new StreamWriter(baseDir + myDir + myName, false);
		string[] stBuf;
		string sgBuf;
		byte[] bytData = null;
		int yBuf;
		UnicodeEncoding arrUni;
		DateTime myDate = System.DateTime.Now;
		lastUpdate = myDate;
		// Each char is cast to a byte; the format yields only digits, so this equals ASCII. The
		// array grows from 1 to 12 bytes.
		sgBuf = lastUpdate.ToString("yyyyMMddHHmm");
		bytData = new byte[1];
		bytData[0] = 0;
		Array.Resize(ref bytData, sgBuf.Length);
		yBuf = 0;
		while (yBuf < sgBuf.Length) {
			bytData[yBuf] = (byte)sgBuf[yBuf];
			yBuf++;
		}
		Ws.WriteLine("ed" + Convert.ToBase64String(bytData).Replace('=', '&'));
		// rsaParams must already hold private parts from setInit or readFile, since
		// Convert.ToBase64String throws on a null array.
		Ws.WriteLine("d0" + Convert.ToBase64String(rsaParams.D).Replace('=', '&'));
		Ws.WriteLine("p1" + Convert.ToBase64String(rsaParams.DP).Replace('=', '&'));
		Ws.WriteLine("q2" + Convert.ToBase64String(rsaParams.DQ).Replace('=', '&'));
		Ws.WriteLine("e0" + Convert.ToBase64String(rsaParams.Exponent).Replace('=', '&'));
		Ws.WriteLine("i0" + Convert.ToBase64String(rsaParams.InverseQ).Replace('=', '&'));
		Ws.WriteLine("m0" + Convert.ToBase64String(rsaParams.Modulus).Replace('=', '&'));
		Ws.WriteLine("p0" + Convert.ToBase64String(rsaParams.P).Replace('=', '&'));
		Ws.WriteLine("q0" + Convert.ToBase64String(rsaParams.Q).Replace('=', '&'));
		Ws.WriteLine("iv" + Convert.ToBase64String(fileKey1iv).Replace('=', '&'));
		Ws.WriteLine("ke" + Convert.ToBase64String(fileKey1key).Replace('=', '&'));
		Ws.WriteLine("fk" + Convert.ToBase64String(fileKey2iv).Replace('=', '&'));
		Ws.WriteLine("yd" + Convert.ToBase64String(fileKey2key).Replace('=', '&'));
		Ws.WriteLine("ey" + Convert.ToBase64String(fileKey3iv).Replace('=', '&'));
		Ws.WriteLine("es" + Convert.ToBase64String(fileKey3key).Replace('=', '&'));
		arrUni = new UnicodeEncoding();
		bytData = arrUni.GetBytes(logDir);
		Ws.WriteLine("ld" + Convert.ToBase64String(bytData).Replace('=', '&'));
		ASCIIEncoding arrAsc = new ASCIIEncoding();
		// The cycle is stored as decimal text, e.g. month (2) becomes "2".
		bytData = arrAsc.GetBytes(logCycle.ToString());
		Ws.WriteLine("lr" + Convert.ToBase64String(bytData).Replace('=', '&'));
		char[] ch = new char[1];
		ch[0] = '.';
		// Only the part before the first '.' is stored, e.g. "pelrelix.log" becomes "pelrelix", so
		// a name read back has no extension.
		stBuf = logName.Split(ch);
		bytData = arrUni.GetBytes(stBuf[0]);
		Ws.WriteLine("lf" + Convert.ToBase64String(bytData).Replace('=', '&'));
		bytData = arrUni.GetBytes(manDir);
		Ws.WriteLine("cd" + Convert.ToBase64String(bytData).Replace('=', '&'));
		bytData = arrUni.GetBytes(manName);
		Ws.WriteLine("cf" + Convert.ToBase64String(bytData).Replace('=', '&'));
		Ws.Close();
	}
	/// <summary>
	/// Creates a 1024-bit RSA pair exported with its private parameters, and three separate DES
	/// providers that each yield an IV and a key. Crypto errors are printed to the console and
	/// leave the earlier values in place.
	/// </summary>
	public void setInit() {
		try {
			RSAprovider = new RSACryptoServiceProvider(1024);
			rsaParams = RSAprovider.ExportParameters(true);
		} catch (CryptographicException e) {
			Console.WriteLine(e.Message);
		}
		try {
			DESCryptoServiceProvider descsp = new DESCryptoServiceProvider();
			descsp.GenerateIV();
			descsp.GenerateKey();
			fileKey1iv = descsp.IV;
			fileKey1key = descsp.Key;
			descsp = new DESCryptoServiceProvider();
			descsp.GenerateIV();
			descsp.GenerateKey();
			fileKey2iv = descsp.IV;
			fileKey2key = descsp.Key;
			descsp = new DESCryptoServiceProvider();
			descsp.GenerateIV();
			descsp.GenerateKey();
			fileKey3iv = descsp.IV;
			fileKey3key = descsp.Key;
		} catch (CryptographicException e) {
			Console.WriteLine(e.Message);
		}
	}
	public void setManDir(string CD) {manDir = CD;}
	public void setManName(string CN) {manName = CN;}
	public void setLogDir(string LD) {logDir = LD;}
	public void setLogName(string LN) {logName = LN;}
	/// <summary>
	/// Any unrecognized word maps to none.
	/// </summary>
	public void setLogCycle(string LC) {
			 if (LC == "none" ) logCycle = LOG_none;	// none
		else if (LC == "year" ) logCycle = LOG_year;	// year
		else if (LC == "month") logCycle = LOG_month;	// month
		else if (LC == "days" ) logCycle = LOG_days;	// days
		else logCycle = LOG_none;			// none
	}
	public string getMyDirectory()	{return(myDir);}
	public string getMyName()	{return(myName);}
	public DateTime getLastUpdate()	{return (lastUpdate);}
	public byte[] getFileKey0()	{return(fileKey0);}
	public byte[] getFileKey1iv()	{return(fileKey1iv);}
	public byte[] getFileKey1key()	{return(fileKey1key);}
	public byte[] getFileKey2iv()	{return(fileKey2iv);}
	public byte[] getFileKey2key()	{return(fileKey2key);}
	public byte[] getFileKey3iv()	{return(fileKey3iv);}
	public byte[] getFileKey3key()	{return(fileKey3key);}
	public string getBaseDir()	{return(baseDir);}
	public string getManDir()	{return(manDir);}
	public string getManName()	{return(manName);}
	public string getLogDir()	{return(logDir);}
	public string getLogName()	{return(logName);}
	/// <summary>
	/// Codes outside 0–3 are also reported as none.
	/// </summary>
	public string getLogCycle()	{
			int i = logCycle;
			if		(i == LOG_none ) return ("none");
			else	if	(i == LOG_year ) return ("year");
			else	if (i == LOG_month) return ("month");
			else	if (i == LOG_days ) return ("days");
			else	return ("none");
	}
}
