''' <summary>
''' Classifies a string as empty, wide-character, single-byte or mixed, and derives an index number
''' from it. Setting Text runs GetStringType, which fills the shared SplitStr, SplitStrType and
''' SplitStrUbound arrays with runs of one character class. GetNdx then reads StrType and those
''' arrays through GetStrNdx, so Text must be set first. In the mixed case GetStrNdx rewrites
''' SplitStr entries in place.
''' </summary>
Public Class ClassStringType
    Enum MyStringType
        StrIsNull = 0
        StrIsCh = 1
        StrIsEn = 2
        StrIsChEn = 3
    End Enum
    Private _Text As String = ""
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
            ' For an empty value the type becomes StrIsNull, but the split arrays keep their
            ' previous contents.
            StrType = GetStringType(_Text)
        End Set
    End Property
    Public StrType As MyStringType = MyStringType.StrIsNull
    Public SplitStr() As String '' 含有中、英文字符串  当前只对英文进行处理
    Public SplitStrType() As MyStringType  ''//存储英文或中文
    Public SplitStrUbound As Integer = -1  '' 数组长度
    Public ReadOnly Property GetNdx(Optional ByVal TmpStr As String = Nothing) As Integer
        Get
            Dim MyndX As Integer = 0
            ' With no argument the index comes from the current Text. A blank argument returns 0
            ' and leaves Text unchanged.
            If Not IsNothing(TmpStr) Then
                TmpStr = TmpStr.Trim
                If TmpStr <> "" Then
                    Text = TmpStr
                    MyndX = Me.GetStrNdx
                End If
            Else
                MyndX = Me.GetStrNdx
            End If
            Return MyndX
        End Get
    End Property
    Private Function GetStrNdx() As Integer
        Dim MyndX As Integer = 0
        Select Case StrType
            Case MyStringType.StrIsCh ''中文
                ' Counts characters with spaces removed, so two wide characters separated by a
                ' space give 2.
                MyndX = _Text.Replace(" ", "").Length
            Case MyStringType.StrIsEn '' 英文
                ' Gives the alphabet position of the upper-cased first character, e.g. "apple"
                ' gives 65 - 64 = 1 and "Zoo" gives 26. A non-letter such as "1" gives 49 - 64 =
                ' -15.
                Dim m As Integer = AscW(_Text.Substring(0, 1).ToUpper) - 64
                MyndX = m
            Case MyStringType.StrIsChEn ''混合
                MyndX = 0
                Dim Tmp1 As String() '' 将中文分隔开，取出英文部份，然后分解英文位置
                ' Each wide run adds its trimmed length. Each single-byte run is reduced to
                ' letters and adds its word count, e.g. "ab cd" followed by two wide characters
                ' gives 2 + 2 = 4.
                For i As Integer = 0 To SplitStrUbound
                    If SplitStrType(i) = MyStringType.StrIsCh Then
                        MyndX += SplitStr(i).Trim.Length
                    Else
                        SplitStr(i) = EraseSymBol(SplitStr(i)).Trim
                        If SplitStr(i) <> "" Then
                            Tmp1 = SplitStr(i).Split(" ")
                            MyndX += Tmp1.Length
                        End If
                    End If
                Next

        End Select
        Return MyndX
    End Function
    Public Sub New()
    End Sub
    Public Function GetStringType(ByVal TmpStr As String) As MyStringType
        Dim LastStringType As MyStringType
        Dim RetStringType As MyStringType = MyStringType.StrIsNull
        Dim HaveEn As Boolean = False
        Dim HaveCh As Boolean = False

        If TmpStr <> "" Then
            Dim vByte() As Byte
            Dim i As Integer
            Dim j As Integer
            Dim vstr As String
            Dim vByte1(1) As Byte
            Dim tmpStringType As MyStringType
            vByte = System.Text.Encoding.Unicode.GetBytes(TmpStr)
            vstr = ""
            SplitStrUbound = -1
            j = vByte.Length - 1
            ' Walks the UTF-16 bytes two at a time, low byte first. A unit whose high byte is 0
            ' (U+0000 to U+00FF) counts as single-byte; anything else counts as wide.
            For i = 0 To j Step 2
                vByte1(0) = vByte(i)
                vByte1(1) = vByte(i + 1)
                ' A space resets LastStringType, so the next character starts a new run even if
                ' its class is unchanged. The spaces themselves are skipped and not stored, except
                ' a space in the last unit, which stops the loop and is appended.
                If vByte1(0) = 32 AndAlso vByte1(1) = 0 Then
                    LastStringType = MyStringType.StrIsNull
                    While vByte1(0) = 32 AndAlso vByte1(1) = 0 AndAlso i < j - 1
                        i += 2
                        vByte1(0) = vByte(i)
                        vByte1(1) = vByte(i + 1)
                    End While
                End If
                If vByte1(1) = 0 Then
                    tmpStringType = MyStringType.StrIsEn
                    HaveEn = True
                Else
                    tmpStringType = MyStringType.StrIsCh
                    HaveCh = True
                End If
                ' LastStringType starts as StrIsNull, so the first character always opens a run.
                ' "ab cd" yields the runs "ab" and "cd".
                If tmpStringType <> LastStringType Then
                    SplitStrUbound += 1
                    ReDim Preserve SplitStr(SplitStrUbound)
                    ReDim Preserve SplitStrType(SplitStrUbound)
                    SplitStrType(SplitStrUbound) = tmpStringType
                    SplitStr(SplitStrUbound) = ""
                    LastStringType = tmpStringType
                End If
                vstr = System.Text.Encoding.Unicode.GetChars(vByte1)
                SplitStr(SplitStrUbound) &= vstr
            Next
            If HaveEn AndAlso HaveCh Then
                RetStringType = MyStringType.StrIsChEn
            ElseIf HaveEn Then
                RetStringType = MyStringType.StrIsEn
            ElseIf HaveCh Then
                RetStringType = MyStringType.StrIsCh
            End If
        End If
        Return RetStringType
    End Function
    Public Function EraseSymBol(ByVal TmpStr As String) As String
        Dim Tmp As String = TmpStr
        Tmp = Tmp.Trim
        If Tmp <> "" Then
            ' Turns every non-letter into a space, then collapses runs of spaces, so "a1b" becomes
            ' "a b". A leading or trailing space can remain, which is why the caller trims.
            Tmp = System.Text.RegularExpressions.Regex.Replace(Tmp, "[^a-zA-Z ]", " ")
            Tmp = System.Text.RegularExpressions.Regex.Replace(Tmp, "  *", " ")
        End If
        Return Tmp
    End Function
    Public Function EraseNumberSymBol(ByVal TmpStr As String) As String
        Dim Tmp As String = TmpStr
        Tmp = Tmp.Trim
        If Tmp <> "" Then
            ' Trims, then removes digits only and keeps all other symbols.
            Tmp = System.Text.RegularExpressions.Regex.Replace(Tmp, "[0-9]", "")
        End If
        Return Tmp
    End Function
End Class
