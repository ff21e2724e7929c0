/*
 * Reads a certificate revocation request from the XML reader and marks the named certificate as
 * revoked in the certificate store. xmlProcess allocates one-slot lists and calls
 * revocateCertificate, which walks the children of beginCertificate. Each certificate element goes
 * to tagCertificate, which sends serialNumber, reasonCode and revocateDate to their own parsers.
 * Those parsers fill shared scratch fields, and tagCertificate copies them into the lists when the
 * certificate element closes. Each list entry is checked against the stored validity period and
 * written only after the whole beginCertificate element has been read. Every method returns 0 on
 * success or a numeric error code.
 */
using System;

namespace pelrelix;

internal class beginCertificateRevocate : IDisposable
{
	/// <summary>
	/// Starts at -1 until xmlProcess runs, then holds 0 or the code returned by
	/// revocateCertificate.
	/// </summary>
	private int errCode;

	/// <summary>
	/// Number of certificate elements seen so far; countCertificate - 1 is the list slot that
	/// receives the current certificate.
	/// </summary>
	private int countCertificate;

	/// <summary>
	/// Per-certificate tag counters, reset by tagCertificate, so a second serialNumber, reasonCode
	/// or revocateDate inside one certificate can be rejected with 43012.
	/// </summary>
	private int countSirialNumber;

	private int countReasonCode;

	private int countRevocateDate;

	/// <summary>
	/// Scratch values for the certificate being parsed; the child-tag parsers overwrite them and
	/// tagCertificate copies them into the lists.
	/// </summary>
	private long valueSirialNumber;

	private int valueReasonCode;

	/// <summary>
	/// Text forms of the revocation date and zone, stored and logged as given, while the numeric
	/// forms are used for the validity comparison.
	/// </summary>
	private string assignRevocateDate;

	private string assignRevocateZone;

	private long valueRevocateDate;

	/// <summary>
	/// Hours added to the parsed revocation time to bring it to UTC: -9 for JST, 0 for GMT or UTC.
	/// </summary>
	private int valueRevocateZone;

	/// <summary>
	/// Per-certificate results indexed by countCertificate - 1; xmlProcess sizes them to one slot.
	/// </summary>
	private long[] valueSirialNumberList;

	private int[] valueReasonCodeList;

	private long[] valueRevocateDateList;

	private int[] valueRevocateZoneList;

	private string[] assignRevocateDateList;

	private string[] assignRevocateZoneList;

	private xmlDesign xds;

	private fileManagement fds;

	public beginCertificateRevocate()
	{
		errCode = -1;
		countCertificate = 0;
		countSirialNumber = 0;
		countReasonCode = 0;
		countRevocateDate = 0;
		valueSirialNumber = 0L;
		valueReasonCode = 0;
		valueRevocateDate = 0L;
		valueRevocateZone = 0;
		valueSirialNumberList = null;
		valueReasonCodeList = null;
		valueRevocateDateList = null;
		valueRevocateZoneList = null;
		assignRevocateDateList = null;
		assignRevocateZoneList = null;
		this.xds = null;
		this.fds = null;
	}

	/// <summary>
	/// Drops the references to the six lists so they can be reclaimed; called only from
	/// Dispose(true).
	/// </summary>
	private void releaseLists()
	{
		if (valueSirialNumberList != null)
		{
			valueSirialNumberList = null;
		}
		if (valueReasonCodeList != null)
		{
			valueReasonCodeList = null;
		}
		if (valueRevocateDateList != null)
		{
			valueRevocateDateList = null;
		}
		if (valueRevocateZoneList != null)
		{
			valueRevocateZoneList = null;
		}
		if (assignRevocateDateList != null)
		{
			assignRevocateDateList = null;
		}
		if (assignRevocateZoneList != null)
		{
			assignRevocateZoneList = null;
		}
		valueSirialNumberList = null;
		valueReasonCodeList = null;
		valueRevocateDateList = null;
		valueRevocateZoneList = null;
		assignRevocateDateList = null;
		assignRevocateZoneList = null;
	}

