''' <summary>
''' Final screen of root authority construction. On Load it turns SerialNumber into a zero-padded
''' folder name, appends it to PelrelixCertDirectoryBase, and lists that path and the names of its
''' files in TextBoxOutput. The caller must set both fields before showing the form. Serials below
''' 10000 get four digits, those below 100000000 get eight, and larger ones get 64. A missing folder
''' shows only its path, and only OK sets CheckOk True.
''' </summary>
Public Class CreateCertRoot04

    '------------------------------------------------------------------------
    '   ルート認証局の構築の終了画面
    '
    Public CheckOk As Boolean
    Public SerialNumber As Long                     ' ルート認証局のシリアル番号
    Public PelrelixCertDirectoryBase As String      ' 証明書格納ディレクトリ

    Private Sub CreateCertRoot04_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug ルート認証局構築の終了画面クラスが作成されました。")
        CheckOk = False

        ' The folder name is padded as CreateCertRoot03 made it: serial 42 gives "0042".
        Dim SerialString As String
        If SerialNumber < 10000L Then
            SerialString = SerialNumber.ToString("D4")
        ElseIf SerialNumber < 100000000L Then
            SerialString = SerialNumber.ToString("D8")
        Else
            SerialString = SerialNumber.ToString("D64")
        End If
        Dim Dirname As String = PelrelixCertDirectoryBase & SerialString & "/"

        '出力フォルダーとその中のファイルを表示する
        TextBoxOutput.Text = Dirname
        Dim DirInfoData As New IO.DirectoryInfo(Dirname)
        If DirInfoData.Exists Then
            For Each FileData As IO.FileInfo In DirInfoData.GetFiles()
                TextBoxOutput.Text += vbCrLf & "  " & FileData.Name
            Next
        End If
    End Sub

    ' OKボタン押下処理
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug ルート認証局構築の終了画面を閉じます。")
        CheckOk = True
        Close()
    End Sub
End Class
