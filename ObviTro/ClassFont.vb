Imports System.Drawing

Public Class ClassFont
    ''' <summary>
    ''' The Font is cloned so the copy and the original do not share one Font object.
    ''' </summary>
    Public Function Clone() As ClassFont
        Dim TmpFont As New ClassFont
        TmpFont.Font = Font.Clone()
        Return TmpFont
    End Function

    ''' <summary>
    ''' This default serves both as the starting font and as the fallback in the name-and-size
    ''' constructor: Arial at 20 pixels.
    ''' </summary>
    Private _Font As Font = New Font("Arial", 20, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
    Public Property Font() As Font
        Get
            Return _Font
        End Get
        Set(ByVal value As Font)
            _Font = value
        End Set
    End Property

    Public Property FontStr() As String
        Get
            ' Concatenating the style enum yields its number, so the default font gives
            ' Arial,20,0, and Bold would put 1 in the last place.
            Return _Font.FontFamily.Name & "," & _Font.Size & "," & _Font.Style
        End Get
        Set(ByVal value As String)
            Dim Tmp() As String = value.Split(CChar(","))
            ' The text needs exactly three comma-separated parts with a numeric size and style;
            ' otherwise the font is left unchanged. The current unit is kept because the text does
            ' not carry one.
            If Not (Tmp.Length = 3 AndAlso IsNumeric(Tmp(1).Trim) AndAlso IsNumeric(Tmp(2).Trim)) Then Exit Property
            _Font = New Font(Tmp(0).Trim, Convert.ToSingle(Tmp(1).Trim), CType(Convert.ToInt32(Tmp(2).Trim, 10), System.Drawing.FontStyle), _Font.Unit)
        End Set
    End Property

    ''' <summary>
    ''' Parses the same format as FontStr but returns a new Font without changing this object. On
    ''' bad input it returns a copy of the current font.
    ''' </summary>
    Public Function StrToFont(ByVal TmpStr As String) As Font
        Dim Tmp() As String = TmpStr.Split(CChar(","))
        If Tmp.Length = 3 AndAlso IsNumeric(Tmp(1).Trim) AndAlso IsNumeric(Tmp(2).Trim) Then
            Return New Font(Tmp(0).Trim, Convert.ToSingle(Tmp(1).Trim), CType(Convert.ToInt32(Tmp(2).Trim, 10), System.Drawing.FontStyle), _Font.Unit)
        End If
        Return _Font.Clone()
    End Function

    Sub New()

    End Sub

    Sub New(ByVal TmpFont As Font)
        _Font = TmpFont
    End Sub

    Sub New(ByVal TmpFontName As String, _
            ByVal TmpSize As Integer, _
            Optional ByVal TmpStyle As FontStyle = FontStyle.Regular, _
            Optional ByVal TmpUnit As GraphicsUnit = GraphicsUnit.World)
        Dim OldFontName As String = _Font.FontFamily.Name
        Dim OldSize As Integer = _Font.Size
        Dim OldStyle As System.Drawing.FontStyle = _Font.Style
        Dim OldUnit As System.Drawing.GraphicsUnit = _Font.Unit
        ' World and Regular act as not-given markers and are replaced by the default font's unit
        ' and style. If the new font cannot be built, the default font is rebuilt instead.
        If TmpUnit = GraphicsUnit.World Then TmpUnit = OldUnit
        If TmpStyle = FontStyle.Regular Then TmpStyle = OldStyle
        Try
            _Font = New Font(TmpFontName, TmpSize, TmpStyle, TmpUnit)
        Catch ex As Exception
            _Font = New Font(OldFontName, OldSize, OldStyle, OldUnit)
        End Try

    End Sub

    Public Property FontName() As String
        Get
            Return _Font.FontFamily.Name
        End Get
        Set(ByVal value As String)
            ' A Font cannot be changed after creation, so this setter and the other
            ' single-attribute setters build a new Font from the current one with one attribute
            ' swapped.
            _Font = New Font(value, _Font.Size, _Font.Style, _Font.Unit)
        End Set
    End Property

    Public Property FontFamily() As FontFamily
        Get
            Return _Font.FontFamily
        End Get
        Set(ByVal value As FontFamily)
            _Font = New Font(value, _Font.Size, _Font.Style, _Font.Unit)
        End Set
    End Property

    Property Size() As Single
        Get
            Return _Font.Size
        End Get
        Set(ByVal value As Single)
            _Font = New Font(_Font.FontFamily, value, _Font.Style, _Font.Unit)
        End Set
    End Property

    Property Style() As FontStyle
        Get
            Return _Font.Style
        End Get
        Set(ByVal value As FontStyle)
            _Font = New Font(_Font.FontFamily, _Font.Size, value, _Font.Unit)
        End Set
    End Property

    Property StyleStr() As String
        Get
            Return _Font.Style.ToString()
        End Get
        Set(ByVal TmpStr As String)
            Dim Result As FontStyle
            ' The text is matched case-insensitively against the FontStyle names, so only a single
            ' name such as bold is accepted; anything else leaves the font unchanged. GetNames and
            ' GetValues list members in the same order, which lets the found index pick the value.
            Dim TmpArray() As String = [Enum].GetNames(GetType(System.Drawing.FontStyle))
            TmpStr = TmpStr.ToUpper()
            Dim i As Integer = -1
            For k As Integer = 0 To TmpArray.Length - 1
                If TmpArray(k).ToUpper = TmpStr Then
                    i = k
                    Exit For
                End If
            Next
            If i >= 0 Then
                Dim ValueArray() As Integer = CType([Enum].GetValues(GetType(System.Drawing.FontStyle)), Integer())
                Result = CType(ValueArray(i), System.Drawing.FontStyle)
                _Font = New Font(_Font.FontFamily, _Font.Size, Result, _Font.Unit)
            End If
        End Set
    End Property

    Property Unit() As GraphicsUnit
        Get
            Return _Font.Unit
        End Get
        Set(ByVal value As GraphicsUnit)
            _Font = New Font(_Font.FontFamily, _Font.Size, _Font.Style, value)
        End Set
    End Property
End Class
