''' <summary>
''' Parses a BER-encoded tag-length-value element from a byte array into a tree of ASN1analyze nodes
''' and offers decoders for the element's content. RunAnalyze reads the tag and length and copies
''' the content into MyData. For SEQUENCE, SET, OCTET STRING, context-tagged and zero-padded BIT
''' STRING elements, it then calls itself on successive slices of that content to fill ChildElement.
''' Each child's TotalSize tells the parent how far to advance to the next sibling. GetText, GetOID,
''' GetDate and GetInt64 read only the node's own fields, so RunAnalyze must have succeeded first.
''' </summary>
Public Class ASN1analyze
    Private Const ASN1_VALIABLE As Byte = &H80
    Private Const ASN1_LENMASK As Byte = &H7F
    Private Const ASN1_BOL As Byte = &H1
    Private Const ASN1_INT As Byte = &H2
    Private Const ASN1_BIT As Byte = &H3
    Private Const ASN1_OCT As Byte = &H4
    Private Const ASN1_NUL As Byte = &H5
    Private Const ASN1_OID As Byte = &H6
    Private Const ASN1_ENM As Byte = &HA
    Private Const ASN1_UTF As Byte = &HC
    Private Const ASN1_PRT As Byte = &H13 ' 印刷可能な文字列
    Private Const ASN1_TEL As Byte = &H14 ' テレックス文字列 
    Private Const ASN1_VDO As Byte = &H15 ' VIDEOTEX文字列 
    Private Const ASN1_IA5 As Byte = &H16 ' IA5 文字列 
    Private Const ASN1_BMP As Byte = &H1E
    Private Const ASN1_UTC As Byte = &H17
    Private Const ASN1_GEN As Byte = &H18
    Private Const ASN1_SEQ As Byte = &H30
    Private Const ASN1_SET As Byte = &H31
    Private Const ASN1_CHO As Byte = &H80

    Public Property MyType As Byte = 0
    ''' <summary>
    ''' MySize is the content length alone; TotalSize adds the tag and length bytes and, for an
    ''' indefinite length, the two closing zero bytes.
    ''' </summary>
    Public Property MySize As Long = 0
    Public Property MyData As Byte()
    Public Property ChildCount As Integer = 0
    Public Property ChildElement As ASN1analyze() = Nothing
    ''' <summary>
    ''' Offset just past the content within the buffer given to RunAnalyze; it is 0 for an empty
    ''' element and, for an indefinite length, points at the closing zero pair.
    ''' </summary>
    Public Property NextId As Long = 0
    Public Property TotalSize As Long = 0

    Public Sub New()
    End Sub

    Public Function RunAnalyze(ByVal BinTemp As Byte()) As Boolean
        Dim ReturnValue As Boolean = False
        Dim wDataStart As Long
        Dim wDataEnd As Long
        Dim wField As Long
        Dim wTotal As Long
        Dim wSize As Long
        Dim wLen As Integer
        Dim wLen2 As Integer
        Dim HDum As Integer
        Dim wkb As Long
        Dim wdat As Byte()
        Dim Idum2 As Long
        Dim i As Integer
        Dim y As Long
        Dim wdat2 As Byte()
        Dim j As Integer

        ' A tag and at least one length byte are required; shorter input returns False without
        ' touching any property.
        If BinTemp.Length <= 1 Then
            Return False
        End If
        ' Only the listed tags are accepted; ASN1_CHO Or n yields the context-specific tags &H80
        ' to &H86 and &HA0 to &HA6. Any other first byte returns False.
        If ((BinTemp(0) = ASN1_BOL) Or _
            (BinTemp(0) = ASN1_INT) Or _
            (BinTemp(0) = ASN1_BIT) Or _
            (BinTemp(0) = ASN1_OCT) Or _
            (BinTemp(0) = ASN1_NUL) Or _
            (BinTemp(0) = ASN1_OID) Or _
            (BinTemp(0) = ASN1_ENM) Or _
            (BinTemp(0) = ASN1_UTF) Or _
            (BinTemp(0) = ASN1_PRT) Or _
            (BinTemp(0) = ASN1_TEL) Or _
            (BinTemp(0) = ASN1_VDO) Or _
            (BinTemp(0) = ASN1_IA5) Or _
            (BinTemp(0) = ASN1_BMP) Or _
            (BinTemp(0) = ASN1_UTC) Or _
            (BinTemp(0) = ASN1_GEN) Or _
            (BinTemp(0) = ASN1_SEQ) Or _
            (BinTemp(0) = ASN1_SET) Or _
            (BinTemp(0) = (ASN1_CHO Or 0)) Or _
            (BinTemp(0) = (ASN1_CHO Or 1)) Or _
            (BinTemp(0) = (ASN1_CHO Or 2)) Or _
            (BinTemp(0) = (ASN1_CHO Or 3)) Or _
            (BinTemp(0) = (ASN1_CHO Or 4)) Or _
            (BinTemp(0) = (ASN1_CHO Or 5)) Or _
            (BinTemp(0) = (ASN1_CHO Or 6)) Or _
            (BinTemp(0) = (ASN1_CHO Or 32)) Or _
            (BinTemp(0) = (ASN1_CHO Or 33)) Or _
            (BinTemp(0) = (ASN1_CHO Or 34)) Or _
            (BinTemp(0) = (ASN1_CHO Or 35)) Or _
            (BinTemp(0) = (ASN1_CHO Or 36)) Or _
            (BinTemp(0) = (ASN1_CHO Or 37)) Or _
            (BinTemp(0) = (ASN1_CHO Or 38))) Then
            ' -1 marks a failed length parse; wTotal stays -1 unless a branch below finds that the
            ' content fits, which is what the later wTotal > 0 test checks.
            wDataStart = -1
            wDataEnd = -1
            wField = -1
            wTotal = -1

            ' A zero length gives an empty element of total size 2 with no content copied.
            If BinTemp(1) = &H0 Then
                wDataStart = 0
                wDataEnd = 0
                wField = 0
                wTotal = 2
            ElseIf BinTemp(1) = &H80 Then
                ' Indefinite length: the content runs from offset 2 up to the first pair of zero
                ' bytes, and the total counts those two bytes. With no such pair, wTotal stays -1
                ' and parsing fails.
                For wDataEnd = 2 To (BinTemp.Length - 2)
                    If (BinTemp(wDataEnd) = 0) And (BinTemp(wDataEnd + 1) = 0) Then
                        wDataStart = 2
                        wField = wDataEnd - wDataStart
                        wTotal = 2 + wField + 2
                        Exit For
                    End If
                Next
            ElseIf (BinTemp(1) And &H80) = 0 Then
                ' Short form, e.g. 04 03 AA BB CC gives size 3, content at offset 2 and total 5.
                wSize = BinTemp(1) And &H7F
                If ((2 + wSize) <= BinTemp.Length) Then
                    wDataStart = 2
                    wDataEnd = wDataStart + wSize
                    wField = wSize
                    wTotal = 2 + wField
                End If
            Else
                ' Long form: the low seven bits count the length bytes, accepted only from 1 to 3.
                ' For 30 82 01 2C the size is 1*256+44 = 300, the content starts at 4 and the
                ' total is 304.
                wLen = BinTemp(1) And &H7F
                If ((2 + wLen) <= BinTemp.Length) And (wLen < 4) Then
                    wLen2 = wLen - 1
                    wSize = 0
                    For HDum = 0 To wLen2
                        wSize = (wSize * 256) + BinTemp(2 + HDum)
                    Next
                    ' Content running past the end of the buffer leaves wTotal at -1.
                    If ((2 + wLen + wSize) <= BinTemp.Length) Then
                        wDataStart = 2 + wLen
                        wDataEnd = wDataStart + wSize
                        wField = wSize
                        wTotal = 2 + wLen + wSize
                    End If
                End If
            End If

            If wTotal > 0 Then
                MyType = BinTemp(0)
                MySize = wField
                NextId = wDataEnd
                TotalSize = wTotal
                ' An empty element keeps MyData as it was and gets no children.
                If wField > 0 Then
                    MyData = New Byte(-1) {}
                    Array.Resize(MyData, wField)
                    Array.Copy(BinTemp, wDataStart, MyData, 0, wField)
                    If ((MyType = ASN1_OCT) Or _
                        (MyType = ASN1_SEQ) Or _
                        (MyType = ASN1_SET) Or _
                        (MyType = (ASN1_CHO Or 0)) Or _
                        (MyType = (ASN1_CHO Or 1)) Or _
                        (MyType = (ASN1_CHO Or 2)) Or _
                        (MyType = (ASN1_CHO Or 3)) Or _
                        (MyType = (ASN1_CHO Or 4)) Or _
                        (MyType = (ASN1_CHO Or 5)) Or _
                        (MyType = (ASN1_CHO Or 6)) Or _
                        (MyType = (ASN1_CHO Or 32)) Or _
                        (MyType = (ASN1_CHO Or 33)) Or _
                        (MyType = (ASN1_CHO Or 34)) Or _
                        (MyType = (ASN1_CHO Or 35)) Or _
                        (MyType = (ASN1_CHO Or 36)) Or _
                        (MyType = (ASN1_CHO Or 37)) Or _
                        (MyType = (ASN1_CHO Or 38))) Then
                        ' Each child is parsed from the remaining bytes of the content, and the
                        ' offset advances by its TotalSize. That value is at least 2, so the loop
                        ' always moves forward.
                        ChildElement = New ASN1analyze(-1) {}
                        wkb = 0
                        Do While (wkb < MySize)
                            Idum2 = MySize - wkb
                            wdat = New Byte(-1) {}
                            Array.Resize(wdat, Idum2)
                            Array.Copy(MyData, wkb, wdat, 0, Idum2)
                            Array.Resize(ChildElement, ChildCount + 1)
                            ChildElement(ChildCount) = New ASN1analyze()
                            If ChildElement(ChildCount).RunAnalyze(wdat) Then
                                wkb = wkb + ChildElement(ChildCount).TotalSize
                                ChildCount = ChildCount + 1
                            Else
                                ' If any slice fails to parse, the children found so far are
                                ' dropped and ChildCount is reset, leaving the element as raw
                                ' data. The parent still returns True, so an OCTET STRING that
                                ' holds no nested TLV data is kept as plain bytes.
                                For i = 0 To (ChildCount - 1)
                                    ChildElement(i) = Nothing
                                Next
                                ChildCount = 0
                                wdat = Nothing
                                Exit Do
                            End If
                            wdat = Nothing
                        Loop
                    ElseIf ((MyType = ASN1_BIT) And _
                        (MyData(0) = 0)) Then
                        ' A BIT STRING whose first byte, the unused-bit count, is zero is scanned
                        ' the same way from offset 1.
                        ChildElement = New ASN1analyze(-1) {}
                        y = 1
                        Do While (y < MySize)
                            Idum2 = MySize - y
                            wdat2 = New Byte(-1) {}
                            Array.Resize(wdat2, Idum2)
                            Array.Copy(MyData, y, wdat2, 0, Idum2)
                            Array.Resize(ChildElement, ChildCount + 1)
                            ChildElement(ChildCount) = New ASN1analyze()
                            If ChildElement(ChildCount).RunAnalyze(wdat2) Then
                                y = y + ChildElement(ChildCount).TotalSize
                                ChildCount = (ChildCount + 1)
                            Else
                                For j = 0 To (ChildCount - 1)
                                    ChildElement(j) = Nothing
                                Next
                                ChildCount = 0
                                wdat2 = Nothing
                                Exit Do
                            End If
                            wdat2 = Nothing
                        Loop
                    End If
                End If
                ' Success is reported once the tag and length are valid, whether or not children
                ' were found.
                ReturnValue = True
            End If
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' BMP strings are decoded as UTF-16 big-endian. Otherwise all bytes 0 to 127 are decoded as
    ''' ASCII; any higher byte switches to UTF-8. Returns Nothing
    ''' if decoding throws.
    ''' </summary>
    Public Function GetText() As String
        Dim ReturnValue As String = ""
        Dim phFlag As Boolean = True
        Dim TextCode As UInt16
        ' An element with no content can leave MyData as Nothing, and then an empty string is
        ' returned before any decoding.
        If MyData Is Nothing Then Return ReturnValue
        ' Any byte above 127 ends the scan and selects UTF-8; the flag is not consulted for BMP
        ' strings.
        For i As Long = 0 To (MyData.Length - 1)
            TextCode = Convert.ToUInt16(MyData(i))
            If TextCode > 127 Then
                phFlag = False
                Exit For
            End If
        Next
        If MyType = ASN1_BMP Then
            Try
                ReturnValue = Text.Encoding.BigEndianUnicode.GetString(MyData)
            Catch ex As Exception
                ReturnValue = Nothing
            End Try
        ElseIf phFlag Then
            Try
                Dim r1 As New Text.ASCIIEncoding
                ReturnValue = r1.GetString(MyData)
            Catch ex As Exception
                ReturnValue = Nothing
            End Try
        Else
            Try
                Dim r1 As New Text.UTF8Encoding
                ReturnValue = r1.GetString(MyData)
            Catch ex As Exception
                ReturnValue = Nothing
            End Try
        End If
        Return ReturnValue
    End Function
    '戻り(例) : 1.2.818.1.434190
    Public Function GetOID() As String
        Dim ReturnValue As String = ""
        Dim PartValue As Long
        Dim w1 As Integer
        Dim w2 As Integer
        ' The first byte packs two arcs as 40*first+second, so &H2A (42) gives 1.2. Content of one
        ' byte or less returns Nothing.
        If MySize > 1 Then
            w1 = Convert.ToUInt16(MyData(0)) \ 40
            w2 = (Convert.ToUInt16(MyData(0)) Mod 40)
            ReturnValue = w1.ToString & "." & w2.ToString
        Else
            Return Nothing
        End If
        PartValue = 0
        ' Later arcs are base-128, with the high bit meaning more bytes follow: 86 48 gives
        ' 6*128+72 = 840. Bytes left with the high bit set at the end are not appended.
        For idx As Long = 1 To (MySize - 1)
            PartValue = (PartValue * 128) + (Convert.ToUInt16(MyData(idx) And &H7F))
            If (MyData(idx) And &H80) = 0 Then
                ReturnValue = ReturnValue & "." & PartValue.ToString
                PartValue = 0
            End If
        Next
        Return ReturnValue
    End Function

    Public Function GetDate() As DateTime
        Dim ReturnValue As DateTime
        ' This value is replaced on both paths below. A failed parse, including missing MyData,
        ' returns Nothing, which for DateTime is DateTime.MinValue.
        ReturnValue = New DateTime(1970, 1, 1, 0, 0, 0)
        Try
            Dim AS1 As New Text.ASCIIEncoding
            Dim wArg As String = AS1.GetString(MyData)
            Dim strDate As String

            ' Thirteen characters is UTCTime, YYMMDDhhmmssZ. Two-digit years 50 and above become
            ' 19xx and others 20xx, so 250101120000Z becomes 2025/01/01 12:00:00.
            If wArg.Length = 13 Then
                strDate = (If(CInt(wArg.Substring(0, 2)) >= 50, "19", "20") & String.Format("{0}/{1}/{2} {3}:{4}:{5}", wArg.Substring(0, 2), wArg.Substring(2, 2), wArg.Substring(4, 2), wArg.Substring(6, 2), wArg.Substring(8, 2), wArg.Substring(10, 2)))
            Else
                ' Any other length is read as GeneralizedTime from its first 14 digits, and a
                ' trailing Z or fraction is ignored. A string shorter than 14 characters throws
                ' into the catch.
                strDate = String.Format("{0}/{1}/{2} {3}:{4}:{5}", wArg.Substring(0, 4), wArg.Substring(4, 2), wArg.Substring(6, 2), wArg.Substring(8, 2), wArg.Substring(10, 2), wArg.Substring(12, 2))
            End If
            ' Convert.ToDateTime parses with the current culture, and since the zone suffix is not
            ' passed on, the result carries no zone information.
            ReturnValue = Convert.ToDateTime(strDate)
        Catch ex As Exception
            ReturnValue = Nothing
        End Try
        Return ReturnValue
    End Function

    Public Function GetInt64() As Long
        Dim ReturnValue As Long = 0
        ' Bytes are summed big-endian as an unsigned value, so 01 00 gives 256 and a single FF
        ' gives 255, not -1. Empty content returns -1.
        If MySize > 0 Then
            For idx As Long = 0 To (MySize - 1)
                ReturnValue = (ReturnValue * 256) + Convert.ToUInt16(MyData(idx))
            Next
        Else
            ReturnValue = -1
        End If
        Return ReturnValue
    End Function
End Class
