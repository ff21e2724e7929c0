''' <summary>
''' Setup shown on the first start after the terms were agreed. The caller reads the first serial
''' numbers and CrlCycle after it closes; CrlCycle stays Nothing when the setup was cancelled.
''' </summary>
Public Class FirstSetup

    Public SerialNumberRoot As Long                 'ルート認証局証明書の最初のシリアル番号
    Public SerialNumberMiddle As Long               '中間認証局証明書の最初のシリアル番号
    Public SerialNumberUser As Long                 '個人証明書の最初のシリアル番号
    Public SerialNumberServer As Long               'サーバー証明書の最初のシリアル番号
    Public SerialNumberCrl As Long                  '失効リストの最初のシリアル番号
    Public CrlCycle As String                       '失効リストの更新周期 (CrlCycle*)

    ' ComboBoxCrlCycle の項目と同じ順番の更新周期
    Private ReadOnly CrlCycleList As String() = {CrlCycleMonthly, CrlCycleQuarter, CrlCycleHalf, CrlCycleYear4, CrlCycleYear10}

    'ロード時の処理
    Private Sub FirstSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug 基本情報の設定画面クラスが作成されました。")
        CrlCycle = Nothing
        ComboBoxCrlCycle.SelectedIndex = 0
    End Sub

    '取り消しボタンを押したときの処理
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 基本情報の設定画面を閉じます。")
        CrlCycle = Nothing
        Me.Close()
    End Sub

    '設定ボタンを押したときの処理
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 基本情報を設定しました。")
        ' The serial numbers of all kinds share one register (RegistData), so the ranges should
        ' not overlap.
        SerialNumberRoot = CLng(NumericUpDownRoot.Value)
        SerialNumberMiddle = CLng(NumericUpDownMiddle.Value)
        SerialNumberUser = CLng(NumericUpDownUser.Value)
        SerialNumberServer = CLng(NumericUpDownServer.Value)
        SerialNumberCrl = CLng(NumericUpDownCrl.Value)
        CrlCycle = CrlCycleList(ComboBoxCrlCycle.SelectedIndex)
        Me.Close()
    End Sub

End Class
