/*
 * Runs CRL issuance in two phases. Phase 1 checks the XML and fills two intermediate stores. Phase
 * 2 issues the CRL from those stores. errCode keeps the highest code returned by either phase.
 */
namespace pelrelix;

internal class beginX509crl : System.IDisposable
{
	private int errCode;

	public beginX509crl()
	{
		errCode = -1;
	}

	public int xmlProcess(xmlDesign XD, fileManagement FD)
	{
		string crlNumber = null;
		string issuer = null;
		string thisUpdate = null;
		string nextUpdate = null;
		errCode = 0;
		intermediate primary = new intermediate();
		intermediate secondary = new intermediate();
		Module1.infoMessage("XMLの解析を開始します。");
		beginX509crlPh1 phase1 = new beginX509crlPh1();
		int result = phase1.xmlCheck(XD, FD, primary, secondary);
		if (phase1 != null)
		{
			phase1.Dispose();
		}
		// Phase 1 codes of 53000 or more always abort; lower nonzero codes abort only outside
		// irregularMode. Otherwise the code is kept and phase 2 still runs.
		if (result != 0 && (result >= 53000 || !Module1.irregularMode))
		{
			Module1.infoMessage("エラーが発生しました。処理を中止します。");
			if (errCode < result)
			{
				errCode = result;
			}
		}
		else
		{
			if (errCode < result)
			{
				errCode = result;
			}
			// Scans primary from its start for four fields, which are used only in the start
			// message.
			primary.resetIndex();
			if (primary.getItem() != null)
			{
				do
				{
					if (primary.getItem() == "cRLNumber")
					{
						crlNumber = primary.getString();
					}
					if (primary.getItem() == "issuer")
					{
						issuer = primary.getString();
					}
					if (primary.getItem() == "thisUpdate")
					{
						thisUpdate = primary.getString();
					}
					if (primary.getItem() == "nextUpdate")
					{
						nextUpdate = primary.getString();
					}
					primary.nextIndex();
				}
				while (primary.getItem() != null);
			}
			string message = "失効リストの作成を開始します。";
			message = message + "\n  CRL番号 [" + crlNumber + "] 認証局 [" + issuer;
			message = message + "] 更新日付 [" + thisUpdate + "] 次回更新日付 [" + nextUpdate + "]";
			Module1.infoMessage(message);
			beginX509crlPh2 phase2 = new beginX509crlPh2();
			result = phase2.issueCrl(XD, FD, primary, secondary);
			if (phase2 != null)
			{
				phase2.Dispose();
			}
			if (result == 0)
			{
				Module1.infoMessage("失効リストが作成されました。");
			}
			else
			{
				Module1.infoMessage("エラーが発生しました。処理を中止します。");
				if (errCode < result)
				{
					errCode = result;
				}
			}
		}
		// Leaves primary at its first entry after processing.
		primary.resetIndex();
		return errCode;
	}

	protected virtual void Dispose(bool disposing)
	{
	}

	public void Dispose()
	{
		Dispose(true);
		System.GC.SuppressFinalize(this);
	}
}
