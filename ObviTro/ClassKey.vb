Imports System.Management
''' <summary>
''' Derives a table of accepted keys from the processor identifier and the string key SnKey, and
''' checks entered keys against it. Setting SnKey, CpuSn or CanUserKeyLen rebuilds the table through
''' MakeKey, so every entry always reflects the current three values.
''' </summary>
Public Class ClassKey

    Public InputBox As New FormInputKey '密碼輸入盒

    ''' <summary>
    ''' Separators stripped by DelChar, so "123 456-789" and "123456789" compare as the same key.
    ''' </summary>
    Private DelStr() As Char = {" "c, ","c, "_"c, "-"c}
    Public UserInSn As String = ""   'Sn使用者輸入格式化的結果

    Private _SnKey As String = ""  'Sn 加密的Key
    Public UserInKey As String = "" '使用者輸入的密經過格式化的結果
    Private _CanUserKeyLen As Integer = 20
    Private CanUserKey(19) As String
    Private _CpuSn As String = ""

    Public Sub New()
        Def()
    End Sub

    Public Sub New(ByVal TmpSnKey As String, Optional ByVal TmpCanUserKeyLen As Integer = 20)
        ' The SnKey setter already builds a table with the default length; Def runs afterwards so
        ' the final table uses the length stored below.
        SnKey = TmpSnKey
        ' A length below 1 falls back to 20.
        If TmpCanUserKeyLen < 1 Then TmpCanUserKeyLen = 20
        _CanUserKeyLen = TmpCanUserKeyLen
        Def()
    End Sub

    Private Sub Def()
        CpuSn = GetCpuID()
        MakeKey()
    End Sub


    ''' <summary>
    ''' Trims, then removes every separator character. For example " 12-34_5 " becomes "12345";
    ''' blank input becomes "".
    ''' </summary>
    Private Function DelChar(ByVal TmpStr As String) As String
        Dim Count As Integer = 0
        TmpStr = TmpStr.Trim
        If TmpStr.Length > 0 Then
            For Count = 0 To UBound(DelStr)
                Do
                    TmpStr = TmpStr.Replace(DelStr(Count), "")
                Loop While TmpStr.IndexOf(DelStr(Count)) >= 0
            Next
        Else
            TmpStr = ""
        End If

        Return TmpStr
    End Function

    Public Function UserInputSn(Optional ByVal TmpAboutFm As Form = Nothing) As DialogResult
        Dim TmpDiagReturn As DialogResult
        If Not IsNothing(TmpAboutFm) Then
            InputBox.SetAboutForm = TmpAboutFm
        End If

        TmpDiagReturn = InputBox.ShowDialog()
        If TmpDiagReturn = Windows.Forms.DialogResult.OK Then
            ' Only an OK result updates UserInSn; on cancel the earlier value is kept.
            UserInSn = DelChar(InputBox.TextBoxKey.Text.Trim())
        End If

        Return TmpDiagReturn

    End Function


    Public Property SnKey() As String
        Set(ByVal Value As String)
            _SnKey = Value
            MakeKey()

        End Set
        Get
            Return _SnKey
        End Get
    End Property


    Public Function UserInputKey(Optional ByVal TmpAboutFm As Form = Nothing) As DialogResult
        Dim TmpDiagReturn As DialogResult
        If Not IsNothing(TmpAboutFm) Then
            InputBox.SetAboutForm = TmpAboutFm
        End If
        ' Prefills the dialog with the processor identifier and the current key, each split into
        ' groups of three by ShowTypeText.
        InputBox.SetTextBoxSn = ShowTypeText(CpuSn, 3)
        InputBox.SetTextBoxKey = ShowTypeText(UserInKey, 3)


        TmpDiagReturn = InputBox.ShowDialog()
        If TmpDiagReturn = Windows.Forms.DialogResult.OK Then
            ' The stored key has separators removed but keeps its case; CheckKey uppercases it
            ' before comparing.
            UserInKey = DelChar(InputBox.TextBoxKey.Text.Trim())
        End If

        Return TmpDiagReturn

    End Function

    ' Key is OK return Index
    Public Function CheckKey() As Integer
        ' Returns the index of the matching table entry, or -1 for empty input or no match. It
        ' also overwrites UserInKey with its normalized form.
        Dim TmpReturn As Integer = -1
        UserInKey = UserInKey.Trim.ToUpper
        If UserInKey <> "" Then
            UserInKey = DelChar(UserInKey)
            TmpReturn = Array.IndexOf(CanUserKey, UserInKey)
        End If

        Return TmpReturn
    End Function

    ''' <summary>
    ''' Same lookup as CheckKey(), but for a given string, leaving UserInKey untouched.
    ''' </summary>
    Public Function CheckKey(ByVal TmpKey As String) As Integer
        Dim TmpReturn As Integer = -1
        TmpKey = TmpKey.Trim.ToUpper
        If TmpKey <> "" Then
            TmpKey = DelChar(TmpKey)
            TmpReturn = Array.IndexOf(CanUserKey, TmpKey)
        End If

        Return TmpReturn
    End Function

    Public Property CanUserKeyLen() As Integer
        Get
            Return _CanUserKeyLen
        End Get
        Set(ByVal Value As Integer)
            ' The setter stores the value as given; the constructor's fallback to 20 for values
            ' below 1 does not apply here.
            _CanUserKeyLen = Value
            MakeKey()

        End Set
    End Property

    ''' <summary>
    ''' Default property: an index outside the table returns "" rather than throwing.
    ''' </summary>
    Default Public ReadOnly Property GetKey(ByVal TmpIndex As Integer) As String
        Get
            If TmpIndex >= 0 AndAlso TmpIndex < CanUserKey.Length Then
                Return CanUserKey(TmpIndex)

            Else
                Return ""
            End If
        End Get
    End Property


    Private Sub MakeKey()
        Dim Count As Integer = 0
        Dim TmpKey As String = ""
        ' Ensures a processor identifier exists before any entry is built.
        If _CpuSn = "" Then
            _CpuSn = GetCpuID()
        End If

        _CpuSn = DelChar(_CpuSn)
        TmpKey = DelChar(_SnKey)
        ' Resizes the table to the current length, discarding the earlier entries.
        ReDim CanUserKey(0 To _CanUserKeyLen - 1)

        For Count = 0 To _CanUserKeyLen - 1
            CanUserKey(Count) = GetCanUserKey(Count, _CpuSn, TmpKey)

        Next
    End Sub

    Public Property CpuSn() As String
        Get
            Return _CpuSn
        End Get

        Set(ByVal Value As String)
            ' Uppercased and stripped so the key table does not depend on how the identifier was
            ' typed.
            Value = Value.Trim.ToUpper
            _CpuSn = DelChar(Value)
            MakeKey()

        End Set
    End Property

    Public Function GetCpuID() As String
        Dim moItem As ManagementObject
        Dim mcQuery As New SelectQuery("Win32_Processor")
        Dim moSearch As New ManagementObjectSearcher(mcQuery)
        Dim sCpuID As String = ""

        ' Queries WMI Win32_Processor; with several processors, the last non-null ProcessorId
        ' found is used.
        For Each moItem In moSearch.Get()
            If moItem("ProcessorId") IsNot Nothing Then
                sCpuID = moItem("ProcessorId").ToString()
            End If
        Next

        ' If no usable identifier is found, a fixed string is used so the key table can still be
        ' built.
        If sCpuID.Length < 2 Then
            sCpuID = "1234567890AB"
        End If

        Return sCpuID
    End Function


    ''' <summary>
    ''' Builds one key from the identifier's bytes, the table index and SnKey. The result is always
    ''' five three-digit groups, 15 digits in all, or "" when the identifier is blank.
    ''' </summary>
    Private Function GetCanUserKey(ByVal TmpIndex As Integer, ByVal TmpCpuSn As String, ByVal TmpType As String) As String
        Dim Count(0 To 4) As Long
        Dim Count2 As Integer
        Dim Count3 As Integer
        Dim TmpTypeVal As Long = 0
        Dim TmpStr As String = ""
        Dim TmpReturn As String = ""
        Dim TmpB() As Byte

        Count(0) = 0
        Count(1) = 0
        Count(2) = 0
        Count(3) = 0
        Count(4) = 0

        If TmpCpuSn.Trim <> "" Then
            TmpTypeVal = 0

            If TmpType.Trim <> "" Then
                TmpB = System.Text.Encoding.ASCII.GetBytes(TmpType.Trim)

                For Count2 = 0 To TmpB.Length - 1
                    ' Sums the ASCII codes of SnKey and keeps at most the first three decimal
                    ' digits; "AB" gives 65+66 = 131, and a sum of 1234 gives 123. An empty SnKey
                    ' leaves 0, which becomes 1 below.
                    TmpTypeVal += TmpB(Count2)
                Next

                TmpTypeVal = CLng(Val(Left(TmpTypeVal.ToString.Trim, 3)))
            End If

            If TmpTypeVal <= 0 Then TmpTypeVal = 1

            ' Made 1-based so index 0 still changes the result; Xor 0 and multiply by 0 would not.
            TmpIndex += 1
            TmpB = System.Text.Encoding.ASCII.GetBytes(TmpCpuSn.Trim)
            Count3 = 0

            For Count2 = 0 To TmpB.Length - 1
                ' Bytes go round-robin into five accumulators, each keeping only its first three
                ' digits. For index 1 and a first byte of 49: 49 Xor 1 = 48, and 48 * 1 = 48 stays
                ' 48.
                Count(Count3) += TmpB(Count2) Xor TmpIndex
                Count(Count3) = CLng(Val(Left((Count(Count3) * TmpIndex).ToString.Trim, 3)))

                Count3 += 1
                If Count3 > 4 Then Count3 = 0


            Next

            For Count2 = 0 To 4
                ' With an accumulator of 48 and a SnKey value of 131: 48 * 131 = 6288, and 6288
                ' Xor 131 = 6163. That keeps "616", and smaller values are zero-padded, for
                ' example 7 becomes "007".
                Count(Count2) = (Count(Count2) * TmpTypeVal) Xor TmpTypeVal
                TmpReturn &= Format(Val(Left(Count(Count2).ToString.Trim, 3)), "000")

            Next

        End If

        Return TmpReturn

    End Function

    ''' <summary>
    ''' Splits text into space-separated groups of TypeLen characters; "1234567" with 3 gives "123
    ''' 456 7". Blank input returns "".
    ''' </summary>
    Public Function ShowTypeText(ByVal Tmp As String, Optional ByVal TypeLen As Integer = 3) As String
        Dim Count As Integer
        Dim TmpStr As String = ""

        Tmp = Tmp.Trim & ""

        If Tmp = "" Then
            Return ""
        End If

        For Count = 1 To Tmp.Length Step TypeLen
            TmpStr &= Mid(Tmp, Count, TypeLen) & " "

        Next

        Return TmpStr.Trim
    End Function

End Class
