''' <summary>
''' Wraps a GDI+ colour together with a solid brush and a pen that are kept on the same colour, so
''' drawing code can take whichever it needs. The constructors, the hex string and integer
''' properties and the single-channel properties all end in the Color property setter, which updates
''' all three together. The channel properties unpack Color.ToArgb, whose bytes run alpha, red,
''' green and blue from high to low. They replace one byte and rebuild the colour.
''' </summary>
Public Class ClassColor
    ''' <summary>
    ''' The copy goes through the ARGB hex text: opaque black gives FF000000, which the setter
    ''' parses back to -16777216, the same colour. The new object gets its own brush and pen.
    ''' </summary>
    Public Function Clone() As ClassColor
        Dim TmpColor As New ClassColor
        TmpColor.ARGBHex = ARGBHex
        Return TmpColor
    End Function

    Private _Color As Color = Color.FromArgb(255, 0, 0, 0)
    Public Property Color() As Color
        Get
            Return _Color
        End Get
        Set(ByVal value As Color)
            _Color = value
            _SolidBrush.Color = _Color
            _Pen.Color = _Color
        End Set
    End Property

    Private _SolidBrush As New SolidBrush(Color.FromArgb(255, 0, 0, 0))
    Public ReadOnly Property SolidBrush() As SolidBrush
        Get
            Return _SolidBrush
        End Get
    End Property

    ''' <summary>
    ''' The pen is built from _Color, which is declared earlier and so is already initialised when
    ''' this pen is created.
    ''' </summary>
    Private _Pen As New Pen(_Color)
    Public ReadOnly Property Pen() As Pen
        Get
            Return _Pen
        End Get
    End Property

    Sub New()

    End Sub

    Sub New(ByVal TmpColor As Color)
        Color = TmpColor
    End Sub

    Sub New(ByVal TmpColorVar As Integer)
        Color = Color.FromArgb(TmpColorVar)
    End Sub

    Sub New(ByVal TmpAlpha As Byte, ByVal TmpRed As Byte, ByVal TmpGreen As Byte, ByVal TmpBlue As Byte)
        Color = Color.FromArgb(TmpAlpha, TmpRed, TmpGreen, TmpBlue)
    End Sub

    Sub New(ByVal TmpRed As Byte, ByVal TmpGreen As Byte, ByVal TmpBlue As Byte)
        Color = Color.FromArgb(TmpRed, TmpGreen, TmpBlue)
    End Sub

    Sub New(ByVal TmpHex As String)
        RGBHex = TmpHex
    End Sub

    Property ARGBHex() As String
        Get
            Return Hex(Color.ToArgb)
        End Get
        Set(ByVal value As String)
            ' A missing &H prefix is added so that IsNumeric accepts hex text. The prefix is then
            ' removed again because Convert.ToInt32 with base 16 takes bare digits. Text that is
            ' not numeric leaves the colour unchanged.
            If Not Left(value, 2).ToUpper = "&H" Then
                value = "&H" & value
            End If
            If IsNumeric(value) Then
                value = value.Substring(2)
                Color = Color.FromArgb(Convert.ToInt32(value, 16))
            End If
        End Set
    End Property

    Property ARGB() As Integer
        Get
            Return Color.ToArgb()
        End Get
        Set(ByVal value As Integer)
            ' Only values of zero or greater are applied; negative values leave the colour as it
            ' was.
            If value > -1 Then
                Color = Color.FromArgb(value)
            End If
        End Set
    End Property

    Property RGBHex() As String
        Get
            ' Only the last six hex digits are kept, which drops alpha. Hex adds no leading zeros,
            ' so colours whose high bytes are zero give fewer than six digits.
            Dim TmpStr As String = Hex(Color.ToArgb)
            If TmpStr.Length > 6 Then TmpStr = TmpStr.Substring(TmpStr.Length - 6)
            Return TmpStr
        End Get
        Set(ByVal value As String)
            ' The length limit is taken before the prefix is added, so it counts any &H the caller
            ' supplied. Alpha becomes 255 because only red, green and blue are passed: FF8000
            ' gives red 255, green 128 and blue 0.
            Dim TmpLen As Integer = value.Length
            If Not Left(value, 2).ToUpper = "&H" Then
                value = "&H" & value
            End If
            If TmpLen < 7 AndAlso IsNumeric(value) Then
                Dim TmpValue As Integer = Val(value)
                Dim TmpRed As Integer = (TmpValue >> 16) And 255
                Dim TmpGreen As Integer = (TmpValue >> 8) And 255
                Dim TmpBlue As Integer = TmpValue And 255
                Color = Color.FromArgb(TmpRed, TmpGreen, TmpBlue)
            End If
        End Set
    End Property

    Property RGB() As Integer
        Get
            Return Color.ToArgb() And &HFFFFFF
        End Get
        Set(ByVal value As Integer)
            ' Only 0 to FFFFFF is accepted, and the resulting colour is always opaque.
            If value > -1 AndAlso value <= &HFFFFFF Then
                Dim TmpRed As Integer = (value >> 16) And 255
                Dim TmpGreen As Integer = (value >> 8) And 255
                Dim TmpBlue As Integer = value And 255
                Color = Color.FromArgb(TmpRed, TmpGreen, TmpBlue)
            End If
        End Set
    End Property

    Sub SetARGB(ByVal TmpAlpha As Byte, ByVal TmpRed As Byte, ByVal TmpGreen As Byte, ByVal TmpBlue As Byte)
        Color = Color.FromArgb(TmpAlpha, TmpRed, TmpGreen, TmpBlue)
    End Sub

    Property Alpha() As Byte
        Get
            Dim TmpValue As Integer = Color.ToArgb()
            Return (TmpValue >> 24) And 255
        End Get
        Set(ByVal value As Byte)
            ' Each channel setter splits the current ARGB value, swaps in one byte and rebuilds,
            ' so the other three channels survive. For example, setting Alpha to 128 on opaque red
            ' gives 80FF0000.
            Dim TmpValue As Integer = Color.ToArgb()
            Dim TmpAlpha As Byte = value
            Dim TmpRed As Byte = (TmpValue >> 16) And 255
            Dim TmpGreen As Byte = (TmpValue >> 8) And 255
            Dim TmpBlue As Byte = TmpValue And 255
            Color = Color.FromArgb(TmpAlpha, TmpRed, TmpGreen, TmpBlue)
        End Set
    End Property

    Property Red() As Byte
        Get
            Dim TmpValue As Integer = Color.ToArgb()
            Return (TmpValue >> 16) And 255
        End Get
        Set(ByVal value As Byte)
            Dim TmpValue As Integer = Color.ToArgb()
            Dim TmpAlpha As Byte = (TmpValue >> 24) And 255
            Dim TmpRed As Byte = value
            Dim TmpGreen As Byte = (TmpValue >> 8) And 255
            Dim TmpBlue As Byte = TmpValue And 255
            Color = Color.FromArgb(TmpAlpha, TmpRed, TmpGreen, TmpBlue)
        End Set
    End Property

    Property Green() As Byte
        Get
            Dim TmpValue As Integer = Color.ToArgb()
            Return (TmpValue >> 8) And 255
        End Get
        Set(ByVal value As Byte)
            Dim TmpValue As Integer = Color.ToArgb()
            Dim TmpAlpha As Byte = (TmpValue >> 24) And 255
            Dim TmpRed As Byte = (TmpValue >> 16) And 255
            Dim TmpGreen As Byte = value
            Dim TmpBlue As Byte = TmpValue And 255
            Color = Color.FromArgb(TmpAlpha, TmpRed, TmpGreen, TmpBlue)
        End Set
    End Property

    Property Blue() As Byte
        Get
            Dim TmpValue As Integer = Color.ToArgb()
            Return TmpValue And 255
        End Get
        Set(ByVal value As Byte)
            Dim TmpValue As Integer = Color.ToArgb()
            Dim TmpAlpha As Byte = (TmpValue >> 24) And 255
            Dim TmpRed As Byte = (TmpValue >> 16) And 255
            Dim TmpGreen As Byte = (TmpValue >> 8) And 255
            Dim TmpBlue As Byte = value
            Color = Color.FromArgb(TmpAlpha, TmpRed, TmpGreen, TmpBlue)
        End Set
    End Property
End Class
