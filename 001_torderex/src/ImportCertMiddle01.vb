Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Input screen of the authority import. The chosen .p12/.pfx (with its password) or .cer is read
''' and its contents are shown; the caller reads CheckOk, the file name parts, KeyExist and the
''' controls after it closes. CheckOk is True only when OK could read the file.
''' </summary>
Public Class ImportCertMiddle01

    '主要パブリック変数

    Public CheckOk As Boolean                       '確認完了ならTrue
    Public RGdata As RegistData                     'RegistDataオブジェクトの変数

    Public DirectoryName As String                  '証明書ファイルのフォルダー
    Public FileName As String                       '証明書ファイルの名前 (拡張子なし)
    Public FileExtend As String                     '証明書ファイルの拡張子 (p12, pfx, cer)
    Public KeyExist As Boolean                      'cer形式の横に同じ名前の key形式があるか

    'ロード時の処理
    Private Sub ImportCertMiddle01_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Debug.WriteLine("debug 認証局インポートの入力画面クラスが作成されました。")
        CheckOk = False
        KeyExist = False
        TextBoxPassword.Enabled = False
    End Sub

    '取り消しボタンを押したときの処理
    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Debug.WriteLine("debug 認証局インポートの入力画面を閉じます。")
        CheckOk = False
        Me.Close()
    End Sub

    '実行ボタンを押したときの処理
    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
        Debug.WriteLine("debug 入力内容を確認します。")

        If String.IsNullOrEmpty(TextBoxFilename.Text) Then
            MessageBox.Show("証明書ファイルを選択してください。", "入力値エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Exit Sub
        End If

        ' The file is read again with the password as it stands now, so the password passed on to
        ' the execute screen is the one that opened the file.
        If ReadCertificate() = False Then
            Exit Sub
        End If

        ' The serial number goes to the execute screen through Convert.ToInt64(text, 16), which
        ' takes at most 16 hex digits.
        If TextBoxSerialNumber.Text.Length > 16 Then
            MessageBox.Show("シリアル番号が大きすぎるためインポートできません。", "入力値エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Exit Sub
        End If

        Debug.WriteLine("debug 入力は正しく行われています。")
        CheckOk = True
        Me.Close()
    End Sub

    '証明書ファイルを選択する
    Private Sub ButtonFile_Click(sender As System.Object, e As System.EventArgs) Handles ButtonFile.Click
        Using ofd As New OpenFileDialog()
        ofd.Filter = "Certificate files (*.p12;*.pfx;*.cer)|*.p12;*.pfx;*.cer|" & _
            "All files (*.*)|*.*"
        ofd.FilterIndex = 1

        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ClearFields()
            TextBoxFilename.Text = ofd.FileName
            DirectoryName = IO.Path.GetDirectoryName(ofd.FileName)
            FileName = IO.Path.GetFileNameWithoutExtension(ofd.FileName)
            FileExtend = IO.Path.GetExtension(ofd.FileName).TrimStart("."c)
            ButtonRead.Enabled = True

            ' cer形式はパスワードなしで読めるのですぐに表示する. p12/pfx形式はパスワードの入力を待つ
            If FileExtend.ToLower = "cer" Then
                TextBoxPassword.Text = ""
                TextBoxPassword.Enabled = False
                ReadCertificate()
            Else
                TextBoxPassword.Enabled = True
                TextBoxPassword.Focus()
            End If
        End If
        End Using
    End Sub

    '証明書ファイルを読み込む
    Private Sub ButtonRead_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRead.Click
        ReadCertificate()
    End Sub

    '表示をすべて消す
    Private Sub ClearFields()
        KeyExist = False
        TextBoxKeyfile.Text = ""
        TextBoxSerialNumber.Text = ""
        TextBoxCountryName.Text = ""
        TextBoxStateOrProvinceName.Text = ""
        TextBoxLocalityName.Text = ""
        TextBoxOrganizationName.Text = ""
        TextBoxOrganizationUnitName.Text = ""
        TextBoxCommonName.Text = ""
        TextBoxNotBefore.Text = ""
        TextBoxNotAfter.Text = ""
        TextBoxBasicConstraints.Text = ""
        TextBoxPathlen.Text = ""
        TextBoxCertificatePolicies.Text = ""
        TextBoxPolicyOID.Text = ""
        TextBoxCRLDistributionPoints.Text = ""
        TextBoxAuthorityInfoAccess.Text = ""
        TextBoxKeysize.Text = ""
        TextBoxSignatureAlgorithm.Text = ""
    End Sub

    ''' <summary>
    ''' Reads the chosen file and fills the fields. Returns False, after a message, when the file
    ''' can't be opened (for a p12/pfx usually a wrong password).
    ''' </summary>
    Friend Function ReadCertificate() As Boolean
        Dim cert As X509Certificate2

        ClearFields()
        Try
            If FileExtend.ToLower = "cer" Then
                cert = New X509Certificate2(TextBoxFilename.Text)
            Else
                cert = New X509Certificate2(TextBoxFilename.Text, TextBoxPassword.Text, X509KeyStorageFlags.Exportable)
            End If
        Catch ex As CryptographicException
            Debug.WriteLine("debug 証明書の読み込みに失敗しました。" & ex.Message)
            Dim ErrorMessage As String = "証明書ファイルを読み込めませんでした。"
            If FileExtend.ToLower <> "cer" Then
                ErrorMessage += "パスワードを確かめてください。"
            End If
            MessageBox.Show(ErrorMessage, "入力値エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Return False
        End Try

        ' p12/pfx形式は秘密鍵を含んでいなければならない
        If FileExtend.ToLower <> "cer" And cert.HasPrivateKey = False Then
            MessageBox.Show("証明書ファイルに秘密鍵が含まれていません。", "入力値エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Return False
        End If

        ' cer形式の秘密鍵は同じフォルダーの同じ名前の key形式. 無ければICカードの鍵を使う
        If FileExtend.ToLower = "cer" Then
            Dim KeyFilename As String = DirectoryName & "/" & FileName & "." & "key"
            KeyExist = IO.File.Exists(KeyFilename)
            If KeyExist Then
                TextBoxKeyfile.Text = KeyFilename
            Else
                TextBoxKeyfile.Text = "なし (ICカードの鍵を使います)"
            End If
        End If

        ' シリアル番号 (16進数)
        TextBoxSerialNumber.Text = cert.SerialNumber

        ' サブジェクト
        ReadSubject(cert.SubjectName.RawData)

        ' 有効期間  2012/04/20 06:29:06 +09:00 の形式
        TextBoxNotBefore.Text = cert.NotBefore.ToString("yyyy/MM/dd HH:mm:ss zzz")
        TextBoxNotAfter.Text = cert.NotAfter.ToString("yyyy/MM/dd HH:mm:ss zzz")

        ' 基本制約 (認証局か末端か, 下位の階層数)
        TextBoxBasicConstraints.Text = "末端"
        For Each ext As X509Extension In cert.Extensions
            If ext.Oid.Value = OIDbasicCnst Then
                Dim bc As New X509BasicConstraintsExtension(ext, ext.Critical)
                If bc.CertificateAuthority Then
                    TextBoxBasicConstraints.Text = "認証局"
                    If bc.HasPathLengthConstraint Then
                        TextBoxPathlen.Text = bc.PathLengthConstraint.ToString
                    Else
                        TextBoxPathlen.Text = "-"
                    End If
                End If
            ElseIf ext.Oid.Value = OIDpolices Then
                ReadPolicies(ext.RawData)
            ElseIf ext.Oid.Value = OIDcrlPoint Then
                ReadDistributionPoint(ext.RawData)
            ElseIf ext.Oid.Value = OIDauthInfo Then
                ReadAuthorityInfo(ext.RawData)
            End If
        Next

        ' 鍵長と署名アルゴリズム
        TextBoxKeysize.Text = cert.PublicKey.Key.KeySize.ToString
        If cert.SignatureAlgorithm.Value = OIDsha1 Then
            TextBoxSignatureAlgorithm.Text = K9sha1API
        ElseIf cert.SignatureAlgorithm.Value = OIDsha2 Then
            TextBoxSignatureAlgorithm.Text = K9sha2API
        Else
            TextBoxSignatureAlgorithm.Text = cert.SignatureAlgorithm.FriendlyName
        End If

        cert.Reset()
        Return True
    End Function

    ' Name ::= SEQUENCE OF SET OF SEQUENCE { type OID, value }
    Private Sub ReadSubject(ByVal RawData As Byte())
        Dim Name As New ASN1analyze
        If Name.RunAnalyze(RawData) = False Then
            Exit Sub
        End If
        For i As Integer = 0 To Name.ChildCount - 1
            Dim Rdn As ASN1analyze = Name.ChildElement(i)
            For j As Integer = 0 To Rdn.ChildCount - 1
                Dim Atv As ASN1analyze = Rdn.ChildElement(j)
                If Atv.ChildCount < 2 Then
                    Continue For
                End If
                Dim Value As String = Atv.ChildElement(1).GetText()
                Select Case Atv.ChildElement(0).GetOID()
                    Case OIDcountryName
                        TextBoxCountryName.Text = Value
                    Case OIDstateOrProvinceName
                        TextBoxStateOrProvinceName.Text = Value
                    Case OIDlocalityName
                        TextBoxLocalityName.Text = Value
                    Case OIDorganizationName
                        TextBoxOrganizationName.Text = Value
                    Case OIDorganizationUnitName
                        TextBoxOrganizationUnitName.Text = Value
                    Case OIDcommonName
                        TextBoxCommonName.Text = Value
                End Select
            Next
        Next
    End Sub

    ' certificatePolicies ::= SEQUENCE OF SEQUENCE { policyIdentifier, SEQUENCE OF SEQUENCE { policyQualifierId, qualifier } }
    ' The first policy is shown: anyPolicy or its OID, with its CPS URI or user notice text.
    Private Sub ReadPolicies(ByVal RawData As Byte())
        Dim Policies As New ASN1analyze
        If Policies.RunAnalyze(RawData) = False OrElse Policies.ChildCount = 0 Then
            Exit Sub
        End If
        Dim Info As ASN1analyze = Policies.ChildElement(0)
        Dim PolicyOID As String = Info.ChildElement(0).GetOID()
        If PolicyOID = OIDpoliceAny Then
            TextBoxPolicyOID.Text = K9anyP
        Else
            TextBoxPolicyOID.Text = PolicyOID
        End If
        If Info.ChildCount < 2 Then
            Exit Sub
        End If
        For i As Integer = 0 To Info.ChildElement(1).ChildCount - 1
            Dim Qualifier As ASN1analyze = Info.ChildElement(1).ChildElement(i)
            If Qualifier.ChildCount < 2 Then
                Continue For
            End If
            If Qualifier.ChildElement(0).GetOID() = OIDpoliceUri Then
                TextBoxCertificatePolicies.Text = Qualifier.ChildElement(1).GetText()
                Exit For
            ElseIf Qualifier.ChildElement(0).GetOID() = OIDpoliceMsg Then
                ' UserNotice ::= SEQUENCE { noticeRef OPTIONAL, explicitText OPTIONAL }; the text is
                ' the last element that is not a sequence.
                Dim Notice As ASN1analyze = Qualifier.ChildElement(1)
                For j As Integer = Notice.ChildCount - 1 To 0 Step -1
                    If Notice.ChildElement(j).MyType <> &H30 Then
                        TextBoxCertificatePolicies.Text = Notice.ChildElement(j).GetText()
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next
    End Sub

    ' cRLDistributionPoints ::= SEQUENCE OF SEQUENCE { [0] { [0] fullName { [6] URI } } }
    ' The first URI is shown.
    Private Sub ReadDistributionPoint(ByVal RawData As Byte())
        Dim Points As New ASN1analyze
        If Points.RunAnalyze(RawData) = False Then
            Exit Sub
        End If
        TextBoxCRLDistributionPoints.Text = FindUri(Points)
    End Sub

    ' authorityInfoAccess ::= SEQUENCE OF SEQUENCE { accessMethod OID, [6] URI }
    ' The caIssuers URI is shown.
    Private Sub ReadAuthorityInfo(ByVal RawData As Byte())
        Dim Access As New ASN1analyze
        If Access.RunAnalyze(RawData) = False Then
            Exit Sub
        End If
        For i As Integer = 0 To Access.ChildCount - 1
            Dim Description As ASN1analyze = Access.ChildElement(i)
            If Description.ChildCount = 2 AndAlso Description.ChildElement(0).GetOID() = OIDaiaIsuue Then
                TextBoxAuthorityInfoAccess.Text = FindUri(Description.ChildElement(1))
                Exit For
            End If
        Next
    End Sub

    ' 最初に見つかった URI ([6] uniformResourceIdentifier) を返す
    Private Function FindUri(ByVal Element As ASN1analyze) As String
        If Element.MyType = &H86 Then
            Return Element.GetText()
        End If
        For i As Integer = 0 To Element.ChildCount - 1
            Dim Uri As String = FindUri(Element.ChildElement(i))
            If Not String.IsNullOrEmpty(Uri) Then
                Return Uri
            End If
        Next
        Return ""
    End Function

End Class
