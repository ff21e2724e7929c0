/*
 * Reads the file-settings section of an XML configuration through an xmlDesign cursor, validates
 * it, and hands the values to a fileDefines object, which is then written out. xmlProcess starts a
 * descent through nested handlers: initialSetupSub handles initialSetup, tagDefines handles
 * defines, tagManageFiles and tagLogFiles handle those blocks, and the leaf handlers read
 * directory, filename and rotation values. Each handler moves the shared cursor forward until it
 * reaches its own closing token and returns the highest error code it saw. Instance fields collect
 * the counts and values along the way. xmlProcess applies them only when the nesting checks pass.
 */
using System;

/// <summary>
/// 初期設定（ファイル設定）クラス
/// </summary>
class initialSetup : IDisposable
{
	/// <summary>
	/// Last result of xmlProcess: 0 on success, otherwise the highest error code found. It starts
	/// at -1 and is set to -2 by Dispose(true).
	/// </summary>
	private int errCode;
	/// <summary>
	/// Occurrence counters for each tag, shared across the handlers. Only the constructor zeroes
	/// them, so a second xmlProcess call on the same instance starts from the previous counts and
	/// reports duplicates.
	/// </summary>
	private int countDirname_init;
	private int countFilename_init;
	private int countDirname_init2;
	private int countFilename_init2;
	private int countRotation_init;
	private int countManageFiles;
	private int countLogFiles;
	private int countDefines;
	/// <summary>
	/// Values collected by the leaf handlers. An empty string means no usable value arrived, and
	/// initialSetupSub uses that to decide whether to pass a group to fileDefines.
	/// </summary>
	private string man_dirname;
	private string man_filename;
	private string log_dirname;
	private string log_filename;
	private string log_cycle;
	/// <summary>
	/// Puts every counter at zero and every collected string at empty, the state the parse handlers
	/// expect before their first pass.
	/// </summary>
	public initialSetup ()
	{
		this.errCode = -1;
		this.countDirname_init = 0;
		this.countFilename_init = 0;
		this.countDirname_init2 = 0;
		this.countFilename_init2 = 0;
		this.countRotation_init = 0;
		this.countManageFiles = 0;
		this.countLogFiles = 0;
		this.countDefines = 0;

		String wk_str = "";
		this.man_dirname = wk_str;
		this.man_filename = wk_str;
		this.log_dirname = wk_str;
		this.log_filename = wk_str;
		this.log_cycle = wk_str;
		return;
	}

