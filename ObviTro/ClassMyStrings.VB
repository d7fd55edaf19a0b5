Public Class ClassMyStrings
    Public Japan_F As String = ""  '台版全角字集
    Public Japan_30 As String = ""  '日文(夕)半角字集
    Public StrTypeData As ClassStringTypeData = New ClassStringTypeData
    Public Sub New()

    End Sub
    Public Sub New(ByVal TmpChangeF0to30Path As String)
        Dim TmpFileReader As System.IO.StreamReader = Nothing
        If System.IO.File.Exists(TmpChangeF0to30Path & "Japan_F.txt") Then
            TmpFileReader = New System.IO.StreamReader(TmpChangeF0to30Path & "Japan_F.txt", System.Text.Encoding.Unicode)
            Japan_F = TmpFileReader.ReadToEnd
            TmpFileReader.Close()
        End If

        If System.IO.File.Exists(TmpChangeF0to30Path & "Japan_30.txt") Then
            TmpFileReader = New System.IO.StreamReader(TmpChangeF0to30Path & "Japan_30.txt", System.Text.Encoding.Unicode)
            Japan_30 = TmpFileReader.ReadToEnd
            TmpFileReader.Close()
        End If
    End Sub
    Public Function GenderStrToVal(ByVal TmpGender As String) As Integer
        '1 = 男 (Male Gender)
        '2 = 女 (Female Gender)
        '3 = 團體 (Group Gender)
        '0 = 未知
        Dim TmpGenderInt As Integer = 0

        TmpGender = (TmpGender & "").Trim.ToUpper
        If TmpGender <> "" Then
            TmpGender = TmpGender.Substring(0, 1)
            Select Case TmpGender
                Case "M", "男"
                    TmpGenderInt = 1
                Case "F", "女"
                    TmpGenderInt = 2
                Case "C", "團", "合", "組"
                    TmpGenderInt = 3
                Case Else
                    TmpGenderInt = 0
            End Select
        End If
        Return TmpGenderInt
    End Function
    Public Function ChangeJapanChar30toF0(ByVal TmpStr As String) As String
        Dim TmpResult As String = ""
        Dim TmpStrv As String = ""
        If TmpStr = "" Then Return TmpResult
        Dim i As Integer
        Dim k As Integer
        For i = 0 To TmpStr.Length - 1
            TmpStrv = TmpStr.Substring(i, 1)
            k = Japan_30.IndexOf(TmpStrv)
            If k >= 0 Then
                TmpResult &= Japan_F.Substring(k, 1)
            Else
                TmpResult &= TmpStrv
            End If
        Next
        Return TmpResult
    End Function

    Public Function ReplaceJapanChar30toF0(ByVal TmpStr As String) As String
        Dim TmpMaxIndex As Integer = Japan_F.Length - 1
        Dim i As Integer
        Dim TmpSBuilder As New System.Text.StringBuilder(TmpStr)
        For i = 0 To TmpMaxIndex
            TmpSBuilder.Replace(Japan_30.Substring(i, 1), Japan_F.Substring(i, 1))
        Next
        Return TmpSBuilder.ToString
    End Function

    Public Function ChangeJapanCharF0to30(ByVal TmpStr As String) As String
        Dim TmpResult As String = ""
        Dim TmpStrv As String = ""
        If TmpStr = "" Then Return TmpResult
        Dim i As Integer
        Dim k As Integer
        For i = 0 To TmpStr.Length - 1
            TmpStrv = TmpStr.Substring(i, 1)
            k = Japan_F.IndexOf(TmpStrv)
            If k >= 0 Then
                TmpResult &= Japan_30.Substring(k, 1)
            Else
                TmpResult &= TmpStrv
            End If
        Next
        Return TmpResult
    End Function
    Public Function ReplaceJapanCharF0to30(ByVal TmpStr As String) As String
        Dim TmpMaxIndex As Integer = Japan_F.Length - 1
        Dim i As Integer
        Dim TmpSBuilder As New System.Text.StringBuilder(TmpStr)
        For i = 0 To TmpMaxIndex
            TmpSBuilder.Replace(Japan_F.Substring(i, 1), Japan_30.Substring(i, 1))
        Next
        Return TmpSBuilder.ToString
    End Function

    Public ReadOnly Property IsNumber(ByVal TmpStr As String) As Boolean
        Get
            Dim TmpResult As Boolean = True
            Dim i As Integer
            Dim k As Integer

            If IsNothing(TmpStr) Then TmpStr = ""

            If TmpStr <> "" Then
                For i = 0 To TmpStr.Length - 1
                    k = AscW(TmpStr.Substring(i, 1))
                    If k < 48 OrElse k > 57 Then
                        TmpResult = False
                        Exit For
                    End If
                Next
            Else
                TmpResult = False
            End If
            Return TmpResult
        End Get
    End Property

    Public Function AddNumeric(ByVal TmpStr As String, Optional ByVal IsNoNumericToAdd As Boolean = False) As String
        If TmpStr.Trim.Length > 0 Then

            Dim i As Integer
            Dim TmpStr1 As String
            Dim TmpInt As Integer
            Dim TmpStr2 As String
            Dim TmpNdx As Integer

            For i = TmpStr.Length - 1 To 0 Step -1
                If Not IsNumeric(TmpStr.Substring(i, 1)) Then
                    Exit For
                End If
            Next
            If i = TmpStr.Length - 1 Then
                If IsNoNumericToAdd Then
                    Return TmpStr & "1"
                Else
                    Return TmpStr
                End If
            Else
                i += 1
                TmpStr1 = TmpStr.Substring(0, i)
                TmpInt = TmpStr.Length - TmpStr1.Length
                TmpNdx = CInt(Val(TmpStr.Substring(i, TmpInt)))
                TmpNdx += 1
                TmpStr2 = TmpNdx.ToString.Trim
                TmpStr2 = TmpStr2.PadLeft(TmpInt, CChar("0"))
                Return TmpStr1 & TmpStr2
            End If
        Else
            Return TmpStr
        End If
    End Function

    Public Function AddNumeric(ByVal TmpStr As String, ByVal TmpVal As Integer) As String
        If TmpStr.Trim.Length > 0 AndAlso TmpVal > 0 Then
            Dim i As Integer
            Dim TmpStr1 As String
            Dim TmpInt As Integer
            Dim TmpStr2 As String
            Dim TmpNdx As Integer

            For i = TmpStr.Length - 1 To 0 Step -1
                If Not IsNumeric(TmpStr.Substring(i, 1)) Then
                    Exit For
                End If
            Next

            If i = TmpStr.Length - 1 Then
                Return TmpStr
            Else
                i += 1
                TmpStr1 = TmpStr.Substring(0, i)
                TmpInt = TmpStr.Length - TmpStr1.Length
                TmpNdx = CInt(Val(TmpStr.Substring(i, TmpInt)))
                TmpNdx += TmpVal
                TmpStr2 = TmpNdx.ToString.Trim
                TmpStr2 = TmpStr2.PadLeft(TmpInt, CChar("0"))
                Return TmpStr1 & TmpStr2
            End If

        Else
            Return TmpStr
        End If
    End Function

    Public Function SplitStr(ByVal TmpStr As String,
                             ByVal TmpSp As String,
                             Optional ByVal TmpIsSplitAll As Boolean = False) As String()
        'Ex:傳回一個字串陣列, 該陣列為原始TmpStr以TmpSp規格拆開的字串.

        Dim TmpSplitStr(0) As String
        TmpSplitStr(0) = TmpStr
        If TmpStr.Length < TmpSp.Length OrElse TmpSp = "" Then

            Return TmpSplitStr
        End If

        If TmpStr.Length = TmpSp.Length Then
            ReDim TmpSplitStr(1)
            TmpSplitStr(0) = ""
            TmpSplitStr(1) = ""
            Return TmpSplitStr
        End If

        If TmpIsSplitAll Then
            TmpSplitStr = Split(TmpStr, TmpSp, , CompareMethod.Binary)
        Else
            Dim TmpStr1 As String = TmpStr.ToUpper
            TmpSp = TmpSp.ToUpper
            Dim i As Integer = TmpStr1.IndexOf(TmpSp)

            If i > -1 Then
                ReDim TmpSplitStr(1)
                If i = 0 Then
                    TmpSplitStr(0) = ""
                    TmpSplitStr(1) = TmpStr.Substring(TmpSp.Length)
                ElseIf i = TmpStr.Length - TmpSp.Length Then
                    TmpSplitStr(0) = TmpStr.Substring(0, i)
                    TmpSplitStr(1) = ""
                Else
                    TmpSplitStr(0) = TmpStr.Substring(0, i)
                    TmpSplitStr(1) = TmpStr.Substring(i + TmpSp.Length)
                End If
            End If
        End If

        Return TmpSplitStr
    End Function

    Public Function IndexStrToArrayInteger(ByVal TmpIndexStr As String,
                                           ByVal TmpSplitChar As String) As Integer()
        '傳入字串和分隔符號,傳回數字陣列.字串裡面應該只有阿拉伯數字和分隔符號
        Dim TmpSplitInt() As Integer = Nothing

        TmpIndexStr = TmpIndexStr.Trim
        TmpSplitChar = TmpSplitChar.Trim

        If TmpIndexStr = "" OrElse TmpSplitChar = "" Then Exit Function

        Dim TmpIndexStrs() As String
        Dim i As Integer

        If TmpIndexStr.Length > 0 Then
            TmpIndexStrs = TmpIndexStr.Split(CChar(TmpSplitChar))

            If TmpIndexStrs.Length > 0 Then
                ReDim TmpSplitInt(TmpIndexStrs.Length - 1)
                i = 0
                For i = 0 To TmpIndexStrs.Length - 1
                    TmpIndexStrs(i) = TmpIndexStrs(i).Trim
                    If TmpIndexStrs(i) <> "" Then
                        TmpSplitInt(i) = CInt(Val(TmpIndexStrs(i)))
                    Else
                        TmpSplitInt = Nothing
                        Exit Function
                    End If
                Next
            End If
        End If

        Return TmpSplitInt

    End Function


    Public Function MyMid(ByVal vString As String,
                          ByVal iStart As Integer,
                          Optional ByVal iLength As Integer = 0,
                          Optional ByVal SrcEncoding As System.Text.Encoding = Nothing,
                          Optional ByVal DstEncoding As System.Text.Encoding = Nothing) As String
        vString = vString & ""
        Dim MyEncoding As System.Text.Encoding
        If IsNothing(SrcEncoding) Then
            MyEncoding = System.Text.Encoding.Unicode 'PC_Server使用Unicode
        Else
            MyEncoding = SrcEncoding
        End If

        Dim MyEncoding1 As System.Text.Encoding
        If IsNothing(DstEncoding) Then
            MyEncoding1 = System.Text.Encoding.Unicode 'PC_Server使用Unicode
        Else
            MyEncoding1 = DstEncoding
        End If

        Dim SrcBytes As Byte()
        Dim UpperBound As Integer
        Dim TempBytes As Byte()
        Dim OBJStr As String
        SrcBytes = MyEncoding.GetBytes(vString)
        SrcBytes = System.Text.Encoding.Convert(MyEncoding, MyEncoding1, SrcBytes)
        UpperBound = UBound(SrcBytes)

        If iLength < 1 Then
            iLength = (UpperBound + 1) - iStart + 1
        ElseIf ((iStart + iLength) - 1) >= (UpperBound + 1) Then
            iLength = (UpperBound + 1) - iStart + 1
        End If

        If iLength < 1 Then
            Return ""
        Else
            ReDim TempBytes(iLength - 1)
            Array.Copy(SrcBytes, iStart - 1, TempBytes, 0, iLength)
            OBJStr = MyEncoding1.GetString(TempBytes)
        End If

        Return OBJStr
    End Function


    Public Function MyLeft(ByVal Str_Renamed As String,
                           ByRef GetLong As Integer,
                           Optional ByVal SrcEncoding As System.Text.Encoding = Nothing,
                           Optional ByVal DstEncoding As System.Text.Encoding = Nothing) As String
        Dim result As String
        If IsNothing(SrcEncoding) Then
            SrcEncoding = System.Text.Encoding.Unicode 'PC_Server使用Unicode
        End If


        If IsNothing(DstEncoding) Then
            DstEncoding = System.Text.Encoding.Unicode 'PC_Server使用Unicode
        End If

        result = MyMid(Str_Renamed, 1, GetLong, SrcEncoding, DstEncoding).Trim

        Return result
    End Function


    Public Function MyLen(ByVal vString As String,
                          Optional ByVal SrcEncoding As System.Text.Encoding = Nothing) As Integer
        If IsNothing(SrcEncoding) Then
            SrcEncoding = System.Text.Encoding.Unicode
        End If
        vString = vString & ""
        Dim SrcBytes As Byte()
        Dim UpperBound As Integer
        SrcBytes = SrcEncoding.GetBytes(vString)
        UpperBound = UBound(SrcBytes)
        Return UpperBound + 1
    End Function


    Public Function SizeToStr(ByVal TmpVal As Long) As String
        Dim TmpSBuilder As String = ""
        Dim KB As Long = 1024
        Dim MB As Long = KB * 1024
        Dim GB As Long = MB * 1024
        Dim TB As Long = GB * 1024

        Select Case TmpVal
            Case 0 To KB - 1
                Return TmpVal.ToString & "B"
            Case KB To MB - 1
                TmpSBuilder = Format((TmpVal / KB), "0.00KB")
            Case MB To GB - 1
                TmpSBuilder = Format((TmpVal / MB), "0.00MB")
            Case GB To TB - 1
                TmpSBuilder = Format((TmpVal / GB), "0.00GB")
            Case Is >= TB
                TmpSBuilder = Format((TmpVal / TB), "0.00TB")
        End Select

        Return TmpSBuilder
    End Function
