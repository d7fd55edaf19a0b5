Imports System.Management

Public Class ClassKey
    Public InputBox As New FormInputKey
    ''' <summary>
    ''' Separator characters that DelChar strips, so serials and keys can be typed in groups.
    ''' </summary>
    Private DelStr() As Char = {" "c, ","c, "_"c, "-"c}
    Public UserInSn As String = ""


    Private _SnKey As String = "" '約定
    Public UserInKey As String = ""

    Private _CanUserKeyLen As Integer = 20

    ''' <summary>
    ''' Table of accepted keys, rebuilt by MakeKey whenever SnKey, CanUserKeyLen or CpuSn changes.
    ''' </summary>
    Private CanUserKey(19) As String
    Private _CpuSn As String = ""

    Public Sub New()
        Def()
    End Sub

    ''' <summary>
    ''' The SnKey assignment runs MakeKey before _CanUserKeyLen is set, and Def then rebuilds the
    ''' table with the requested length; lengths below 1 become 20.
    ''' </summary>
    Public Sub New(ByVal TmpSnKey As String, Optional ByVal TmpCanUserKeyLen As Integer = 20)
        SnKey = TmpSnKey
        If TmpCanUserKeyLen < 1 Then
            TmpCanUserKeyLen = 20
        End If
        _CanUserKeyLen = TmpCanUserKeyLen

        Def()
    End Sub

    ''' <summary>
    ''' The CpuSn setter upper-cases and strips the processor ID and then runs MakeKey, so the key
    ''' table is ready when construction ends.
    ''' </summary>
    Private Sub Def()
        CpuSn = GetCpuID()
        MakeKey()
    End Sub


    ''' <summary>
    ''' Trims, then removes every separator listed in DelStr. Example: " 12-3_4 " becomes "1234".
    ''' </summary>
    Private Function DelChar(ByVal TmpStr As String) As String
        Dim TmpI As Integer = 0
        TmpStr = TmpStr.Trim
        If TmpStr.Length > 0 Then
            For TmpI = 0 To UBound(DelStr)
                Do
                    TmpStr = TmpStr.Replace(DelStr(TmpI), "")
                Loop Until TmpStr.IndexOf(DelStr(TmpI)) < 0
            Next
        Else
            TmpStr = ""
        End If
        Return TmpStr
    End Function


    ''' <summary>
    ''' UserInSn is updated only when the dialog closes with OK; otherwise it keeps its earlier
    ''' value.
    ''' </summary>
    Public Function UserInputSn(Optional ByVal TmpAboutFm As Form = Nothing) As System.Windows.Forms.DialogResult
        If IsNothing(TmpAboutFm) = False Then
            InputBox.SetAboutForm = TmpAboutFm
        End If
        UserInputSn = InputBox.ShowDialog()
        If UserInputSn = Windows.Forms.DialogResult.OK Then
            UserInSn = DelChar(InputBox.TextBoxKey.Text.Trim) '移除空白
        End If
    End Function

    Public Property SnKey() As String
        Set(ByVal TmpValue As String)
            _SnKey = TmpValue
            MakeKey()
        End Set
        Get
            Return _SnKey
        End Get
    End Property

    Public Function UserInputKey(Optional ByVal TmpAboutFm As Form = Nothing) As System.Windows.Forms.DialogResult
        If IsNothing(TmpAboutFm) = False Then
            InputBox.SetAboutForm = TmpAboutFm
        End If
        ' Shows the serial and the current key in groups of three through ShowTypeText; DelChar
        ' strips the spaces again when the key is read back.
        InputBox.SetTextBoxSn = ShowTypeText(CpuSn, 3)
        InputBox.SetTextBoxKey = ShowTypeText(UserInKey, 3)
        UserInputKey = InputBox.ShowDialog()
        If UserInputKey = Windows.Forms.DialogResult.OK Then
            UserInKey = DelChar(InputBox.TextBoxKey.Text.Trim) '移除空白
        End If
    End Function

    ''' <summary>
    ''' Returns the index of the matching entry in CanUserKey, or -1 when the key is blank or
    ''' unknown. It also stores the normalised form back into UserInKey.
    ''' </summary>
    Public Function CheckKey() As Integer
        CheckKey = -1
        UserInKey = UserInKey.Trim.ToUpper
        If UserInKey <> "" Then
            UserInKey = DelChar(UserInKey)
            CheckKey = System.Array.IndexOf(CanUserKey, UserInKey)
        End If
    End Function


    Public Function CheckKey(ByVal TmpKey As String) As Integer
        CheckKey = -1
        TmpKey = TmpKey.Trim.ToUpper
        If TmpKey <> "" Then
            TmpKey = DelChar(TmpKey)
            CheckKey = System.Array.IndexOf(CanUserKey, TmpKey)
        End If
    End Function

    ''' <summary>
    ''' Each change regenerates the key table; this setter does not apply the constructor's fallback
    ''' for values below 1.
    ''' </summary>
    Public Property CanUserKeyLen() As Integer
        Set(ByVal TmpValue As Integer)
            _CanUserKeyLen = TmpValue
            MakeKey()
        End Set
        Get
            Return _CanUserKeyLen
        End Get
    End Property


    ''' <summary>
    ''' Out-of-range indexes return "" instead of throwing.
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
        Dim i As Integer = 0
        If _CpuSn = "" Then
            _CpuSn = GetCpuID()
        End If

        _CpuSn = DelChar(_CpuSn)
        ' This local variable hides the SnKey property, so the stripped string is used only inside
        ' this method.
        Dim SnKey As String = DelChar(_SnKey)
        ReDim CanUserKey(_CanUserKeyLen - 1)
        For i = 0 To _CanUserKeyLen - 1
            CanUserKey(i) = GetCanUserKey(i, _CpuSn, SnKey)
        Next
    End Sub

    Public Property CpuSn() As String
        Set(ByVal TmpValue As String)
            TmpValue = TmpValue.Trim.ToUpper
            _CpuSn = DelChar(TmpValue)
            MakeKey()
        End Set
        Get
            Return _CpuSn
        End Get
    End Property

    ''' <summary>
    ''' Reads ProcessorId through WMI; with several processors the last non-null value wins. A
    ''' result shorter than two characters is replaced by a fixed fallback string, so a key table
    ''' can still be built.
    ''' </summary>
    Public Function GetCpuID() As String
        Dim TmpQuery As New SelectQuery("Win32_Processor")
        Dim TmpSearcher As New ManagementObjectSearcher(TmpQuery)
        Dim TmpResult As String = ""
        For Each mo As ManagementObject In TmpSearcher.Get()
            If mo("ProcessorId") IsNot Nothing Then
                TmpResult = mo("ProcessorId").ToString()
            End If
        Next
        If TmpResult.Length < 2 Then
            TmpResult = "1234567890AB"
        End If
        Return TmpResult
    End Function

    ''' <summary>
    ''' Builds one 15-digit key. The ASCII sum of TmpType is cut to its first three digits, and 1 is
    ''' used when it is zero. The processor ID bytes are spread round-robin over five accumulators.
    ''' Each accumulator becomes three zero-padded digits. An empty processor ID returns "".
    ''' </summary>
    Private Function GetCanUserKey(ByVal TmpIndex As Integer, ByVal TmpCpuSn As String, ByVal TmpType As String) As String
        Dim TmpI As Integer = 0
        Dim TmpJ As Integer = 0
        Dim TmpResult As String = ""

        Dim TmpS As String = ""
        Dim TmpE As String = ""
        Dim TmpC(4) As Long
        TmpC(0) = 0
        TmpC(1) = 0
        TmpC(2) = 0
        TmpC(3) = 0
        TmpC(4) = 0
        If TmpCpuSn.Trim <> "" Then
            Dim TmpTypeNum As Long = 0
            Dim TmpByteType() As Byte
            If TmpType.Trim <> "" Then
                TmpByteType = System.Text.ASCIIEncoding.ASCII.GetBytes(TmpType.Trim)
                For TmpI = 0 To TmpByteType.Length - 1
                    TmpTypeNum += CLng(TmpByteType(TmpI))
                Next
                ' Keeps the leading three digits, not a remainder. Example: a sum of 1234 gives
                ' 123, and 98 stays 98.
                TmpTypeNum = CLng(Val(Left(TmpTypeNum.ToString.Trim, 3)))
            End If

            If TmpTypeNum <= 0 Then
                TmpTypeNum = 1
            End If
            ' Shifted by one so the first key uses 1; index 0 would reduce every product to zero.
            TmpIndex += 1

            Dim TmpByte() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(TmpCpuSn.Trim)
            For TmpI = 0 To TmpByte.Length - 1
                TmpC(TmpJ) += CLng(CInt(TmpByte(TmpI)) Xor TmpIndex)
                ' Example with index 0 (now 1): byte 65 Xor 1 is 64, and 64 times 1 keeps 64.
                TmpC(TmpJ) = CLng(Val(Left((TmpC(TmpJ) * TmpIndex).ToString.Trim, 3)))
                TmpJ += 1
                If TmpJ > 4 Then
                    TmpJ = 0
                End If
            Next

            For TmpI = 0 To 4
                ' Example with a type number of 131: 64 times 131 is 8384, Xor 131 gives 8259, and
                ' the digits kept are "825". An accumulator that received no byte gives 0 Xor 131,
                ' written as "131".
                TmpC(TmpI) = (TmpC(TmpI) * TmpTypeNum) Xor TmpTypeNum
                TmpE &= Format(Val(Left(TmpC(TmpI).ToString.Trim, 3)), "000")
            Next
        End If
        Return TmpE
    End Function

    ''' <summary>
    ''' Splits the string into space-separated groups of TypeLen characters. Example: "ABCDEFG" with
    ''' 3 gives "ABC DEF G".
    ''' </summary>
    Public Function ShowTypeText(ByVal Tmp As String, Optional ByVal TypeLen As Integer = 3) As String
        Tmp = (Tmp.Trim) & ""
        If Tmp = "" Then Return ""
        ShowTypeText = ""
        For i As Integer = 1 To Tmp.Length Step TypeLen
            ShowTypeText &= Mid(Tmp, i, TypeLen) & " "
        Next
        ShowTypeText = ShowTypeText.Trim
    End Function

End Class