	private void clearState ()
	{
		this.errCode = -2;
	}
	/// <summary>
	/// Entry point. XD must already be positioned on the initialSetup tag, because the first check
	/// looks at that tag's attributes. Returns 0 or the highest error code.
	/// </summary>
	public int xmlProcess (xmlDesign XD, fileDefines FD)
	{
		// Runs the whole descent and keeps its result as errCode, so the result can be read again
		// later.
		int e_ret = initialSetupSub (XD, FD);
		this.errCode = e_ret;
		// The settings file is written and the chosen values are echoed only when no handler
		// raised a code. With any error nothing is written, although fileDefines may already hold
		// values from initialSetupSub.
		if (e_ret == 0) {
			FD.writeFile ();
			Module1.infoMessage ("ファイル設定を初期化しました。");
			Module1.infoMessage ("　- 管理ファイルのディレクトリ [" + this.man_dirname + "]");
			Module1.infoMessage ("　- 管理ファイルのファイル名　 [" + this.man_filename + "]");
			Module1.infoMessage ("　- ログファイルのディレクトリ [" + this.log_dirname + "]");
			Module1.infoMessage ("　- ログファイルのファイル名　 [" + this.log_filename + "]");
			Module1.infoMessage ("　- ログファイルの周期　　　　 [" + this.log_cycle + "]");
		} else {
			Module1.infoMessage ("エラーが発生しました。処理を中止します。");
		}
		return this.errCode;
	}
	/// <summary>
	/// Walks the children of initialSetup until its closing token. The only allowed child is
	/// defines, and it must occur exactly once. A tag with attributes is refused with 3619 before
	/// any child is read.
	/// </summary>
	private int initialSetupSub (xmlDesign XD, fileDefines FD)
	{
		int ret = 0;
		// An element counts as attribute-free only when both the attribute name and the attribute
		// value are null or empty.
		if ((String.IsNullOrEmpty (XD.getAttribute ()) == true) && (String.IsNullOrEmpty (XD.getAttrValue ()) == true)) {
			if (XD.nextElement ()) {
				while (true) {
					// Closing token for initialSetup (type E with the same name): check that
					// defines appeared, then copy the collected values into fileDefines.
					if ((XD.getType () == "E") && (XD.getElement () == "initialSetup")) {
						// A missing defines block gives 1073. Every raise uses the max(ret, code)
						// pattern. For example, ret 1072 followed by 1073 gives 1073, while ret
						// 3610 followed by 1073 stays 3610.
						if (this.countDefines < 1) {
							int e_ret1 = ((ret < 1073) ? 1073 : ret);
							ret = e_ret1;
							Module1.errorMessage (1073, "initialSetupタグの子要素に不足があります。");
							Module1.errorMessage2 ("definesタグは必須です。");
						} else {
							// The management pair is passed on only when both the directory and
							// the file name are non-empty.
							if (((this.man_dirname.Length > 0) && (this.man_filename.Length > 0))) {
								FD.setManDir (this.man_dirname);
								FD.setManName (this.man_filename);
							}

							// The log group needs all three values. A logFiles block without a
							// valid rotation value leaves log_cycle empty, so none of the log
							// settings reach fileDefines even though rotation is not required by
							// tagLogFiles.
							if (((this.log_dirname.Length > 0) && (this.log_filename.Length > 0) && (this.log_cycle.Length > 0))) {
								FD.setLogDir (this.log_dirname);
								FD.setLogName (this.log_filename);
								FD.setLogCycle (this.log_cycle);
							}
						}
						break;
					} else {
						// An opening token (type T) for defines: its handler consumes everything
						// up to the matching close, and its count is checked afterward.
						if ((XD.getType () == "T") && (XD.getElement () == "defines")) {
							int xml_ret2 = tagDefines (XD, FD);
							int e_ret2 = ((ret < xml_ret2) ? xml_ret2 : ret);
							ret = e_ret2;
							// tagDefines increments countDefines itself, so a count above 1 right
							// after the call means this is at least the second defines block.
							if (this.countDefines > 1) {
								int e_ret3 = ((ret < 1072) ? 1072 : ret);
								ret = e_ret3;
								Module1.errorMessage (1072, "definesタグが二回以上指定されています。");
							}
						} else {
							// Any other token at this level raises 3071 and stops the walk, so the
							// closing check for initialSetup is never reached.
							int e_ret4 = ((ret < 3071) ? 3071 : ret);
							ret = e_ret4;
							Module1.errorMessage (3071, "処理できないタグが見つかりました。");
							Module1.errorMessage2 (XD.getElement () + "は無効です。");
							break;
						}
					}

					// If the cursor runs out before the closing token, the loop ends quietly, and
					// neither the required-children check nor the handoff to fileDefines runs.
					if (XD.nextElement () == false) {
						break;
					}
				}
			}
		} else {
			ret = 3619;
			Module1.errorMessage (3619, "initialSetupタグに属性は指定できません。");
		}

		return ret;
	}
	/// <summary>
	/// Handles a defines block. It counts itself, then dispatches manageFiles and logFiles openings
	/// to their handlers until its own closing token. Both children are required.
	/// </summary>
	private int tagDefines (xmlDesign XD, fileDefines FD)
	{
		int ret = 0;
		if ((String.IsNullOrEmpty (XD.getAttribute ()) == true) && (String.IsNullOrEmpty (XD.getAttrValue ()) == true)) {
			// The count is raised only after the attribute check passes, so a defines tag refused
			// with 3619 is not counted toward the duplicate check.
			this.countDefines = this.countDefines + 1;
			if (XD.nextElement ()) {
				while (true) {
					// Required children are checked only at the closing token, using counts that
					// the child handlers raised.
					if ((XD.getType () == "E") && (XD.getElement () == "defines")) {
						if (((this.countManageFiles < 1) || (this.countLogFiles < 1))) {
							int e_ret1 = ((ret < 1073) ? 1073 : ret);
							ret = e_ret1;
							Module1.errorMessage (1073, "definesタグの子要素に不足があります。");
							Module1.errorMessage2 ("manageFiles,logFilesタグは必須です。");
						}
						break;
					} else {
						if ((XD.getType () == "T") && (XD.getElement () == "manageFiles")) {
							int xml_ret2 = tagManageFiles (XD, FD);
							int e_ret2 = ((ret < xml_ret2) ? xml_ret2 : ret);
							ret = e_ret2;
							if (this.countManageFiles > 1) {
								int e_ret3 = ((ret < 1072) ? 1072 : ret);
								ret = e_ret3;
								Module1.errorMessage (1072, "manageFilesタグが二回以上指定されています。");
							}
						} else {
							if ((XD.getType () == "T") && (XD.getElement () == "logFiles")) {
								int xml_ret4 = tagLogFiles (XD, FD);
								int e_ret4 = ((ret < xml_ret4) ? xml_ret4 : ret);
								ret = e_ret4;
								if (this.countLogFiles > 1) {
									int e_ret5 = ((ret < 1072) ? 1072 : ret);
									ret = e_ret5;
									Module1.errorMessage (1072, "logFilesタグが二回以上指定されています。");
								}
							} else {
								// An unknown child is reported and ends this loop. The parent then
								// advances the cursor from wherever this point left it.
								Module1.errorMessage (3071, "処理できないタグが見つかりました。");
								Module1.errorMessage2 (XD.getElement () + "は無効です。");
								break;
							}
						}
					}

					// Each pass advances exactly one token. The child handlers leave the cursor on
					// their own closing token, so this step moves past it.
					if (XD.nextElement () == false) {
						break;
					}
				}
			}
		} else {
			ret = 3619;
			Module1.errorMessage (3619, "definesタグに属性は指定できません。");
		}

		return ret;
	}
	/// <summary>
	/// Handles manageFiles, which needs exactly one directory and one filename child. The values
	/// end up in man_dirname and man_filename through the leaf handlers.
	/// </summary>
	private int tagManageFiles (xmlDesign XD, fileDefines FD)
	{
		int ret = 0;
		if ((String.IsNullOrEmpty (XD.getAttribute ()) == true) && (String.IsNullOrEmpty (XD.getAttrValue ()) == true)) {
			this.countManageFiles = this.countManageFiles + 1;
			if (XD.nextElement ()) {
				while (true) {
					if ((XD.getType () == "E") && (XD.getElement () == "manageFiles")) {
						// Counts of zero mean the child never opened. A child that opened but held
						// a bad value still counts here, and its error comes from the leaf
						// handler.
						if (((this.countDirname_init < 1) || (this.countFilename_init < 1))) {
							int e_ret1 = ((ret < 1073) ? 1073 : ret);
							ret = e_ret1;
							Module1.errorMessage (1073, "manageFilesタグの子要素に不足があります。");
							Module1.errorMessage2 ("directory,filenameタグは必須です。");
						}
						break;
					} else {
						if ((XD.getType () == "T") && (XD.getElement () == "directory")) {
							int xml_ret2 = tagDirname_init (XD, FD);
							int e_ret2 = ((ret < xml_ret2) ? xml_ret2 : ret);
							ret = e_ret2;
							if (this.countDirname_init > 1) {
								int e_ret3 = ((ret < 1072) ? 1072 : ret);
								ret = e_ret3;
								Module1.errorMessage (1072, "directoryタグが二回以上指定されています。");
							}
						} else {
							if ((XD.getType () == "T") && (XD.getElement () == "filename")) {
								int xml_ret4 = tagFilename_init (XD, FD);
								int e_ret4 = ((ret < xml_ret4) ? xml_ret4 : ret);
								ret = e_ret4;
								if (this.countFilename_init > 1) {
									int e_ret5 = ((ret < 1072) ? 1072 : ret);
									ret = e_ret5;
									Module1.errorMessage (1072, "filenameタグが二回以上指定されています。");
								}
							} else {
								Module1.errorMessage (3071, "処理できないタグが見つかりました。");
								Module1.errorMessage2 (XD.getElement () + "は無効です。");
								break;
							}
						}
					}
					if (XD.nextElement () == false) {
						break;
					}
				}
			}

		} else {
			ret = 3619;
			Module1.errorMessage (3619, "manageFilesタグに属性は指定できません。");
		}

		return ret;
	}

