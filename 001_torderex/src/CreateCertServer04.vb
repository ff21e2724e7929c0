''' <summary>
''' Shows where the new server certificate was written and, when a second extension is set, its
''' separate key file. Load reads the public fields, so the caller sets them before the form loads.
''' The issuer serial becomes a zero-padded folder name: 4 digits below 10000, 8 below 100000000,
''' else 64, so issuer 123456 gives "00123456". Each shown path is base directory, that folder, "/",
''' serial and extension. CheckOk turns True only through OK.
''' </summary>
Public Class CreateCertServer04

    '------------------------------------------------------------------------
    '   サーバー証明書の作成の終了画面
    '
    Public CheckOk As Boolean
    Public SerialNumber As Long                     ' 作成した証明書のシリアル番号
    Public Issuer As Long                           ' 発行者（認証局）のシリアル番号
    Public PelrelixCertDirectoryBase As String      ' 証明書格納ディレクトリ
    Public OutExt1st As String                      ' 出力ファイルの拡張子 (cer, pfx)
    Public OutExt2nd As String                      ' 秘密鍵ファイルの拡張子 (key) なければ空

    Private Sub CreateCertServer04_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug サーバー証明書の終了画面クラスが作成されました。")
        CheckOk = False

        ' The folder name is padded as CreateCertServer03 made it: issuer 42 gives "0042".
        Dim CreateName As String
        If Issuer < 10000 Then
            CreateName = Issuer.ToString("D4")
        ElseIf Issuer < 100000000 Then
            CreateName = Issuer.ToString("D8")
        Else
            CreateName = Issuer.ToString("D64")
        End If
        ' No separator is put after the base directory, so it must already end with one.
        Dim Filename As String = PelrelixCertDirectoryBase & CreateName & "/" & SerialNumber.ToString

        '出力ファイルを表示する
        TextBoxOutput.Text = Filename & "." & OutExt1st
        If Not String.IsNullOrEmpty(OutExt2nd) Then
            TextBoxOutput.Text += vbCrLf & Filename & "." & OutExt2nd
        End If
    End Sub

    ' OKボタン押下処理
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug サーバー証明書の終了画面を閉じます。")
        CheckOk = True
        Close()
    End Sub
End Class