End Class
Public Class ClassStringTypeData
    Public StrType As MyStringType = MyStringType.StrIsNull
    Public SplitStr() As String  '字串由MyStringType拆開
    Public SplitStrType() As MyStringType '對應到SplitStr之內容類別
    Public SplitStrUbound As Integer = -1 'Array: SplitStr及SplitStrType的索引值
    Public Enum MyStringType
        StrIsNull = 0 '空白
        StrIsCh = 1 '全中文字串
        StrIsEn = 2 '全英文字串
        StrIsChEn = 3 '中英文混合字串
    End Enum
    Private _Text As String = ""  '字串內容
    Public Property Text As String
        Get
            Return Me._Text
        End Get
        Set(value As String)
            Me._Text = value
            StrType = GetStringType(_Text) '設定值時把字串之屬性算好
        End Set
    End Property
    ''' <summary>
    ''' Get Index of String/文字的索引值(和文字的長度有點不一樣)
    ''' TmpStr as String - 要傳入求索引值的文字
    ''' </summary>
    ''' <param name="TmpStr"></param>
    ''' <value>索引值</value>
    ''' <returns>Index of Str(and not the length of str )</returns>
    ''' <remarks>
    ''' 全中文字串:回傳長度
    ''' 全英文字串:回傳第一個字母的序號(A=1)
    ''' 中英文混合字串:中文字數加上英文單字數
    ''' 其它情況:回傳0</remarks>
    Public ReadOnly Property GetNdx(Optional ByVal TmpStr As String = Nothing) As Integer
        Get
            Dim TmpNdx As Integer = 0
            If Not IsNothing(TmpStr) Then
                TmpStr = TmpStr.Trim
                If TmpStr <> "" Then
                    Text = TmpStr
                    TmpNdx = GetStrNdx()
                End If
            Else
                TmpNdx = GetStrNdx()
            End If
            Return TmpNdx
        End Get
    End Property
    ''' <summary>
    ''' Get Index of String/文字的索引值(和文字的長度有點不一樣)
    ''' 回傳目前Text文字的索引值
    ''' </summary>
    ''' <returns>Index of Str(and not the length of str )</returns>
    ''' <remarks>中英文混合字串: 中文部份以字數計算, 英文部份去掉符號後以空白分隔的單字數計算</remarks>
    Private Function GetStrNdx() As Integer
        Dim TmpStrNo As Integer = 0
        Dim i As Integer
        Dim TmpStr() As String
        Select Case StrType
            Case MyStringType.StrIsCh
                TmpStrNo = _Text.Length
            Case MyStringType.StrIsEn
                TmpStrNo = AscW(_Text.Substring(0, 1).ToUpper) - 64
            Case MyStringType.StrIsChEn
                TmpStrNo = 0
                For i = 0 To SplitStrUbound
                    If SplitStrType(i) = MyStringType.StrIsCh Then
                        TmpStrNo += SplitStr(i).Trim.Length
                    Else
                        SplitStr(i) = EraseSymBol(SplitStr(i)).Trim
                        If SplitStr(i) <> "" Then
                            TmpStr = SplitStr(i).Split(CChar(" "))
                            TmpStrNo += TmpStr.Length
                        End If
                    End If
                Next
        End Select

        Return TmpStrNo
    End Function
    Public Function GetStringType(ByVal TmpStr As String) As MyStringType
        Dim TmpStrType As MyStringType = MyStringType.StrIsNull
        Dim TmpIsChineseCh As Boolean = False
        Dim TmpIsEnglishCh As Boolean = False

        If TmpStr <> "" Then
            Dim TmpBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(TmpStr) '要計算的字串,在記憶體(RAM)中長度=2 * Len()字串長度
            Dim TmpBytes2(1) As Byte '暫存2個位元組
            Dim CHA_Str As String = ""

            SplitStrUbound = -1  '重設SplitStr及SplitStrType的索引值
            For i As Integer = 0 To TmpBytes.Length - 1 Step 2
                TmpBytes2(0) = TmpBytes(i) '字串的off_Set 0 Byte
                TmpBytes2(1) = TmpBytes(i + 1) '字串的off_Set 1 Byte
                Do While TmpBytes2(0) = 32 AndAlso TmpBytes2(1) = 0 '空白鍵 VBK_Space
                    TmpStrType = MyStringType.StrIsNull
                    i += 2
                    TmpBytes2(0) = TmpBytes(i)
                    TmpBytes2(1) = TmpBytes(i + 1)
                Loop
                Dim CHARType As MyStringType
                If TmpBytes2(1) = 0 Then '高位元組為0: 英文字元
                    CHARType = MyStringType.StrIsEn
                    TmpIsEnglishCh = True
                Else
                    CHARType = MyStringType.StrIsCh
                    TmpIsChineseCh = True
                End If

                If TmpStrType <> CHARType Then
                    SplitStrUbound += 1
                    ReDim Preserve SplitStr(SplitStrUbound)
                    ReDim Preserve SplitStrType(SplitStrUbound)
                    SplitStrType(SplitStrUbound) = CHARType
                    SplitStr(SplitStrUbound) = ""
                    TmpStrType = CHARType
                End If

                CHA_Str = New String(System.Text.Encoding.Unicode.GetChars(TmpBytes2))

                SplitStr(SplitStrUbound) &= CHA_Str '合併文字
            Next

            If TmpIsChineseCh AndAlso TmpIsEnglishCh Then
                Return MyStringType.StrIsChEn
            ElseIf TmpIsEnglishCh Then
                Return (MyStringType.StrIsEn)
            ElseIf TmpIsChineseCh Then
                Return (MyStringType.StrIsCh)
            End If
        End If
        Return MyStringType.StrIsNull
    End Function
    ''' <summary> 
    ''' 傳回只有英文及空白的字串
    ''' </summary> 
    ''' <param name="TmpStr">傳入一個字串</param> 
    Public Function EraseSymBol(ByVal TmpStr As String) As String
        Dim tmp As String = TmpStr
        tmp = tmp.Trim
        If tmp <> "" Then
            tmp = System.Text.RegularExpressions.Regex.Replace(tmp, "[^a-zA-Z ]", " ")
            tmp = System.Text.RegularExpressions.Regex.Replace(tmp, "  *", " ")
        End If
        Return tmp
    End Function
