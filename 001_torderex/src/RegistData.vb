#Region "インポート"
Imports System.IO
#End Region

''' <summary>
''' 登録情報（発行した証明書と失効リスト）を管理するクラス
''' </summary>
''' <remarks>
''' 登録ファイルは1行に1項目のタブ区切りテキスト。
''' シリアル番号 [TAB] 区分(BL) [TAB] 項目名(NAME) [TAB] 値
''' 区分は RT/MD/CA/US/SS/CR（CommonDefines の Block*）、項目名は Record* の2文字。
''' 行の順番が登録順になる。
''' </remarks>
Public Class RegistData

#Region "メンバー変数"
    ''' <summary>
    ''' 登録ファイルのパス
    ''' </summary>
    Private FileName As String
    ''' <summary>
    ''' 登録順のシリアル番号
    ''' </summary>
    Private SerialOrder As List(Of Long)
    ''' <summary>
    ''' シリアル番号ごとの区分
    ''' </summary>
    Private CertTypes As Dictionary(Of Long, String)
    ''' <summary>
    ''' シリアル番号ごとの項目（項目名と値）
    ''' </summary>
    Private Records As Dictionary(Of Long, Dictionary(Of String, String))
    ''' <summary>
    ''' 書き込み待ちの項目（WriteStack で1件の登録になる）
    ''' </summary>
    Private StackValues As Dictionary(Of String, String)
    ''' <summary>
    ''' 書き込み待ちの区分
    ''' </summary>
    Private StackType As String
    ''' <summary>
    ''' 書き込み待ちの失効（シリアル番号, 失効理由, 失効日付）
    ''' </summary>
    Private StackRevocate As List(Of String())
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="Directory">登録ファイルのディレクトリ</param>
    ''' <param name="Name">登録ファイルの名前</param>
    ''' <remarks>ファイルから値を取り出す。ファイルが無ければ空のファイルを作る。</remarks>
    Public Sub New(ByVal Directory As String, ByVal Name As String)
        System.Diagnostics.Debug.WriteLine("RegistDataクラスが作成されました。")

        ' The two parts are joined as they are, so Directory must already end with a path
        ' separator; for example "C:\data" and "reg.txt" would give "C:\datareg.txt".
        Me.FileName = Directory & Name
        Me.SerialOrder = New List(Of Long)
        Me.CertTypes = New Dictionary(Of Long, String)
        Me.Records = New Dictionary(Of Long, Dictionary(Of String, String))
        Me.StackValues = New Dictionary(Of String, String)
        Me.StackType = Nothing
        Me.StackRevocate = New List(Of String())

        ' 登録ファイルをタブで分ける
        Dim delimiter As Char() = {ControlChars.Tab}
        ' 読み込んだ文字列を格納するバッファ
        Dim linebuff As String
        ' ファイルを分割するための作業用バッファ
        Dim linesplit As String()

        ' If the file exists, its rows are replayed into memory. If it does not, an empty file is
        ' written so that later runs find one.
        If File.Exists(Me.FileName) Then
            System.Diagnostics.Debug.WriteLine("登録情報ファイルの取り出しを開始します。")
            Using sr As New StreamReader(Me.FileName)
                Do
                    ' ReadLine returns Nothing at the end of the file, and the loop condition ends
                    ' the reading on that same value.
                    linebuff = sr.ReadLine()
                    If Not linebuff Is Nothing Then
                        ' 値にタブがあっても4つ目にまとめて残す
                        linesplit = linebuff.Split(delimiter, 4)
                        ' For example, "12[TAB]US[TAB]CN" has only three fields and is skipped.
                        ' "12[TAB]US[TAB]CN[TAB]a[TAB]b" gives the value "a[TAB]b".
                        If linesplit.Length = 4 Then
                            ' Each row goes through SetValue. A later row with the same serial and
                            ' name replaces the earlier value, and the serial takes the type of
                            ' its last row. A first field that is not a number makes Long.Parse
                            ' throw out of the constructor.
                            Call SetValue(Long.Parse(linesplit(0)), linesplit(1), linesplit(2), linesplit(3))
                        Else
                            System.Diagnostics.Debug.WriteLine("登録情報ファイルのデータに誤りがあります。")
                            System.Diagnostics.Debug.WriteLine("Line buff [" & linebuff & "]を無視します。")
                        End If
                    End If
                Loop While (Not linebuff Is Nothing)
            End Using
            System.Diagnostics.Debug.WriteLine("登録情報ファイルが準備できました。[" & Me.SerialOrder.Count & "件]")
        Else
            ' 初回起動：空の登録ファイルを作る
            Call WriteFile()
            System.Diagnostics.Debug.WriteLine("登録情報ファイルを作成しました。")
        End If

        System.Diagnostics.Debug.WriteLine("FileName          [" & Me.FileName & "]")
    End Sub

