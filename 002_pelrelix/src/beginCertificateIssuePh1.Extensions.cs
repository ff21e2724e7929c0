/*
 * Checks the extensions part of a tag stream read through xds, one method per tag, and passes
 * accepted values and open/close markers to imCer. Each method starts with the reader on its own
 * start tag, checks the attribute, advances a class-level count field, then reads following
 * elements with nextElement until its own end tag, handing each known child start tag to that
 * child's method. Every method returns the largest error code it raised, and callers merge a
 * child's result into their own by keeping the larger value, while messages go to Module1 as soon
 * as they arise. Parents read the shared count fields after a child returns to detect missing or
 * repeated tags. tagExtensions also expects seven earlier top-level counts to be nonzero before it
 * runs.
 */
using System;
using System.Collections.Generic;

/// <summary>
///'証明書交換配置管理ファイル登録（i-15）
/// </summary>
partial class beginCertificateIssuePh1 : IDisposable {
	#region "タグ処理"
	/// <summary>
	/// Checks a userNotice tag that must carry no attribute and exactly one text value, which is
	/// passed to imCer; returns 0 or the highest code raised here.
	/// </summary>
	private int tagUserNotice()
	{
		int errorStatus = 0;		//エラーステータス初期化
		// NUM counts the value entries seen before the end tag: 0 at the end means the tag is
		// empty, and above 1 means a repeat.
		int NUM = 0;
		// userNoticeのチェック
		if (string.IsNullOrEmpty(xds.getAttribute()) == false || string.IsNullOrEmpty(xds.getAttrValue()) == false)       //属性あり
		{
			// Plain assignment is enough because the status is still 0 here; every later code is
			// merged by keeping the larger one.
			errorStatus = 3389;
			Module1.errorMessage(3389, "userNoticeタグに属性は指定できません。");
		}

		// Advances the class-level countDisplayText field once for each userNotice entered, even
		// one whose attribute was rejected.
		countDisplayText = countDisplayText + 1;

		// userNoticeタグの子要素チェック
		// 子要素を一つだけ持つことができる
		if (xds.nextElement())
		{
			// If nextElement is false at once, or input runs out before the end tag, the end-tag
			// branch never runs and the empty-child check is skipped.
			do
			{
				#region 子要素=END(/</userNotice>)がくるとwhileを抜ける
				if (xds.getType() == "E" && xds.getElement() == "userNotice")
				{
					if (NUM == 0)
					{
						// Keeps the larger of the status and 1383; the self-assignment arm does
						// nothing. From 0 the status becomes 1383, but after a bad attribute it
						// stays 3389.
						if (errorStatus >= 1383) errorStatus = errorStatus; else errorStatus = 1383;
						Module1.errorMessage(1383, "userNoticeタグの子要素が指定されていません。");
					}
					// Leaving on its own end tag returns control to tagPolicyInfo, which then
					// reads the element after it.
					break;
				}
				#endregion
				#region "下位タグあり"
				else if (xds.getType() == "V")
				{
					//changeline xmlに入れる
					imCer.stackElementString("userNotice", xds.getElement());
					// The value is stacked before it is counted, so a second value still reaches
					// imCer while also raising 1382.
					NUM++;
					if (NUM > 1)
					{
						if (errorStatus >= 1382) errorStatus = errorStatus; else errorStatus = 1382;
						Module1.errorMessage(1382, "userNoticeタグの子要素が二回以上指定されています。");
					}
				}
				#endregion
				#region "子タグあり"
				else if (xds.getType() == "T")
				{
					if (errorStatus >= 3380) errorStatus = errorStatus; else errorStatus = 3380;
					Module1.errorMessage(3380, "userNoticeタグが閉じていません。");
					// A start tag inside this leaf is reported as an unclosed userNotice, and
					// backElement is called before leaving the loop. The container methods break
					// on an unknown tag without calling it.
					xds.backElement();
					break;
				}
				#endregion
				else
				{
					// Any other element type, including an end tag with a different name, raises
					// 5005 and stops the scan.
					if (errorStatus >= 5005) errorStatus = errorStatus; else errorStatus = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")" + "に問題があります。");
					break;
				}
			} while (xds.nextElement());
		}
		return errorStatus;
	}

	/// <summary>
	/// Checks a policyInfo tag: no attribute, exactly one policyOID, and exactly one of CPSuri or
	/// userNotice. Each child is handled by its own method, and the child's code is merged by
	/// keeping the maximum.
	/// </summary>
	private int tagPolicyInfo()
	{
		int errorStatus = 0;		//エラーステータス初期化
		// NUMC, NUPO and NUUN count the CPSuri, policyOID and userNotice children of this one
		// policyInfo. Being locals, they start at zero for each policyInfo.
		int NUMC = 0;
		int NUPO = 0;
		int NUUN = 0;
		// policyInfoのチェック
		if (string.IsNullOrEmpty(xds.getAttribute()) == false || string.IsNullOrEmpty(xds.getAttrValue()) == false)       //属性あり
		{
			errorStatus = 3389;
			Module1.errorMessage(3389, "policyInfoタグに属性は指定できません。");
		}

		// tagCertificatePolicies reads this class field at its own end tag to decide whether any
		// policyInfo appeared.
		countPolicyInfo = countPolicyInfo + 1;

		// policyInfoタグ出力
		imCer.stackElementFlag("policyInfo", true);             //changeline

		if (xds.nextElement())
		{
			do
			{
				#region "endPolicyInfo"
				if (xds.getType() == "E" && xds.getElement() == "policyInfo")
				{
					// Trace: CPSuri 0 and userNotice 0 gives the missing message, and 1 and 1
					// gives the too-many message. Exactly one of the two passes. Both failures use
					// 1443.
					if (NUUN < 1)
					{
						if (NUMC < 1)
						{
							if (errorStatus >= 1443) errorStatus = errorStatus; else errorStatus = 1443;
							Module1.errorMessage(1443, "policyInfoタグの子要素に不足があります。");
							Module1.errorMessage2("CPSuriタグまたはuserNoticeタグのどちらか一方のみを指定してください。");
						}
					}
					else if (NUMC >= 1)
					{
						if (errorStatus >= 1443) errorStatus = errorStatus; else errorStatus = 1443;
						Module1.errorMessage(1443, "policyInfoタグの子要素が多すぎます。");
						Module1.errorMessage2("CPSuriタグまたはuserNoticeタグのどちらか一方のみを指定してください。");
					}
					// Fires whenever the policyOID count is not exactly one. Zero is reported, and
					// a doubled policyOID also adds this 1443 on top of the 3372 already raised.
					if (NUPO != 1)
					{
						if (errorStatus >= 1443) errorStatus = errorStatus; else errorStatus = 1443;
						Module1.errorMessage(1443, "policyInfoタグの子要素に不足があります。");
						Module1.errorMessage2("policyOIDタグは必須です。");
					}

					// The closing marker is pushed only on this path. Leaving by another break, or
					// running out of input, skips it.
					imCer.stackElementFlag("policyInfo", false);
					break;
				}
				#endregion
				else if (xds.getType() == "T" && xds.getElement() == "CPSuri")
				{
					// Counted before the call so the repeat test below includes this occurrence; a
					// repeated CPSuri is still handled by tagCPSuri.
					NUMC = NUMC + 1;
					int tag = tagCPSuri();
					// Keeps the larger code: a child result of 3380 against an own status of 1442
					// leaves 3380.
					if (errorStatus < tag) errorStatus = tag;
					if (NUMC > 1)
					{
						if (errorStatus >= 1442) errorStatus = errorStatus; else errorStatus = 1442;
						Module1.errorMessage(1442, "CPSuriタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "policyOID")
				{
					NUPO = NUPO + 1;
					int tag = tagPolicyOID();
					if (errorStatus < tag) errorStatus = tag;

					if (NUPO > 1)
					{
						if (errorStatus >= 3372) errorStatus = errorStatus; else errorStatus = 3372;
						Module1.errorMessage(3372, "policyOIDタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "userNotice")
				{
					NUUN = NUUN + 1;
					int tag = tagUserNotice();
					if (errorStatus < tag) errorStatus = tag;

					if (NUUN > 1)
					{
						if (errorStatus >= 1442) errorStatus = errorStatus; else errorStatus = 1442;
						Module1.errorMessage(1442, "userNoticeタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "V")
				{
					// Stray text inside policyInfo is reported, but scanning goes on, unlike the
					// unknown-start-tag branch below.
					if (errorStatus >= 3441) errorStatus = errorStatus; else errorStatus = 3441;
					Module1.errorMessage(3441, "policyInfoタグの子要素に指定できない記述があります。");
					Module1.errorMessage2(xds.getElement() + "は無効です。");
				}
				// そのほかのタグ
				else if (xds.getType() == "T")
				{
					if (errorStatus >= 3440) errorStatus = errorStatus; else errorStatus = 3440;
					Module1.errorMessage(3440, "policyInfoタグの子要素に指定できないタグがあります。");
					Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
					// Breaking here leaves the unknown tag's contents and the policyInfo end tag
					// unread by this method, and the closing marker is not pushed.
					break;
				}
				else
				{
					if (errorStatus >= 5005) errorStatus = errorStatus; else errorStatus = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")" + "に問題があります。");
					break;
				}
			} while (xds.nextElement());
		}
		// 0 means nothing was raised for this policyInfo or any of its children.
		return errorStatus;
	}

	/// <summary>
	/// Checks the certificatePolicies container. Its optional critical attribute selects the string
	/// pushed to imCer, and by its end tag at least one policyInfo must have been counted.
	/// </summary>
	private int tagCertificatePolicies()
	{
		int errorStatus = 0;		//エラーステータス初期化

		// certificatePolicyのチェック 
		if (String.IsNullOrEmpty(xds.getAttribute()) && String.IsNullOrEmpty(xds.getAttrValue()))
		{
			//changeline stackType
			imCer.stackElementString("certificatePolicies", "defualt");
		}
		else if (String.Equals(xds.getAttribute(), "critical") && String.Equals(xds.getAttrValue(), "critical"))
		{
			//changeline stackType
			imCer.stackElementString("certificatePolicies", "critical");
		}
		else if (String.Equals(xds.getAttribute(), "critical") && String.Equals(xds.getAttrValue(), "non-critical"))
		{
			//changeline stackType
			imCer.stackElementString("certificatePolicies", "non-critical");
		}
		else
		{
			// Any attribute other than critical with a value of exactly critical or non-critical
			// lands here, because String.Equals compares case-sensitively. That includes a
			// critical attribute with an empty value.
			errorStatus = 3359;
			Module1.errorMessage(3359, "certificatePoliciesタグの属性に間違いがあります。");
		}

		// Advanced on entry; tagExtensions reads it right after this call returns to spot a second
		// certificatePolicies.
		countCertificatePolicies += 1;
		// policyInfoタグの子要素チェック

		if (xds.nextElement())
		{
			do
			{
				#region "ends"
				if (xds.getType() == "E" && xds.getElement() == "certificatePolicies")
				{
					// Reads the class field countPolicyInfo that tagPolicyInfo advances, not a
					// local count, so the outcome depends on that field's value when this end tag
					// is reached. This method never resets it.
					if (countPolicyInfo < 1)
					{
						if (errorStatus >= 1353) errorStatus = errorStatus; else errorStatus = 1353;
						Module1.errorMessage(1353, "certificatePoliciesタグの子要素に不足があります。");
						Module1.errorMessage2("policyInfoタグは必須です。");
					}
					//changeline stackOut
					imCer.stackElementFlag("certificatePolicies", false);
					break;
				}
				#endregion

				// A plain if works here because the end-tag branch above always breaks. policyInfo
				// may repeat: no duplicate test follows the call.
				if (xds.getType() == "T" && xds.getElement() == "policyInfo")
				{
					int tag = tagPolicyInfo();
					if (errorStatus < tag) errorStatus = tag;
				}
				else if (xds.getType() == "V")
				{
					// Stray text is reported, and the scan continues to the next element.
					if (errorStatus >= 3351) errorStatus = errorStatus; else errorStatus = 3351;
					Module1.errorMessage(3351, "certificatePoliciesタグの子要素に指定できない記述があります。");
					Module1.errorMessage2(xds.getElement() + "は無効です。");
				}
				// そのほかのタグ
				else if (xds.getType() == "T")
				{
					if (errorStatus >= 3350) errorStatus = errorStatus; else errorStatus = 3350;
					Module1.errorMessage(3350, "certificatePoliciesタグの子要素に指定できないタグがあります。");
					Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
					break;
				}
				else
				{
					if (errorStatus >= 5005) errorStatus = errorStatus; else errorStatus = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")" + "に問題があります。");
					break;
				}
			} while (xds.nextElement());
		}

		return errorStatus;
	}

	/// <summary>
	/// Checks a distUrl tag that must carry no attribute and exactly one text value, which is
	/// stacked under distUrl. It mirrors tagUserNotice, with codes in the 1400 and 3400 ranges.
	/// </summary>
	private int tagDistUrl()
	{
		int errorStatus = 0;		//エラーステータス初期化
		int NUM = 0;
		//distUrlのチェック
		if (string.IsNullOrEmpty(xds.getAttribute()) == false || string.IsNullOrEmpty(xds.getAttrValue()) == false)       //属性あり
		{
			errorStatus = 3409;
			Module1.errorMessage(3409, "distUrlタグに属性は指定できません。");
		}

		// tagCrlDistributionPoints reads this field both after each call and at its own end tag.
		countDistUrl = countDistUrl + 1;

		// distUrlの子要素チェック

		// 子要素を一つだけ持つことができる
		if (xds.nextElement())
		{
			do
			{
				#region "ends"
				if (xds.getType() == "E" && xds.getElement() == "distUrl")
				{
					if (NUM == 0)
					{
						if (errorStatus >= 1403) errorStatus = errorStatus; else errorStatus = 1403;
						Module1.errorMessage(1403, "distUrlタグの子要素が指定されていません。");
					}
					break;
				}
				#endregion
				#region "value"
				else if (xds.getType() == "V")               //下位タグあり
				{
					//changeline xmlに入れる
					imCer.stackElementString("distUrl", xds.getElement());
					// The value has already been stacked, so a repeated value is both pushed and
					// reported as 1402.
					NUM = NUM + 1;
					if (NUM > 1)
					{
						if (errorStatus >= 1402) errorStatus = errorStatus; else errorStatus = 1402;
						Module1.errorMessage(1402, "distUrlタグの子要素が二回以上指定されています。");
					}
				}
				#endregion
				#region "子タグあり"
				else if (xds.getType() == "T")
				{
					if (errorStatus >= 3400) errorStatus = errorStatus; else errorStatus = 3400;
					Module1.errorMessage(3400, "distUrlタグが閉じていません。");
					// An unclosed distUrl calls backElement before leaving, as the other
					// single-value tags do.
					xds.backElement();
					break;
				}
				#endregion
				else
				{
					if (errorStatus >= 5005) errorStatus = errorStatus; else errorStatus = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")" + "に問題があります。");
					break;
				}
			} while (xds.nextElement());
		}

		return errorStatus;
	}

	/// <summary>
	/// Checks cRLDistributionPoints: the critical attribute chooses the stacked string, and distUrl
	/// children are handled by tagDistUrl. At least one distUrl is required, and a second one is
	/// flagged.
	/// </summary>
	private int tagCrlDistributionPoints()
	{
		int errorStatus = 0;		//エラーステータス初期化

		// cRLDistributionPointsのチェック 
		if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
		{
			//changeline stackType
			imCer.stackElementString("cRLDistributionPoints", "defualt");
		}
		else if (String.Equals(xds.getAttribute(), "critical") && String.Equals(xds.getAttrValue(), "critical"))
		{
			//changeline stackType
			imCer.stackElementString("cRLDistributionPoints", "critical");
		}
		else if (String.Equals(xds.getAttribute(), "critical") && String.Equals(xds.getAttrValue(), "non-critical"))
		{
			//changeline stackType
			imCer.stackElementString("cRLDistributionPoints", "non-critical");
		}
		else
		{
			errorStatus = 3399;
			Module1.errorMessage(3399, "cRLDistributionPointsタグの属性に間違いがあります。");
		}

		// Advanced on entry so tagExtensions can detect a second cRLDistributionPoints after this
		// returns.
		countCrlDistributionPoints = countCrlDistributionPoints + 1;
		// distUrlタグの子要素チェック
		if (xds.nextElement())
		{
			do
			{
				#region "ends"
				if (xds.getType() == "E" && xds.getElement() == "cRLDistributionPoints")
				{
					// Requires countDistUrl to be at least 1 by the end tag. That field is
					// advanced in tagDistUrl and is not reset by this method.
					if (countDistUrl < 1)
					{
						if (errorStatus >= 1393) errorStatus = errorStatus; else errorStatus = 1393;
						Module1.errorMessage(1393, "cRLDistributionPointsタグの子要素に不足があります。");
						Module1.errorMessage2("distUrlタグは必須です。");
					}
					//changeline stackOut
					imCer.stackElementFlag("cRLDistributionPoints", false);
					break;
				}
				#endregion

				if (xds.getType() == "T" && xds.getElement() == "distUrl")
				{
					int tag = tagDistUrl();
					if (errorStatus < tag) errorStatus = tag;

					// A second distUrl raises the field to 2, so 1392 is raised after that child's
					// own checks. For example, a child result of 1402 merged with 1392 gives 1402.
					if (countDistUrl > 1)
					{
						if (errorStatus >= 1392) errorStatus = errorStatus; else errorStatus = 1392;
						Module1.errorMessage(1392, "distUrlタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "V")
				{
					if (errorStatus >= 3391) errorStatus = errorStatus; else errorStatus = 3391;
					Module1.errorMessage(3391, "cRLDistributionPointsタグの子要素に指定できない記述があります。");
					Module1.errorMessage2(xds.getElement() + "は無効です。");
				}
				// そのほかのタグ
				else if (xds.getType() == "T")
				{
					if (errorStatus >= 3390) errorStatus = errorStatus; else errorStatus = 3390;
					Module1.errorMessage(3390, "cRLDistributionPointsタグの子要素に指定できないタグがあります。");
					Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
					break;
				}
				else
				{
					if (errorStatus >= 5005) errorStatus = errorStatus; else errorStatus = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")" + "に問題があります。");
					break;
				}
			} while (xds.nextElement());
		}

		return errorStatus;
	}

	/// <summary>
	/// Checks an ocsp tag that must carry no attribute and exactly one text value, which is stacked
	/// under ocsp. Codes fall in the 1420 and 3420 ranges.
	/// </summary>
	private int tagOcsp()
	{
		int errorStatus = 0;		//エラーステータス初期化
		int NUM = 0;
		// ocspのチェック
		if (string.IsNullOrEmpty(xds.getAttribute()) == false || string.IsNullOrEmpty(xds.getAttrValue()) == false)       //属性あり
		{
			errorStatus = 3429;
			Module1.errorMessage(3429, "ocspタグに属性は指定できません。");
		}

		// tagAuthorityInfoAccess reads countOcsp both for repeats and for the required-child test
		// at its end tag.
		countOcsp = countOcsp + 1;

		// ocspの子要素チェック

		// 子要素を一つだけ持つことができる
		if (xds.nextElement())
		{
			do
			{
				#region "ends"
				if (xds.getType() == "E" && xds.getElement() == "ocsp")
				{
					if (NUM < 1)
					{
						if (errorStatus >= 1423) errorStatus = errorStatus; else errorStatus = 1423;
						Module1.errorMessage(1423, "ocspタグの子要素が指定されていません。");
					}
					break;
				}
				#endregion
				#region "下位タグあり"
				else if (xds.getType() == "V")
				{
					//changeline for debug xmlに入れる
					imCer.stackElementString("ocsp", xds.getElement());
					// As in the other leaf methods, the value is pushed before the repeat is
					// detected.
					NUM = NUM + 1;
					if (NUM > 1)
					{
						if (errorStatus >= 1422) errorStatus = errorStatus; else errorStatus = 1422;
						Module1.errorMessage(1422, "ocspタグの子要素が二回以上指定されています。");
					}
				}
				#endregion
				#region "子タグが存在"
				else if (xds.getType() == "T")
				{
					if (errorStatus >= 3420) errorStatus = errorStatus; else errorStatus = 3420;
					Module1.errorMessage(3420, "ocspタグが閉じていません。");
					// A child start tag means ocsp was not closed; backElement is called before
					// the loop is left.
					xds.backElement();
					break;
				}
				#endregion
				else
				{
					if (errorStatus >= 5005) errorStatus = errorStatus; else errorStatus = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")" + "に問題があります。");
					break;
				}
			} while (xds.nextElement());
		}

		return errorStatus;
	}

	/// <summary>
	/// Checks a caIssuer tag with the same rules as tagOcsp (no attribute, one text value) and
	/// stacks the value under caIssuer.
	/// </summary>
	private int tagCaIssuer()
	{
		int errorStatus = 0;		//エラーステータス初期化
		int NUM = 0;

		// caIssuerのチェック
		if (string.IsNullOrEmpty(xds.getAttribute()) == false || string.IsNullOrEmpty(xds.getAttrValue()) == false)       //属性あり
		{
			errorStatus = 3439;
			Module1.errorMessage(3439, "caIssuerタグに属性は指定できません。");
		}

		// countCaIssuer is read by tagAuthorityInfoAccess after each call and at its end tag.
		countCaIssuer = countCaIssuer + 1;

		// caIssuerの子要素チェック

		// 子要素を一つだけ持つことができる
		if (xds.nextElement())
		{
			do
			{
				#region "ends"
				if (xds.getType() == "E" && xds.getElement() == "caIssuer")
				{
					if (NUM < 1)
					{
						if (errorStatus >= 1433) errorStatus = errorStatus; else errorStatus = 1433;
						Module1.errorMessage(1433, "caIssuerタグの子要素が指定されていません。");
					}
					break;
				}
				#endregion
				#region "下位タグあり"
				else if (xds.getType() == "V")
				{
					//changeline for debug xmlに入れる
					imCer.stackElementString("caIssuer", xds.getElement());
					// A second value is still stacked, then flagged with 1432.
					NUM = NUM + 1;
					if (NUM > 1)
					{
						if (errorStatus >= 1432) errorStatus = errorStatus; else errorStatus = 1432;
						Module1.errorMessage(1432, "caIssuerタグの子要素が二回以上指定されています。");
					}
				}
				#endregion
				#region "子タグあり"
				else if (xds.getType() == "T")
				{
					if (errorStatus >= 3430) errorStatus = errorStatus; else errorStatus = 3430;
					Module1.errorMessage(3430, "caIssuerタグが閉じていません。");
					// Reports an unclosed caIssuer and calls backElement before leaving the loop.
					xds.backElement();
					break;
				}
				#endregion
				else
				{
					if (errorStatus >= 5005) errorStatus = errorStatus; else errorStatus = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")" + "に問題があります。");
					break;
				}
			} while (xds.nextElement());
		}

		return errorStatus;
	}

	/// <summary>
	/// Checks AuthorityInfoAccess: the critical attribute chooses the stacked string, ocsp and
	/// caIssuer children are handled by their own methods, and at least one of the two must appear.
	/// </summary>
	private int tagAuthorityInfoAccess()
	{
		int errorStatus = 0;		//エラーステータス初期化

		// authorityInfoAccessのチェック
		if (String.IsNullOrEmpty(xds.getAttribute()) && String.IsNullOrEmpty(xds.getAttrValue()))
		{
			//changeline stackType
			imCer.stackElementString("AuthorityInfoAccess", "defualt");
		}
		else if (String.Equals(xds.getAttribute(), "critical") && String.Equals(xds.getAttrValue(), "critical"))
		{
			//changeline stackType
			imCer.stackElementString("AuthorityInfoAccess", "critical");
		}
		else if (String.Equals(xds.getAttribute(), "critical") && String.Equals(xds.getAttrValue(), "non-critical"))
		{
			//changeline stackType
			imCer.stackElementString("AuthorityInfoAccess", "non-critical");
		}
		else
		{
			errorStatus = 3419;
			Module1.errorMessage(3419, "AuthorityInfoAccessタグの属性に間違いがあります。");
		}

		// Advanced on entry; tagExtensions reads it after the call to detect a repeat.
		countAuthorityInfoAccess += 1;

		// AuthorityInfoAccessの子要素チェック

		if (xds.nextElement())
		{
			do
			{
				#region "ends"
				if (xds.getType() == "E" && xds.getElement() == "AuthorityInfoAccess")
				{
					// Raised only when neither count is positive, so a single ocsp or a single
					// caIssuer satisfies the test.
					if (countOcsp < 1 && countCaIssuer < 1)
					{
						if (errorStatus >= 1413) errorStatus = errorStatus; else errorStatus = 1413;
						Module1.errorMessage(1413, "AuthorityInfoAccessタグの子要素に不足があります。");
						Module1.errorMessage2("distUrlタグまたはcaIssuerタグのどちらか一方を指定してください。");
					}
					//changeline stackOut
					imCer.stackElementFlag("AuthorityInfoAccess", false);
					break;
				}
				#endregion

				if (xds.getType() == "T" && xds.getElement() == "ocsp")
				{
					int tag = tagOcsp();
					if (errorStatus < tag) errorStatus = tag;

					// The count is read after tagOcsp returns, so it already includes this
					// occurrence; the second ocsp makes it 2.
					if (countOcsp > 1)
					{
						if (errorStatus >= 1412) errorStatus = errorStatus; else errorStatus = 1412;
						Module1.errorMessage(1412, "ocspタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "caIssuer")
				{
					int tag = tagCaIssuer();
					if (errorStatus < tag) errorStatus = tag;

					// Repeats of caIssuer and of ocsp share code 1412.
					if (countCaIssuer > 1)
					{
						if (errorStatus >= 1412) errorStatus = errorStatus; else errorStatus = 1412;
						Module1.errorMessage(1412, "caIssuerタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "V")
				{
					if (errorStatus >= 3411) errorStatus = errorStatus; else errorStatus = 3411;
					Module1.errorMessage(3411, "AuthorityInfoAccessタグの子要素に指定できない記述があります。");
					Module1.errorMessage2(xds.getElement() + "は無効です。");
				}
				// そのほかのタグ
				else if (xds.getType() == "T")
				{
					if (errorStatus >= 3410) errorStatus = errorStatus; else errorStatus = 3410;
					Module1.errorMessage(3410, "AuthorityInfoAccessタグの子要素に指定できないタグがあります。");
					Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
					break;
				}
				else
				{
					if (errorStatus >= 5005) errorStatus = errorStatus; else errorStatus = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")" + "に問題があります。");
					break;
				}
			} while (xds.nextElement());
		}

		return errorStatus;
	}

	/// <summary>
	/// Checks the extensions container. It enforces that the earlier top-level tags were seen,
	/// handles each known extension tag with that tag's method, flags repeats, and requires at
	/// least one key-related child by the end tag.
	/// </summary>
	private int tagExtensions()
	{
		int errorStatus = 0;		//エラーステータス初期化
		// extensionのチェック

		if (String.IsNullOrEmpty(xds.getAttribute()) == false || String.IsNullOrEmpty(xds.getAttrValue()) == false)		//属性あり
		{
			errorStatus = 3289;
			Module1.errorMessage(3289, "extensionsタグに属性は指定できません。");
		}

		// Order test: every one of the seven earlier top-level counts must be nonzero when
		// extensions begins, otherwise 1018 is raised. Processing still continues.
		if (countVersion == 0 || countSirialNumber == 0 || countSignatureAlgorithm == 0 ||
			countIssuer == 0 || countValidity == 0 || countSubject == 0 || countSubjectPublickeyInfo == 0)
		{
			if (errorStatus >= 1018) errorStatus = errorStatus; else errorStatus = 1018;
			Module1.errorMessage(1018, "extensionsタグの順番が間違っています。");
		}

		// The opening marker is pushed here and the closing marker only at the extensions end tag.
		countExtensions += 1;

		// changeline Stack
		imCer.stackElementFlag("extensions", true);

		// extensionのの子要素チェック 
		if (xds.nextElement())
		{
			do
			{
				#region "ends"
				if (xds.getType() == "E" && xds.getElement() == "extensions")
				{
					// Raised only when none of the three counts is positive; any one of
					// subjectKeyIdentifier, authorityKeyIdentifier or basicConstraints is enough
					// to pass.
					if (countSubjectKeyIdentifier < 1 && countAuthorityKeyIdentifier < 1 && countBasicConstraints < 1)
					{
						if (errorStatus >= 1283) errorStatus = errorStatus; else errorStatus = 1283;
						Module1.errorMessage(1283, "extensionsタグの子要素に不足があります。");
						Module1.errorMessage2("subjectKeyIdentifier,authorityKeyIdentifier,basicConstraintsタグは必須です。");
					}
					//changeline stackOut
					imCer.stackElementFlag("extensions", false);
					break;
				}
				#endregion
				else if (xds.getType() == "T" && xds.getElement() == "subjectKeyIdentifier")
				{
					// Each known child is handled by its own method, then the matching count field
					// is read to flag a repeat. Every repeat here shares code 1282.
					int tag = tagSubjectKeyIdentifier();
					if (errorStatus < tag) errorStatus = tag;

					if (countSubjectKeyIdentifier > 1)
					{
						if (errorStatus >= 1282) errorStatus = errorStatus; else errorStatus = 1282;
						Module1.errorMessage(1282, "subjectKeyIdentifierタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "authorityKeyIdentifier")
				{
					int tag = tagAuthorityKeyIdentifier();
					if (errorStatus < tag) errorStatus = tag;

					if (countAuthorityKeyIdentifier > 1)
					{
						if (errorStatus >= 1282) errorStatus = errorStatus; else errorStatus = 1282;
						Module1.errorMessage(1282, "authorityKeyIdentifierタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "keyUsage")
				{
					int tag = tagKeyUsage();
					if (errorStatus < tag) errorStatus = tag;

					if (countKeyUsage > 1)
					{
						if (errorStatus >= 1282) errorStatus = errorStatus; else errorStatus = 1282;
						Module1.errorMessage(1282, "keyUsageタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "basicConstraints")
				{
					int tag = tagBasicConstraints();
					if (errorStatus < tag) errorStatus = tag;

					if (countBasicConstraints > 1)
					{
						if (errorStatus >= 1282) errorStatus = errorStatus; else errorStatus = 1282;
						Module1.errorMessage(1282, "basicConstraintsタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "certificatePolicies")
				{
					int tag = tagCertificatePolicies();
					if (errorStatus < tag) errorStatus = tag;

					if (countCertificatePolicies > 1)
					{
						if (errorStatus >= 1282) errorStatus = errorStatus; else errorStatus = 1282;
						Module1.errorMessage(1282, "certificatePoliciesタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "cRLDistributionPoints")
				{
					int tag = tagCrlDistributionPoints();
					if (errorStatus < tag) errorStatus = tag;

					if (countCrlDistributionPoints > 1)
					{
						if (errorStatus >= 1282) errorStatus = errorStatus; else errorStatus = 1282;
						Module1.errorMessage(1282, "cRLDistributionPointsタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "AuthorityInfoAccess")
				{
					int tag = tagAuthorityInfoAccess();
					if (errorStatus < tag) errorStatus = tag;

					if (countAuthorityInfoAccess > 1)
					{
						if (errorStatus >= 1282) errorStatus = errorStatus; else errorStatus = 1282;
						Module1.errorMessage(1282, "AuthorityInfoAccessタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "originalData")
				{
					// originalData follows the same pattern: call, merge by maximum, then check
					// countOriginalData for a repeat.
					int tag = tagOriginalData();
					if (errorStatus < tag) errorStatus = tag;

					if (countOriginalData > 1)
					{
						if (errorStatus >= 1282) errorStatus = errorStatus; else errorStatus = 1282;
						Module1.errorMessage(1282, "originalDataタグが二回以上指定されています。");
					}
				}
				else if (xds.getType() == "V")
				{
					// Stray text inside extensions is reported but does not stop the scan.
					if (errorStatus >= 3281) errorStatus = errorStatus; else errorStatus = 3281;
					Module1.errorMessage(3281, "extensionsタグの子要素に指定できない記述があります。");
					Module1.errorMessage2(xds.getElement() + "は無効です。");
				}
				// そのほかのタグ
				else if (xds.getType() == "T")
				{
					if (errorStatus >= 3280) errorStatus = errorStatus; else errorStatus = 3280;
					Module1.errorMessage(3280, "extensionsタグの子要素に指定できないタグがあります。");
					Module1.errorMessage2(xds.getElement() + "タグは指定できません。");
					// An unknown child tag stops the scan before the extensions end tag, so the
					// closing marker is not pushed and the required-child test is skipped.
					break;
				}
				else
				{
					if (errorStatus >= 5005) errorStatus = errorStatus; else errorStatus = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")" + "に問題があります。");
					break;
				}
			} while (xds.nextElement());
		}

		// Returns the largest code raised by this method or any child method, or 0 when there was
		// none.
		return errorStatus;
	}
	#endregion
}