	/// <summary>
	/// Reads the text of the management directory tag. this_count counts only accepted values,
	/// which lets the closing token tell whether any usable value arrived.
	/// </summary>
	private int tagDirname_init (xmlDesign XD, fileDefines FD)
	{
		int ret = 0;
		// this_count is local to this call. It detects several text values inside one directory
		// tag, while the countDirname_init field detects several directory tags.
		int this_count = 0;
		if ((String.IsNullOrEmpty (XD.getAttribute ()) == true) && (String.IsNullOrEmpty (XD.getAttrValue ()) == true)) {
			this.countDirname_init = this.countDirname_init + 1;
			if (XD.nextElement ()) {
				while (true) {
					// Closing token with no accepted value gives 1613, for example an empty tag or
					// one whose only value was rejected as too long.
					if ((XD.getType () == "E") && (XD.getElement () == "directory")) {
						if (this_count == 0) {
							int e_ret2 = ((ret < 1613) ? 1613 : ret);
							ret = e_ret2;
							Module1.errorMessage (1613, "directoryタグの子要素が指定されていません。");
						}
						break;
					} else {
						if (XD.getType () == "V") {
							// The field is assigned before validation, so a rejected value, such
							// as one that is too long, stays in man_dirname as the last value
							// seen.
							this.man_dirname = XD.getElement ();
							if (this.man_dirname.Length == 0) {
								int e_ret3 = ((ret < 1612) ? 1612 : ret);
								ret = e_ret3;
								Module1.errorMessage (1612, "directoryタグの子要素を記述してください。");
							} else {
								// The limit is under 4096 characters: a value of length 4095
								// passes and one of length 4096 gives 1612.
								if (this.man_dirname.Length >= 4096) {
									int e_ret6 = ((ret < 1612) ? 1612 : ret);
									ret = e_ret6;
									Module1.errorMessage (1612, "directoryタグの子要素が長すぎます。");
									Module1.errorMessageI (4096, "文字以内で記述してください。");
								} else {
									// A second accepted value gives 1612, but the later value has
									// already replaced the earlier one in the field.
									this_count = this_count + 1;
									if (this_count > 1) {
										int e_ret7 = ((ret < 1612) ? 1612 : ret);
										ret = e_ret7;
										Module1.errorMessage (1612, "directoryタグの子要素が二回以上指定されています。");
									}
								}
							}
						} else {
							// An opening tag here means the directory tag was never closed.
							// backElement runs before this method breaks out, because the parent
							// advances the cursor right after this method returns.
							if (XD.getType () == "T") {
								int e_ret4 = ((ret < 3610) ? 3610 : ret);
								ret = e_ret4;
								Module1.errorMessage (3610, "directoryタグが閉じていません。");
								XD.backElement ();
							} else {
								// Any token that is neither a value, an opening tag nor this tag's
								// close gives 5005, and the element and its type code are logged.
								int e_ret5 = ((ret < 5005) ? 5005 : ret);
								ret = e_ret5;
								Module1.errorMessage (5005, "タグの解析ができません。");
								Module1.errorMessage2 (XD.getElement () + "(" + XD.getType () + ")に問題があります。");
							}
							break;
						}
					}
					// Running out of tokens ends the loop without the closing check, so no 1613 is
					// raised in that case.
					if (XD.nextElement () == false) {
						break;
					}
				}
			}
		} else {
			ret = 3619;
			Module1.errorMessage (3619, "directoryタグに属性は指定できません。");
		}

		return ret;
	}
	/// <summary>
	/// Same flow as tagDirname_init, but it fills man_filename and the limit is under 1024
	/// characters.
	/// </summary>
	private int tagFilename_init (xmlDesign XD, fileDefines FD)
	{
		int ret = 0;
		int this_count = 0;
		if ((String.IsNullOrEmpty (XD.getAttribute ()) == true) && (String.IsNullOrEmpty (XD.getAttrValue ()) == true)) {
			this.countFilename_init = this.countFilename_init + 1;
			if (XD.nextElement ()) {
				while (true) {
					if ((XD.getType () == "E") && (XD.getElement () == "filename")) {
						if (this_count == 0) {
							int e_ret1 = ((ret < 1613) ? 1613 : ret);
							ret = e_ret1;
							Module1.errorMessage (1613, "filenameタグの子要素が指定されていません。");
						}
						break;
					} else {
						if (XD.getType () == "V") {
							this.man_filename = XD.getElement ();
							if (this.man_filename.Length == 0) {
								int e_ret3 = ((ret < 1612) ? 1612 : ret);
								ret = e_ret3;
								Module1.errorMessage (1612, "filenameタグの子要素を記述してください。");
							} else {
								// Length 1023 is accepted and 1024 gives 1612.
								if (this.man_filename.Length >= 1024) {
									int e_ret6 = ((ret < 1612) ? 1612 : ret);
									ret = e_ret6;
									Module1.errorMessage (1612, "filenameタグの子要素が長すぎます。");
									Module1.errorMessageI (1024, "文字以内で記述してください。");
								} else {
									this_count = this_count + 1;
									if (this_count > 1) {
										int e_ret7 = ((ret < 1612) ? 1612 : ret);
										ret = e_ret7;
										Module1.errorMessage (1612, "filenameタグの子要素が二回以上指定されています。");
									}
								}
							}
						} else {
							if (XD.getType () == "T") {
								int e_ret4 = ((ret < 3610) ? 3610 : ret);
								ret = e_ret4;
								Module1.errorMessage (3610, "filenameタグが閉じていません。");
								XD.backElement ();
							} else {
								int e_ret5 = ((ret < 5005) ? 5005 : ret);
								ret = e_ret5;
								Module1.errorMessage (5005, "タグの解析ができません。");
								Module1.errorMessage2 (XD.getElement () + "(" + XD.getType () + ")に問題があります。");
							}
							break;
						}
					}
					if (XD.nextElement () == false) {
						break;
					}
				}
			}
		} else {
			ret = 3619;
			Module1.errorMessage (3619, "filenameタグに属性は指定できません。");
		}
		return ret;
	}
	/// <summary>
	/// Handles logFiles. directory and filename are required, and rotation is optional here. Each
	/// child has its own counter, separate from the manageFiles counters, so the same tag names can
	/// appear once in each block.
	/// </summary>
	private int tagLogFiles (xmlDesign XD, fileDefines FD)
	{
		int ret = 0;
		if ((String.IsNullOrEmpty (XD.getAttribute ()) == true) && (String.IsNullOrEmpty (XD.getAttrValue ()) == true)) {
			this.countLogFiles = this.countLogFiles + 1;
			if (XD.nextElement ()) {
				while (true) {
					if ((XD.getType () == "E") && (XD.getElement () == "logFiles")) {
						// rotation is not part of this check. Its absence is only felt later, when
						// the log group is not applied because log_cycle is empty.
						if (((this.countDirname_init2 < 1) || (this.countFilename_init2 < 1))) {
							int e_ret1 = ((ret < 1073) ? 1073 : ret);
							ret = e_ret1;
							Module1.errorMessage (1073, "logFilesタグの子要素に不足があります。");
							Module1.errorMessage2 ("directory,filenameタグは必須です。");
						}
						break;
					} else {
						if ((XD.getType () == "T") && (XD.getElement () == "directory")) {
							int xml_ret2 = tagDirname_init2 (XD, FD);
							int e_ret2 = ((ret < xml_ret2) ? xml_ret2 : ret);
							ret = e_ret2;
							if (this.countDirname_init2 > 1) {
								int e_ret3 = ((ret < 1072) ? 1072 : ret);
								ret = e_ret3;
								Module1.errorMessage (1072, "directoryタグが二回以上指定されています。");
							}
						} else {
							if ((XD.getType () == "T") && (XD.getElement () == "filename")) {
								int xml_ret4 = tagFilename_init2 (XD, FD);
								int e_ret4 = ((ret < xml_ret4) ? xml_ret4 : ret);
								ret = e_ret4;
								if (this.countFilename_init2 > 1) {
									int e_ret5 = ((ret < 1072) ? 1072 : ret);
									ret = e_ret5;
									Module1.errorMessage (1072, "filenameタグが二回以上指定されています。");
								}
							} else {
								// The duplicate check reads countRotation_init, which tagRotation
								// raises once for each rotation tag that passes the attribute
								// check.
								if ((XD.getType () == "T") && (XD.getElement () == "rotation")) {
									int xml_ret6 = tagRotation (XD, FD);
									int e_ret6 = ((ret < xml_ret6) ? xml_ret6 : ret);
									ret = e_ret6;
									if (this.countRotation_init > 1) {
										int e_ret7 = ((ret < 1072) ? 1072 : ret);
										ret = e_ret7;
										Module1.errorMessage (1072, "rotationタグが二回以上指定されています。");
									}
								} else {
									Module1.errorMessage (3071, "処理できないタグが見つかりました。");
									Module1.errorMessage2 (XD.getElement () + "は無効です。");
									break;
								}
							}
						}
					}
					if (XD.nextElement () == false) {
						break;
					}
				}
			}
		} else {
			ret = 3619;
			Module1.errorMessage (3619, "logFilesタグに属性は指定できません。");
		}
		return ret;
	}

