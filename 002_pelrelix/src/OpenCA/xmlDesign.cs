/*
 * Holds up to 1024 template entries, each made of four strings (item name, element or table name,
 * attribute name, attribute value). setElement fills them in order. resetElement, nextElement and
 * backElement move a cursor within the stored entries, and the get methods return the fields at
 * that cursor.
 */
using System;
using System.Runtime.InteropServices;
using System.Security.Cryptography;

namespace OpenCA
{
  class xmlDesign : IDisposable
  {
    /// <summary>
    /// An instance field that is false in every new object, so each constructor allocates fresh
    /// arrays.
    /// </summary>
    Boolean setup = false;
    int elementSize;
    int elementCurrent;
    string[] typeArray;
    string[] elementArray;
    string[] attributeArray;
    string[] attrValueArray;

    public xmlDesign()
    {
      if (!setup)
      {
        setup = true;
        typeArray = new string[1024];
        elementArray = new string[1024];
        attributeArray = new string[1024];
        attrValueArray = new string[1024];
      }
      elementSize = 0;
      elementCurrent = 0;
    }

    private void cleanUp()
    {
      setup = false;
      typeArray = null;
      elementArray = null;
      attributeArray = null;
      attrValueArray = null;
      elementSize = 0;
      elementCurrent = 0;
    }

    //[mTD]
    //CSにて定義された、「証明書テンプレート」クラスの定数を取得するメソッド
    //①要素のカレントをクリアする
    //[ret ]void
    public void resetElement()
    {
      elementCurrent = 0;
    }

    //[mTS]
    //CSにて定義された、「証明書テンプレート」クラスの定数を取得するメソッド
    //①要素の設定
    //[arg1] TP 項目名
    //[arg2] XE XMLテーブル名、または、項目名
    //[arg3] XA 属性名
    //[arg4] XV 属性値
    //[ret ] true/false
    [return: MarshalAs(UnmanagedType.U1)]
    public bool setElement(string TP, string XE, string XA, string XV)
    {
      // Stores first and checks afterwards. The call that fills index 1023 returns false, and any
      // call after it throws IndexOutOfRangeException.
      typeArray[elementSize] = TP;
      elementArray[elementSize] = XE;
      attributeArray[elementSize] = XA;
      attrValueArray[elementSize] = XV;
      elementSize++;
      if (elementSize < 1024)
      {
        return true;
      }
      return false;
    }

    //[mTN]
    //CSにて定義された、「証明書テンプレート」クラスの定数を取得するメソッド
    //①要素のカウントアップ
    //[ret ]true/false
    [return: MarshalAs(UnmanagedType.U1)]
    public bool nextElement()
    {
      // Stops at the last stored entry: with zero or one entries it returns false and the cursor
      // stays at 0.
      if (elementCurrent + 1 < elementSize)
      {
        elementCurrent++;
        return true;
      }
      return false;
    }

    //[mTB]
    //CSにて定義された、「証明書テンプレート」クラスの定数を取得するメソッド
    //①要素のカウントダウン
    //[ret ]void
    public void backElement()
    {
      if (elementCurrent > 0)
        elementCurrent--;
    }

    //[gTP]
    //CSにて定義された、「証明書テンプレート」クラスの定数を取得するメソッド
    //①現在位置の項目名を返す
    //[ret 1] typeArray[]
    public string getType()
    {
      // Before any setElement this returns null; after Dispose the arrays are null and the call
      // throws.
      return typeArray[elementCurrent];
    }

    //[gTX]
    //CSにて定義された、「証明書テンプレート」クラスの定数を取得するメソッド
    //①現在位置のXMLテーブル名、または、項目名を返す
    //[ret 1] elementArray[]
    public string getElement()
    {
      return elementArray[elementCurrent];
    }

    //[gTA]
    //CSにて定義された、「証明書テンプレート」クラスの定数を取得するメソッド
    //①現在位置の属性名を返す
    //[ret 1] attributeArray[]
    public string getAttribute()
    {
      return attributeArray[elementCurrent];
    }

    //[gTV]
    //CSにて定義された、「証明書テンプレート」クラスの定数を取得するメソッド
    //①現在位置の属性値を返す
    //[ret 1] attrValueArray[]
    public string getAttrValue()
    {
      return attrValueArray[elementCurrent];
    }

    #region IDisposable メンバ
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      if (disposing)
      {
        cleanUp();
      }
    }

    public void Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    }
    #endregion IDisposable member
  }
}
