/*
 * Runs the request named by the one command-line argument. readXml flattens the request XML into
 * xmlDesign as a sequence of start-tag (T), value (V) and end-tag (E) entries, and the root
 * element name then chooses the work. initialSetup creates the file settings and then writes an
 * empty management file; any other root first needs openFiles to read the settings and open the
 * management file, and then dispatch picks a handler class by root and action attribute. Messages
 * go to the console unless silentMode is set, and to the log through the settings held in
 * logDefines, which Main sets first and clears last.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Xml;

/// <summary>
/// pelrelix.exe の開始点と共通処理（メッセージ、ログ、変換）
/// </summary>
internal static class Module1
{
	/// <summary>
	/// true の時、メッセージをコンソールに表示しない（ログには出力する）。
	/// </summary>
	public static bool silentMode = false;
	/// <summary>
	/// true の時、3000番未満の警告では処理を中止しない（beginCertificateIssue、beginX509crl）。
	/// </summary>
	public static bool irregularMode = false;

	// ログファイルの場所を持つファイル設定
	private static fileDefines logDefines = null;

	/// <summary>
	/// pelrelix.exe "要求XMLファイル"
	/// 要求を読み込み、ファイル設定と管理ファイルを開いて、要求の処理クラスを実行する。
	/// 終了コードは処理クラスが返したコード（正常時は0）。
	/// </summary>
	public static int Main(string[] args)
	{
		int ret;
		xmlDesign XD = new xmlDesign();
		fileDefines FD = new fileDefines();
		fileManagement FM = null;

		// Set before anything else, so that messages from here on reach logout, which takes the
		// log location from this object.
		logDefines = FD;
		if (args.Length < 1) {
			errorMessage(1, "要求XMLファイルを指定してください。");
			XD.Dispose();
			FD.Dispose();
			return 1;
		}
		// A nonzero code from readXml skips everything below; the objects are still disposed and
		// that code is returned.
		ret = readXml(args[0], XD);
		if (ret == 0) {
			XD.resetElement();
			string root = XD.getElement();
			// Only initialSetup runs without openFiles, because it creates the file settings that
			// openFiles requires.
			if (root == "initialSetup") {
				// ファイル設定を新規に作成し、空の管理ファイルを作る
				FD.setInit();
				using (initialSetup IS = new initialSetup()) {
					ret = IS.xmlProcess(XD, FD);
				}
				// The management file is written only after initialSetup returned 0, using the
				// names and key material now held in FD.
				if (ret == 0) {
					FM = new fileManagement();
					FM.setName(FD.getBaseDir(), FD.getManDir(), FD.getManName(), FD.getFileKey2iv(), FD.getFileKey2key());
					FM.stackWrite();
				}
			} else {
				ret = openFiles(FD, out FM);
				if (ret == 0) {
					ret = dispatch(root, XD, FM);
				}
			}
		}
		// FM is null when reading the request failed, when initialSetup failed, or when openFiles
		// failed at the settings checks.
		if (FM != null) FM.Dispose();
		XD.Dispose();
		FD.Dispose();
		logDefines = null;
		return ret;
	}

	// 要求XMLを xmlDesign に展開する（T:開始タグ、V:値、E:終了タグ）
	private static int readXml(string fileName, xmlDesign XD)
	{
		// Whitespace, comments and processing instructions are skipped, so only elements, text and
		// CDATA reach the switch.
		XmlReaderSettings settings = new XmlReaderSettings();
		settings.IgnoreWhitespace = true;
		settings.IgnoreComments = true;
		settings.IgnoreProcessingInstructions = true;
		try {
			using (XmlReader reader = XmlReader.Create(fileName, settings)) {
				bool room = true;
				while (room && reader.Read()) {
					switch (reader.NodeType) {
					case XmlNodeType.Element:
						string name = reader.Name;
						bool empty = reader.IsEmptyElement;
						string attr = null, value = null;
						// Only the first attribute of an element is stored; any further attributes
						// are not kept. MoveToElement returns the reader to the element before the
						// next Read.
						if (reader.MoveToFirstAttribute()) {
							attr = reader.Name;
							value = reader.Value;
							reader.MoveToElement();
						}
						// setElement returns false when xmlDesign has no room left; room then ends
						// the loop and the request is rejected with code 2.
						room = XD.setElement("T", name, attr, value);
						// A self-closing element such as <password/> gets its E entry at once,
						// because the reader reports no EndElement for it; the handlers can then
						// match T and E the same way.
						if (room && empty) {
							room = XD.setElement("E", name, null, null);
						}
						break;
					case XmlNodeType.Text:
					case XmlNodeType.CDATA:
						room = XD.setElement("V", reader.Value.Trim(), null, null);
						break;
					case XmlNodeType.EndElement:
						room = XD.setElement("E", reader.Name, null, null);
						break;
					}
				}
				if (!room) {
					errorMessage(2, "要求XMLファイルの要素が多すぎます。");
					errorMessage2(fileName + "は処理できません。");
					return 2;
				}
			}
		} catch (Exception e) when (e is IOException || e is XmlException || e is UnauthorizedAccessException) {
			errorMessage(2, "要求XMLファイルが読み込めません。");
			errorMessage2(e.Message);
			return 2;
		}
		return 0;
	}

	// ファイル設定を読み込み、管理ファイルを開く
	private static int openFiles(fileDefines FD, out fileManagement FM)
	{
		// FM stays null on the two settings failures, but it is handed back on the setName failure
		// so that Main can dispose of it.
		FM = null;
		if (!FD.checkFile()) {
			errorMessage(10, "ファイル設定が見つかりません。");
			errorMessage2("initialSetupを実行してください。");
			return 10;
		}
		if (!FD.readFile()) {
			errorMessage(12, "ファイル設定に異常が見つかりました。");
			return 12;
		}
		FM = new fileManagement();
		if (!FM.setName(FD.getBaseDir(), FD.getManDir(), FD.getManName(), FD.getFileKey2iv(), FD.getFileKey2key())) {
			errorMessage(11, "管理ファイルに異常が見つかりました。");
			errorMessage2("管理ファイルの更新日時が一致しません。");
			return 11;
		}
		return 0;
	}

	// ルート要素と action 属性で処理クラスを選ぶ
	private static int dispatch(string root, xmlDesign XD, fileManagement FM)
	{
		// action is taken only when the stored attribute is named action; any other attribute
		// leaves action null, and the request falls through to code 3.
		string action = (XD.getAttribute() == "action") ? XD.getAttrValue() : null;
		if (root == "beginCertificate" && action == "issue") {
			using (beginCertificateIssue BC = new beginCertificateIssue()) {
				return BC.xmlProcess(XD, FM);
			}
		} else if (root == "beginCertificate" && action == "import") {
			using (beginCertificateImport BC = new beginCertificateImport()) {
				return BC.xmlProcess(XD, FM);
			}
		} else if (root == "beginCertificate" && action == "revoke") {
			using (beginCertificateRevocate BC = new beginCertificateRevocate()) {
				return BC.xmlProcess(XD, FM);
			}
		} else if (root == "beginCertificate" && action == "list") {
			using (beginCertificateListup BC = new beginCertificateListup()) {
				return BC.xmlProcess(XD, FM);
			}
		} else if (root == "beginX509crl" && action == "issue") {
			using (beginX509crl BX = new beginX509crl()) {
				return BX.xmlProcess(XD, FM);
			}
		} else if (root == "beginX509crl" && action == "issueAll") {
			using (beginX509crlALL BX = new beginX509crlALL()) {
				return BX.xmlProcess(XD, FM);
			}
		}
		errorMessage(3, "処理できない要求が見つかりました。");
		// The rejected request is echoed as root(attribute=value); null parts print as empty.
		errorMessage2(root + "(" + XD.getAttribute() + "=" + XD.getAttrValue() + ")は無効です。");
		return 3;
	}

	/// <summary>
	/// エラーメッセージ（コードと本文）を表示し、ログに出力する。
	/// </summary>
	public static void errorMessage(int code, string text)
	{
		string msg = "[" + code.ToString() + "] " + text;
		if (!silentMode) Console.WriteLine(msg);
		logout(msg);
	}

	/// <summary>
	/// 直前のエラーメッセージの補足行を表示し、ログに出力する。
	/// </summary>
	public static void errorMessage2(string text)
	{
		string msg = "        " + text;
		if (!silentMode) Console.WriteLine(msg);
		logout(msg);
	}

	/// <summary>
	/// 数値を前に付けた補足行（例: 4096文字以内で…）を表示し、ログに出力する。
	/// </summary>
	public static void errorMessageI(int num, string text)
	{
		errorMessage2(num.ToString() + text);
	}

	/// <summary>
	/// 処理状況を表示し、ログに出力する。
	/// </summary>
	public static void infoMessage(string text)
	{
		if (!silentMode) Console.WriteLine(text);
		logout(text);
	}

	/// <summary>
	/// ファイル設定が示すログファイルに一行追記する。ファイル名（拡張子を除く）にはログの
	/// 周期に応じて年（year）、年月（month）、年月日（days）が付き、拡張子は .log になる。
	/// </summary>
	public static void logout(string text)
	{
		fileDefines FD = logDefines;
		// Messages issued before Main sets logDefines, or after it clears it, appear only on the
		// console.
		if (FD == null) return;
		DateTime now = DateTime.Now;
		string suffix = "";
		string cycle = FD.getLogCycle();
		// An unknown cycle leaves the suffix empty, so all lines go to one file; with month, a log
		// name of pelrelix.log gives pelrelix plus the yyyyMM stamp plus .log.
		if (cycle == "year") suffix = now.ToString("yyyy");
		else if (cycle == "month") suffix = now.ToString("yyyyMM");
		else if (cycle == "days") suffix = now.ToString("yyyyMMdd");
		DirectoryInfo di = new DirectoryInfo(FD.getBaseDir() + FD.getLogDir());
		if (!di.Exists) {
			di.Create();
		}
		// fileDefines.writeFile と同じく、拡張子を除いた名前を使う
		string name = FD.getLogName().Split('.')[0];
		// The file is opened in append mode and closed after each line. Each line carries the
		// local time and the process id.
		using (StreamWriter sw = new StreamWriter(FD.getBaseDir() + FD.getLogDir() + name + suffix + ".log", true)) {
			sw.WriteLine(now.ToString("yyyy/MM/dd HH:mm:ss (") + System.Diagnostics.Process.GetCurrentProcess().Id.ToString() + ") " + text);
		}
	}

	/// <summary>
	/// C の isdigit と同じく、'0'～'9' なら0以外を返す。
	/// </summary>
	public static int isdigit(int c)
	{
		return (c >= '0' && c <= '9') ? 1 : 0;
	}

	/// <summary>
	/// asn1.getChar などが確保したメモリを解放する。
	/// </summary>
	public static unsafe void free(void* p)
	{
		Marshal.FreeHGlobal((IntPtr)p);
	}

	/// <summary>
	/// ファイルの内容を返す。読めない時は null。
	/// </summary>
	public static byte[] file2byte(string fileName)
	{
		try {
			// Only the listed exception types are turned into null; callers test the result
			// instead of catching.
			return File.ReadAllBytes(fileName);
		} catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException || e is NotSupportedException) {
			return null;
		}
	}

	/// <summary>
	/// 16進文字列（空白・改行は無視）をバイト列にする。変換できない時は null。
	/// </summary>
	public static byte[] hex2byte(string text)
	{
		string hex = text.Replace(" ", "").Replace("\r", "").Replace("\n", "");
		byte[] data = new byte[hex.Length / 2];
		try {
			for (int i = 0; i < data.Length; i++) {
				// Each pair of characters is parsed as one base-16 byte; "0A ff" becomes "0Aff",
				// giving 2 bytes, 0x0A and 0xFF.
				data[i] = Convert.ToByte(hex.Substring(i * 2, 2), 16);
			}
		} catch (FormatException) {
			return null;
		}
		return data;
	}

	/// <summary>
	/// BASE64文字列（空白・改行は無視）をバイト列にする。変換できない時は null。
	/// </summary>
	public static byte[] base642byte(string text)
	{
		try {
			// Convert.FromBase64String itself skips white space, so no stripping is done here;
			// malformed input gives null.
			return Convert.FromBase64String(text);
		} catch (FormatException) {
			return null;
		}
	}
}