	/// <summary>
	/// Mirror of tagDirname_init for the log block. It fills log_dirname and raises
	/// countDirname_init2, with the same 4096 limit and the same error codes.
	/// </summary>
	private int tagDirname_init2 (xmlDesign XD, fileDefines FD)
	{
		int ret = 0;
		int this_count = 0;
		if ((String.IsNullOrEmpty (XD.getAttribute ()) == true) && (String.IsNullOrEmpty (XD.getAttrValue ()) == true)) {
			this.countDirname_init2 = this.countDirname_init2 + 1;
			if (XD.nextElement ()) {
				while (true) {
					if ((XD.getType () == "E") && (XD.getElement () == "directory")) {
						if (this_count == 0) {
							int e_ret2 = ((ret < 1613) ? 1613 : ret);
							ret = e_ret2;
							Module1.errorMessage (1613, "directoryタグの子要素が指定されていません。");
						}
						break;
					} else {
						if (XD.getType () == "V") {
							this.log_dirname = XD.getElement ();
							if (this.log_dirname.Length == 0) {
								int e_ret3 = ((ret < 1612) ? 1612 : ret);
								ret = e_ret3;
								Module1.errorMessage (1612, "directoryタグの子要素を記述してください。");
							} else {
								if (this.log_dirname.Length >= 4096) {
									int e_ret6 = ((ret < 1612) ? 1612 : ret);
									ret = e_ret6;
									Module1.errorMessage (1612, "directoryタグの子要素が長すぎます。");
									Module1.errorMessageI (4096, "文字以内で記述してください。");
								} else {
									this_count = this_count + 1;
									if (this_count > 1) {
										int e_ret7 = ((ret < 1612) ? 1612 : ret);
										ret = e_ret7;
										Module1.errorMessage (1612, "directoryタグの子要素が二回以上指定されています。");
									}
								}
							}
						} else {
							if (XD.getType () == "T") {
								int e_ret4 = ((ret < 3610) ? 3610 : ret);
								ret = e_ret4;
								Module1.errorMessage (3610, "directoryタグが閉じていません。");
								XD.backElement ();
							} else {
								int e_ret5 = ((ret < 5005) ? 5005 : ret);
								ret = e_ret5;
								Module1.errorMessage (5005, "タグの解析ができません。");
								Module1.errorMessage2 (XD.getElement () + "(" + XD.getType () + ")に問題があります。");
							}
							break;
						}
					}
					if (XD.nextElement () == false) {
						break;
					}
				}
			}
		} else {
			ret = 3619;
			Module1.errorMessage (3619, "directoryタグに属性は指定できません。");
		}
		return ret;
	}
	/// <summary>
	/// Mirror of tagFilename_init for the log block. It fills log_filename under the 1024 limit and
	/// raises countFilename_init2.
	/// </summary>
	private int tagFilename_init2 (xmlDesign XD, fileDefines FD)
	{
		int ret = 0;
		int this_count = 0;
		if ((String.IsNullOrEmpty (XD.getAttribute ()) == true) && (String.IsNullOrEmpty (XD.getAttrValue ()) == true)) {
			this.countFilename_init2 = this.countFilename_init2 + 1;
			if (XD.nextElement ()) {
				while (true) {
					if ((XD.getType () == "E") && (XD.getElement () == "filename")) {
						if (this_count == 0) {
							int e_ret2 = ((ret < 1613) ? 1613 : ret);
							ret = e_ret2;
							Module1.errorMessage (1613, "filenameタグの子要素が指定されていません。");
						}
						break;
					} else {
						if (XD.getType () == "V") {
							this.log_filename = XD.getElement ();
							if (this.log_filename.Length == 0) {
								int e_ret3 = ((ret < 1612) ? 1612 : ret);
								ret = e_ret3;
								Module1.errorMessage (1612, "filenameタグの子要素を記述してください。");
							} else {
								if (this.log_filename.Length >= 1024) {
									int e_ret6 = ((ret < 1612) ? 1612 : ret);
									ret = e_ret6;
									Module1.errorMessage (1612, "filenameタグの子要素が長すぎます。");
									Module1.errorMessageI (1024, "文字以内で記述してください。");
								} else {
									this_count = this_count + 1;
									if (this_count > 1) {
										int e_ret7 = ((ret < 1612) ? 1612 : ret);
										ret = e_ret7;
										Module1.errorMessage (1612, "filenameタグの子要素が二回以上指定されています。");
									}
								}
							}
						} else {
							if (XD.getType () == "T") {
								int e_ret4 = ((ret < 3610) ? 3610 : ret);
								ret = e_ret4;
								Module1.errorMessage (3610, "filenameタグが閉じていません。");
								XD.backElement ();
							} else {
								int e_ret5 = ((ret < 5005) ? 5005 : ret);
								ret = e_ret5;
								Module1.errorMessage (5005, "タグの解析ができません。");
								Module1.errorMessage2 (XD.getElement () + "(" + XD.getType () + ")に問題があります。");
							}
							break;
						}
					}
					if (XD.nextElement () == false) {
						break;
					}
				}
			}
		} else {
			ret = 3619;
			Module1.errorMessage (3619, "filenameタグに属性は指定できません。");
		}
		return ret;
	}
	/// <summary>
	/// Reads the rotation value. Only days, month, year and none are stored in log_cycle. Any other
	/// text gives 1612 and leaves log_cycle as it was.
	/// </summary>
	private int tagRotation (xmlDesign XD, fileDefines FD)
	{
		int ret = 0;
		if ((String.IsNullOrEmpty (XD.getAttribute ()) == true) && (String.IsNullOrEmpty (XD.getAttrValue ()) == true)) {
			this.countRotation_init = this.countRotation_init + 1;
			// Unlike the directory and filename readers, this counter also rises for rejected
			// text. A rotation tag holding only an invalid word therefore gives 1612 but not 1613.
			int this_count = 0;
			if (XD.nextElement ()) {
				while (true) {
					String wiel;
					if (((XD.getType () == "E") && (XD.getElement () == "rotation"))) {
						if (this_count == 0) {
							int e_ret1 = ((ret < 1613) ? 1613 : ret);
							ret = e_ret1;
							Module1.errorMessage (1613, "rotationタグの子要素が指定されていません。");
						}
						break;
					} else {
						if (XD.getType () == "V") {
							wiel = XD.getElement ();
							// The nested inequality tests amount to a whitelist. For example,
							// "week" falls through all four and is reported, while "year" reaches
							// its else branch and is stored.
							if (wiel != "days") {
								if (wiel != "month") {
									if (wiel != "year") {
										if (wiel != "none") {
											int e_ret3 = ((ret < 1612) ? 1612 : ret);
											ret = e_ret3;
											Module1.errorMessage (1612, "rotationタグに指定できない記述がありました。");
											Module1.errorMessage2 (XD.getElement () + "は無効です。");
										} else {
											this.log_cycle = wiel;
										}
									} else {
										this.log_cycle = wiel;
									}
								} else {
									this.log_cycle = wiel;
								}
							} else {
								this.log_cycle = wiel;
							}
							// Two values in one tag, such as "days" then "year", give 1612, and
							// log_cycle keeps the second one.
							this_count = this_count + 1;
							if (this_count > 1) {
								int e_ret6 = ((ret < 1612) ? 1612 : ret);
								ret = e_ret6;
								Module1.errorMessage (1612, "rotationタグの子要素が二回以上指定されています。");
							}
						} else {
							if (XD.getType () == "T") {
								int e_ret7 = ((ret < 3610) ? 3610 : ret);
								ret = e_ret7;
								Module1.errorMessage (3610, "rotationタグが閉じていません。");
								XD.backElement ();
							} else {
								int e_ret8 = ((ret < 5005) ? 5005 : ret);
								ret = e_ret8;
								Module1.errorMessage (5005, "タグの解析ができません。");
								Module1.errorMessage2 (XD.getElement () + "(" + XD.getType () + ")に問題があります。");
							}
							break;
						}
					}
					if (XD.nextElement () == false) {
						break;
					}
				}
			}
		} else {
			ret = 3619;
			Module1.errorMessage (3619, "rotationタグに属性は指定できません。");
		}
		return ret;
	}

	/// <summary>
	/// IDisposable methods
	/// </summary>
	protected virtual void Dispose (bool disposing)
	{
		// Managed disposal only marks errCode as -2. The class holds no other resources to
		// release.
		if (disposing) {
			this.errCode = -2;
		}

		return;
	}
	/// <summary>
	/// Standard dispose pattern: it runs the managed path and tells the garbage collector that no
	/// finalizer call is needed.
	/// </summary>
	public void Dispose ()
	{
		Dispose (true);
		GC.SuppressFinalize (this);
		return;
	}
}
