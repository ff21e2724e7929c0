/*
 * Validates the children of a csr tag read through the xds cursor and queues accepted values into
 * imCsr. The format attribute (file, base64 or hex) picks a branch. Each accepted branch bumps
 * countCsr and queues the format name before any value, so imCsr holds the format followed by its
 * content. Each branch then walks elements until the csr end element, reports problems through
 * Module1 and returns the largest error code seen, or 0 when nothing failed.
 */
using System;
using System.Runtime.InteropServices;
using System.IO;

    internal partial class beginCertificateIssuePh1 : IDisposable
    {
		private int tagCsr ()
		{
			// rtn only rises, because each error assigns its code only when it exceeds the current
			// value. For example, an unreadable file sets 1276; a second value then prints error
			// 1272, but rtn stays 1276.
			int rtn=0;
			int i;
			// j counts value elements seen, whether or not they were accepted. A zero j at the end
			// element means the tag had no value.
			int j = 0;

			if (String.Equals(xds.getAttribute(), "format") && String.Equals(xds.getAttrValue(), "file")) {
				countCsr = countCsr + 1;
				imCsr.stackElementString ("csr", "file");
				while (xds.nextElement ()) {
					if (xds.getType () == "E" && xds.getElement () == "csr") {
						if (j == 0) {
							if (rtn<1275) {
								rtn = 1275;
							}
							Module1.errorMessage (1275, "csrタグの子要素が指定されていません。");
						}
						break;
					}
					if (xds.getType () == "V") {
						try {
							// Opening the reader proves the file exists. The value is queued only
							// if the open succeeds; a path that cannot be read becomes error 1276.
							StreamReader sr = new StreamReader (xds.getElement ());
							sr.Close ();
							using (sr) {
							}
							imCsr.stackElementString ("csr", xds.getElement ());
						} catch (Exception e) when (e is IOException || e is UnauthorizedAccessException) {
							if (rtn<1276) {
								rtn = 1276;
							}
							Module1.errorMessage (1276, "csrタグの子要素にはファイル名を指定してください。");
							Module1.errorMessage2 (xds.getElement () + "は無効です。");
							Module1.errorMessage2(e.Message);
						}
						j = j + 1;
						// Only the file branch rejects a second value; the base64 and hex branches
						// queue every valid value they meet.
						if (j > 1) {
							if (rtn<1272) {
								rtn = 1272;
							}
							Module1.errorMessage (1272, "csrタグの子要素が二回以上指定されています。");
						}
					} else if (xds.getType () == "T") {
						if (rtn<3270) {
							rtn = 3270;
						}
						Module1.errorMessage (3270, "csrタグが閉じていません。");
						xds.backElement ();
						break;
					} else {
						if (rtn<5005) {
							rtn = 5005;
						}
						Module1.errorMessage (5005, "タグの解析ができません。");
						Module1.errorMessage2 (xds.getElement () + "(" +xds.getType ()+ ")に問題があります。");
						break;
					}
				}
			} else if (String.Equals(xds.getAttribute(), "format") && String.Equals(xds.getAttrValue(), "base64")) {
				countCsr = countCsr + 1;
				imCsr.stackElementString ("csr", "base64");
				// If no element follows, the loop is skipped and rtn is returned unchanged, with
				// no end-element check.
				if (xds.nextElement ()) {
					while (true) {
						if (xds.getType () == "E" && xds.getElement () == "csr") {
							if (j == 0) {
								if (rtn<1277) {
									rtn = 1277;
								}
								Module1.errorMessage (1277, "csrタグの子要素が指定されていません。");
							}
							break;
						} else if (xds.getType () == "V") {
							bool flg = true;
							String base64Scn = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/= \n\r";
							// Every character must appear in base64Scn, which also admits space,
							// CR and LF. For example, "QUJD" passes, while "QU*D" stops at '*'.
							for (i = 0; i < xds.getElement ().Length; i++) {
								if (base64Scn.IndexOf (xds.getElement () [i]) < 0) {
									flg = false;
									break;
								}
							}
							// An empty value fails here even though the scan found no bad
							// character.
							if (xds.getElement ().Length > 0 && flg==true) {
								imCsr.stackElementString ("csr", xds.getElement ());
							} else {
								if (rtn<1278) {
									rtn = 1278;
								}
								Module1.errorMessage (1278, "csrタグの子要素に指定できない文字がありました。");
								Module1.errorMessage2 (xds.getElement () + "は無効です。");
							}
							j = j + 1;
						} else if (xds.getType () == "T") {
							if (rtn<3270) {
								rtn = 3270;
							}
							Module1.errorMessage (3270, "csrタグが閉じていません。");
							xds.backElement ();
							break;
						} else {
							if (rtn<5005) {
								rtn = 5005;
							}
							Module1.errorMessage (5005, "タグの解析ができません。");
							Module1.errorMessage2 (xds.getElement () + "(" +xds.getType ()+ ")に問題があります。");
							break;
						}
						if (!xds.nextElement ()) {
							break;
						}
					}
				}
			} else if (String.Equals(xds.getAttribute(), "format") && String.Equals(xds.getAttrValue(), "hex")) {
				countCsr = countCsr + 1;
				imCsr.stackElementString ("csr", "hex");
				if (xds.nextElement ()) {
					while (true) {
						if (xds.getType () == "E" && xds.getElement () == "csr") {
							if (j == 0) {
								if (rtn<1277) {
									rtn = 1277;
								}
								Module1.errorMessage (1277, "csrタグの子要素が指定されていません。");
							}
							break;
						} else if (xds.getType () == "V") {
							bool flg = true;
							String hexScn = "0123456789abcdefABCDEF \n\r";
							// The same scan with hexadecimal digits: "3a 0F" passes, while "3g"
							// fails at 'g'.
							for (i = 0; i < xds.getElement ().Length; i++) {
								if (hexScn.IndexOf (xds.getElement () [i]) < 0) {
									flg = false;
									break;
								}
							}
							if (xds.getElement ().Length > 0 && flg==true) {
								imCsr.stackElementString ("csr", xds.getElement ());
							} else {
								if (rtn<1278) {
									rtn = 1278;
								}
								Module1.errorMessage (1278, "csrタグの子要素に指定できない文字がありました。");
								Module1.errorMessage2 (xds.getElement () + "は無効です。");
							}
							j = j + 1;
						} else if (xds.getType () == "T") {
							if (rtn<3270) {
								rtn = 3270;
							}
							Module1.errorMessage (3270, "csrタグが閉じていません。");
							xds.backElement ();
							break;
						} else {
							if (rtn<5005) {
								rtn = 5005;
							}
							Module1.errorMessage (5005, "タグの解析ができません。");
							Module1.errorMessage2 (xds.getElement () + "(" +xds.getType ()+ ")に問題があります。");
							break;
						}
						if (!xds.nextElement ()) {
							break;
						}
					}
				}
			} else {
				// Reached when the attribute is not format or its value is none of the three;
				// nothing is queued and countCsr is unchanged.
				rtn = 3279;
				Module1.errorMessage (3279, "csrタグの属性に間違いがあります。");
				Module1.errorMessage2 ("csrタグは属性が必須です。");
			}

			return rtn;
		}


        /// <summary>
        /// li is called only when disposing is true, so Dispose(false) does nothing.
        /// </summary>
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
   			if (disposing) li();
        }


        public void Dispose()
        {
   			Dispose(true);
			// Called after cleanup so the object is not queued for finalization.
			GC.SuppressFinalize(this);
        }
    }
