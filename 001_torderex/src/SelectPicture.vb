''' <summary>
''' Lets the user pick an image file, preview it, and report through the public CheckOk flag whether
''' a choice was accepted. Load clears CheckOk. Choosing a file through the open-file dialog fills
''' the preview and the filename box, and enables OK only when the file is 2048 bytes or smaller. OK
''' sets CheckOk to True and closes only when the filename box is not empty, while Cancel empties
''' the box and leaves CheckOk False. After the form closes, CheckOk and the filename box hold the
''' outcome.
''' </summary>
Public Class SelectPicture
    ''' <summary>
    ''' チェックボタンを押されたかどうかです。
    ''' </summary>
    Public CheckOk As Boolean

    ''' <summary>
    ''' 画像選択処理のロード処理です。次の処理を行います。
    ''' ・フォームをロードしたことを表示します。
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント</param>
    Private Sub SelectPicture_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug 画像の読み込み画面クラスが作成されました。")
        ' The flag starts False so that closing the form any way other than a successful OK reads
        ' as no choice.
        CheckOk = False
    End Sub

    ''' <summary>
    ''' 閉じるボタンが押されたときにフォームを閉じます。
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント</param>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 画像の読み込み画面を閉じます。")
        ' Clearing the path means a cancelled form leaves empty text as well as a False flag.
        TextBoxFilename.Text = ""
        CheckOk = False
        Close()
    End Sub

    ''' <summary>
    ''' OKボタンが押されたときに、選択されているかを確認します。
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント</param>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 入力内容を確認します。")
        ' Only emptiness is checked here; the size limit is enforced by disabling OK in
        ' ButtonCSR_Click.
        If "" <> TextBoxFilename.Text Then
            Debug.WriteLine("debug 入力は正しく行われています。")
            CheckOk = True
            Close()
        Else
            Dim MessageBuf As String

            MessageBuf = "画像が選択されていません。"
            MessageBuf = MessageBuf + "画像を選択してください。"

            MessageBox.Show(MessageBuf, _
                            "入力値エラー", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' 画像を選択するボタンが押されたときに画像選択画面を表示します。
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント</param>
    Private Sub ButtonCSR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCSR.Click

        Using OFD As New OpenFileDialog()

        OFD.Filter = "Picture files|*.jpg; *.jpeg; *.gif; *.png; *.tif; *.tiff; *.bmp|All files (*.*)|*.*"
        ' Index 1 selects the picture-extension entry, so the dialog first lists image files; the
        ' second entry allows any file.
        OFD.FilterIndex = 1

        If OFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                ' The preview and path are set before the size test, so an oversized file still
                ' shows and stays in the box; only OK is disabled.
                PictureBox1.ImageLocation = OFD.FileName
                TextBoxFilename.Text = OFD.FileName
                Dim fileinfo As New System.IO.FileInfo(OFD.FileName)
                ' The test is strictly greater: a 2048-byte file is accepted, while a 3000-byte
                ' file disables OK.
                If fileinfo.Length > 2048 Then
                    ButtonOK.Enabled = False
                    Dim MessageBuf As String

                    MessageBuf = "画像が大きすぎます。"
                    MessageBuf = MessageBuf + "2048バイト以下の画像を選択してください。"

                    MessageBox.Show(MessageBuf, _
                                    "入力値エラー", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                Else
                    ButtonOK.Enabled = True
                End If
            Catch ex As Exception
                ' A failure is only logged, and the box may already hold the new path while OK
                ' keeps its previous state.
                Debug.WriteLine("debug 画像の読み込みに失敗しました。")
            End Try
        End If
        End Using
    End Sub

    ''' <summary>
    ''' 「？」ボタンが押されたときに、ヘルプを表示します。
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント</param>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim HelpPath As String
        Dim AppPath As String

        AppPath = Application.StartupPath
        ' The help page is located relative to the application's startup folder.
        HelpPath = AppPath + "/source/torderex/torderex/90_Help/"
        HelpPath = HelpPath + "SelectPicture10.htm"

        System.Diagnostics.Process.Start(HelpPath)

    End Sub
End Class