#Region "publicなメソッド"
    ''' <summary>
    ''' 登録された項目の値を文字列で取り出す
    ''' </summary>
    ''' <returns>登録が無ければ Nothing</returns>
    Public Function GetString(ByVal SerialNumber As Long, ByVal Name As String) As String
        Dim Values As Dictionary(Of String, String) = Nothing
        Dim Value As String = Nothing

        ' Nothing is returned both when the serial is unknown and when that serial has no item of
        ' this name.
        If Me.Records.TryGetValue(SerialNumber, Values) Then
            Values.TryGetValue(Name, Value)
        End If

        Return Value
    End Function

    ''' <summary>
    ''' 登録された項目の値を数値で取り出す
    ''' </summary>
    ''' <returns>登録が無ければ 0</returns>
    Public Function GetLong(ByVal SerialNumber As Long, ByVal Name As String) As Long
        Dim Value As Long = 0L

        ' TryParse leaves 0 when the text is Nothing or not a number. A missing item therefore
        ' reads the same as a stored "0". For example, the revocation dialog treats a reason code
        ' of 0 as not revoked.
        Long.TryParse(GetString(SerialNumber, Name), Value)

        Return Value
    End Function

    ''' <summary>
    ''' 登録する項目（文字列）を積む
    ''' </summary>
    Public Sub StackString(ByVal Name As String, ByVal Value As String)
        ' The indexer replaces any earlier value, so stacking the same name twice keeps only the
        ' last value.
        Me.StackValues(Name) = Value
    End Sub

    ''' <summary>
    ''' 登録する項目（数値）を積む
    ''' </summary>
    Public Sub StackLong(ByVal Name As String, ByVal Value As Long)
        Me.StackValues(Name) = Value.ToString()
    End Sub

    ''' <summary>
    ''' 積んでいる登録の区分を決める
    ''' </summary>
    ''' <param name="CertType">RT, MD, CA, US, SS, CR</param>
    Public Sub SetupCurrentType(ByVal CertType As String)
        ' The type is read only in WriteStack, where it applies to every stacked item of the
        ' registration.
        Me.StackType = CertType
    End Sub

    ''' <summary>
    ''' 証明書の失効を積む
    ''' </summary>
    Public Sub SetRevocate(ByVal SerialNumber As Long, ByVal ReasonCode As Integer, ByVal RevocateDate As Date)
        ' CStr formats the date in the current culture, and that text is what is stored as the
        ' revocation date.
        Me.StackRevocate.Add(New String() {SerialNumber.ToString(), ReasonCode.ToString(), CStr(RevocateDate)})
    End Sub

    ''' <summary>
    ''' 積んだ登録と失効を登録ファイルに書き込む
    ''' </summary>
    ''' <remarks>登録のシリアル番号は積んだ "sn" の値</remarks>
    Public Sub WriteStack()
        ' Without a stacked serial number the items are not registered, yet the revocations below
        ' still run and CancelStack still discards everything.
        If Me.StackValues.ContainsKey(RecordSirinumber) Then
            ' A non-numeric serial throws here, before WriteFile and CancelStack, so the file is
            ' unchanged and the stack is kept.
            Dim SerialNumber As Long = Long.Parse(Me.StackValues(RecordSirinumber))
            For Each Item As KeyValuePair(Of String, String) In Me.StackValues
                ' The serial number item itself is stored too. If SetupCurrentType was not called,
                ' the type is Nothing and is written as an empty field.
                Call SetValue(SerialNumber, Me.StackType, Item.Key, Item.Value)
            Next
            System.Diagnostics.Debug.WriteLine("登録しました。[" & SerialNumber & "] [" & Me.StackType & "]")
        End If

        For Each Revocate As String() In Me.StackRevocate
            Dim SerialNumber As Long = Long.Parse(Revocate(0))
            ' Revocations run after the registration above, so a certificate stacked in this same
            ' call can already be revoked. Revocations of unknown serials are dropped silently.
            If Me.Records.ContainsKey(SerialNumber) Then
                ' The serial's own stored type is passed, because SetValue always overwrites the
                ' type.
                Call SetValue(SerialNumber, Me.CertTypes(SerialNumber), RecordReasonCode, Revocate(1))
                Call SetValue(SerialNumber, Me.CertTypes(SerialNumber), RecordRevocate, Revocate(2))
                System.Diagnostics.Debug.WriteLine("失効を登録しました。[" & SerialNumber & "]")
            End If
        Next

        ' The whole file is rewritten from memory. Memory was already changed above, so if writing
        ' fails, memory and file differ until the next successful write.
        Call WriteFile()
        Call CancelStack()
    End Sub

    ''' <summary>
    ''' 積んだ登録と失効を捨てる
    ''' </summary>
    Public Sub CancelStack()
        Me.StackValues.Clear()
        Me.StackType = Nothing
        Me.StackRevocate.Clear()
    End Sub

    ''' <summary>
    ''' 証明書の区分を取り出す
    ''' </summary>
    ''' <returns>RT, MD, CA, US, SS, CR。登録が無ければ Nothing</returns>
    Public Function GetCertType(ByVal SerialNumber As Long) As String
        Dim CertType As String = Nothing

        Me.CertTypes.TryGetValue(SerialNumber, CertType)

        Return CertType
    End Function

    ''' <summary>
    ''' 認証局（ルート、中間、インポート）のシリアル番号を登録順に取り出す
    ''' </summary>
    ''' <returns>認証局が無ければ Nothing</returns>
    Public Function GetAuthorityList() As Long()
        Return GetList(New String() {BlockRoot, BlockMiddle, BlockCA}, 0L)
    End Function

    ''' <summary>
    ''' 認証局が発行した中間認証局のシリアル番号を登録順に取り出す
    ''' </summary>
    ''' <returns>無ければ Nothing</returns>
    Public Function GetMiddleList(ByVal Issuer As Long) As Long()
        Return GetList(New String() {BlockMiddle}, Issuer)
    End Function

    ''' <summary>
    ''' 認証局が発行した個人証明書のシリアル番号を登録順に取り出す
    ''' </summary>
    ''' <returns>無ければ Nothing</returns>
    Public Function GetUserList(ByVal Issuer As Long) As Long()
        Return GetList(New String() {BlockUser}, Issuer)
    End Function

    ''' <summary>
    ''' 認証局が発行したサーバー証明書のシリアル番号を登録順に取り出す
    ''' </summary>
    ''' <returns>無ければ Nothing</returns>
    Public Function GetServerList(ByVal Issuer As Long) As Long()
        Return GetList(New String() {BlockServer}, Issuer)
    End Function

    ''' <summary>
    ''' 認証局が発行した失効リストのシリアル番号を登録順に取り出す
    ''' </summary>
    ''' <returns>無ければ Nothing</returns>
    Public Function GetCRLlist(ByVal Issuer As Long) As Long()
        Return GetList(New String() {BlockCRL}, Issuer)
    End Function