	/// <summary>
	/// The reader and store are kept in fields because every parser method uses them. Because the
	/// lists get a single slot, tagCertificate refuses a second certificate element.
	/// </summary>
	public int xmlProcess(xmlDesign XD, fileManagement FD)
	{
		xds = XD;
		fds = FD;
		errCode = 0;
		valueSirialNumberList = new long[1];
		valueReasonCodeList = new int[1];
		valueRevocateDateList = new long[1];
		valueRevocateZoneList = new int[1];
		assignRevocateDateList = new string[1];
		assignRevocateZoneList = new string[1];
		int result = revocateCertificate();
		if (result == 0)
		{
			Module1.infoMessage("指定された証明書を失効させました。");
			Module1.infoMessage("引き続き、失効リストを発行してください。");
		}
		else
		{
			Module1.infoMessage("エラーが発生しました。処理を中止します。");
			// On failure the specific error code replaces 0, so the caller sees which check
			// failed.
			errCode = result;
		}
		return errCode;
	}

	/// <summary>
	/// Collects every certificate element up to the closing beginCertificate, then revokes each
	/// entry whose date lies within its validity period. The first parse error returns at once, but
	/// a failed date or revoked-state check only records its code, and the loop moves on to the
	/// remaining entries.
	/// </summary>
	private int revocateCertificate()
	{
		int result = 0;
		// Input with no further elements returns 0 and revokes nothing.
		if (!xds.nextElement())
		{
			return result;
		}
		bool closed = false;
		do
		{
			if (xds.getType() == "E" && xds.getElement() == "beginCertificate")
			{
				closed = true;
				break;
			}
			if (xds.getType() != "T" || xds.getElement() != "certificate")
			{
				result = 43001;
				Module1.errorMessage(43001, "処理できないタグが見つかりました。");
				Module1.errorMessage2(xds.getElement() + "は無効です。");
				return result;
			}
			result = tagCertificate();
			if (result != 0)
			{
				return result;
			}
		}
		while (xds.nextElement());
		// If the reader runs out before the end tag of beginCertificate, nothing is written and
		// the current result (0 unless a parser failed) is returned.
		if (!closed)
		{
			return result;
		}
		if (countCertificate <= 0)
		{
			result = 43003;
			Module1.errorMessage(43003, "beginCertificateタグの子要素に不足があります。");
			Module1.errorMessage2("certificateタグは必須です。");
			return result;
		}
		for (int i = 0; i < countCertificate; i++)
		{
			// A stored "rc" value above zero counts as already revoked.
			if (fds.getInt64(valueSirialNumberList[i], "rc") <= 0)
			{
				DateTime notBefore = Convert.ToDateTime(fds.getString(valueSirialNumberList[i], "nb"));
				DateTime notAfter = Convert.ToDateTime(fds.getString(valueSirialNumberList[i], "na"));
				string timeZone = fds.getString(valueSirialNumberList[i], "nt");
				// Stored validity bounds are moved to UTC: JST subtracts nine hours, and any other
				// zone is left unchanged.
				if (timeZone == "JST")
				{
					notBefore = notBefore.AddHours(-9.0);
					notAfter = notAfter.AddHours(-9.0);
				}
				else if (timeZone == "GMT" || timeZone == "UTC")
				{
					notBefore = notBefore.AddHours(0.0);
					notAfter = notAfter.AddHours(0.0);
				}
				else
				{
					notBefore = notBefore.AddHours(0.0);
					notAfter = notAfter.AddHours(0.0);
				}
				DateTime revocateDate = DateTime.FromBinary(valueRevocateDateList[i]);
				// For example, a revocation time of 09:00 with zone JST becomes 00:00, so it
				// compares against the UTC bounds.
				revocateDate = revocateDate.AddHours(valueRevocateZoneList[i]);
				// Both bounds are inclusive, so a revocation at exactly notBefore or notAfter is
				// accepted.
				if (notBefore.CompareTo(revocateDate) <= 0 && revocateDate.CompareTo(notAfter) <= 0)
				{
					// The revoke mark, the stacked rd and rz fields and the type from "be" are
					// written together by stackWrite, so stackWrite must follow them.
					fds.setRevocate(valueSirialNumberList[i], valueReasonCodeList[i]);
					fds.stackElementString("rd", assignRevocateDateList[i]);
					fds.stackElementString("rz", assignRevocateZoneList[i]);
					string typeName = fds.getString(valueSirialNumberList[i], "be");
					fds.setType(typeName);
					fds.stackWrite();
					string text = "証明書 " + valueSirialNumberList[i].ToString() + " 失効理由 " + valueReasonCodeList[i].ToString();
					text = text + " 失効日 " + assignRevocateDateList[i] + "(" + assignRevocateZoneList[i] + ")";
					Module1.logout(text);
				}
				else
				{
					result = 43043;
					Module1.errorMessage(43043, "証明書の有効期間外の日付が指定されています。");
					Module1.errorMessage2("証明書 " + valueSirialNumberList[i].ToString() + " は失効できません。");
				}
			}
			else
			{
				result = 43042;
				Module1.errorMessage(43042, "指定された証明書はすでに失効しています。");
				Module1.errorMessage2("証明書 " + valueSirialNumberList[i].ToString() + " は失効できません。");
			}
		}
		return result;
	}

