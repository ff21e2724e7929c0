' Holds the paths, file names, certificate serial numbers and revocation-list cycle that the
' program uses, loading them from a tab-separated key/value file when the object is built and
' saving them back on request. The constructor first gives every property a default, then
' overwrites those named in the file, and records the outcome in DataReady. The Next* methods only
' raise a counter in memory, so a new serial number survives a restart only if WriteFile is called
' afterwards. WriteFile writes every key the constructor understands, so a file it produces can be
' read back by a later construction.
#Region "インポート"
Imports System.IO
#End Region

''' <summary>
''' BaseInfoのデータを格納するクラス
''' </summary>
''' <remarks></remarks>
Public Class BaseInfoData

#Region "プロパティ"
    ''' <summary>
    ''' 基本情報ファイルのデータの準備ができているかどうか - getter
    ''' </summary>
    ''' <value>
    ''' getterは0なら"準備完了" それ以外なら"準備無し"
    ''' </value>
    ''' <returns>
    ''' -1 - 未チェック
    '''  0 - 正常
    '''  4 - ファイルが見つからない
    '''  8 - パスが見つからない
    ''' 12 - 何らかの問題が発生した
    ''' </returns>
    ''' <remarks></remarks>
    Public Property DataReady As Integer
    ''' <summary>
    ''' 実行ファイルの存在するディレクトリ - setter
    ''' </summary>
    ''' <value>
    ''' 実行ファイルの存在するディレクトリ
    ''' </value>
    ''' <remarks></remarks>
    Public Property MyDirectory As String
    ''' <summary>
    ''' 実行ファイル名 - setter
    ''' </summary>
    ''' <value>
    ''' 実行ファイル名
    ''' </value>
    ''' <remarks></remarks>
    Public Property MyName As String
    ''' <summary>
    ''' オペレーションエリアのディレクトリ - setter
    ''' </summary>
    ''' <value>
    ''' オペレーションエリアのディレクトリ
    ''' </value>
    ''' <remarks></remarks>
    Public Property BaseDirectory As String
    ''' <summary>
    ''' 証明書ファイルの存在するディレクトリ - setter
    ''' </summary>
    ''' <value>
    ''' 証明書ファイルの存在するディレクトリ
    ''' </value>
    ''' <remarks></remarks>
    Public Property CertDirectory As String
    ''' <summary>
    ''' 秘密鍵ファイルの存在するディレクトリ - setter
    ''' </summary>
    ''' <value>
    ''' 秘密鍵ファイルの存在するディレクトリ
    ''' </value>
    ''' <remarks></remarks>
    Public Property PelrelixDirectory As String
    ''' <summary>
    ''' 秘密鍵ファイルの名前 - setter
    ''' </summary>
    ''' <value>
    ''' 秘密鍵ファイルの名前
    ''' </value>
    ''' <remarks></remarks>
    Public Property PelrelixName As String
    ''' <summary>
    ''' 登録ファイルの存在するディレクトリ - setter
    ''' </summary>
    ''' <value>
    ''' 登録ファイルの存在するディレクトリ
    ''' </value>
    ''' <remarks></remarks>
    Public Property RegistDirectory As String
    ''' <summary>
    ''' 登録ファイルの名前 - setter
    ''' </summary>
    ''' <value> 
    ''' 登録ファイルの名前
    ''' </value>
    ''' <remarks></remarks>
    Public Property RegistName As String
    ''' <summary>
    ''' ログファイルのディレクトリ - setter
    ''' </summary>
    ''' <value>
    ''' ログファイルのディレクトリ
    ''' </value>
    ''' <remarks></remarks>
    Public Property LogDirectory As String
    ''' <summary>
    ''' ログファイルの名前 - setter
    ''' </summary>
    ''' <value>
    ''' ログファイルの名前
    ''' </value>
    ''' <remarks></remarks>
    Public Property LogName As String
    ''' <summary>
    ''' ルート認証局証明書のシリアル番号 - setter
    ''' </summary>
    ''' <value>
    ''' ルート認証局証明書のシリアル番号
    ''' </value>
    ''' <remarks></remarks>
    Public Property SerialNumberRoot As Long
    ''' <summary>
    ''' 中間認証局証明書のシリアル番号 - setter
    ''' </summary>
    ''' <value>
    ''' 中間認証局証明書のシリアル番号
    ''' </value>
    ''' <remarks></remarks>
    Public Property SerialNumberMiddle As Long
    ''' <summary>
    ''' 個人証明書のシリアル番号 - setter
    ''' </summary>
    ''' <value>
    ''' 個人証明書のシリアル番号
    ''' </value>
    ''' <remarks></remarks>
    Public Property SerialNumberUser As Long
    ''' <summary>
    ''' サーバー証明書のシリアル番号 - setter
    ''' </summary>
    ''' <value>
    ''' サーバー証明書のシリアル番号
    ''' </value>
    ''' <remarks></remarks>
    Public Property SerialNumberServer As Long
    ''' <summary>
    ''' 証明書失効リストのシリアル番号 - setter
    ''' </summary>
    ''' <value>
    ''' 失効リストのシリアル番号
    ''' </value>
    ''' <remarks></remarks>
    Public Property SerialNumberCrl As Long
    ''' <summary>
    ''' 証明書失効リストの更新周期
    ''' </summary>
    ''' <value>
    ''' 証明書失効リストの更新周期
    ''' </value>
    ''' <remarks></remarks>
    Public Property CrlCycle As String
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks>ファイルから値を取り出す</remarks>
    Public Sub New()
        ' All loading happens here. Defaults are set first so that any property the file does not
        ' name, or that was not reached before an exception, keeps a known value. DataReady then
        ' ends as 0, 4, 8 or 12 and never stays -1.
        System.Diagnostics.Debug.WriteLine("BaseInfoDataクラスが作成されました。")
        ' 初期値を設定(例外が発生した場合値がわかるように)
        Me.DataReady = -1
        ' With these defaults the file is read from the startup path plus "/files/" plus
        ' "BaseInfo". MyDirectory and MyName are not keys in the file, so changing them after
        ' construction only moves where WriteFile saves.
        Me.MyDirectory = "/files/"
        Me.MyName = "BaseInfo"
        ' BaseDirectory is the prefix for both reading and writing. The relative parts that follow
        ' each start with "/" and are simply concatenated onto it.
        Me.BaseDirectory = Application.StartupPath   ' プログラムのスタートアップパスを初期値とする
        Me.CertDirectory = "/certificate/"
        Me.PelrelixDirectory = "/bin/"
        Me.PelrelixName = "pelrelix.exe"
        Me.RegistDirectory = "/files/"
        Me.RegistName = "Registry"
        ' This is derived once from the default PelrelixDirectory, giving "/bin/log/". It is not
        ' recomputed after the file is read, so a file that changes "ad" but has no "ld" line
        ' still leaves the log directory at "/bin/log/".
        Me.LogDirectory = Me.PelrelixDirectory & "log/"
        Me.LogName = "torderex.log"

        ' Counters start at zero when the file is missing or has no line for them, so the first
        ' NextSerial* call then yields 1.
        Me.SerialNumberRoot = 0L
        Me.SerialNumberMiddle = 0L
        Me.SerialNumberUser = 0L
        Me.SerialNumberServer = 0L
        Me.SerialNumberCrl = 0L
        ' CrlCycle stays Nothing unless an "lc" line is read.
        Me.CrlCycle = Nothing

        ' 基本情報ファイルのパス
        Dim fileName As String = Me.BaseDirectory & Me.MyDirectory & Me.MyName
        ' 基本情報ファイルをタブで分ける
        Dim delimiter As Char() = New Char(1) {}
        ' 読み込んだ文字列を格納するバッファ
        Dim linebuff As String
        ' ファイル操作-テキスト入力用クラス
        Dim sr As StreamReader
        ' ファイルを分割するための作業用バッファ
        Dim linesplit As String()
        ' ファイル操作クラス
        Dim baseinfofile As System.IO.FileInfo
        ' Each line is split at tabs into a key in element 0 and a value in element 1. Any text
        ' after a second tab is ignored.
        delimiter(0) = CChar(vbTab)                         ' タブで分割

        ' Any exception inside this block stops loading at the offending line. Properties assigned
        ' from earlier lines keep their file values, and the rest keep their defaults.
        Try
            System.Diagnostics.Debug.WriteLine("基本情報ファイルの取り出しを開始します。")
            ' 基本情報ファイルが存在するかの判定
            ' 存在する場合データの取り出しを開始する
            baseinfofile = New FileInfo(fileName)
            ' Because of this existence check, a missing file normally lands in the Else branch
            ' with code 4 instead of raising FileNotFoundException. The catch for that exception
            ' maps a failure to open the file to the same code.
            If (baseinfofile.Exists) Then
                ' 読み込むためのテキストリーダーオブジェクト
                sr = New System.IO.StreamReader(fileName)
                ' テキストリーダーオブジェクトを解放(リソース)するためにUsing内で使用する
                Using sr
                    ' 1行ずつ読みこみ
                    Do
                        ' 1行読みこみ
                        linebuff = sr.ReadLine()
                        ' ファイルの終わりに達した場合は処理しない。
                        If Not linebuff Is Nothing Then
                            ' An empty line splits into one empty key, falls to the Else branch
                            ' and is ignored. A line with a known key but no tab has no element 1,
                            ' so it raises IndexOutOfRangeException and DataReady becomes 12.
                            ' Serial values are parsed as 32-bit Integer before widening to Long:
                            ' "sr", a tab, then "41" sets SerialNumberRoot to 41, while
                            ' non-numeric text or a number above 2147483647 throws and also gives
                            ' 12. When a key appears more than once, the last line wins.
                            System.Diagnostics.Debug.WriteLine("Line buff [" & linebuff & "]")
                            ' データをタブ単位で分割
                            linesplit = linebuff.Split(delimiter)
                            ' データの種類で処理を分ける
                            If (linesplit(0) = "cd") Then
                                ' 証明書ファイルの存在するディレクトリ
                                Me.CertDirectory = linesplit(1)
                            ElseIf (linesplit(0) = "ad") Then
                                ' 秘密鍵ファイルの存在するディレクトリ
                                Me.PelrelixDirectory = linesplit(1)
                            ElseIf (linesplit(0) = "an") Then
                                ' 秘密鍵ファイルの名前
                                Me.PelrelixName = linesplit(1)
                            ElseIf (linesplit(0) = "rd") Then
                                ' 証明書登録ファイルの存在するディレクトリ
                                Me.RegistDirectory = linesplit(1)
                            ElseIf (linesplit(0) = "rn") Then
                                '   証明書登録ファイルの名前
                                Me.RegistName = linesplit(1)
                            ElseIf (linesplit(0) = "ld") Then
                                '   ログディレクトリ
                                Me.LogDirectory = linesplit(1)
                            ElseIf (linesplit(0) = "ln") Then
                                '   ログファイル名
                                Me.LogName = linesplit(1)
                            ElseIf (linesplit(0) = "sr") Then
                                '   ルート認証局証明書のシリアル番号
                                Me.SerialNumberRoot = Integer.Parse(linesplit(1))
                            ElseIf (linesplit(0) = "sm") Then
                                '   中間認証局証明書のシリアル番号
                                Me.SerialNumberMiddle = Integer.Parse(linesplit(1))
                            ElseIf (linesplit(0) = "su") Then
                                '   個人証明書のシリアル番号
                                Me.SerialNumberUser = Integer.Parse(linesplit(1))
                            ElseIf (linesplit(0) = "ss") Then
                                '   サーバー証明書のシリアル番号
                                Me.SerialNumberServer = Integer.Parse(linesplit(1))
                            ElseIf (linesplit(0) = "sl") Then
                                '   失効リストのシリアル番号
                                Me.SerialNumberCrl = Integer.Parse(linesplit(1))
                            ElseIf (linesplit(0) = "lc") Then
                                ' 証明書失効リストの更新周期
                                Me.CrlCycle = linesplit(1)
                            Else
                                ' エラー
                                System.Diagnostics.Debug.WriteLine("基本情報ファイルのデータに誤りがあります。")
                                ' Unknown keys, including known ones with different case or stray
                                ' spaces, are only reported and do not affect DataReady. They are
                                ' not kept, so the next WriteFile drops those lines from the file.
                                System.Diagnostics.Debug.WriteLine("ID [" & linesplit(0) & "]を無視します。")
                            End If
                        End If
                    Loop While (Not linebuff Is Nothing)
                    ' ファイルクローズ
                    sr.Close()
                End Using
                ' This is reached only after every line was read without an exception. So 0 means
                ' every key present was parsed, not that every key was present.
                Me.DataReady = 0    ' 正常終了
                System.Diagnostics.Debug.WriteLine("基本情報ファイルが準備できました。")
            Else    ' 基本情報ファイルが存在しないというエラー
                ' Code 4 is not fatal: WriteFile still runs and creates the file from the default
                ' values.
                Me.DataReady = 4
                System.Diagnostics.Debug.WriteLine("基本情報ファイルの取り出しに失敗しました。")
                System.Diagnostics.Debug.WriteLine("基本情報ファイルが存在しません。")
            End If
        Catch dnfe As DirectoryNotFoundException
            ' Like 4, code 8 still lets WriteFile run, and WriteFile recreates the "/files/"
            ' directory.
            Me.DataReady = 8
            System.Diagnostics.Debug.WriteLine("基本情報ファイルの取り出しに失敗しました。")
            System.Diagnostics.Debug.WriteLine(dnfe.Message)
        Catch fnfe As FileNotFoundException
            Me.DataReady = 4
            System.Diagnostics.Debug.WriteLine("基本情報ファイルの取り出しに失敗しました。")
            System.Diagnostics.Debug.WriteLine(fnfe.Message)
        Catch excpt As Exception
            ' Code 12 covers parse failures, missing values and I/O errors alike. It is the one
            ' code that makes WriteFile do nothing, so a file that failed to load is not
            ' overwritten with a mix of file and default values.
            Me.DataReady = 12
            System.Diagnostics.Debug.WriteLine("基本情報ファイルの取り出しに失敗しました。")
            System.Diagnostics.Debug.WriteLine(excpt.Message)
        End Try

        ' This dump lists paths and names only. Serial numbers and CrlCycle appear in the Next*
        ' messages and the write trace instead.
        System.Diagnostics.Debug.WriteLine("MyDirectory       [" & Me.MyDirectory & "]")
        System.Diagnostics.Debug.WriteLine("MyName            [" & Me.MyName & "]")
        System.Diagnostics.Debug.WriteLine("BaseDirectory     [" & Me.BaseDirectory & "]")
        System.Diagnostics.Debug.WriteLine("CertDirectory     [" & Me.CertDirectory & "]")
        System.Diagnostics.Debug.WriteLine("PelrelixDirectory    [" & Me.PelrelixDirectory & "]")
        System.Diagnostics.Debug.WriteLine("PelrelixName         [" & Me.PelrelixName & "]")
        System.Diagnostics.Debug.WriteLine("RegistDirectory   [" & Me.RegistDirectory & "]")
        System.Diagnostics.Debug.WriteLine("RegistName        [" & Me.RegistName & "]")
        System.Diagnostics.Debug.WriteLine("LogDirectory      [" & Me.LogDirectory & "]")
        System.Diagnostics.Debug.WriteLine("LogName           [" & Me.LogName & "]")
    End Sub

