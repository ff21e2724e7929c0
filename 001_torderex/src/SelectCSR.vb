''' <summary>
''' Lets the user pick a certificate signing request file and shows the subject attributes that
''' CsrAnalyze extracts from it. The public CheckOk flag reports whether the user confirmed a
''' selection. Load hides every value label and clears CheckOk. ButtonCSR_Click opens a file dialog
''' and runs CsrAnalyze.ReadAndAnalyze; when ReturnCode is 0 it maps each returned object identifier
''' to its checkbox and label, and puts unknown identifiers into five spare label pairs. The chosen
''' path goes into TextBoxFilename, which ButtonOK_Click requires to be non-empty before it sets
''' CheckOk to True and closes; Cancel closes with CheckOk False.
''' </summary>
Public Class SelectCSR

    ''' 画面確認
    Public CheckOk As Boolean


    ''' <summary>
    ''' フォームの読み込みが行われた時のイベントです
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベント引数</param>
    Private Sub SelectCSR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs when the form loads, so CheckOk starts False and every value label is hidden before
        ' any CSR has been read.
        Debug.WriteLine("debug CSRの読み込み画面クラスが作成されました。")

        ' 初期設定
        CheckOk = False

        ' SystemColors.Control is the standard control surface colour, so on a default-coloured
        ' form these labels' text does not stand out until ButtonCSR_Click switches it to
        ' ControlText.
        LabelCountryName.ForeColor = SystemColors.Control
        LabelStateOrProvinceName.ForeColor = SystemColors.Control
        LabelLocalityName.ForeColor = SystemColors.Control
        LabelOrganizationName.ForeColor = SystemColors.Control
        LabelOrganizationUnitName.ForeColor = SystemColors.Control
        LabelCommonName.ForeColor = SystemColors.Control
        LabelEmail.ForeColor = SystemColors.Control
        LabelStreet.ForeColor = SystemColors.Control
        LabelPostalCode.ForeColor = SystemColors.Control

        LabelJICountryName.ForeColor = SystemColors.Control
        LabelJIStateOrProvinceName.ForeColor = SystemColors.Control
        LabelJILocalityName.ForeColor = SystemColors.Control
        LabelJINumber.ForeColor = SystemColors.Control

        ' The Other/String pairs are overflow slots for attributes with no dedicated row: Other
        ' shows the object identifier and String shows its value.
        LabelOther0.ForeColor = SystemColors.Control
        LabelOther1.ForeColor = SystemColors.Control
        LabelOther2.ForeColor = SystemColors.Control
        LabelOther3.ForeColor = SystemColors.Control
        LabelOther4.ForeColor = SystemColors.Control
        LabelString0.ForeColor = SystemColors.Control
        LabelString1.ForeColor = SystemColors.Control
        LabelString2.ForeColor = SystemColors.Control
        LabelString3.ForeColor = SystemColors.Control
        LabelString4.ForeColor = SystemColors.Control

    End Sub

    ''' <summary>
    ''' キャンセルボタンが押された時のイベントです
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベント引数</param>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug CSRの読み込み画面を閉じます。")
        ' 初期設定
        CheckOk = False
        ' CheckOk is forced to False before closing, so a cancel always reads as no selection,
        ' even after a file was successfully read.
        Me.Close()
    End Sub

    ''' <summary>
    ''' 確認ボタンが押された時のイベントです
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベント引数</param>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 入力内容を確認します。")

        ' Only the filename box is tested. It is filled only after a CSR parsed with ReturnCode 0,
        ' so a non-empty value means at least one successful read. It keeps the last good path,
        ' because a later failed read does not clear it.
        If TextBoxFilename.Text <> "" Then
            Debug.WriteLine("debug 入力は正しく行われています。")
            ' CheckOk True is the only signal of a confirmed selection, and it is set before Close
            ' so the value is already in place while the form closes.
            CheckOk = True
            Me.Close()
            Return
        End If


        ' エラーメッセージを表示する
        Dim ErrorMessage As String = "CSRが選択されていません。"
        ErrorMessage += "CSRを選択してください。"

        ' On an empty filename the form stays open and CheckOk keeps its current value, so the
        ' user can still choose a file or cancel.
        MessageBox.Show(ErrorMessage, "入力値エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)


    End Sub

    Private Sub ButtonCSR_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCSR.Click
        ' Using disposes the dialog when the handler ends, on every path, including cancelling the
        ' dialog and a failed parse.
        Using ofd As New OpenFileDialog()
        '[ファイルの種類]に表示される選択肢を指定する
        ofd.Filter = "CSR files (*.csr)|*.csr|" & _
            "All files (*.*)|*.*"
        '[ファイルの種類]ではじめに選択されるものを指定する
        ofd.FilterIndex = 1

        'ダイアログを表示する
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' A fresh CsrAnalyze is created for each selection, so results never mix across files.
            ' The form reads ReturnCode, ObjectID, ValueText and ErrorMessage from it after
            ' ReadAndAnalyze returns.
            Dim analyze As New CsrAnalyze
            Call analyze.ReadAndAnalyze(ofd.FileName)

            ' All resetting happens inside this branch only. If the new file fails to parse, the
            ' checkboxes, labels and filename from the previous successful read stay as they were.
            If analyze.ReturnCode = 0 Then
                ' Every dedicated checkbox is first greyed, unchecked and disabled. The loop below
                ' re-enables only those whose attribute the CSR contains, so the user can tick
                ' only attributes that actually exist. None is ticked automatically.
                CheckBoxCountryName.ForeColor = SystemColors.ControlDark
                CheckBoxStateOrProvinceName.ForeColor = SystemColors.ControlDark
                CheckBoxLocalityName.ForeColor = SystemColors.ControlDark
                CheckBoxOrganizationName.ForeColor = SystemColors.ControlDark
                CheckBoxOrganizationUnitName.ForeColor = SystemColors.ControlDark
                CheckBoxEmail.ForeColor = SystemColors.ControlDark
                CheckBoxCommonName.ForeColor = SystemColors.ControlDark
                CheckBoxStreet.ForeColor = SystemColors.ControlDark
                CheckBoxPostalCode.ForeColor = SystemColors.ControlDark

                CheckBoxJICountryName.ForeColor = SystemColors.ControlDark
                CheckBoxJIStateOrProvinceName.ForeColor = SystemColors.ControlDark
                CheckBoxJILocalityName.ForeColor = SystemColors.ControlDark
                CheckBoxJINumber.ForeColor = SystemColors.ControlDark

                CheckBoxCountryName.Checked = False
                CheckBoxStateOrProvinceName.Checked = False
                CheckBoxLocalityName.Checked = False
                CheckBoxOrganizationName.Checked = False
                CheckBoxOrganizationUnitName.Checked = False
                CheckBoxCommonName.Checked = False
                CheckBoxEmail.Checked = False
                CheckBoxStreet.Checked = False
                CheckBoxPostalCode.Checked = False

                CheckBoxJICountryName.Checked = False
                CheckBoxJIStateOrProvinceName.Checked = False
                CheckBoxJILocalityName.Checked = False
                CheckBoxJINumber.Checked = False

                CheckBoxCountryName.Enabled = False
                CheckBoxStateOrProvinceName.Enabled = False
                CheckBoxLocalityName.Enabled = False
                CheckBoxOrganizationName.Enabled = False
                CheckBoxOrganizationUnitName.Enabled = False
                CheckBoxCommonName.Enabled = False
                CheckBoxEmail.Enabled = False
                CheckBoxStreet.Enabled = False
                CheckBoxPostalCode.Enabled = False

                CheckBoxJICountryName.Enabled = False
                CheckBoxJIStateOrProvinceName.Enabled = False
                CheckBoxJILocalityName.Enabled = False
                CheckBoxJINumber.Enabled = False

                ' Label text is not cleared here, only recoloured. A value from a previous CSR
                ' stays in Text but is hidden unless the new CSR supplies that attribute again.
                LabelCountryName.ForeColor = SystemColors.Control
                LabelStateOrProvinceName.ForeColor = SystemColors.Control
                LabelLocalityName.ForeColor = SystemColors.Control
                LabelOrganizationName.ForeColor = SystemColors.Control
                LabelOrganizationUnitName.ForeColor = SystemColors.Control
                LabelCommonName.ForeColor = SystemColors.Control
                LabelEmail.ForeColor = SystemColors.Control
                LabelStreet.ForeColor = SystemColors.Control
                LabelPostalCode.ForeColor = SystemColors.Control

                LabelJICountryName.ForeColor = SystemColors.Control
                LabelJIStateOrProvinceName.ForeColor = SystemColors.Control
                LabelJILocalityName.ForeColor = SystemColors.Control
                LabelJINumber.ForeColor = SystemColors.Control

                LabelOther0.ForeColor = SystemColors.Control
                LabelString0.ForeColor = SystemColors.Control
                LabelOther1.ForeColor = SystemColors.Control
                LabelString1.ForeColor = SystemColors.Control
                LabelOther2.ForeColor = SystemColors.Control
                LabelString2.ForeColor = SystemColors.Control
                LabelOther3.ForeColor = SystemColors.Control
                LabelString3.ForeColor = SystemColors.Control
                LabelOther4.ForeColor = SystemColors.Control
                LabelString4.ForeColor = SystemColors.Control

                ' Counts the attributes that matched no dedicated row, and so selects the next
                ' free overflow slot.
                Dim other As Integer = 0
                ' ObjectID and ValueText are read with the same index, so they are treated as
                ' parallel lists. If an identifier appears twice, the later entry overwrites the
                ' earlier label text. An empty list leaves every row disabled and hidden.
                For i = 0 To analyze.ObjectID.Count - 1
                    ' Country 'C='
                    If analyze.ObjectID(i) = "2.5.4.6" Then
                        CheckBoxCountryName.ForeColor = SystemColors.ControlText
                        CheckBoxCountryName.Enabled = True
                        LabelCountryName.ForeColor = SystemColors.ControlText
                        LabelCountryName.Text = analyze.ValueText(i)
                        ' State or Province 'ST='
                    ElseIf analyze.ObjectID(i) = "2.5.4.8" Then
                        CheckBoxStateOrProvinceName.ForeColor = SystemColors.ControlText
                        CheckBoxStateOrProvinceName.Enabled = True
                        LabelStateOrProvinceName.ForeColor = SystemColors.ControlText
                        LabelStateOrProvinceName.Text = analyze.ValueText(i)
                        ' Locality 'L='
                    ElseIf analyze.ObjectID(i) = "2.5.4.7" Then
                        CheckBoxLocalityName.ForeColor = SystemColors.ControlText
                        CheckBoxLocalityName.Enabled = True
                        LabelLocalityName.ForeColor = SystemColors.ControlText
                        LabelLocalityName.Text = analyze.ValueText(i)
                        ' Organization 'O='
                    ElseIf analyze.ObjectID(i) = "2.5.4.10" Then
                        CheckBoxOrganizationName.ForeColor = SystemColors.ControlText
                        CheckBoxOrganizationName.Enabled = True
                        LabelOrganizationName.ForeColor = SystemColors.ControlText
                        LabelOrganizationName.Text = analyze.ValueText(i)
                        ' Organization Unit 'OU='
                    ElseIf analyze.ObjectID(i) = "2.5.4.11" Then
                        CheckBoxOrganizationUnitName.ForeColor = SystemColors.ControlText
                        CheckBoxOrganizationUnitName.Enabled = True
                        LabelOrganizationUnitName.ForeColor = SystemColors.ControlText
                        LabelOrganizationUnitName.Text = analyze.ValueText(i)
                        ' Common Name 'CN='
                    ElseIf analyze.ObjectID(i) = "2.5.4.3" Then
                        CheckBoxCommonName.ForeColor = SystemColors.ControlText
                        CheckBoxCommonName.Enabled = True
                        LabelCommonName.ForeColor = SystemColors.ControlText
                        LabelCommonName.Text = analyze.ValueText(i)
                        ' Email 'Email='
                    ElseIf analyze.ObjectID(i) = "1.2.840.113549.1.9.1" Then
                        CheckBoxEmail.ForeColor = SystemColors.ControlText
                        CheckBoxEmail.Enabled = True
                        LabelEmail.ForeColor = SystemColors.ControlText
                        LabelEmail.Text = analyze.ValueText(i)
                        ' Street 'street='
                    ElseIf analyze.ObjectID(i) = "2.5.4.9" Then
                        CheckBoxStreet.ForeColor = SystemColors.ControlText
                        CheckBoxStreet.Enabled = True
                        LabelStreet.ForeColor = SystemColors.ControlText
                        LabelStreet.Text = analyze.ValueText(i)
                        ' Postal Code 'postalCode='
                    ElseIf analyze.ObjectID(i) = "2.5.4.17" Then
                        CheckBoxPostalCode.ForeColor = SystemColors.ControlText
                        CheckBoxPostalCode.Enabled = True
                        LabelPostalCode.ForeColor = SystemColors.ControlText
                        LabelPostalCode.Text = analyze.ValueText(i)


                        ' 企業認証SSL証明書
                        ' JurisdictionCountryName
                    ElseIf analyze.ObjectID(i) = "1.3.6.1.4.1.311.60.2.1.3" Then
                        CheckBoxJICountryName.ForeColor = SystemColors.ControlText
                        CheckBoxJICountryName.Enabled = True
                        LabelJICountryName.ForeColor = SystemColors.ControlText
                        LabelJICountryName.Text = analyze.ValueText(i)
                        ' JurisdictionStateOrProvinceName
                    ElseIf analyze.ObjectID(i) = "1.3.6.1.4.1.311.60.2.1.2" Then
                        CheckBoxJIStateOrProvinceName.ForeColor = SystemColors.ControlText
                        CheckBoxJIStateOrProvinceName.Enabled = True
                        LabelJIStateOrProvinceName.ForeColor = SystemColors.ControlText
                        LabelJIStateOrProvinceName.Text = analyze.ValueText(i)
                        ' JurisdictionLocalityName
                    ElseIf analyze.ObjectID(i) = "1.3.6.1.4.1.311.60.2.1.1" Then
                        CheckBoxJILocalityName.ForeColor = SystemColors.ControlText
                        CheckBoxJILocalityName.Enabled = True
                        LabelJILocalityName.ForeColor = SystemColors.ControlText
                        LabelJILocalityName.Text = analyze.ValueText(i)
                        ' Organization Number 'JINumber='
                    ElseIf analyze.ObjectID(i) = "2.5.4.5" Then
                        CheckBoxJINumber.ForeColor = SystemColors.ControlText
                        CheckBoxJINumber.Enabled = True
                        LabelJINumber.ForeColor = SystemColors.ControlText
                        LabelJINumber.Text = analyze.ValueText(i)
                    Else
                        ' Only five overflow slots exist, numbered 0 to 4. Example: with C, CN and
                        ' then unrecognized identifiers X, Y and Z, X goes to slot 0, Y to slot 1
                        ' and Z to slot 2, so other ends at 3 and slots 3 and 4 stay hidden. A
                        ' sixth unrecognized identifier reaches other = 5, matches no branch and
                        ' is not displayed.
                        If other = 0 Then
                            LabelOther0.ForeColor = SystemColors.ControlText
                            LabelOther0.Text = analyze.ObjectID(i)
                            LabelString0.ForeColor = SystemColors.ControlText
                            LabelString0.Text = analyze.ValueText(i)
                        ElseIf other = 1 Then
                            LabelOther1.ForeColor = SystemColors.ControlText
                            LabelOther1.Text = analyze.ObjectID(i)
                            LabelString1.ForeColor = SystemColors.ControlText
                            LabelString1.Text = analyze.ValueText(i)
                        ElseIf other = 2 Then
                            LabelOther2.ForeColor = SystemColors.ControlText
                            LabelOther2.Text = analyze.ObjectID(i)
                            LabelString2.ForeColor = SystemColors.ControlText
                            LabelString2.Text = analyze.ValueText(i)
                        ElseIf other = 3 Then
                            LabelOther3.ForeColor = SystemColors.ControlText
                            LabelOther3.Text = analyze.ObjectID(i)
                            LabelString3.ForeColor = SystemColors.ControlText
                            LabelString3.Text = analyze.ValueText(i)
                        ElseIf other = 4 Then
                            LabelOther4.ForeColor = SystemColors.ControlText
                            LabelOther4.Text = analyze.ObjectID(i)
                            LabelString4.ForeColor = SystemColors.ControlText
                            LabelString4.Text = analyze.ValueText(i)
                        End If
                        ' Incremented after the slot chain, so every unrecognized entry uses up a
                        ' position whether or not a slot was left for it.
                        other += 1
                    End If

                Next

                ' The path is stored only after a successful parse, and this is the value
                ' ButtonOK_Click checks.
                TextBoxFilename.Text = ofd.FileName
                ' This handler never sets ButtonOK back to False, so after one good read it stays
                ' enabled even if a later file fails to parse.
                ButtonOK.Enabled = True

            Else
                ' The message text comes from CsrAnalyze, which decides the wording for each parse
                ' failure. The form's current display is left unchanged.
                MessageBox.Show(analyze.ErrorMessage, "入力値エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If
        End If
        End Using

    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The help page path is StartupPath followed by a fixed relative folder and the page name,
        ' joined by plain string concatenation with forward slashes.
        Dim Source As String = Application.StartupPath
        Dim FilePath As String
        Dim HelpPath As String = "/source/torderex/torderex/90_Help/"
        Dim HelpName As String = "SelectCSR10.htm"
        FilePath = Source & HelpPath & HelpName
        ' Process.Start receives a document path rather than an executable, so opening the page
        ' depends on the system's file association for .htm files.
        System.Diagnostics.Process.Start(FilePath)
    End Sub

    ''' <summary>
    ''' Mirrors the first help link; only the page name differs.
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Dim Source As String = Application.StartupPath
        Dim FilePath As String
        Dim HelpPath As String = "/source/torderex/torderex/90_Help/"
        Dim HelpName As String = "SelectCSR11.htm"
        FilePath = Source & HelpPath & HelpName
        System.Diagnostics.Process.Start(FilePath)
    End Sub
End Class
