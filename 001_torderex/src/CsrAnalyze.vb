' Reads a certificate signing request from a file, either as raw binary or as Base64 text between
' BEGIN/END CERTIFICATE REQUEST lines, and extracts its subject. ReadAndAnalyze does the work in
' order: it picks the format from the file's first byte, gets the bytes, and hands them to an
' ASN1analyze tree. CheckLegal then validates the tree's shape. Only after that does
' ReadAndAnalyze walk the subject attributes into ObjectID, ValueText and Subject. ReturnCode and
' ErrorMessage report the outcome to the caller.
Imports System.IO

Public Class CsrAnalyze
    ''' <summary>
    ''' Stays -1 until ReadAndAnalyze finishes. It is 0 on success, -2 when the first byte is
    ''' neither a SEQUENCE tag nor '-', and -3 on a read or decode exception. It is -4 when the text
    ''' file has two lines or fewer, -5 when the BEGIN/END lines are wrong, -6 when RunAnalyze
    ''' fails, and -7 when CheckLegal rejects the tree.
    ''' </summary>
    Public Property ReturnCode As Integer = -1
    Public Property ErrorMessage As String = ""
    Public Property Subject As String = ""
    ''' <summary>
    ''' ObjectID and ValueText are parallel lists, one entry per subject attribute in file order.
    ''' Nothing in this class clears them or Subject, so a second ReadAndAnalyze on the same
    ''' instance appends to the earlier results.
    ''' </summary>
    Public Property ObjectID As New ArrayList
    Public Property ValueText As New ArrayList

    '----慣用---------------------------------------------------------------------------------------
    Const ASN1_BOL As Byte = &H1     'Logical Value
    ''' <summary>
    ''' These tag values are compared against ASN1analyze.MyType by CheckLegal.
    ''' </summary>
    Const ASN1_INT As Byte = &H2     'Integer Value
    Const ASN1_BIT As Byte = &H3     'Bit String
    Const ASN1_OCT As Byte = &H4     'Octet String
    Const ASN1_NUL As Byte = &H5     'NULL
    Const ASN1_OID As Byte = &H6     'Object ID
    Const ASN1_ENM As Byte = &HA     'Enumerate Value
    Const ASN1_UTF As Byte = &HC     'UTF8 String
    Const ASN1_PRT As Byte = 19
    Const ASN1_TEL As Byte = 20
    Const ASN1_VDO As Byte = 21
    Const ASN1_IA5 As Byte = 22
    Const ASN1_BMP As Byte = 30
    Const ASN1_UTC As Byte = 23      'UTC Time
    Const ASN1_SEQ As Byte = 48      'Construct
    Const ASN1_SET As Byte = 49      'Construct
    Const ASN1_CHO As Byte = 128     'Choice
    '----Constructor--------------------------------------------------------------------------------
    Public Sub New()
        ' 初期設定 なし
    End Sub
    '----Read And Analyze----------------------------------------------------------------
    Public Sub ReadAndAnalyze(Filename As String)
        ' Left unassigned when a branch exits early, so only the binary and PEM branches below
        ' ever fill it.
        Dim ByteStream As Byte()

        '----事前解析-----------------------------------------------------------------------
        Dim t As Byte

        ' Peeks at the first byte only, closing the file right after. An empty file makes ReadByte
        ' throw, which lands in the catch and gives -3.
        Try
            Using rd As New BinaryReader(File.Open(Filename, FileMode.Open))
                t = rd.ReadByte
            End Using
        Catch ex As Exception
            ErrorMessage = "CSRファイルの読み込みに失敗しました。"
            Debug.WriteLine(ErrorMessage)
            ReturnCode = -3
            Exit Sub
        End Try
        ' A DER request starts with the SEQUENCE tag 48, while a PEM request starts with the '-'
        ' of its BEGIN line. Anything else is rejected as not a request.
        Select Case t
            Case ASN1_SEQ
                'そのまま
                Try
                    Dim rd_0 As New BinaryReader(File.Open(Filename, FileMode.Open))
                    ' ReadBytes returns at most 4096 bytes, so only that prefix of the file
                    ' reaches the parser.
                    ByteStream = rd_0.ReadBytes(4096)
                    rd_0.Close()
                Catch ex As Exception
                    ErrorMessage = "CSRファイルの読み込みに失敗しました。"
                    Debug.WriteLine(ErrorMessage)
                    ReturnCode = -3
                    Exit Sub
                End Try
            Case 45     '"-"
                Dim StreamLine(0) As String
                StreamLine(0) = 0
                Dim Idx As Integer = 0
                Try
                    Dim rd_1 As New StreamReader(Filename)
                    ' Each line is trimmed before storing. This means a blank line after the END
                    ' marker becomes an empty last element and fails the marker test below.
                    While rd_1.Peek > -1
                        ReDim Preserve StreamLine(Idx)
                        StreamLine(Idx) = rd_1.ReadLine.Trim
                        Idx += 1
                    End While
                    rd_1.Close()
                    ' Needs the BEGIN line, at least one Base64 line and the END line. With
                    ' exactly three lines, only line index 1 is decoded.
                    If Idx > 2 Then
                        ' Both markers must match exactly after trimming, with nothing before
                        ' BEGIN or after END.
                        If StreamLine(0) = "-----BEGIN CERTIFICATE REQUEST-----" And StreamLine(Idx - 1) = "-----END CERTIFICATE REQUEST-----" Then
                            '----------
                            Dim strBin As String = ""
                            ' Joins every line strictly between the markers into one Base64
                            ' string. Characters that are invalid for Base64 make FromBase64String
                            ' throw, which is caught below as -3.
                            For n As Integer = 1 To Idx - 2
                                strBin = strBin + StreamLine(n)
                            Next n
                            ByteStream = Convert.FromBase64String(strBin).Clone
                        Else
                            Idx = 0
                            ErrorMessage = "CSRファイルの構造に間違いがあります。"
                            Debug.WriteLine(ErrorMessage)
                            ReturnCode = -5
                            Exit Sub
                        End If
                    Else
                        Idx = 0
                        ErrorMessage = "CSRファイルの読み込みに失敗しました。"
                        Debug.WriteLine(ErrorMessage)
                        ReturnCode = -4
                        Exit Sub
                    End If
                Catch ex As Exception
                    Idx = 0
                    ErrorMessage = "CSRファイルの読み込みに失敗しました。"
                    Debug.WriteLine(ErrorMessage)
                    ReturnCode = -3
                    Exit Sub
                End Try
            Case Else
                ErrorMessage = "ファイルはCSRではありません。"
                Debug.WriteLine(ErrorMessage)
                ReturnCode = -2
                Exit Sub
        End Select
        '----CSR解析-----------------------------------------------------------------------
        If IsNothing(ByteStream) Then
            ErrorMessage = "CSRバイナリデータが存在しません。"
            Debug.WriteLine(ErrorMessage)
            Exit Sub
        End If
        Dim Csr1st As New ASN1analyze
        Dim Cont As Boolean
        ' Builds the ASN.1 tree from the bytes. False here means the bytes could not be parsed at
        ' all.
        Cont = Csr1st.RunAnalyze(ByteStream)
        If Cont Then
            Dim Legal As Boolean
            ' Must run before the indexing below, since the fixed ChildElement positions used next
            ' are only reached after CheckLegal has confirmed those children exist.
            Legal = CheckLegal(Csr1st)
            If Legal Then
                ' Path: request SEQUENCE, then its first child (the request info), then that
                ' child's second element (the subject SEQUENCE).
                Dim Csr_2nd As ASN1analyze = Csr1st.ChildElement(0)
                Dim Subj_4th As ASN1analyze = Csr_2nd.ChildElement(1)

                ' Each subject child is a SET holding one SEQUENCE of OID and value, as CheckLegal
                ' enforces. That is why only ChildElement(0) of each SET is read.
                For SubjIdx As Integer = 0 To Subj_4th.ChildCount - 1
                    Dim Atta_5th As ASN1analyze = Subj_4th.ChildElement(SubjIdx)
                    Dim Atta_6th As ASN1analyze = Atta_5th.ChildElement(0)
                    Dim Atta_7th As ASN1analyze = Atta_6th.ChildElement(0)
                    Dim Atta_Value As ASN1analyze = Atta_6th.ChildElement(1)
                    ' Known OIDs get a short label in Subject. Every attribute, known or not, is
                    ' added to ObjectID and ValueText in the same order.
                    Select Case Atta_7th.GetOID
                        Case "2.5.4.6"
                            ObjectID.Add("2.5.4.6")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", C=" & Atta_Value.GetText
                        Case "2.5.4.8"
                            ObjectID.Add("2.5.4.8")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", S=" & Atta_Value.GetText
                        Case "2.5.4.7"
                            ObjectID.Add("2.5.4.7")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", L=" & Atta_Value.GetText
                        Case "2.5.4.10"
                            ObjectID.Add("2.5.4.10")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", O=" & Atta_Value.GetText
                        Case "2.5.4.11"
                            ObjectID.Add("2.5.4.11")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", OU=" & Atta_Value.GetText
                        Case "2.5.4.3"
                            ObjectID.Add("2.5.4.3")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", CN=" & Atta_Value.GetText
                        Case "1.2.840.113549.1.9.1"
                            ObjectID.Add("1.2.840.113549.1.9.1")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", Email=" & Atta_Value.GetText
                        Case "2.5.4.17"
                            ObjectID.Add("2.5.4.17")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", PostalCode=" & Atta_Value.GetText
                        Case "2.5.4.9"
                            ObjectID.Add("2.5.4.9")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", Street=" & Atta_Value.GetText
                        Case "1.3.6.1.4.1.311.60.2.1.3"
                            ObjectID.Add("1.3.6.1.4.1.311.60.2.1.3")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", JurisdictionOfIncorporationCountryName=" & Atta_Value.GetText
                        Case "1.3.6.1.4.1.311.60.2.1.2"
                            ObjectID.Add("1.3.6.1.4.1.311.60.2.1.2")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", JurisdictionOfIncorporationStateOrProvinceName=" & Atta_Value.GetText
                        Case "1.3.6.1.4.1.311.60.2.1.1"
                            ObjectID.Add("1.3.6.1.4.1.311.60.2.1.1")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", JurisdictionOfIncorporationLocalityName=" & Atta_Value.GetText
                        Case "2.5.4.5"
                            ObjectID.Add("2.5.4.5")
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", JurisdictionOfIncorporationNumber=" & Atta_Value.GetText
                        ' Unknown OIDs are kept with the dotted OID itself as the label, for
                        ' example ", 1.2.3=x".
                        Case Else
                            ObjectID.Add(Atta_7th.GetOID)
                            ValueText.Add(Atta_Value.GetText)
                            Subject &= ", " & Atta_7th.GetOID & "=" & Atta_Value.GetText
                    End Select
                Next
                ' Every attribute adds a leading ", ", so this drops the first one. For example,
                ' ", C=JP, CN=host" becomes "C=JP, CN=host". CheckLegal rejects an empty subject,
                ' so at least one attribute exists and Substring(2) has text to cut.
                Subject = Subject.Substring(2)
                ReturnCode = 0
                Exit Sub
            Else
                Debug.WriteLine("CSRファイルのフォーマットに間違いがあります。")
                ReturnCode = -7
            End If
        Else
            ErrorMessage = "CSRファイルが解析できません。"
            Debug.WriteLine(ErrorMessage)
            ReturnCode = -6
        End If
    End Sub
    '----整合性チェック-----------------------------------------------------------------
    Function CheckLegal(ByRef Csr1st As ASN1analyze) As Boolean
        ' Stays False unless every check below passes. Each failing check sets ErrorMessage before
        ' leaving.
        Dim Cont As Boolean = False

        ' The loop body runs once. Exit Do jumps straight to Return, so the first failing check
        ' ends validation with False.
        Do
            ' The top level must be a SEQUENCE of exactly three parts: request info, signature
            ' algorithm and signature.
            If Csr1st.MyType <> ASN1_SEQ Or Csr1st.ChildCount <> 3 Then
                ErrorMessage = "CSRの第1階層に間違いがあります。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            Dim Csr_2nd As ASN1analyze = Csr1st.ChildElement(0)
            Dim Algo_2nd As ASN1analyze = Csr1st.ChildElement(1)
            Dim Sign_2nd As ASN1analyze = Csr1st.ChildElement(2)
            ' The signature algorithm must be an OID followed by a NULL parameter, and nothing
            ' else.
            If Algo_2nd.MyType <> ASN1_SEQ Or Algo_2nd.ChildCount <> 2 Then
                ErrorMessage = "CSRのアルゴリズムが特定できません。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            Dim OuterAlgo As ASN1analyze = Algo_2nd.ChildElement(0)
            Dim Algo_Null As ASN1analyze = Algo_2nd.ChildElement(1)
            ' Only these two algorithm OIDs are accepted; any other OID fails here.
            If OuterAlgo.GetOID <> "1.2.840.113549.1.1.5" And OuterAlgo.GetOID <> "1.2.840.113549.1.1.11" Then
                ErrorMessage = "CSRのアルゴリズムはサポートしていません。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            If Algo_Null.MyType <> ASN1_NUL Then
                ErrorMessage = "CSRのアルゴリズムに余分なパラメータがあります。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            '-----
            If Csr_2nd.MyType <> ASN1_SEQ Or Csr_2nd.ChildCount < 3 Then
                ErrorMessage = "CSRの基本領域が特定できません。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            ' Request info children by position: version, subject, public key info. Extra children
            ' beyond the third are allowed.
            Dim CsrVer_3rd As ASN1analyze = Csr_2nd.ChildElement(0)
            Dim CsrSubject_3rd As ASN1analyze = Csr_2nd.ChildElement(1)
            Dim CsrPubKey_3rd As ASN1analyze = Csr_2nd.ChildElement(2)
            ' The version must be the INTEGER 0.
            If CsrVer_3rd.MyType <> ASN1_INT Or CsrVer_3rd.GetInt64 <> 0 Then
                ErrorMessage = "CSRのバージョンはサポートしていません。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            If CsrSubject_3rd.MyType <> ASN1_SEQ Or CsrSubject_3rd.ChildCount = 0 Then
                ErrorMessage = "CSRの作成者が特定できません。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            ' Every relative name must be a SET with exactly one SEQUENCE of OID plus value. A SET
            ' holding several attributes fails, which keeps ReadAndAnalyze's single-child read
            ' complete.
            For idx As Integer = 0 To CsrSubject_3rd.ChildCount - 1
                Dim CsrSubject_4kai As ASN1analyze = CsrSubject_3rd.ChildElement(idx)
                If CsrSubject_4kai.MyType <> ASN1_SET Or CsrSubject_4kai.ChildCount <> 1 Then
                    ErrorMessage = "CSRの作成者に間違いがあります。"
                    Debug.WriteLine(ErrorMessage)
                    Exit Do
                End If
                Dim CsrSubject_5kai As ASN1analyze = CsrSubject_4kai.ChildElement(0)
                If CsrSubject_5kai.MyType <> ASN1_SEQ Or CsrSubject_5kai.ChildCount <> 2 Then
                    ErrorMessage = "CSRの作成者が間違ってます。"
                    Debug.WriteLine(ErrorMessage)
                    Exit Do
                End If
                Dim ID_6kai As ASN1analyze = CsrSubject_5kai.ChildElement(0)
                Dim Value_6kai As ASN1analyze = CsrSubject_5kai.ChildElement(1)
                If ID_6kai.MyType <> ASN1_OID Then
                    ErrorMessage = "CSRの作成者が理解できません。"
                    Debug.WriteLine(ErrorMessage)
                    Exit Do
                End If
            Next
            ' Public key info must be an algorithm SEQUENCE of two elements plus a BIT STRING.
            If CsrPubKey_3rd.MyType <> ASN1_SEQ Or CsrPubKey_3rd.ChildCount <> 2 Then
                ErrorMessage = "CSRの公開鍵が特定できません。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            Dim CsrAlgo_4kai As ASN1analyze = CsrPubKey_3rd.ChildElement(0)
            Dim PubKey_4kai As ASN1analyze = CsrPubKey_3rd.ChildElement(1)
            If CsrAlgo_4kai.MyType <> ASN1_SEQ Or CsrAlgo_4kai.ChildCount <> 2 Then
                ErrorMessage = "CSRの公開鍵に間違いがあります。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            ' The BIT STRING must have been parsed into exactly one child, the key SEQUENCE of
            ' modulus and exponent.
            If PubKey_4kai.MyType <> ASN1_BIT Or PubKey_4kai.ChildCount <> 1 Then
                ErrorMessage = "CSRの公開鍵がBitではありません。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            Dim CsrKey_5kai As ASN1analyze = PubKey_4kai.ChildElement(0)
            If CsrKey_5kai.MyType <> ASN1_SEQ Or CsrKey_5kai.ChildCount <> 2 Then
                ErrorMessage = "CSRの公開鍵が間違ってます。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            Dim Modulus As ASN1analyze = CsrKey_5kai.ChildElement(0)
            Dim PublicExp As ASN1analyze = CsrKey_5kai.ChildElement(1)
            ' The modulus's first content byte must be 0x00. In DER this padding appears when the
            ' next byte has its top bit set, so moduli without it are rejected.
            If Modulus.MyType <> ASN1_INT Or Modulus.MyData(0) <> &H0 Then
                ErrorMessage = "CSRの公開鍵のModulusが間違っています。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            ' The public exponent must be exactly 65537. Any other exponent fails.
            If PublicExp.MyType <> ASN1_INT Or PublicExp.GetInt64 <> 65537 Then
                ErrorMessage = "CSRの公開鍵のPublicExponentが間違っています。"
                Debug.WriteLine(ErrorMessage)
                Exit Do
            End If
            '--------------
            Cont = True
            Exit Do
        Loop
        Return Cont
    End Function

End Class