#Region "publicなメソッド"
    ''' <summary>
    ''' 基本情報をテキスト形式で書き込む
    ''' </summary>
    ''' <remarks>タビュレーション区切り</remarks>
    Public Sub WriteFile()
        ' 基本情報ファイルのパス
        Dim fileName As String = Me.BaseDirectory & Me.MyDirectory & Me.MyName
        ' 書き込むデータを格納するバッファ
        Dim linedata As String

        ' WriteFile writes the current property values, including serial numbers raised by the
        ' Next* methods, over the file the constructor read. Whether it runs depends on the
        ' DataReady result left by construction.
        System.Diagnostics.Debug.WriteLine("基本情報ファイルの書き込みを開始します。")

        ' Codes 0, 4 and 8 all proceed to write. Only 12 skips.
        If (Me.DataReady <> 12) Then  ' 何らかの問題があった場合処理しない。
            Try
                ' 基本情報ファイルの存在するディレクトリが無ければ作る
                Dim directory As System.IO.DirectoryInfo = New DirectoryInfo(Me.BaseDirectory & Me.MyDirectory)
                ' Only BaseDirectory plus MyDirectory is created here. Create also builds any
                ' missing parent folders, but the other directories named in the file are not
                ' touched.
                If Not directory.Exists Then
                    ' ディレクトリがなければ作成する。
                    directory.Create()
                    System.Diagnostics.Debug.WriteLine("ディレクトリ" & Me.MyDirectory & "を作成しました。")
                End If

                ' 基本情報のデータをテキストに書き出す
                Dim sw As StreamWriter
                ' False means overwrite rather than append. The file therefore holds exactly the
                ' thirteen lines below, in this order, and nothing else.
                sw = New StreamWriter(fileName, False)
                Using sw
                    ' 証明書ファイルの存在するディレクトリ
                    linedata = String.Format("cd{0}{1}", ControlChars.Tab, Me.CertDirectory)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' 秘密鍵ファイルの存在するディレクトリ
                    linedata = String.Format("ad{0}{1}", ControlChars.Tab, Me.PelrelixDirectory)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' 秘密鍵ファイルの名前
                    linedata = String.Format("an{0}{1}", ControlChars.Tab, Me.PelrelixName)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' 証明書登録ファイルの存在するディレクトリ
                    linedata = String.Format("rd{0}{1}", ControlChars.Tab, Me.RegistDirectory)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' 証明書登録ファイルの名前
                    linedata = String.Format("rn{0}{1}", ControlChars.Tab, Me.RegistName)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' ログディレクトリ
                    linedata = String.Format("ld{0}{1}", ControlChars.Tab, Me.LogDirectory)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' ログファイル名
                    linedata = String.Format("ln{0}{1}", ControlChars.Tab, Me.LogName)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' ルート認証局証明書のシリアル番号
                    linedata = String.Format("sr{0}{1}", ControlChars.Tab, Me.SerialNumberRoot)
                    ' Serial numbers are written in the default number format, so 42 becomes "sr",
                    ' a tab, then "42". A value above the Integer range written here cannot be
                    ' read back by the constructor's Integer.Parse.
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' 中間認証局証明書のシリアル番号
                    linedata = String.Format("sm{0}{1}", ControlChars.Tab, Me.SerialNumberMiddle)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' 個人証明書のシリアル番号
                    linedata = String.Format("su{0}{1}", ControlChars.Tab, Me.SerialNumberUser)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' サーバー証明書のシリアル番号
                    linedata = String.Format("ss{0}{1}", ControlChars.Tab, Me.SerialNumberServer)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' 失効リストのシリアル番号
                    linedata = String.Format("sl{0}{1}", ControlChars.Tab, Me.SerialNumberCrl)
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' 証明書失効リストの更新周期
                    linedata = String.Format("lc{0}{1}", ControlChars.Tab, Me.CrlCycle)
                    ' A CrlCycle of Nothing writes "lc" followed by a tab and no value. A later
                    ' read turns that into an empty string rather than Nothing.
                    sw.WriteLine(linedata)
                    System.Diagnostics.Debug.WriteLine("Line buff [" & linedata & "]")
                    ' ライタークローズ
                    sw.Close()
                End Using
                System.Diagnostics.Debug.WriteLine("基本情報ファイルの書き込みが正常終了しました。")
            Catch excpt As Exception
                System.Diagnostics.Debug.WriteLine("基本情報ファイルの書き込みに失敗しました。")
                System.Diagnostics.Debug.WriteLine(excpt.Message)
                ' The error is rethrown after logging, so unlike loading, a failed save reaches
                ' the caller. The Using block still closes the writer on the way out.
                Throw
            End Try
        Else
            ' Nothing is written and no exception is raised. A caller sees no sign of the skip
            ' apart from this debug line.
            System.Diagnostics.Debug.WriteLine("エラーのため処理を中止しました。")
        End If

    End Sub

    ''' <summary>
    ''' ルート認証局証明書のシリアル番号を+1する。
    ''' </summary>
    ''' <remarks> ルート認証局証明書のシリアル番号を+1する。</remarks>
    Public Sub NextSerialNumberRoot()
        ' Only the in-memory value changes: 41 becomes 42, and the file keeps 41 until WriteFile
        ' runs.
        Me.SerialNumberRoot += 1L
        System.Diagnostics.Debug.WriteLine("ルート認証局証明書のシリアル番号を更新しました。[" & Me.SerialNumberRoot & "]")
    End Sub

    ''' <summary>
    ''' 中間認証局証明書のシリアル番号を+1する。
    ''' </summary>
    ''' <remarks> 中間認証局証明書のシリアル番号を+1する。</remarks>
    Public Sub NextSerialNumberMiddle()
        ' This is the same in-memory increment as the root counter. WriteFile must follow for the
        ' new value to reach the file.
        Me.SerialNumberMiddle += 1L
        System.Diagnostics.Debug.WriteLine("中間認証局証明書のシリアル番号を更新しました。[" & Me.SerialNumberMiddle & "]")
    End Sub

    ''' <summary>
    ''' 個人証明書のシリアル番号を+1する。
    ''' </summary>
    ''' <remarks> 個人証明書のシリアル番号を+1する。</remarks>
    Public Sub NextSerialNumberUser()
        ' This is the same in-memory increment as the root counter. WriteFile must follow for the
        ' new value to reach the file.
        Me.SerialNumberUser += 1L
        System.Diagnostics.Debug.WriteLine("個人証明書のシリアル番号を更新しました。[" & Me.SerialNumberUser & "]")
    End Sub

    ''' <summary>
    ''' サーバー証明書のシリアル番号を+1する。
    ''' </summary>
    ''' <remarks> サーバー証明書のシリアル番号を+1する。</remarks>
    Public Sub NextSerialNumberServer()
        ' This is the same in-memory increment as the root counter. WriteFile must follow for the
        ' new value to reach the file.
        Me.SerialNumberServer += 1L
        System.Diagnostics.Debug.WriteLine("サーバー証明書のシリアル番号を更新しました。[" & Me.SerialNumberServer & "]")
    End Sub

    ''' <summary>
    ''' 失効リストの証明書のシリアル番号を+1する。
    ''' </summary>
    ''' <remarks> 失効リストの証明書のシリアル番号を+1する。</remarks>
    Public Sub NextSerialNumberCrl()
        ' This is the same in-memory increment as the root counter. WriteFile must follow for the
        ' new value to reach the file.
        Me.SerialNumberCrl += 1L
        System.Diagnostics.Debug.WriteLine("失効リストのシリアル番号を更新しました。[" & Me.SerialNumberCrl & "]")
    End Sub
#End Region

End Class
