' Provides string helpers that translate text through character tables loaded from UTF-16 files,
' plus byte-based slicing, padding, numeric-suffix incrementing and size formatting. The path
' constructor fills the four table strings once. GetStrTwPinYin and GetStrPinYin both hand off to
' GetStrPH, which reads a table by character code, while the four Japan methods map between
' Japan_30 and Japan_F by shared position. MyLeft calls MyMid, and both MyMid and MyLen count
' bytes after encoding rather than characters. The remaining helpers read no fields, so they can
' be called in any order.
Imports System
Imports System.IO
Imports System.Text
Public Class ClassMyStrings
    ''' <summary>
    ''' Japan_30 and Japan_F are used as parallel tables: the character at position k of one
    ''' corresponds to the character at position k of the other.
    ''' </summary>
    Public Japan_F As String
    Public Japan_30 As String
    Public PinYinTwStr As String
    Public PinYinStr As String
    ''' <summary>
    ''' All four tables stay empty, so GetStrPH returns its input unchanged and the Japan methods
    ''' copy text through untouched.
    ''' </summary>
    Public Sub New()
        Japan_F = ""
        Japan_30 = ""
        PinYinTwStr = ""
        PinYinStr = ""
    End Sub
    ''' <summary>
    ''' The folder is joined to the file names by plain concatenation, so TmpChangeF0to30Path must
    ''' already end with a path separator; a file that does not exist leaves its table as an empty
    ''' string.
    ''' </summary>
    Public Sub New(ByVal TmpChangeF0to30Path As String)
        Japan_F = ""
        Japan_30 = ""
        PinYinTwStr = ""
        PinYinStr = ""
        Dim oFile_Japan_F As StreamReader
        Dim oFile_Japan_30 As StreamReader
        Dim oFile_PinYinTwStr As StreamReader
        Dim oFile_pinYinStr As StreamReader
        If File.Exists(TmpChangeF0to30Path & "Japan_F.txt") = True Then
            oFile_Japan_F = New StreamReader(TmpChangeF0to30Path & "Japan_F.txt", System.Text.Encoding.Unicode)
            Japan_F = oFile_Japan_F.ReadToEnd
            oFile_Japan_F.Close()
        End If
        If File.Exists(TmpChangeF0to30Path & "Japan_30.txt") = True Then
            oFile_Japan_30 = New StreamReader(TmpChangeF0to30Path & "Japan_30.txt", System.Text.Encoding.Unicode)
            Japan_30 = oFile_Japan_30.ReadToEnd
            oFile_Japan_30.Close()
        End If
        ' The two phonetic tables come from phone.txt and phoneL.txt under App.Relation, not under
        ' the passed folder; all four files are decoded as UTF-16 (Encoding.Unicode).
        If File.Exists(App.Relation & "phone.txt") = True Then
            oFile_PinYinTwStr = New StreamReader(App.Relation & "phone.txt", System.Text.Encoding.Unicode)
            PinYinTwStr = oFile_PinYinTwStr.ReadToEnd
            oFile_PinYinTwStr.Close()
        End If
        If File.Exists(App.Relation & "phoneL.txt") = True Then
            oFile_pinYinStr = New StreamReader(App.Relation & "phoneL.txt", System.Text.Encoding.Unicode)
            PinYinStr = oFile_pinYinStr.ReadToEnd
            oFile_pinYinStr.Close()
        End If
    End Sub
    Public Function GetStrTwPinYin(ByVal TmpStr As String) As String
        Return GetStrPH(TmpStr, PinYinTwStr)
    End Function
    Public Function GetStrPinYin(ByVal TmpStr As String) As String
        Return GetStrPH(TmpStr, PinYinStr)
    End Function
    ''' <summary>
    ''' The table is indexed by character code: an input character with code c becomes the trimmed
    ''' character at position c of TmpPhTable. TmpPhTable is only read, although it is passed ByRef.
    ''' </summary>
    Public Function GetStrPH(ByVal TmpStr As String, ByRef TmpPhTable As String) As String
        Dim TmpRet = TmpStr, TmpBig As Integer = 0
        If TmpPhTable = "" OrElse TmpStr = "" Then Return TmpRet
        Dim I As Integer = 0
        Dim TmpR As String = ""
        Dim TmpMStr As String = ""
        TmpRet = ""
        For I = 0 To TmpStr.Length - 1
            TmpR = TmpStr.Substring(I, 1)
            TmpBig = AscW(TmpR)
            ' Codes past the end of the table are copied unchanged; with a 100-character table,
            ' 'A' (65) is looked up but any character of code 100 or more is kept.
            If TmpBig >= TmpPhTable.Length OrElse TmpBig < 0 Then
                TmpRet &= TmpR
                Continue For
            End If
            TmpMStr = TmpPhTable.Substring(TmpBig, 1).Trim
            ' A blank table entry means no mapping, so the original character is kept, except that
            ' whitespace characters are dropped from the result.
            If TmpMStr = "" Then
                If TmpR.Trim <> "" Then
                    TmpRet &= TmpR
                End If
            Else
                TmpRet &= TmpMStr
            End If
        Next
        Return TmpRet
    End Function
    ''' <summary>
    ''' A character found in Japan_30 at position k becomes Japan_F(k); IndexOf returns the first
    ''' match, so a repeated table character always maps through its first position. Characters not
    ''' in the table pass through, an empty input gives "", and Japan_F must reach every position
    ''' found.
    ''' </summary>
    Public Function ChangeJapanChar30toF0(ByVal TmpStr As String) As String
        Dim TmpRet As String = "", tmpR_Char As String = "", TmpIndex As Integer
        If TmpStr <> "" Then
            Dim I As Integer
            For I = 0 To (TmpStr.Length - 1)
                tmpR_Char = TmpStr.Substring(I, 1)
                TmpIndex = Japan_30.IndexOf(tmpR_Char)
                If TmpIndex >= 0 Then
                    TmpRet &= Japan_F.Substring(TmpIndex, 1)
                Else
                    TmpRet &= tmpR_Char
                End If
            Next
        End If
        Return TmpRet
    End Function
    ''' <summary>
    ''' Same mapping as ChangeJapanChar30toF0, but done as one whole-text Replace per position 0 to
    ''' Japan_F.Length - 1; each pass works on the output of the earlier ones, so a character
    ''' written by one pass is replaced again if it appears later in Japan_30. Japan_30 must be at
    ''' least as long as Japan_F.
    ''' </summary>
    Public Function ReplaceJapanChar30toF0(ByVal TmpStr As String) As String
        Dim tmpLen = Japan_F.Length - 1, I As Integer
        Dim TmpStr_Builder As New StringBuilder(TmpStr)
        For I = 0 To tmpLen
            TmpStr_Builder.Replace(Japan_30.Substring(I, 1), Japan_F.Substring(I, 1))
        Next
        Return TmpStr_Builder.ToString
    End Function
    ''' <summary>
    ''' Reverse of ChangeJapanChar30toF0: a character at position k of Japan_F becomes Japan_30(k).
    ''' </summary>
    Public Function ChangeJapanCharF0to30(ByVal TmpStr As String) As String
        Dim TmpRet As String = "", tmpR_Char As String = "", TmpIndex As Integer
        If TmpStr <> "" Then
            Dim I As Integer
            For I = 0 To (TmpStr.Length - 1)
                tmpR_Char = TmpStr.Substring(I, 1)
                TmpIndex = Japan_F.IndexOf(tmpR_Char)
                If TmpIndex >= 0 Then
                    TmpRet &= Japan_30.Substring(TmpIndex, 1)
                Else
                    TmpRet &= tmpR_Char
                End If
            Next
        End If
        Return TmpRet
    End Function
    ''' <summary>
    ''' Reverse of ReplaceJapanChar30toF0, with the same pass-by-pass behaviour.
    ''' </summary>
    Public Function ReplaceJapanCharF0to30(ByVal TmpStr As String) As String
        Dim tmpLen = Japan_F.Length - 1, I As Integer
        Dim TmpStr_Builder As New StringBuilder(TmpStr)
        For I = 0 To tmpLen
            TmpStr_Builder.Replace(Japan_F.Substring(I, 1), Japan_30.Substring(I, 1))
        Next
        Return TmpStr_Builder.ToString
    End Function

    ''' <summary>
    ''' As the Default property, it is called by indexing an instance with a string. It is True only
    ''' for a non-empty string made entirely of ASCII digits 0-9: "007" gives True, while "",
    ''' Nothing, "-1", "1.5" and " 1" give False.
    ''' </summary>
    Default Public ReadOnly Property IsNumber(ByVal TmpStr As String) As Boolean
        Get
            Dim TmpRet As Boolean = True
            If IsNothing(TmpStr) Then TmpStr = ""
            If TmpStr <> "" Then
                Dim TmpLen As Integer = TmpStr.Length - 1, TmpAsc As Integer
                For i As Integer = 0 To TmpLen
                    TmpAsc = AscW(TmpStr.Substring(i, 1))
                    If TmpAsc < Asc("0") OrElse TmpAsc > Asc("9") Then
                        TmpRet = False
                        Exit For
                    End If
                Next
            Else
                TmpRet = False
            End If
            Return TmpRet
        End Get
    End Property
    Public Function AddNumeric(ByVal TmpStr As String) As String
        If TmpStr.Trim.Length > 0 Then
            Dim TmpLen As Integer = TmpStr.Length - 1, I As Integer
            For I = TmpLen To 0 Step -1
                '往前測試為字串還是數字 若是字串則算出目前數字的部分 須增加的數字
                If IsNumeric(TmpStr.Substring(I, 1)) = False Then Exit For
            Next
            ' When the last character is not numeric, there is nothing to increment and the string
            ' comes back unchanged.
            If I = TmpStr.Length - 1 Then Return TmpStr
            '目前數字開始的前一位去減掉目前的數字起始 得出 非數字的部分
            I += 1
            Dim TmpStart As String = TmpStr.Substring(0, I), TmpEnd As Integer = TmpStr.Length - TmpStart.Length
            Dim TmpNum As Integer = Val(TmpStr.Substring(I, TmpEnd))
            TmpNum += 1
            Dim TmpNewNum As String = TmpNum.ToString.Trim
            TmpNewNum = TmpNewNum.PadLeft(TmpEnd, "0")
            Return TmpStart & TmpNewNum
        Else
            Return TmpStr
        End If
    End Function
    '增加結尾的數字(原先的數字結尾為 000 增加後為 062 之類的)
    Public Function AddNumeric(ByVal TmpStr As String, ByVal TmpVal As Integer) As String
        If TmpStr.Trim.Length > 0 AndAlso TmpVal > 0 Then
            Dim TmpLen As Integer = TmpStr.Length - 1, I As Integer
            For I = TmpLen To 0 Step -1
                '往前測試為字串還是數字 若是字串則算出目前數字的部分 須增加的數字
                If IsNumeric(TmpStr.Substring(I, 1)) = False Then Exit For
            Next
            If I = TmpStr.Length - 1 Then Return TmpStr
            '目前數字開始的前一位去減掉目前的數字起始 得出 非數字的部分
            I += 1
            Dim TmpStart As String = TmpStr.Substring(0, I), TmpEnd As Integer = TmpStr.Length - TmpStart.Length
            Dim TmpNum As Integer = Val(TmpStr.Substring(I, TmpEnd))
            TmpNum += TmpVal
            Dim TmpNewNum As String = TmpNum.ToString.Trim
            TmpNewNum = TmpNewNum.PadLeft(TmpEnd, "0")
            Return TmpStart & TmpNewNum
        Else
            Return TmpStr
        End If
    End Function


    Public Function SplitStr(ByVal TmpStr As String, ByVal TmpSp As String) As String()
        Dim TmpRet() As String = Nothing
        Return TmpRet
    End Function
    ''' <summary>
    ''' Splits on the first character of the trimmed separator and converts each trimmed piece with
    ''' Val, which reads leading digits, so "7x" becomes 7 and "x" becomes 0. "1, 2,3" with ","
    ''' gives {1, 2, 3}. Any empty piece, as in "1,,3" or "1,2,", makes the whole result Nothing, as
    ''' does a blank input or separator.
    ''' </summary>
    Public Function IndexStrToArrayInteger(ByVal TmpIndexStr As String, ByVal TmpSplitChar As String) As Integer()
        Dim TmpRet As Integer() = Nothing
        TmpIndexStr = TmpIndexStr.Trim : TmpSplitChar = TmpSplitChar.Trim
        If TmpIndexStr <> "" AndAlso TmpSplitChar <> "" Then
            If TmpIndexStr.Length > 0 Then
                Dim TmpArrayStr As String() = TmpIndexStr.Split(CChar(TmpSplitChar))
                If TmpArrayStr.Length > 0 Then
                    ReDim TmpRet(TmpArrayStr.Length - 1)
                    Dim I As Integer = 0
                    For I = 0 To TmpArrayStr.Length - 1
                        TmpArrayStr(I) = TmpArrayStr(I).Trim
                        If TmpArrayStr(I) <> "" Then
                            TmpRet(I) = Val(TmpArrayStr(I))
                        Else
                            TmpRet = Nothing
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        Return TmpRet
    End Function


    ''' <summary>
    ''' Takes a substring by bytes rather than characters: vString is encoded with SrcEncoding and
    ''' converted to DstEncoding, and the bytes from 1-based position iStart are decoded back with
    ''' DstEncoding. With the default UTF-16, each basic character is 2 bytes, so MyMid("AB", 3, 2)
    ''' takes bytes 3-4 and returns "B".
    ''' </summary>
    Public Function MyMid( _
                          ByVal vString As String, _
                          ByVal iStart As Integer, _
                          Optional ByVal iLength As Integer = 0, _
                          Optional ByVal SrcEncoding As System.Text.Encoding = Nothing, _
                          Optional ByVal DstEncoding As System.Text.Encoding = Nothing _
                      ) As String


        ' Turns Nothing into an empty string before GetBytes sees it.
        vString = vString & ""

        If (IsNothing(SrcEncoding)) Then
            SrcEncoding = System.Text.Encoding.Unicode
        End If

        If (IsNothing(DstEncoding)) Then
            DstEncoding = System.Text.Encoding.Unicode
        End If

        Dim TmpByte() As Byte = SrcEncoding.GetBytes(vString)
        TmpByte = System.Text.Encoding.Convert(SrcEncoding, DstEncoding, TmpByte)
        '计算新的字符串长度：
        Dim iU As Integer = UBound(TmpByte) + 1

        ' An iLength below 1 means "to the end", and a length running past the last byte is cut
        ' back to end there: with 4 bytes, iStart 3 and iLength 10 become iLength 2.
        If iLength < 1 Then
            iLength = iU - iStart + 1
        Else
            If (iStart + iLength - 1) >= iU Then
                iLength = iU - iStart + 1
            End If
        End If


        ' A start beyond the last byte leaves nothing to take: with 4 bytes and iStart 6, iLength
        ' works out to -1 and "" is returned.
        If iLength < 1 Then
            Return ""
        End If

        '取新字符串并转换回unicode再返回： 


        Dim B() As Byte
        ReDim B(iLength - 1)

        ' iStart is 1-based, hence the -1 on the source index.
        Array.Copy(TmpByte, iStart - 1, B, 0, iLength)
        MyMid = DstEncoding.GetString(B)

    End Function
    ''' <summary>
    ''' Pads or cuts TmpStr to AllLen, counted in characters when IsCharOrByte is False, or in bytes
    ''' of TmpEncoding (Encoding.Default if not given) when True. Spaces go on the right when
    ''' IsAddLeftOrRight is False and on the left when True, so "abc" with 5 gives "abc  ". The
    ''' String result is returned as Object.
    ''' </summary>
    Public Function MyAddSpace(ByVal TmpStr As String, ByVal AllLen As Integer, Optional ByVal IsAddLeftOrRight As Boolean = False, Optional ByVal IsCharOrByte As Boolean = False, Optional ByVal TmpEncoding As Encoding = Nothing) As Object
        Dim TmpRet As String = ""
        If TmpEncoding Is Nothing Then TmpEncoding = System.Text.Encoding.Default
        Dim IsSpace As String = ""
        If IsCharOrByte = False Then
            If TmpStr.Length < AllLen Then
                IsSpace = Space(AllLen - TmpStr.Length)
            ElseIf TmpStr.Length > AllLen Then
                TmpStr = TmpStr.Substring(0, AllLen)
            End If
        Else
            ' In byte mode, one space is added per missing byte, and a too-long string is cut at
            ' byte AllLen rather than at a character boundary before GetString decodes it.
            Dim TmpBytes() As Byte = TmpEncoding.GetBytes(TmpStr)
            If TmpBytes.Length < AllLen Then
                IsSpace = Space(AllLen - TmpBytes.Length)
            ElseIf TmpBytes.Length > AllLen Then
                ReDim Preserve TmpBytes(AllLen - 1)
            End If
            TmpStr = TmpEncoding.GetString(TmpBytes)
        End If

        If IsAddLeftOrRight = False Then
            TmpRet = TmpStr & IsSpace
        Else
            TmpRet = IsSpace & TmpStr
        End If
        Return TmpRet
    End Function
    ''' <summary>
    ''' Takes the first GetLong bytes through MyMid from position 1, then trims them, so the result
    ''' can be shorter than GetLong bytes; a GetLong below 1 returns the whole trimmed string.
    ''' </summary>
    Public Function MyLeft( _
                           ByVal Str_Renamed As String, _
                            ByRef GetLong As Integer, _
                            Optional ByVal SrcEncoding As System.Text.Encoding = Nothing, _
                            Optional ByVal DstEncoding As System.Text.Encoding = Nothing _
                        ) As String
        If (IsNothing(SrcEncoding)) Then
            SrcEncoding = System.Text.Encoding.Unicode
        End If

        If (IsNothing(DstEncoding)) Then
            DstEncoding = System.Text.Encoding.Unicode
        End If

        MyLeft = MyMid(Str_Renamed, 1, GetLong, SrcEncoding, DstEncoding).Trim
    End Function
    ''' <summary>
    ''' Counts the bytes of vString in SrcEncoding, which is UTF-16 by default: "AB" gives 4, while
    ''' Nothing or "" gives 0 because UBound of an empty array is -1.
    ''' </summary>
    Public Function MyLen( _
                          ByVal vString As String, _
                          Optional ByVal SrcEncoding As System.Text.Encoding = Nothing _
                    ) As Integer


        If (IsNothing(SrcEncoding)) Then
            SrcEncoding = System.Text.Encoding.Unicode
        End If

        vString = vString & ""
        Dim TmpByte() As Byte = SrcEncoding.GetBytes(vString)
        MyLen = UBound(TmpByte) + 1 '  '计算新的字符串长度：

    End Function
    ''' <summary>
    ''' Chooses the unit in binary steps of 1024: 1023 gives "1023B", and 1536 gives 1536 / 1024 =
    ''' 1.5, formatted as "1.50KB". A negative size matches no case and returns an empty string.
    ''' </summary>
    Public Function SizeToStr(ByVal TmpVal As Long) As String
        '1023/1024
        'B KB MB GB
        Dim TmpRet As String = ""
        Dim SizeKB As Long = 1024, SizeMB As Long = SizeKB * 1024, SizeGB As Long = SizeMB * 1024, SizeTB As Long = SizeGB * 1024
        Select Case TmpVal
            Case 0 To SizeKB - 1
                Return TmpVal.ToString & "B"
            Case SizeKB To SizeMB - 1
                TmpRet = Format(TmpVal / SizeKB, "0.00KB")
            Case SizeMB To SizeGB - 1
                TmpRet = Format(TmpVal / SizeMB, "0.00MB")
            Case SizeGB To SizeTB - 1
                TmpRet = Format(TmpVal / SizeGB, "0.00GB")
            Case Is >= SizeTB
                TmpRet = Format(TmpVal / SizeTB, "0.00TB")
        End Select
        Return TmpRet
    End Function
End Class
