/*
 * Collects labeled values in two parallel string arrays, one entry per stack call, and lets a
 * caller read them back in order with a cursor. Each value is stored as text: integers in decimal,
 * flags as 0 or 1, and byte arrays as Base64. Each get method converts the entry at getCount back.
 * resetIndex and nextIndex move the cursor, and the gets return null or -1 once it passes the last
 * entry.
 */
using System;

internal class intermediate : IDisposable {
	private string[] itemStack;
	private string[] dataStack;
	private long stackCount;
	private long getCount;

	/// <summary>
	/// コンストラクタです
	/// </summary>
	public intermediate() {
		// Both arrays start with one "-1" slot, but stackCount is 0, so that slot is treated as
		// empty; the first stack call resizes the arrays to length 1 and overwrites it.
		string[] st = new string[1];
		st[0] = "-1";
		itemStack = st;
		dataStack = (string[])st.Clone();
		stackCount = 0;
		getCount = 0;
	}

	/// <summary>
	/// デストラクタ
	/// </summary>
	public void Dispose()
	{
		Dispose(true);
		GC.SuppressFinalize(this);
	}

	/// <summary>
	/// Counts of -1 make every stackCount &gt; 0 check fail, so the getters return their empty
	/// results after disposal.
	/// </summary>
	protected virtual void Dispose(bool disposing)
	{
		if (disposing) {
			if (itemStack != null)
				itemStack = null;
			if (dataStack != null)
				dataStack = null;
			stackCount = -1;
			getCount = -1;
		}
	}
	/// <summary>
	/// コール済み要素インデックスをゼロに戻す．
	/// </summary>
	public void resetIndex() {
		getCount = 0;
	}

	/// <summary>
	/// 呼出し要素インデックスを１つカウントアップさせる．
	/// </summary>
	public void nextIndex() {
		// The cursor stops at stackCount: with 3 entries it moves 0, 1, 2, 3 and then stays at 3,
		// where the gets return their empty results.
		if (stackCount > 0) {
			if (stackCount > getCount) {
				getCount++;
			}
		}
	}

	/// <summary>
	/// 文字列型の要素を保留箱へ収める．
	/// </summary>
	/// <param name="ITEM">要素ラベル文字列</param>
	/// <param name="VL">文字列値</param>
	public void stackElementString(string ITEM, string VL) {
		long st;
		long rp;
		
		st  = stackCount;
		rp  = st;
		st += 1;
		stackCount = st;	// インデックスをカウントアップしておく．
		// Each call grows both arrays by one element through Array.Resize, keeping their length
		// equal to stackCount.
		Array.Resize(ref itemStack, (int)stackCount);
		Array.Resize(ref dataStack, (int)stackCount);
		itemStack[(int)rp] = ITEM;
		dataStack[(int)rp] = VL;
	}

	/// <summary>
	/// 整数型の要素を保留箱へ収める．
	/// </summary>
	/// <param name="ITEM">要素ラベル文字列</param>
	/// <param name="VL">整数値</param>
	public void stackElementInt64(string ITEM, Int64 VL) {
		long st;
		long rp;
		
		st  = stackCount;
		rp  = st;
		st += 1;
		stackCount = st;	// インデックスをカウントアップしておく．
		Array.Resize(ref itemStack, (int)stackCount);
		Array.Resize(ref dataStack, (int)stackCount);
		itemStack[(int)rp] = ITEM;
		dataStack[(int)rp] = VL.ToString();
	}

	/// <summary>
	/// バイナリ型の要素を保留箱へ収める．
	/// </summary>
	/// <param name="ITEM">要素ラベル文字列</param>
	/// <param name="VL">バイナリ値</param>
	public void stackElementArray(string ITEM, byte[] VL) {
		long st;
		long rp;
		
		st  = stackCount;
		rp  = st;
		st += 1;
		stackCount = st;	// インデックスをカウントアップしておく．
		Array.Resize(ref itemStack, (int)stackCount);
		Array.Resize(ref dataStack, (int)stackCount);
		itemStack[(int)rp] = ITEM;
		dataStack[(int)rp] = Convert.ToBase64String(VL);
	}

	/// <summary>
	/// 論理型の要素を保留箱へ収む
	/// </summary>
	/// <param name="ITEM">要素ラベル文字列</param>
	/// <param name="VL">論理値</param>
	public void stackElementFlag(string ITEM, Boolean VL) {
		if (VL)
			stackElementInt64(ITEM, 1);
		else
			stackElementInt64(ITEM, 0);
	}

	/// <summary>
	/// 呼出しインデックスにある要素ラベルを参照する．
	/// </summary>
	/// <returns>要素ラベル文字列</returns>
	public string getItem() {
		string ptBuf = null;
		
		if (stackCount > 0) {
			if (stackCount > getCount) {
				ptBuf = itemStack[getCount];
			}
		}
		return ptBuf;
	}

	/// <summary>
	/// 呼出しインデックスにある文字列を参照する．
	/// </summary>
	/// <returns>要素文字列</returns>
	public string getString() {
		string tmpBuf = null;
		
		if (stackCount > 0) {
			if (stackCount > getCount) {
				tmpBuf = dataStack[getCount];
			}
		}
		return tmpBuf;
	}

	/// <summary>
	/// 呼出しインデックスにある整数型を参照する．
	/// </summary>
	/// <returns>要素整数値</returns>
	public Int64 getInt64() {
		// Returns -1 when the cursor is out of range and 0 when the text does not parse, so a
		// parse failure reads the same as a stored zero.
		Int64 tmpLong = -1;
		if (stackCount > 0) {
			if (stackCount > getCount) {
				try {
					tmpLong = Convert.ToInt64(dataStack[getCount]);
				} catch (Exception) {
					tmpLong = 0;
				}
			}
		}
		return tmpLong;
	}

	/// <summary>
	/// 呼出しインデックスにある配列を参照する．
	/// </summary>
	/// <returns>要素算配列</returns>
	public byte[] getArray() {
		byte[] tmpArray = null;
		
		if (stackCount > 0) {
			if (stackCount > getCount) {
				// An entry not stored by stackElementArray may not be valid Base64, and the
				// conversion's exception is not caught here.
				tmpArray = Convert.FromBase64String(dataStack[getCount]);
			}
		}
		return tmpArray;
	}

	/// <summary>
	/// 呼出しインデックスにある論理値を参照する．
	/// </summary>
	/// <returns>要素論理値</returns>
	public Boolean getFlag() {
		// Any nonzero result is true, including the -1 that getInt64 returns when the cursor is
		// out of range.
		if (getInt64() == 0)
			return (false);
		else
			return (true);
	}
}