	/// <summary>
	/// Parses one certificate element. It resets the per-certificate counters and defaults,
	/// dispatches each child start tag, and copies the scratch values into slot countCertificate -
	/// 1 once the end tag arrives. serialNumber is required, while reasonCode and revocateDate are
	/// optional.
	/// </summary>
	private int tagCertificate()
	{
		int result = 0;
		if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
		{
			countCertificate++;
			countSirialNumber = 0;
			countReasonCode = 0;
			countRevocateDate = 0;
			valueReasonCode = 0;
			// Without a revocateDate tag, the current time is used, treated as JST with a -9
			// offset, and its universal sortable text is stored.
			DateTime now = DateTime.Now;
			valueRevocateDate = now.ToBinary();
			valueRevocateZone = -9;
			assignRevocateDate = now.ToString("u");
			assignRevocateZone = "JST";
			bool closed = false;
			while (xds.nextElement())
			{
				if (xds.getType() == "E" && xds.getElement() == "certificate")
				{
					closed = true;
					break;
				}
				if (xds.getType() == "T" && xds.getElement() == "serialNumber")
				{
					result = tagSirialNumber();
					if (result != 0)
					{
						return result;
					}
					// The child parser has already incremented its counter, so a value above 1
					// means the tag repeated within this certificate.
					if (countSirialNumber > 1)
					{
						result = 43012;
						Module1.errorMessage(43012, "sirialNumberタグが二回以上指定されています。");
						return result;
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "reasonCode")
				{
					result = tagReasonCode();
					if (result != 0)
					{
						return result;
					}
					if (countReasonCode > 1)
					{
						result = 43012;
						Module1.errorMessage(43012, "reasonCodeタグが二回以上指定されています。");
						return result;
					}
				}
				else if (xds.getType() == "T" && xds.getElement() == "revocateDate")
				{
					result = tagRevocateDate();
					if (result != 0)
					{
						return result;
					}
					if (countRevocateDate > 1)
					{
						result = 43012;
						Module1.errorMessage(43012, "revocateDateタグが二回以上指定されています。");
						return result;
					}
				}
				else
				{
					result = 43011;
					Module1.errorMessage(43011, "処理できないタグが見つかりました。");
					Module1.errorMessage2(xds.getElement() + "は無効です。");
					return result;
				}
			}
			// If input ends before the certificate end tag, nothing is stored and result stays 0.
			if (closed)
			{
				if (countSirialNumber > 0)
				{
					// Only the first certificate fits the one-slot lists; a second returns 43001.
					if (countCertificate <= 1)
					{
						valueSirialNumberList[countCertificate - 1] = valueSirialNumber;
						valueReasonCodeList[countCertificate - 1] = valueReasonCode;
						valueRevocateDateList[countCertificate - 1] = valueRevocateDate;
						valueRevocateZoneList[countCertificate - 1] = valueRevocateZone;
						assignRevocateDateList[countCertificate - 1] = assignRevocateDate;
						assignRevocateZoneList[countCertificate - 1] = assignRevocateZone;
					}
					else
					{
						result = 43001;
						Module1.errorMessage(43001, "certificateタグの指定が多すぎます。");
						Module1.errorMessageI(1, "ヶ以上の指定はできません。");
					}
				}
				else
				{
					result = 43001;
					Module1.errorMessage(43001, "certificateタグの子要素に不足があります。");
					Module1.errorMessage2("sirialNumberタグは必須です。");
				}
			}
		}
		else
		{
			result = 43019;
			Module1.errorMessage(43019, "certificateタグに属性は指定できません。");
		}
		return result;
	}

	/// <summary>
	/// Parses one serialNumber element. It accepts decimal text, or hex when format="hex" is given.
	/// The number must be positive and present in the store's serial number list. A bad attribute
	/// records 43049 but parsing continues, and that code is returned unless a later error replaces
	/// it.
	/// </summary>
	private int tagSirialNumber()
	{
		bool hexFormat = false;
		int result;
		int valueCount = 0;
		if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
		{
			result = 0;
			hexFormat = false;
		}
		else if (string.Equals(xds.getAttribute(), "format") && string.Equals(xds.getAttrValue(), "hex"))
		{
			result = 0;
			hexFormat = true;
		}
		else
		{
			result = 43049;
			Module1.errorMessage(43049, "sirialNumberタグの属性に間違いがあります。");
		}
		countSirialNumber++;
		while (xds.nextElement())
		{
			if (xds.getType() == "E" && xds.getElement() == "serialNumber")
			{
				if (valueCount == 0)
				{
					result = 43043;
					Module1.errorMessage(43043, "sirialNumberタグの子要素が指定されていません。");
				}
				return result;
			}
			if (xds.getType() != "V")
			{
				if (xds.getType() == "T")
				{
					result = 43040;
					Module1.errorMessage(43040, "sirialNumberタグが閉じていません。");
					// The unexpected start tag is pushed back onto the reader, and 43040 is
					// returned.
					xds.backElement();
				}
				else
				{
					result = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
				}
				return result;
			}
			try
			{
				long serialNumber;
				if (hexFormat)
				{
					// For example, with format="hex" the text "1A" parses to 26.
					serialNumber = Convert.ToInt64(xds.getElement(), 16);
				}
				else
				{
					serialNumber = Convert.ToInt64(xds.getElement());
				}
				if (serialNumber <= 0)
				{
					result = 43041;
					Module1.errorMessage(43041, "sirialNumberタグの子要素には正の整数値を指定してください。");
					Module1.errorMessage2(xds.getElement() + "は無効です。");
					return result;
				}
				bool found = false;
				// Linear search of the store's serials; if the store returns null, the serial
				// counts as not found.
				long[] serialNumberList = fds.getSerialNumberList();
				if (serialNumberList != null)
				{
					for (int i = 0; i < serialNumberList.Length; i++)
					{
						if (serialNumberList[i] == serialNumber)
						{
							found = true;
							break;
						}
					}
				}
				if (!found)
				{
					result = 43042;
					Module1.errorMessage(43042, "sirialNumberタグで指定された値は存在しません。");
					Module1.errorMessage2(xds.getElement() + "は無効です。");
					return result;
				}
				valueSirialNumber = serialNumber;
			}
			catch (Exception ex)
			{
				result = 43041;
				Module1.errorMessage(43041, "sirialNumberタグの子要素には正の整数値を指定してください。");
				Module1.errorMessage2(xds.getElement() + "は無効です。");
				Module1.errorMessage2(ex.Message);
				return result;
			}
			// Counting happens after a successful parse, so a second value text inside the tag
			// returns 43042.
			valueCount++;
			if (valueCount > 1)
			{
				result = 43042;
				Module1.errorMessage(43042, "sirialNumberタグの子要素が二回以上指定されています。");
				return result;
			}
		}
		return result;
	}

	/// <summary>
	/// Maps one symbolic reason name to a code. Unlike the other errors here, an unknown name or a
	/// second value does not return at once: the loop continues to the end tag, which returns the
	/// recorded code.
	/// </summary>
	private int tagReasonCode()
	{
		int result = 0;
		int valueCount = 0;
		if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
		{
			countReasonCode++;
			valueReasonCode = 0;
			while (xds.nextElement())
			{
				if (xds.getType() == "E" && xds.getElement() == "reasonCode")
				{
					if (valueCount == 0)
					{
						result = 43043;
						Module1.errorMessage(43043, "reasonCodeタグの子要素が指定されていません。");
					}
					return result;
				}
				if (xds.getType() != "V")
				{
					if (xds.getType() == "T")
					{
						result = 43040;
						Module1.errorMessage(43040, "reasonCodeタグが閉じていません。");
					}
					else
					{
						result = 5005;
						Module1.errorMessage(5005, "タグの解析ができません。");
						Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
					}
					return result;
				}
				// Names map in order from unspecified = 0 to aaCompromise = 9; the integer is what
				// setRevocate stores.
				if (xds.getElement() == "unspecified")
				{
					valueReasonCode = 0;
				}
				else if (xds.getElement() == "keyCompromise")
				{
					valueReasonCode = 1;
				}
				else if (xds.getElement() == "caCompromise")
				{
					valueReasonCode = 2;
				}
				else if (xds.getElement() == "affiliationChanged")
				{
					valueReasonCode = 3;
				}
				else if (xds.getElement() == "superseded")
				{
					valueReasonCode = 4;
				}
				else if (xds.getElement() == "cessationOfOperation")
				{
					valueReasonCode = 5;
				}
				else if (xds.getElement() == "certificateHold")
				{
					valueReasonCode = 6;
				}
				else if (xds.getElement() == "removeFromCRL")
				{
					valueReasonCode = 7;
				}
				else if (xds.getElement() == "privilegeWithdrawn")
				{
					valueReasonCode = 8;
				}
				else if (xds.getElement() == "aaCompromise")
				{
					valueReasonCode = 9;
				}
				else
				{
					result = 43041;
					Module1.errorMessage(43041, "reasonCodeタグの子要素に範囲外の値が指定されました。");
					Module1.errorMessage2(xds.getElement() + "は無効です。");
				}
				valueCount++;
				if (valueCount > 1)
				{
					result = 43042;
					Module1.errorMessage(43042, "reasonCodeタグの子要素が二回以上指定されています。");
				}
			}
		}
		else
		{
			result = 43049;
			Module1.errorMessage(43049, "reasonCodeタグに属性は指定できません。");
		}
		return result;
	}

	/// <summary>
	/// Parses revocateDate. The timezone attribute sets the offset: none, GMT or UTC gives 0, and
	/// JST gives -9. The value text is parsed with Convert.ToDateTime, and the raw text is also
	/// kept for storage.
	/// </summary>
	private int tagRevocateDate()
	{
		int result = 0;
		int valueCount = 0;
		if (string.IsNullOrEmpty(xds.getAttribute()) && string.IsNullOrEmpty(xds.getAttrValue()))
		{
			valueRevocateZone = 0;
			assignRevocateZone = "GMT";
		}
		else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "JST"))
		{
			valueRevocateZone = -9;
			assignRevocateZone = "JST";
		}
		else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "GMT"))
		{
			valueRevocateZone = 0;
			assignRevocateZone = "GMT";
		}
		else if (string.Equals(xds.getAttribute(), "timezone") && string.Equals(xds.getAttrValue(), "UTC"))
		{
			valueRevocateZone = 0;
			assignRevocateZone = "UTC";
		}
		else
		{
			// An unrecognized attribute falls back to GMT so the fields stay consistent, but it
			// records 43049.
			valueRevocateZone = 0;
			assignRevocateZone = "GMT";
			result = 43049;
			Module1.errorMessage(43049, "revocateDateタグの属性に間違いがあります。");
		}
		countRevocateDate++;
		// Clears the defaults set by tagCertificate, so an empty tag cannot leave the current time
		// in place.
		valueRevocateDate = 0L;
		assignRevocateDate = "";
		while (xds.nextElement())
		{
			if (xds.getType() == "E" && xds.getElement() == "revocateDate")
			{
				if (valueCount == 0)
				{
					result = 43043;
					Module1.errorMessage(43043, "revocateDateタグの子要素が指定されていません。");
				}
				return result;
			}
			if (xds.getType() != "V")
			{
				if (xds.getType() == "T")
				{
					result = 43040;
					Module1.errorMessage(43040, "revocateDateタグが閉じていません。");
				}
				else
				{
					result = 5005;
					Module1.errorMessage(5005, "タグの解析ができません。");
					Module1.errorMessage2(xds.getElement() + "(" + xds.getType() + ")に問題があります。");
				}
				return result;
			}
			try
			{
				// A duplicate value overwrites the earlier one and records 43042, but reading
				// continues to the end tag.
				DateTime dateTime = Convert.ToDateTime(xds.getElement());
				valueRevocateDate = dateTime.ToBinary();
				assignRevocateDate = xds.getElement();
				valueCount++;
				if (valueCount > 1)
				{
					result = 43042;
					Module1.errorMessage(43042, "revocateDateタグの子要素が二回以上指定されています。");
				}
			}
			catch (Exception)
			{
				result = 43041;
				Module1.errorMessage(43041, "revocateDateタグの子要素には日時を指定してください。");
				Module1.errorMessage2(xds.getElement() + "は無効です。");
				return result;
			}
		}
		return result;
	}

	/// <summary>
	/// Releases the lists only for an explicit Dispose; the class holds no unmanaged resources.
	/// </summary>
	protected virtual void Dispose(bool disposing)
	{
		if (disposing)
		{
			releaseLists();
		}
	}

	public void Dispose()
	{
		Dispose(true);
		GC.SuppressFinalize(this);
	}
}