#End Region

#Region "privateなメソッド"
    ''' <summary>
    ''' 区分と発行者で登録を選び、シリアル番号を登録順に返す
    ''' </summary>
    ''' <param name="Issuer">0 なら発行者を問わない</param>
    Private Function GetList(ByVal CertTypeList As String(), ByVal Issuer As Long) As Long()
        Dim List As New List(Of Long)

        For Each SerialNumber As Long In Me.SerialOrder
            ' SetValue always fills CertTypes and Records together, so every serial in SerialOrder
            ' has a type here.
            If Array.IndexOf(CertTypeList, Me.CertTypes(SerialNumber)) >= 0 Then
                ' An Issuer of 0 means any issuer. A missing or non-numeric issuer reads as 0, so
                ' such a certificate is found only with Issuer 0. For example, GetMiddleList(5)
                ' takes MD entries whose issuer item parses to 5.
                If Issuer = 0L OrElse GetLong(SerialNumber, RecordIssuer) = Issuer Then
                    List.Add(SerialNumber)
                End If
            End If
        Next

        ' Nothing is returned instead of an empty array, so callers must test for Nothing before
        ' looping.
        If List.Count = 0 Then
            Return Nothing
        End If
        Return List.ToArray()
    End Function

    ''' <summary>
    ''' 1項目をメモリ上の登録に入れる
    ''' </summary>
    Private Sub SetValue(ByVal SerialNumber As Long, ByVal CertType As String, ByVal Name As String, ByVal Value As String)
        ' A serial is appended to SerialOrder only when first seen. This keeps SerialOrder,
        ' Records and CertTypes on the same set of serials, and registration order is the order of
        ' first appearance.
        If Not Me.Records.ContainsKey(SerialNumber) Then
            Me.SerialOrder.Add(SerialNumber)
            Me.Records(SerialNumber) = New Dictionary(Of String, String)
        End If
        ' The type is replaced on every call, so the last type given for a serial wins.
        Me.CertTypes(SerialNumber) = CertType
        Me.Records(SerialNumber)(Name) = Value
    End Sub

    ''' <summary>
    ''' 登録をすべてテキスト形式で書き込む
    ''' </summary>
    ''' <remarks>タビュレーション区切り</remarks>
    Private Sub WriteFile()
        ' 登録ファイルの存在するディレクトリが無ければ作る
        Dim directory As New DirectoryInfo(Path.GetDirectoryName(Me.FileName))
        ' Path.GetDirectoryName takes the directory part of FileName, so the file can be created
        ' in a directory that does not exist yet.
        If Not directory.Exists Then
            directory.Create()
            System.Diagnostics.Debug.WriteLine("ディレクトリ" & directory.FullName & "を作成しました。")
        End If

        ' False overwrites the file, so each write replaces all earlier content with what is in
        ' memory.
        Using sw As New StreamWriter(Me.FileName, False)
            For Each SerialNumber As Long In Me.SerialOrder
                For Each Item As KeyValuePair(Of String, String) In Me.Records(SerialNumber)
                    ' Each item is written as one line: serial, type, name and value joined by
                    ' tabs. For example, serial 12, type US, name CN and value "abc" give
                    ' "12[TAB]US[TAB]CN[TAB]abc", which the constructor splits back into the same
                    ' four parts.
                    sw.WriteLine(String.Format("{0}{1}{2}{1}{3}{1}{4}", SerialNumber, ControlChars.Tab, Me.CertTypes(SerialNumber), Item.Key, Item.Value))
                Next
            Next
        End Using
        System.Diagnostics.Debug.WriteLine("登録情報ファイルの書き込みが正常終了しました。")
    End Sub
#End Region

End Class