End Class
Public Class ClassMyTime
    Public Sub Delay(ByVal TmpDelayTimer As Double, Optional ByVal TmpIsDoEvents As Boolean = True)
        If TmpIsDoEvents Then
            Delay1(TmpDelayTimer)
        Else
            Delay2(TmpDelayTimer)
        End If
    End Sub
    Private Sub Delay1(ByVal TmpDelayTimer As Double)
        'TmpDelayTimer:  Milliseconds (1/1000秒)
        Dim TmpOldTime As Date = Date.Now
        Dim TmpNewTime As TimeSpan = Date.Now.Subtract(TmpOldTime)
        Do While TmpNewTime.TotalMilliseconds < TmpDelayTimer
            TmpNewTime = Date.Now.Subtract(TmpOldTime)
            My.Application.DoEvents()
        Loop
    End Sub
    Private Sub Delay2(ByVal TmpDelayTimer As Double)
        'TmpDelayTimer:  Milliseconds (1/1000秒)
        Dim TmpOldTime As Date = Date.Now
        Dim TmpNewTime As TimeSpan = Date.Now.Subtract(TmpOldTime)
        Do While TmpNewTime.TotalMilliseconds < TmpDelayTimer
            TmpNewTime = Date.Now.Subtract(TmpOldTime)
        Loop
    End Sub
End Class
