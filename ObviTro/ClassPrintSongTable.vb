' Lays out and prints a grid of song entries, Rows by Cols cells kept in one flat array, as a
' printable element built on ClassPrintLabel. The style properties hold borders, fonts, colours,
' offsets and file-type symbols, and their setters report changes through OnChangeValue.
' PaintPrint walks the cells column by column. It draws frames and underlines first, then either a
' category band or a song line. A song line is made of a number, singer, file-type symbols,
' pinyin, an optional initial, and a name that shrinks until it clears the pieces drawn before it.
' Clone, the XML pair, ChangeAttrib and GetAttribValObj copy, save, apply and read the same
' settings by name; setting Rows or Cols rebuilds the cell array, so cell data must be loaded
' after the grid size.
#Region "Imports"
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Management            '// WMI (Windows Management Instrumentation) Reference
Imports System.Drawing.Printing      ' PrintPage Event. PrintDocument Class
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Microsoft.Win32
Imports System.Drawing.Imaging
#End Region

#Region "ClassPrintSongTable"
Public Class ClassPrintSongTable
    Inherits ClassPrintLabel

    ''' <summary>
    ''' Field initialisers have already set _Rows to 20 and _Cols to 2 when this body runs, so a new
    ''' table holds 40 fresh empty cells, indexes 0 to 39. The same allocate-and-fill loop appears
    ''' in the Rows and Cols setters and in ItemClear, and each of them leaves no empty slot in the
    ''' array.
    ''' </summary>
    Public Sub New()
        ReDim _Item(Rows * Cols - 1)
        For i As Integer = 0 To Rows * Cols - 1
            _Item(i) = New ClassPrintSongTableDataType
        Next
    End Sub
    ''' <summary>
    ''' Raised by the property setters after the new value is stored, carrying the property name as
    ''' text and the new value boxed as Object. Range-checked setters raise it only when the value
    ''' is accepted. Colour and font objects changed in place, as SetAllTextColor and ChangeAttrib's
    ''' RGBHex and FontStr lines do, do not raise it.
    ''' </summary>
    Public Event OnChangeValue(ByVal sender As Object, ByVal AttribName As String, ByVal AttribValue As Object)
#Region "Table"

    ''' <summary>
    ''' Rows and Cols together fix the cell count, and Rows also fixes the cell height through
    ''' RowHeight = Size.Height / Rows.
    ''' </summary>
    Private _Rows As Integer = 20
    Public Property Rows() As Integer
        Get
            Return _Rows
        End Get
        Set(ByVal value As Integer)
            ' Values outside 1 to 99 are ignored without notice. Any accepted assignment, even of
            ' the current value, throws away all cell data and allocates Rows * Cols new empty
            ' cells; 30 rows by 2 columns gives 60 cells, indexes 0 to 59.
            If value > 0 AndAlso value < 100 Then
                _Rows = value
                ReDim _Item(Rows * Cols - 1)
                For i As Integer = 0 To Rows * Cols - 1
                    _Item(i) = New ClassPrintSongTableDataType
                Next
                RaiseEvent OnChangeValue(Me, "Rows", value)
            End If
        End Set
    End Property
    Private _Cols As Integer = 2
    Public Property Cols() As Integer
        Get
            Return _Cols
        End Get
        Set(ByVal value As Integer)
            ' Same 1 to 99 range and same rebuild as Rows: setting Cols to 3 with 20 rows discards
            ' the old cells and creates 60 new ones. RowWidth divides the width left after spacing
            ' by this count.
            If value > 0 AndAlso value < 100 Then
                _Cols = value
                ReDim _Item(Rows * Cols - 1)
                For i As Integer = 0 To Rows * Cols - 1
                    _Item(i) = New ClassPrintSongTableDataType
                Next
                RaiseEvent OnChangeValue(Me, "Cols", value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gap between adjacent columns, 0 to 1000. It is subtracted once per gap in RowWidth and added
    ''' once per preceding column when PaintPrint finds a column's X, so column a starts at (a - 1)
    ''' * (RowWidth + Spacing).
    ''' </summary>
    Private _Spacing As Integer = 10
    Public Property Spacing() As Integer
        Get
            Return _Spacing
        End Get
        Set(ByVal value As Integer)
            If value > -1 AndAlso value < 1001 Then
                _Spacing = value
                RaiseEvent OnChangeValue(Me, "Spacing", value)
            End If
        End Set
    End Property
    '-----邊框寬度
    Private _Border As Integer = 0
    ''' <summary>
    ''' Outer frame pen width, 0 to 100; 0 turns the frame off. PaintPrint draws the TopBottomLine
    ''' pair only while Border is 0.
    ''' </summary>
    Public Property Border() As Integer
        Get
            Return _Border
        End Get
        Set(ByVal value As Integer)
            If value > -1 AndAlso value < 101 Then
                _Border = value
                RaiseEvent OnChangeValue(Me, "Border", value)
            End If
        End Set
    End Property
    '-----直列邊框寬度
    Private _ColBorder As Integer = 0
    ''' <summary>
    ''' Pen width of the rectangle drawn around each whole column, 0 to 100, 0 meaning none. The
    ''' rectangle is inset by half this width so the stroke stays inside the column.
    ''' </summary>
    Public Property ColBorder() As Integer
        Get
            Return _ColBorder
        End Get
        Set(ByVal value As Integer)
            If value > -1 AndAlso value < 101 Then
                _ColBorder = value
                RaiseEvent OnChangeValue(Me, "ColBorder", value)
            End If
        End Set
    End Property
    '-----橫列邊框寬度
    Private _RowBorder As Integer = 0
    ''' <summary>
    ''' Pen width of the rectangle drawn around every cell, 0 to 100. When it is above 0 PaintPrint
    ''' draws these cell rectangles instead of underlines, and each content box moves right by half
    ''' of it plus 1.
    ''' </summary>
    Public Property RowBorder() As Integer
        Get
            Return _RowBorder
        End Get
        Set(ByVal value As Integer)
            If value > -1 AndAlso value < 101 Then
                _RowBorder = value
                RaiseEvent OnChangeValue(Me, "RowBorder", value)
            End If
        End Set
    End Property
    '-----橫列底線寬度
    Private _Underline As Integer = 2
    ''' <summary>
    ''' Underline pen width, 0 to 100, default 2. Besides drawing the line, it pushes every cell's
    ''' content box down by this many units and shortens it by the same amount, so changing it moves
    ''' text even when RowBorder replaces the underline.
    ''' </summary>
    Public Property Underline() As Integer
        Get
            Return _Underline
        End Get
        Set(ByVal value As Integer)
            If value > -1 AndAlso value < 101 Then
                _Underline = value
                RaiseEvent OnChangeValue(Me, "Underline", value)
            End If
        End Set
    End Property
    '-----表單是否每個表格都要顯示底線
    Private _IsAllShowUnderline As Boolean = True
    ''' <summary>
    ''' When False, PaintPrint underlines only cells whose song name is not empty, leaving blank
    ''' rows and positions past the end of the array unlined.
    ''' </summary>
    Public Property IsAllShowUnderline() As Boolean
        Get
            Return _IsAllShowUnderline
        End Get
        Set(ByVal value As Boolean)
            _IsAllShowUnderline = value
            RaiseEvent OnChangeValue(Me, "IsAllShowUnderline", value)
        End Set
    End Property
    '-----表單是否顯示第一行及最後一行的上下底線
    Private _TopBottomLine As Integer = 2
    ''' <summary>
    ''' Pen width of the lines across the very top and bottom of the table; no range check is made.
    ''' The lines are drawn only while Border is 0, but half of this value is added to every cell's
    ''' content offset whatever Border is.
    ''' </summary>
    Public Property TopBottomLine() As Integer
        Get
            Return _TopBottomLine
        End Get
        Set(ByVal value As Integer)
            _TopBottomLine = value
            RaiseEvent OnChangeValue(Me, "TopBottomLine", value)
        End Set
    End Property
    ''' <summary>
    ''' Column width in whole units. Example: width 600, Spacing 10, Cols 2 gives (600 - 10) / 2 =
    ''' 295. The division yields a Double that is rounded into the Integer result, so a width of 601
    ''' gives 295.5, which rounds to the even 296.
    ''' </summary>
    Public ReadOnly Property RowWidth() As Integer
        Get
            Return (Size.Width - Spacing * (Cols - 1)) / Cols
        End Get
    End Property
    ''' <summary>
    ''' Row height, Size.Height / Rows rounded to Integer: 800 high with 20 rows gives 40. Row edges
    ''' are computed as multiples of this value, so with 805 and 20 rows the rows end at 800.
    ''' </summary>
    Public ReadOnly Property RowHeight() As Integer
        Get
            Return Size.Height / Rows
        End Get
    End Property
    ''' <summary>
    ''' Writes one colour into the five colours of the song line: name, singer, initial, number and
    ''' pinyin. The three overloads differ only in the form handed to ClassColor (ARGB value, RGB
    ''' value or ARGB hex text). They change the existing colour objects, so OnChangeValue is not
    ''' raised, and the category, file-type and border colours are untouched.
    ''' </summary>
    Public Sub SetAllTextColor(ByVal TmpColorVal As UInteger)
        TextColor.ARGB = TmpColorVal
        SingerColor.ARGB = TmpColorVal
        InitialColor.ARGB = TmpColorVal
        NumberColor.ARGB = TmpColorVal
        PinyinColor.ARGB = TmpColorVal
    End Sub
    Public Sub SetAllTextColor(ByVal TmpColorVal As Integer)
        TextColor.RGB = TmpColorVal
        SingerColor.RGB = TmpColorVal
        InitialColor.RGB = TmpColorVal
        NumberColor.RGB = TmpColorVal
        PinyinColor.RGB = TmpColorVal
    End Sub
    Public Sub SetAllTextColor(ByVal TmpColorVal As String)
        TextColor.ARGBHex = TmpColorVal
        SingerColor.ARGBHex = TmpColorVal
        InitialColor.ARGBHex = TmpColorVal
        NumberColor.ARGBHex = TmpColorVal
        PinyinColor.ARGBHex = TmpColorVal
    End Sub
#End Region

#Region "Size"
    ''' <summary>
    ''' Pen colour for the frame, column rectangles, cell rectangles, underlines and top and bottom
    ''' lines in PaintPrint; text uses the separate text colours.
    ''' </summary>
    Private _ForeColor As ClassColor = New ClassColor(255, 0, 0, 0)
    Public Property ForeColor() As ClassColor
        Get
            Return _ForeColor
        End Get
        Set(ByVal value As ClassColor)
            _ForeColor = value
            RaiseEvent OnChangeValue(Me, "ForeColor", value)
        End Set
    End Property
#End Region

#Region "Initial"
    '-----表單是否自動給定起始字型及顏色
    Private _IsChangeInitialSize As Boolean = True
    ''' <summary>
    ''' When False, PaintPrint draws the first character of a song name by itself in InitialFont and
    ''' InitialColor, then fits the rest of the name after it; when True the whole name is drawn in
    ''' TextFont.
    ''' </summary>
    Public Property IsChangeInitialSize() As Boolean
        Get
            Return _IsChangeInitialSize
        End Get
        Set(ByVal value As Boolean)
            _IsChangeInitialSize = value
            RaiseEvent OnChangeValue(Me, "IsChangeInitialSize", value)
        End Set
    End Property
    '-----起始文字Font
    Private _InitialFont As ClassFont = New ClassFont("Arial", 24, DefFontStyle, DefFontUnit)
    Public Property InitialFont() As ClassFont
        Get
            Return _InitialFont
        End Get
        Set(ByVal value As ClassFont)
            _InitialFont = value
            RaiseEvent OnChangeValue(Me, "InitialFont", value)
        End Set
    End Property
    '-----起始文字Color
    Private _InitialColor As ClassColor = New ClassColor(TextColor.ARGB)
    ''' <summary>
    ''' The backing field is a new ClassColor built from the value TextColor holds at construction,
    ''' so later changes to TextColor do not reach it unless SetAllTextColor is used. PinyinColor,
    ''' SingerColor and NumberColor start the same way.
    ''' </summary>
    Public Property InitialColor() As ClassColor
        Get
            Return _InitialColor
        End Get
        Set(ByVal value As ClassColor)
            _InitialColor = value
            RaiseEvent OnChangeValue(Me, "InitialColor", value)
        End Set
    End Property
#End Region

#Region "Pinyin"
    '-----顯示拼音
    Public Enum ShowPinyinType As Int32
        None
        IsTw
        IsEn
        IsLyric
    End Enum
    Private _IsShowPinyin As ShowPinyinType = ShowPinyinType.None
    Public Property IsShowPinyin() As ShowPinyinType
        Get
            Return _IsShowPinyin
        End Get
        Set(ByVal value As ShowPinyinType)
            _IsShowPinyin = value
            RaiseEvent OnChangeValue(Me, "IsShowPinyin", value)
        End Set
    End Property
    Public Property IsShowPinyinStr() As String
        Get
            Return _IsShowPinyin.ToString
        End Get
        Set(ByVal value As String)
            ' Maps text to the enum by position: Enum.GetNames and Enum.GetValues both list
            ' members in value order, so the index of the matching name picks the matching value;
            ' "IsEn" has index 2 and yields ShowPinyinType.IsEn. The match is exact and
            ' case-sensitive, and an unknown name leaves the setting unchanged.
            ' SingerAlignHorizontalStr, ClassifyTextTypeStr and FileTypeShowTypeStr use the same
            ' pattern.
            Dim IntVal As Integer = Array.IndexOf([Enum].GetNames(GetType(ShowPinyinType)), value)
            If IntVal > -1 Then
                IsShowPinyin = [Enum].GetValues(GetType(ShowPinyinType))(IntVal)
            End If
        End Set
    End Property
    Private _PinyinFont As ClassFont = New ClassFont("Arial", 8, DefFontStyle, DefFontUnit)
    Public Property PinyinFont() As ClassFont
        Get
            Return _PinyinFont
        End Get
        Set(ByVal value As ClassFont)
            _PinyinFont = value
            RaiseEvent OnChangeValue(Me, "PinyinFont", value)
        End Set
    End Property
    Private _PinyinColor As ClassColor = New ClassColor(TextColor.ARGB)
    Public Property PinyinColor() As ClassColor
        Get
            Return _PinyinColor
        End Get
        Set(ByVal value As ClassColor)
            _PinyinColor = value
            RaiseEvent OnChangeValue(Me, "PinyinColor", value)
        End Set
    End Property
    Private _PinyinOffsetX As Integer = 0
    ''' <summary>
    ''' PrintPinyin uses the absolute value, so -5 and 5 both place the pinyin 5 units right of the
    ''' content box's left edge.
    ''' </summary>
    Public Property PinyinOffsetX() As Integer
        Get
            Return _PinyinOffsetX
        End Get
        Set(ByVal value As Integer)
            _PinyinOffsetX = value
            RaiseEvent OnChangeValue(Me, "PinyinOffsetX", value)
        End Set
    End Property
    Private _PinyinOffsetY As Integer = 0
    ''' <summary>
    ''' Added as it is to the bottom-aligned pinyin Y: positive values move the text down, negative
    ''' values move it up.
    ''' </summary>
    Public Property PinyinOffsetY() As Integer
        Get
            Return _PinyinOffsetY
        End Get
        Set(ByVal value As Integer)
            _PinyinOffsetY = value
            RaiseEvent OnChangeValue(Me, "PinyinOffsetY", value)
        End Set
    End Property
    Private _PinyinWidth As Integer = 0
    ''' <summary>
    ''' Upper limit on the pinyin's measured width; 0 means only the content box limits it. Text
    ''' over either limit loses characters from its end.
    ''' </summary>
    Public Property PinyinWidth() As Integer
        Get
            Return _PinyinWidth
        End Get
        Set(ByVal value As Integer)
            _PinyinWidth = value
            RaiseEvent OnChangeValue(Me, "PinyinWidth", value)
        End Set
    End Property
#End Region

#Region "Singer"
    '-----顯示歌手
    Private _IsShowSinger As Boolean = True
    ''' <summary>
    ''' Turns the singer name on or off; with it on, a blank singer value still draws nothing.
    ''' </summary>
    Public Property IsShowSinger() As Boolean
        Get
            Return _IsShowSinger
        End Get
        Set(ByVal value As Boolean)
            _IsShowSinger = value
            RaiseEvent OnChangeValue(Me, "IsShowSinger", value)
        End Set
    End Property
    Private _SingerFont As ClassFont = New ClassFont("Arial", 8, DefFontStyle, DefFontUnit)
    Public Property SingerFont() As ClassFont
        Get
            Return _SingerFont
        End Get
        Set(ByVal value As ClassFont)
            _SingerFont = value
            RaiseEvent OnChangeValue(Me, "SingerFont", value)
        End Set
    End Property
    Private _SingerColor As ClassColor = New ClassColor(TextColor.ARGB)
    Public Property SingerColor() As ClassColor
        Get
            Return _SingerColor
        End Get
        Set(ByVal value As ClassColor)
            _SingerColor = value
            RaiseEvent OnChangeValue(Me, "SingerColor", value)
        End Set
    End Property
    Private _SingerOffsetX As Integer = 0
    ''' <summary>
    ''' With Left or Right alignment PrintSinger uses the absolute value as an inward margin from
    ''' that edge; with Center the signed value shifts the text, negative to the left.
    ''' </summary>
    Public Property SingerOffsetX() As Integer
        Get
            Return _SingerOffsetX
        End Get
        Set(ByVal value As Integer)
            _SingerOffsetX = value
            RaiseEvent OnChangeValue(Me, "SingerOffsetX", value)
        End Set
    End Property
    Private _SingerOffsetY As Integer = 0
    ''' <summary>
    ''' Added to the bottom-aligned singer Y; a positive value moves it down.
    ''' </summary>
    Public Property SingerOffsetY() As Integer
        Get
            Return _SingerOffsetY
        End Get
        Set(ByVal value As Integer)
            _SingerOffsetY = value
            RaiseEvent OnChangeValue(Me, "SingerOffsetY", value)
        End Set
    End Property
    Private _SingerWidth As Integer = 0
    ''' <summary>
    ''' Largest allowed measured singer width; 0 leaves only the content box as the limit. Over-long
    ''' names are shortened one character at a time from the end.
    ''' </summary>
    Public Property SingerWidth() As Integer
        Get
            Return _SingerWidth
        End Get
        Set(ByVal value As Integer)
            _SingerWidth = value
            RaiseEvent OnChangeValue(Me, "SingerWidth", value)
        End Set
    End Property
    Private _SingerAlignHorizontal As ClassPrintControlEnum.AlignHorizontalType = ClassPrintControlEnum.AlignHorizontalType.Right
    ''' <summary>
    ''' Default Right. PrintSinger handles Left and Center by name and treats any other value as
    ''' right alignment.
    ''' </summary>
    Public Property SingerAlignHorizontal() As ClassPrintControlEnum.AlignHorizontalType
        Get
            Return _SingerAlignHorizontal
        End Get
        Set(ByVal value As ClassPrintControlEnum.AlignHorizontalType)
            _SingerAlignHorizontal = value
            RaiseEvent OnChangeValue(Me, "SingerAlignHorizontal", value)
        End Set
    End Property
    Public Property SingerAlignHorizontalStr() As String
        Get
            Return _SingerAlignHorizontal.ToString
        End Get
        Set(ByVal value As String)
            Dim IntVal As Integer = Array.IndexOf([Enum].GetNames(GetType(ClassPrintControlEnum.AlignHorizontalType)), value)
            If IntVal > -1 Then
                SingerAlignHorizontal = [Enum].GetValues(GetType(ClassPrintControlEnum.AlignHorizontalType))(IntVal)
            End If
        End Set
    End Property
#End Region

#Region "Number"
    Private _NumberFont As ClassFont = New ClassFont("Arial", 24, DefFontStyle, DefFontUnit)
    Public Property NumberFont() As ClassFont
        Get
            Return _NumberFont
        End Get
        Set(ByVal value As ClassFont)
            _NumberFont = value
            RaiseEvent OnChangeValue(Me, "NumberFont", value)
        End Set
    End Property
    Private _NumberColor As ClassColor = New ClassColor(TextColor.ARGB)
    Public Property NumberColor() As ClassColor
        Get
            Return _NumberColor
        End Get
        Set(ByVal value As ClassColor)
            _NumberColor = value
            RaiseEvent OnChangeValue(Me, "NumberColor", value)
        End Set
    End Property
    Private _NumberLen As Integer = 7
    Public Property NumberLen() As Integer
        Get
            Return _NumberLen
        End Get
        Set(ByVal value As Integer)
            ' Accepts 0 to 19. The number text is cut to its first NumberLen characters, and the
            ' name starts after the width of NumberLen zeros rather than the printed digits, so
            ' numbers of different lengths still line names up. A value of 0 turns off the cut.
            If value > -1 AndAlso value < 20 Then
                _NumberLen = value
                RaiseEvent OnChangeValue(Me, "NumberLen", value)
            End If
        End Set
    End Property
    Private _NumberOffsetX As Integer = 0
    ''' <summary>
    ''' Shifts the number right, or left if negative. Through the name start it moves singer,
    ''' pinyin, symbols and name by the same amount, and PaintPrint narrows the remaining width by
    ''' it too.
    ''' </summary>
    Public Property NumberOffsetX() As Integer
        Get
            Return _NumberOffsetX
        End Get
        Set(ByVal value As Integer)
            _NumberOffsetX = value
            RaiseEvent OnChangeValue(Me, "NumberOffsetX", value)
        End Set
    End Property
    Private _NumberOffsetY As Integer = 0
    ''' <summary>
    ''' Added to the number's centred Y only; nothing else on the line moves.
    ''' </summary>
    Public Property NumberOffsetY() As Integer
        Get
            Return _NumberOffsetY
        End Get
        Set(ByVal value As Integer)
            _NumberOffsetY = value
            RaiseEvent OnChangeValue(Me, "NumberOffsetY", value)
        End Set
    End Property
    Private _NumberSpacingName As Integer = 0
    ''' <summary>
    ''' Extra gap, 0 to 100, added between the reserved number width and the start of the singer,
    ''' pinyin, symbol and name boxes.
    ''' </summary>
    Public Property NumberSpacingName() As Integer
        Get
            Return _NumberSpacingName
        End Get
        Set(ByVal value As Integer)
            If value > -1 AndAlso value < 101 Then
                _NumberSpacingName = value
                RaiseEvent OnChangeValue(Me, "NumberSpacingName", value)
            End If
        End Set
    End Property
#End Region

#Region "Category"
    Private _ClassifyTextType As ClassPrintControlEnum.ClassifyTextShowType
    ''' <summary>
    ''' Horizontal layout of category text. CenterNone and CenterVertical centre it, LeftNone puts
    ''' it at the band's left edge, RightNone against its right edge, and Vertical spreads the
    ''' characters across the band. The field starts at the enum's zero value.
    ''' </summary>
    Public Property ClassifyTextType() As ClassPrintControlEnum.ClassifyTextShowType
        Get
            Return _ClassifyTextType
        End Get
        Set(ByVal value As ClassPrintControlEnum.ClassifyTextShowType)
            _ClassifyTextType = value
            RaiseEvent OnChangeValue(Me, "ClassifyTextType", value)
        End Set
    End Property
    Public Property ClassifyTextTypeStr() As String
        Get
            Return _ClassifyTextType.ToString
        End Get
        Set(ByVal value As String)
            Dim IntVal As Integer = Array.IndexOf([Enum].GetNames(GetType(ClassPrintControlEnum.ClassifyTextShowType)), value)
            If IntVal > -1 Then
                ClassifyTextType = [Enum].GetValues(GetType(ClassPrintControlEnum.ClassifyTextShowType))(IntVal)
            End If
        End Set
    End Property
    '-----ClassifyFont
    Private _ClassifyFont As ClassFont = New ClassFont("Arial", 28, DefFontStyle, DefFontUnit)
    ''' <summary>
    ''' Starting size for category text. PaintPrint lowers the size one step at a time until the
    ''' text fits inside the band, so this is the largest size used.
    ''' </summary>
    Public Property ClassifyFont() As ClassFont
        Get
            Return _ClassifyFont
        End Get
        Set(ByVal value As ClassFont)
            _ClassifyFont = value
            RaiseEvent OnChangeValue(Me, "ClassifyFont", value)
        End Set
    End Property
    '----- 分類文字顏色
    Private _ClassifyForeColor As ClassColor = New ClassColor()
    Public Property ClassifyForeColor() As ClassColor
        Get
            Return _ClassifyForeColor
        End Get
        Set(ByVal value As ClassColor)
            _ClassifyForeColor = value
            RaiseEvent OnChangeValue(Me, "ClassifyForeColor", value)
        End Set
    End Property
    '----- 分類文字背景
    Private _ClassifyBackColor As ClassColor = New ClassColor(Color.FromArgb(255, 160, 160, 160))
    ''' <summary>
    ''' Fill colour of the category band drawn behind the category text.
    ''' </summary>
    Public Property ClassifyBackColor() As ClassColor
        Get
            Return _ClassifyBackColor
        End Get
        Set(ByVal value As ClassColor)
            _ClassifyBackColor = value
            RaiseEvent OnChangeValue(Me, "ClassifyBackColor", value)
        End Set
    End Property
    Private _ClassifyBackHeight As Integer = 0
    ''' <summary>
    ''' Inset of the category band from the top and bottom of the content box; the band loses twice
    ''' this value in height.
    ''' </summary>
    Public Property ClassifyBackHeight() As Integer
        Get
            Return _ClassifyBackHeight
        End Get
        Set(ByVal value As Integer)
            _ClassifyBackHeight = value
            RaiseEvent OnChangeValue(Me, "ClassifyBackHeight", value)
        End Set
    End Property
    Private _ClassifyBackWidth As Integer = 0
    ''' <summary>
    ''' Inset of the category band from the left and right of the content box; the band loses twice
    ''' this value in width.
    ''' </summary>
    Public Property ClassifyBackWidth() As Integer
        Get
            Return _ClassifyBackWidth
        End Get
        Set(ByVal value As Integer)
            _ClassifyBackWidth = value
            RaiseEvent OnChangeValue(Me, "ClassifyBackWidth", value)
        End Set
    End Property
    Private _ClassifyBackIs3D As Boolean = True
    ''' <summary>
    ''' When True, a one-unit bevel is drawn round the band and the text area shrinks by one unit on
    ''' every side.
    ''' </summary>
    Public Property ClassifyBackIs3D() As Boolean
        Get
            Return _ClassifyBackIs3D
        End Get
        Set(ByVal value As Boolean)
            _ClassifyBackIs3D = value
            RaiseEvent OnChangeValue(Me, "ClassifyBackIs3D", value)
        End Set
    End Property
#End Region

#Region "Filetype"
    Private _FileTypeIsShow As Boolean = False
    ''' <summary>
    ''' Switch for drawing file-type symbols after the song number.
    ''' </summary>
    Public Property FileTypeIsShow() As Boolean
        Get
            Return _FileTypeIsShow
        End Get
        Set(ByVal value As Boolean)
            _FileTypeIsShow = value
            RaiseEvent OnChangeValue(Me, "FileTypeIsShow", value)
        End Set
    End Property
    Private _FileTypeFont As ClassFont = New ClassFont("Arial", 8, DefFontStyle, DefFontUnit)
    ''' <summary>
    ''' Symbols are drawn with a copy of this font whose size GetSongTypeData replaces with
    ''' SingerFont's size.
    ''' </summary>
    Public Property FileTypeFont() As ClassFont
        Get
            Return _FileTypeFont
        End Get
        Set(ByVal value As ClassFont)
            _FileTypeFont = value
            RaiseEvent OnChangeValue(Me, "FileTypeFont", value)
        End Set
    End Property
    Private _FiletypeOffsetX As Integer = 0
    ''' <summary>
    ''' Same rule as SingerOffsetX, applied to the symbol group in PrintSongType: absolute inward
    ''' margin for Left and Right, signed shift for Center.
    ''' </summary>
    Public Property FiletypeOffsetX() As Integer
        Get
            Return _FiletypeOffsetX
        End Get
        Set(ByVal value As Integer)
            _FiletypeOffsetX = value
            RaiseEvent OnChangeValue(Me, "FiletypeOffsetX", value)
        End Set
    End Property
    Private _FiletypeOffsetY As Integer = 0
    ''' <summary>
    ''' Added to the bottom-aligned symbol Y.
    ''' </summary>
    Public Property FiletypeOffsetY() As Integer
        Get
            Return _FiletypeOffsetY
        End Get
        Set(ByVal value As Integer)
            _FiletypeOffsetY = value
            RaiseEvent OnChangeValue(Me, "FiletypeOffsetY", value)
        End Set
    End Property
    Private _FiletypeWidth As Integer = 0
    ''' <summary>
    ''' Width limit for the symbol group. When it is exceeded, whole symbols are dropped from the
    ''' end rather than single characters.
    ''' </summary>
    Public Property FiletypeWidth() As Integer
        Get
            Return _FiletypeWidth
        End Get
        Set(ByVal value As Integer)
            _FiletypeWidth = value
            RaiseEvent OnChangeValue(Me, "FiletypeWidth", value)
        End Set
    End Property
    Private _FileTypeShowType As ClassPrintControlEnum.AlignHorizontalType = ClassPrintControlEnum.AlignHorizontalType.Right
    ''' <summary>
    ''' Alignment of the symbol group; default Right, and values other than Left and Center are
    ''' treated as right.
    ''' </summary>
    Public Property FileTypeShowType() As ClassPrintControlEnum.AlignHorizontalType
        Get
            Return _FileTypeShowType
        End Get
        Set(ByVal value As ClassPrintControlEnum.AlignHorizontalType)
            _FileTypeShowType = value
            RaiseEvent OnChangeValue(Me, "FileTypeShowType", value)
        End Set
    End Property
    Public Property FileTypeShowTypeStr() As String
        Get
            Return _FileTypeShowType.ToString
        End Get
        Set(ByVal value As String)
            Dim IntVal As Integer = Array.IndexOf([Enum].GetNames(GetType(ClassPrintControlEnum.AlignHorizontalType)), value)
            If IntVal > -1 Then
                FileTypeShowType = [Enum].GetValues(GetType(ClassPrintControlEnum.AlignHorizontalType))(IntVal)
            End If
        End Set
    End Property
    Private _FileTypeSeparator As String = ""
    ''' <summary>
    ''' Text drawn between symbols in the table's text colour. The stored value is trimmed, while
    ''' OnChangeValue reports the untrimmed value.
    ''' </summary>
    Public Property FileTypeSeparator() As String
        Get
            Return _FileTypeSeparator
        End Get
        Set(ByVal value As String)
            _FileTypeSeparator = value.Trim
            RaiseEvent OnChangeValue(Me, "FileTypeSeparator", value)
        End Set
    End Property
    Private _FileTypeCdStr As String = ""
    ''' <summary>
    ''' Symbol text shown when the song type contains "CD" that is not the start of "CDG"; it is
    ''' stored trimmed, and an empty value hides this type. The other *Str properties follow the
    ''' same rule for their own type text, and each *Color property gives its symbol's colour.
    ''' </summary>
    Public Property FileTypeCdStr() As String
        Get
            Return _FileTypeCdStr
        End Get
        Set(ByVal value As String)
            _FileTypeCdStr = value.Trim
            RaiseEvent OnChangeValue(Me, "FileTypeCdStr", value)
        End Set
    End Property
    Private _FileTypeCdColor As ClassColor = New ClassColor(255, 0, 0, 0)
    Public Property FileTypeCdColor() As ClassColor
        Get
            Return _FileTypeCdColor
        End Get
        Set(ByVal value As ClassColor)
            _FileTypeCdColor = value
            RaiseEvent OnChangeValue(Me, "FileTypeCdColor", value)
        End Set
    End Property
    Private _FileTypeCdgStr As String = ""
    Public Property FileTypeCdgStr() As String
        Get
            Return _FileTypeCdgStr
        End Get
        Set(ByVal value As String)
            _FileTypeCdgStr = value.Trim
            RaiseEvent OnChangeValue(Me, "FileTypeCdgStr", value)
        End Set
    End Property
    Private _FileTypeCdgColor As ClassColor = New ClassColor(255, 0, 0, 0)
    Public Property FileTypeCdgColor() As ClassColor
        Get
            Return _FileTypeCdgColor
        End Get
        Set(ByVal value As ClassColor)
            _FileTypeCdgColor = value
            RaiseEvent OnChangeValue(Me, "FileTypeCdgColor", value)
        End Set
    End Property
    Private _FileTypeDvdStr As String = ""
    Public Property FileTypeDvdStr() As String
        Get
            Return _FileTypeDvdStr
        End Get
        Set(ByVal value As String)
            _FileTypeDvdStr = value.Trim
            RaiseEvent OnChangeValue(Me, "FileTypeDvdStr", value)
        End Set
    End Property
    Private _FileTypeDvdColor As ClassColor = New ClassColor(255, 0, 0, 0)
    Public Property FileTypeDvdColor() As ClassColor
        Get
            Return _FileTypeDvdColor
        End Get
        Set(ByVal value As ClassColor)
            _FileTypeDvdColor = value
            RaiseEvent OnChangeValue(Me, "FileTypeDvdColor", value)
        End Set
    End Property
    Private _FileTypeMpgStr As String = ""
    Public Property FileTypeMpgStr() As String
        Get
            Return _FileTypeMpgStr
        End Get
        Set(ByVal value As String)
            _FileTypeMpgStr = value.Trim
            RaiseEvent OnChangeValue(Me, "FileTypeMpgStr", value)
        End Set
    End Property
    Private _FileTypeMpgColor As ClassColor = New ClassColor(255, 0, 0, 0)
    Public Property FileTypeMpgColor() As ClassColor
        Get
            Return _FileTypeMpgColor
        End Get
        Set(ByVal value As ClassColor)
            _FileTypeMpgColor = value
            RaiseEvent OnChangeValue(Me, "FileTypeMpgColor", value)
        End Set
    End Property
    Private _FileTypeMp3Str As String = ""
    Public Property FileTypeMp3Str() As String
        Get
            Return _FileTypeMp3Str
        End Get
        Set(ByVal value As String)
            _FileTypeMp3Str = value.Trim
            RaiseEvent OnChangeValue(Me, "FileTypeMp3Str", value)
        End Set
    End Property
    Private _FileTypeMp3Color As ClassColor = New ClassColor(255, 0, 0, 0)
    Public Property FileTypeMp3Color() As ClassColor
        Get
            Return _FileTypeMp3Color
        End Get
        Set(ByVal value As ClassColor)
            _FileTypeMp3Color = value
            RaiseEvent OnChangeValue(Me, "FileTypeMp3Color", value)
        End Set
    End Property
    Private _FileTypeMidiStr As String = ""
    Public Property FileTypeMidiStr() As String
        Get
            Return _FileTypeMidiStr
        End Get
        Set(ByVal value As String)
            _FileTypeMidiStr = value.Trim
            RaiseEvent OnChangeValue(Me, "FileTypeMidiStr", value)
        End Set
    End Property
    Private _FileTypeMidiColor As ClassColor = New ClassColor(255, 0, 0, 0)
    Public Property FileTypeMidiColor() As ClassColor
        Get
            Return _FileTypeMidiColor
        End Get
        Set(ByVal value As ClassColor)
            _FileTypeMidiColor = value
            RaiseEvent OnChangeValue(Me, "FileTypeMidiColor", value)
        End Set
    End Property
    Private _FileTypeAviStr As String = ""
    Public Property FileTypeAviStr() As String
        Get
            Return _FileTypeAviStr
        End Get
        Set(ByVal value As String)
            _FileTypeAviStr = value.Trim
            RaiseEvent OnChangeValue(Me, "FileTypeAviStr", value)
        End Set
    End Property
    Private _FileTypeAviColor As ClassColor = New ClassColor(255, 0, 0, 0)
    Public Property FileTypeAviColor() As ClassColor
        Get
            Return _FileTypeAviColor
        End Get
        Set(ByVal value As ClassColor)
            _FileTypeAviColor = value
            RaiseEvent OnChangeValue(Me, "FileTypeAviColor", value)
        End Set
    End Property
    Private _FileTypeSvcStr As String = ""
    Public Property FileTypeSvcStr() As String
        Get
            Return _FileTypeSvcStr
        End Get
        Set(ByVal value As String)
            _FileTypeSvcStr = value.Trim
            RaiseEvent OnChangeValue(Me, "FileTypeSvcStr", value)
        End Set
    End Property
    Private _FileTypeSvcColor As ClassColor = New ClassColor(255, 0, 0, 0)
    Public Property FileTypeSvcColor() As ClassColor
        Get
            Return _FileTypeSvcColor
        End Get
        Set(ByVal value As ClassColor)
            _FileTypeSvcColor = value
            RaiseEvent OnChangeValue(Me, "FileTypeSvcColor", value)
        End Set
    End Property
#End Region

#Region "Data"

    ''' <summary>
    ''' Cell contents in drawing order. PaintPrint fills column 1 top to bottom, then column 2, so
    ''' index = (column - 1) * Rows + (row - 1); with 20 rows, index 25 is column 2, row 6.
    ''' </summary>
    Private _Item() As ClassPrintSongTableDataType
    Default Public Property Item(ByVal TmpIndex As Integer) As ClassPrintSongTableDataType
        Get
            ' Out-of-range indexes show an error box. The getter then returns Nothing and the
            ' setter stores nothing, so callers have to check the index or the result themselves.
            If TmpIndex > -1 AndAlso TmpIndex < _Item.Length Then
                Return _Item(TmpIndex)
            Else
                MessageBox.Show("Error : PrintSongTable.Item(TmpIndex)  Get Error" & ControlChars.NewLine & "TmpIndex is " & TmpIndex, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            End If
        End Get
        Set(ByVal value As ClassPrintSongTableDataType)
            If TmpIndex > -1 AndAlso TmpIndex < _Item.Length Then
                _Item(TmpIndex) = value
            Else
                MessageBox.Show("Error : PrintSongTable.Item(TmpIndex)  Set Error" & ControlChars.NewLine & "TmpIndex is " & TmpIndex, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Highest valid index, or -1 for an empty array; with 20 rows and 2 columns it is 39.
    ''' </summary>
    Public ReadOnly Property ItemUbound() As Integer
        Get
            If _Item.Length > 0 Then
                Return _Item.Length - 1
            Else
                Return -1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns a new array holding each cell's Clone result, so replacing entries in it does not
    ''' touch this table's array. An empty table gives a zero-length array, not Nothing. Clone uses
    ''' it to give the copy its own cells.
    ''' </summary>
    Public ReadOnly Property ItemGetAll() As ClassPrintSongTableDataType()
        Get
            Dim Ubound As Integer = ItemUbound
            If Ubound > -1 Then
                Dim TmpItem(Ubound) As ClassPrintSongTableDataType
                For i As Integer = 0 To Ubound
                    TmpItem(i) = _Item(i).Clone
                Next
                Return TmpItem
            Else
                Return New ClassPrintSongTableDataType(-1) {}
            End If
        End Get
    End Property
    ''' <summary>
    ''' Discards all cell data and allocates Rows * Cols new empty cells without raising
    ''' OnChangeValue.
    ''' </summary>
    Public Sub ItemClear()
        ReDim _Item(Rows * Cols - 1)
        For i As Integer = 0 To Rows * Cols - 1
            _Item(i) = New ClassPrintSongTableDataType
        Next
    End Sub

#End Region

#Region "Print"

    ''' <summary>
    ''' Draws the whole table with its top-left corner at (TmpBeginX, TmpBeginY). Layout maths is
    ''' done in table-relative units, and the offset is added only at the draw calls. The order is:
    ''' optional background, outer frame, column frames, top and bottom lines, then for each cell
    ''' its rectangle or underline followed by its content. A zero or negative width or height draws
    ''' nothing.
    ''' </summary>
    Public Overrides Sub PaintPrint(ByVal TmpPrintGraphics As Graphics, ByVal TmpBeginX As Integer, ByVal TmpBeginY As Integer)
        Dim TmpClassFont As ClassFont = New ClassFont(TextFont.FontName, CInt(TextFont.Size), TextFont.Style, TextFont.Unit)
        Dim TmpFont As Font

        Dim TmpBx, TmpBy, TmpBw, TmpBh As Single
        Dim Tmpi, Tmpj As Integer
        Dim TmpPen As Pen
        TmpBw = Me.Size.Width
        TmpBh = Me.Size.Height
        If TmpBw > 0 AndAlso TmpBh > 0 Then
            Dim TmpStr As String = ""
            Dim TmpStr2 As String = ""
            Dim TmpSingerInfo As New ClassPrintSongTableSingerInfo
            Dim TmpPinyinInfo As New ClassPrintSongTableSingerInfo
            Dim TmpSongFileInfo As New ClassPrintSongTableSingerInfo
            ' Bevel pens for category bands: the first colour draws the top and left edges, the
            ' second the bottom and right edges.
            Dim TmpColor1 As New ClassColor("dddddd")
            Dim TmpColor2 As New ClassColor("000000")
            ' Grid positions past the end of the array still get their rectangle or underline, but
            ' no content.
            Dim TmpItemUbound As Integer = _Item.Length - 1

            If Me.IsShowBackColor = True Then
                TmpPrintGraphics.FillRectangle(BackColor.SolidBrush, TmpBeginX, TmpBeginY, TmpBw, TmpBh)
            End If
            ' GDI+ centres a pen on its path, so the rectangle is moved in by half the pen and
            ' shrunk by the full width, keeping the stroke inside the table. Border 4 puts the
            ' rectangle at (2, 2) with size Width - 4 by Height - 4.
            If _Border > 0 Then
                Tmpi = _Border / 2
                Tmpj = Tmpi
                TmpPen = New Pen(ForeColor.Color, _Border)
                TmpBx = Tmpi + TmpBeginX
                TmpBy = Tmpj + TmpBeginY
                TmpBw = _Size.Width - _Border
                TmpBh = _Size.Height - _Border
                TmpPrintGraphics.DrawRectangle(TmpPen, TmpBx, TmpBy, TmpBw, TmpBh)
            End If
            ' One rectangle per column, inset by half the pen like the outer frame. With RowWidth
            ' 295, Spacing 10 and ColBorder 2, column 2's rectangle starts at 295 + 10 + 1 = 306
            ' and is 293 wide.
            If _ColBorder > 0 Then
                TmpPen = New Pen(ForeColor.Color, _ColBorder)
                TmpBw = RowWidth - _ColBorder
                TmpBh = _Size.Height - _ColBorder
                For a As Integer = 1 To Cols
                    Tmpi = (a - 1) * RowWidth + (a - 1) * _Spacing + _ColBorder / 2
                    Tmpj = _ColBorder / 2
                    TmpBx = Tmpi + TmpBeginX
                    TmpBy = Tmpj + TmpBeginY
                    TmpPrintGraphics.DrawRectangle(TmpPen, TmpBx, TmpBy, TmpBw, TmpBh)

                Next
            End If
            TmpPen = New Pen(ForeColor.Color, _TopBottomLine)
            ' The top line runs half its width below the top edge and the bottom line at Height -
            ' 1 minus half its width, so both strokes stay inside the table; with TopBottomLine 2
            ' and Height 800 they sit at Y 1 and Y 798.
            If TopBottomLine > 0 AndAlso Border = 0 Then
                Dim TmpHalf As Integer
                TmpHalf = _TopBottomLine / 2
                TmpBx = TmpBeginX
                TmpBy = TmpHalf + TmpBeginY
                TmpBw = Me.Size.Width + TmpBeginX
                TmpBh = TmpHalf + TmpBeginY
                TmpPrintGraphics.DrawLine(TmpPen, TmpBx, TmpBy, TmpBw, TmpBh)
                TmpBx = TmpBeginX
                TmpBy = Me.Size.Height - 1 - TmpHalf + TmpBeginY
                TmpBw = Me.Size.Width + TmpBeginX
                TmpBh = Me.Size.Height - 1 - TmpHalf + TmpBeginY
                TmpPrintGraphics.DrawLine(TmpPen, TmpBx, TmpBy, TmpBw, TmpBh)
            End If
            ' Running cell index. It advances once per grid position whether or not the cell has
            ' content, which keeps the column-major mapping of _Item.
            Dim Tmpi2 As Integer = 0
            Dim TmpRowPen As Pen = New Pen(ForeColor.Color, _RowBorder)
            Dim TmpPen2 As Pen = New Pen(ForeColor.Color, _Underline)
            Dim Tmpw, Tmph As Integer
            Tmpw = RowWidth - _RowBorder
            Tmph = RowHeight
            For a As Integer = 1 To Cols
                For b As Integer = 1 To Rows
                    TmpStr = ""
                    ' The name is read here only to decide whether an optional underline is drawn.
                    If Tmpi2 <= TmpItemUbound Then
                        TmpStr = _Item(Tmpi2).SongNameValue
                    End If
                    ' Full cell rectangle, drawn from the cell's own corner without a half-pen
                    ' inset; when it is drawn, the underline branch below is skipped.
                    If _RowBorder > 0 Then
                        Tmpi = (a - 1) * RowWidth + (a - 1) * _Spacing
                        Tmpj = (b - 1) * RowHeight
                        Tmph = RowHeight
                        Tmpw = RowWidth
                        TmpPrintGraphics.DrawRectangle(TmpRowPen, Tmpi + TmpBeginX, Tmpj + TmpBeginY, Tmpw, Tmph)
                    ElseIf _Underline > 0 AndAlso (TmpStr <> "" OrElse _IsAllShowUnderline = True) Then
                        Tmpi = (a - 1) * RowWidth + (a - 1) * _Spacing
                        Tmpj = b * RowHeight + _Underline + 1
                        Tmpw = RowWidth
                        If b <> Rows Then
                            TmpPrintGraphics.DrawLine(TmpPen2, Tmpi + TmpBeginX, Tmpj + TmpBeginY, Tmpi + Tmpw - 1 + TmpBeginX, Tmpj + TmpBeginY)
                        End If
                    End If
                    If Tmpi2 <= TmpItemUbound Then
                        TmpSingerInfo = New ClassPrintSongTableSingerInfo
                        TmpPinyinInfo = New ClassPrintSongTableSingerInfo
                        TmpSongFileInfo = New ClassPrintSongTableSingerInfo
                        ' Content box of the cell. With RowWidth 295, RowHeight 40, Underline 2,
                        ' TopBottomLine 2 and RowBorder 0, row 1 of column 1 gets X 1, Y 0 + 2 + 1
                        ' + 1 = 4, width 295 and height 40 - 3 = 37. The three info objects are
                        ' renewed per cell so one cell's singer or pinyin box cannot limit the
                        ' next cell's name.
                        Tmpi = (a - 1) * RowWidth + (a - 1) * _Spacing + _RowBorder / 2 + 1
                        Tmpj = (b - 1) * RowHeight + _Underline + _TopBottomLine / 2 + 1
                        Tmpw = RowWidth - _RowBorder / 2
                        Tmph = RowHeight - (_Underline + _TopBottomLine / 2)
                        ' DateTypeValue decides the content: Classify draws a category band,
                        ' Number draws a song line, and any other value leaves the cell with only
                        ' its lines.
                        Select Case _Item(Tmpi2).DateTypeValue
                            Case ClassPrintSongTableDataEnum.Classify
                                ' The band is pulled back one unit left and narrowed by one, then
                                ' inset by ClassifyBackWidth and ClassifyBackHeight on each side.
                                ' Continuing the example with width inset 3 and height inset 2: X
                                ' 1 - 1 + 3 = 3, width 295 - 1 - 6 = 288, Y 4 + 2 = 6, height 37 -
                                ' 4 = 33.
                                Tmpi = Tmpi - 1
                                Tmpw = Tmpw - 1
                                Tmpi = Tmpi + _ClassifyBackWidth
                                Tmpj = Tmpj + _ClassifyBackHeight
                                Tmpw = Tmpw - _ClassifyBackWidth * 2
                                Tmph = Tmph - _ClassifyBackHeight * 2
                                TmpPrintGraphics.FillRectangle(New SolidBrush(ClassifyBackColor.Color), TmpBeginX + Tmpi, TmpBeginY + Tmpj, Tmpw, Tmph)
                                ' The top and left edges take the first bevel colour, the bottom
                                ' and right the second. The text area then shrinks by one unit on
                                ' every side so the text starts inside the bevel.
                                If _ClassifyBackIs3D = True Then
                                    ' 畫 3D 立體背景
                                    Dim x1 As Integer = TmpBeginX + Tmpi
                                    Dim x2 As Integer = TmpBeginX + Tmpi + Tmpw - 1
                                    Dim y1 As Integer = TmpBeginY + Tmpj
                                    Dim y2 As Integer = TmpBeginY + Tmpj + Tmph - 1
                                    TmpPrintGraphics.DrawLine(TmpColor1.Pen, x1, y1, x2, y1)
                                    TmpPrintGraphics.DrawLine(TmpColor1.Pen, x1, y1, x1, y2)
                                    TmpPrintGraphics.DrawLine(TmpColor2.Pen, x1, y2, x2, y2)
                                    TmpPrintGraphics.DrawLine(TmpColor2.Pen, x2, y1, x2, y2)
                                    Tmpi = Tmpi + 1
                                    Tmpj = Tmpj + 1
                                    Tmpw = Tmpw - 2
                                    Tmph = Tmph - 2
                                End If
                                TmpStr = _Item(Tmpi2).SongNameValue
                                Dim TmpFont2 As Font = ClassifyFont.Font
                                Dim TmpFontSize As Integer = CInt(ClassifyFont.Size)
                                Dim TmpSizeF As System.Drawing.SizeF
                                TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont2)
                                ' The category font shrinks until the text fits strictly inside
                                ' the band. If it never fits, shrinking stops at size 1 and the
                                ' text is drawn at that size.
                                ' This branch has no Try.
                                Do While (TmpSizeF.Width >= Tmpw OrElse TmpSizeF.Height >= Tmph) AndAlso TmpFontSize > 1
                                    TmpFontSize = TmpFontSize - 1
                                    TmpFont2 = New Font(TmpFont2.FontFamily, TmpFontSize, TmpFont2.Style, TmpFont2.Unit)
                                    ' 轉換字型，量測得到的字串大小就會改變。
                                    TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont2)
                                Loop
                                ' Centres the text vertically using the size measured with the
                                ' final font, plus one unit: a 33-unit band with 29-unit-high text
                                ' moves it down 3.
                                Tmpj = Tmpj + ((Tmph - TmpSizeF.Height) / 2 + 1)
                                Select Case _ClassifyTextType
                                    ' CenterNone and CenterVertical are laid out the same way
                                    ' here: centred across the band.
                                    Case ClassPrintControlEnum.ClassifyTextShowType.CenterNone, ClassPrintControlEnum.ClassifyTextShowType.CenterVertical
                                        Tmpi = Tmpi + ((Tmpw - TmpSizeF.Width) / 2)
                                        TmpPrintGraphics.DrawString(TmpStr, TmpFont2, New SolidBrush(ClassifyForeColor.Color), TmpBeginX + Tmpi, TmpBeginY + Tmpj)
                                    Case ClassPrintControlEnum.ClassifyTextShowType.LeftNone
                                        Tmpi = Tmpi + 0
                                        TmpPrintGraphics.DrawString(TmpStr, TmpFont2, New SolidBrush(ClassifyForeColor.Color), TmpBeginX + Tmpi, TmpBeginY + Tmpj)
                                    Case ClassPrintControlEnum.ClassifyTextShowType.RightNone
                                        ' Right-aligned text ends exactly at the band's right
                                        ' edge, based on the measured width.
                                        Tmpi = Tmpi + (Tmpw - TmpSizeF.Width)
                                        TmpPrintGraphics.DrawString(TmpStr, TmpFont2, New SolidBrush(ClassifyForeColor.Color), TmpBeginX + Tmpi, TmpBeginY + Tmpj)
                                    Case ClassPrintControlEnum.ClassifyTextShowType.Vertical
                                        ' A single character is centred, which also keeps the
                                        ' spacing formula below from dividing by zero.
                                        If TmpStr.Length < 2 Then
                                            Tmpi = Tmpi + ((Tmpw - TmpSizeF.Width) / 2)
                                            TmpPrintGraphics.DrawString(TmpStr, TmpFont2, New SolidBrush(ClassifyForeColor.Color), TmpBeginX + Tmpi, TmpBeginY + Tmpj)
                                        Else
                                            TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr.Substring(TmpStr.Length - 1, 1), TmpFont2)
                                            Dim TmpVerticalA As Integer = 0
                                            ' The characters are spread evenly. The first starts
                                            ' 10 units in, and the step is (width - last character
                                            ' width - 20) / (characters - 1), rounded, so the last
                                            ' character ends about 10 units from the right. A 288
                                            ' band with a 30-wide last character and 4 characters
                                            ' gives a step of 238 / 3 = 79 and starts at 10, 89,
                                            ' 168 and 247.
                                            Dim TmpVerticalB As Integer = (Tmpw - TmpSizeF.Width - 20) / (TmpStr.Length - 1)
                                            Dim TmpVerticalStr As String = ""
                                            Dim TmpVerticalX As Integer = 0
                                            For TmpVerticalA = 0 To TmpStr.Length - 1
                                                TmpVerticalStr = TmpStr.Substring(TmpVerticalA, 1)
                                                TmpVerticalX = Tmpi + 10 + TmpVerticalA * TmpVerticalB
                                                TmpPrintGraphics.DrawString(TmpVerticalStr, TmpFont2, New SolidBrush(ClassifyForeColor.Color), TmpBeginX + TmpVerticalX, TmpBeginY + Tmpj)
                                                TmpSizeF = TmpPrintGraphics.MeasureString(TmpVerticalStr, TmpFont2)
                                            Next
                                        End If
                                End Select

                            ' Song line, from left to right: the number, then the reserved number
                            ' width plus NumberSpacingName, then a name region whose bottom also
                            ' holds the singer, symbols and pinyin. Those three are drawn first so
                            ' the name can be shrunk away from them.
                            Case ClassPrintSongTableDataEnum.Number
                                '歌本編號
                                TmpFont = Me.NumberFont.Font
                                Dim TmpY As Integer = CInt(TmpFont.Size)
                                Dim TmpSizeF As System.Drawing.SizeF
                                Dim TmpSizeH, TmpSizeW As Integer
                                Dim TmpVerticalBeginX, TmpVerticalBeginY As Integer
                                TmpStr = _Item(Tmpi2).NumberValue
                                ' Truncates to NumberLen characters when the limit is set; a
                                ' NumberLen of 0 keeps the full number text.
                                If TmpStr.Length > _NumberLen AndAlso _NumberLen > 0 Then
                                    TmpStr = TmpStr.Substring(0, _NumberLen)
                                End If
                                TmpVerticalBeginX = Tmpi + Me.NumberOffsetX
                                TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont)

                                TmpSizeW = TmpSizeF.Width
                                TmpSizeH = TmpSizeF.Height
                                ' Vertically centres the number, then adds an eighth of the font
                                ' size plus NumberOffsetY. A box at Y 4 with height 37, a measured
                                ' height of 30 and size 24 gives 4 + 3.5 + 3 = 10.5, which the
                                ' Integer assignment rounds to 10.
                                TmpVerticalBeginY = Tmpj + ((Tmph - TmpSizeH) / 2) + TmpFont.Size / 8 + Me.NumberOffsetY
                                TmpPrintGraphics.DrawString(TmpStr, TmpFont, NumberColor.SolidBrush, TmpBeginX + TmpVerticalBeginX, TmpBeginY + TmpVerticalBeginY)

                                ' The next column starts after the width of NumberLen zeros, so
                                ' names line up in every row. A quarter of the font size (size /
                                ' WordDivisor) is taken off the measured width to close the gap
                                ' MeasureString leaves after text. With NumberLen 7, size 24 and a
                                ' 120-unit measurement, the name starts 120 - 6 = 114 units after
                                ' the number's X.
                                TmpSizeF = TmpPrintGraphics.MeasureString(StrDup(_NumberLen, "0"), TmpFont)
                                ' NumberOffsetX is already inside TmpVerticalBeginX, so the name
                                ' start moves by it once, and Tmpw shrinks by it once.
                                Tmpi = TmpVerticalBeginX + TmpSizeF.Width - TmpY / WordDivisor
                                Tmpw = Tmpw - (TmpSizeF.Width - TmpY / WordDivisor + Me.NumberOffsetX)

                                ' 加入歌本編號後的空格
                                Tmpi = Tmpi + Me.NumberSpacingName

                                ' The song type is uppercased and trimmed before matching, so
                                ' "dvd" and " DVD " find the same symbol.
                                TmpStr = _Item(Tmpi2).SongTypeValue.ToUpper.Trim
                                ' Symbol data is built for every numbered cell, even when file
                                ' types are hidden or the name is empty.
                                Dim TmpSongTypeData As ClassSongTypeSymbolItem = GetSongTypeData(TmpStr, TmpPrintGraphics)

                                TmpStr2 = ""
                                ' A cell with an empty song name shows only its number.
                                If _Item(Tmpi2).SongNameValue <> "" Then
                                    Dim TmpSinger As String = _Item(Tmpi2).SingerValue
                                    If _IsShowSinger = True AndAlso TmpSinger <> "" Then
                                        ' The singer, symbols and pinyin are placed against the
                                        ' bottom of the same box, and each call returns where it
                                        ' drew so the name can avoid it.
                                        TmpSingerInfo = PrintSinger(TmpPrintGraphics, TmpSinger, Tmpi, Tmpj, Tmpw, Tmph, TmpBeginX, TmpBeginY)
                                    End If
                                    If _FileTypeIsShow = True AndAlso TmpSongTypeData.IsShow = True Then
                                        TmpSongFileInfo = PrintSongType(TmpPrintGraphics, TmpSingerInfo, Tmpi, Tmpj, Tmpw, Tmph, TmpBeginX, TmpBeginY, TmpSongTypeData)
                                    End If
                                    If _IsShowPinyin <> ShowPinyinType.None Then
                                        TmpStr = ""
                                        Select Case _IsShowPinyin
                                            Case ShowPinyinType.IsEn
                                                TmpStr = _Item(Tmpi2).PinyinValue
                                            Case ShowPinyinType.IsLyric
                                                TmpStr = _Item(Tmpi2).LyricValue
                                            Case ShowPinyinType.IsTw
                                                TmpStr = _Item(Tmpi2).TwPinyinValue
                                        End Select
                                        ' PrintPinyin draws nothing when the chosen field is blank
                                        ' or only spaces.
                                        TmpPinyinInfo = PrintPinyin(TmpPrintGraphics, TmpStr, Tmpi, Tmpj, Tmpw, Tmph, TmpBeginX, TmpBeginY)
                                    End If
                                    Dim TmpInitialBottom As Single = 0
                                    ' Separate initial: the first character is drawn in
                                    ' InitialFont at the box's left. The box then moves right and
                                    ' narrows by that character's width less a quarter of its font
                                    ' size.
                                    If _IsChangeInitialSize = False Then
                                        TmpStr = _Item(Tmpi2).SongNameValue.Substring(0, 1)
                                        TmpFont = InitialFont.Font
                                        TmpY = TmpFont.Size
                                        TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont)
                                        TmpVerticalBeginX = Tmpi

                                        ' When the box is shorter than the initial's height less
                                        ' an eighth of its font size, the initial goes to the box
                                        ' top. Otherwise it is centred and moved down by an eighth
                                        ' of the size.
                                        If Tmph < TmpSizeF.Height - TmpFont.Size / 8 Then
                                            TmpVerticalBeginY = Int(Tmpj) ' 太小時，直接指到最上面
                                        Else
                                            TmpVerticalBeginY = Int(Tmpj + (Tmph - TmpSizeF.Height) / 2 + TmpFont.Size / 8)
                                        End If
                                        ' TmpInitialBottom keeps the Y the initial was drawn at;
                                        ' the rest of the name later starts at the same Y.
                                        TmpInitialBottom = TmpVerticalBeginY
                                        TmpPrintGraphics.DrawString(TmpStr, TmpFont, InitialColor.SolidBrush, TmpBeginX + TmpVerticalBeginX, TmpBeginY + TmpVerticalBeginY)

                                        Tmpi = Tmpi + ((TmpSizeF.Width - TmpY / WordDivisor))
                                        Tmpw = Tmpw - ((TmpSizeF.Width - TmpY / WordDivisor))
                                        ' A one-character name leaves TmpStr2 empty, so only the
                                        ' initial is printed.
                                        If _Item(Tmpi2).SongNameValue.Length > 1 Then
                                            TmpStr2 = _Item(Tmpi2).SongNameValue.Substring(1)
                                        End If
                                    Else
                                        TmpStr2 = _Item(Tmpi2).SongNameValue
                                    End If
                                    TmpStr = TmpStr2.Trim
                                    ' A failure while fitting or drawing the name shows a message
                                    ' and the loop goes on with the next cell.
                                    Try
                                        Dim TmpSongNameBottom As New ClassPrintSongTableSingerInfo
                                        ' Corner the name must not cross. It starts at the box's
                                        ' bottom-right and takes the smallest X and the smallest Y
                                        ' among the singer, pinyin and symbol boxes that were
                                        ' drawn. A box ending at (295, 41) with a singer at (235,
                                        ' 24) gives the corner (235, 24).
                                        TmpSongNameBottom.X = Tmpi + Tmpw
                                        TmpSongNameBottom.Y = Tmpj + Tmph
                                        If TmpSingerInfo.IsHave = True Then
                                            If TmpSingerInfo.X < TmpSongNameBottom.X Then
                                                TmpSongNameBottom.X = TmpSingerInfo.X
                                            End If
                                            If TmpSingerInfo.Y < TmpSongNameBottom.Y Then
                                                TmpSongNameBottom.Y = TmpSingerInfo.Y
                                            End If
                                        End If
                                        If TmpPinyinInfo.IsHave = True Then
                                            If TmpPinyinInfo.X < TmpSongNameBottom.X Then
                                                TmpSongNameBottom.X = TmpPinyinInfo.X
                                            End If
                                            If TmpPinyinInfo.Y < TmpSongNameBottom.Y Then
                                                TmpSongNameBottom.Y = TmpPinyinInfo.Y
                                            End If
                                        End If
                                        If TmpSongFileInfo.IsHave = True Then
                                            If TmpSongFileInfo.X < TmpSongNameBottom.X Then
                                                TmpSongNameBottom.X = TmpSongFileInfo.X
                                            End If
                                            If TmpSongFileInfo.Y < TmpSongNameBottom.Y Then
                                                TmpSongNameBottom.Y = TmpSongFileInfo.Y
                                            End If
                                        End If

                                        ' 自動將字縮小
                                        If _IsChangeInitialSize = False Then
                                            ' With a separate initial, the name starts at the
                                            ' initial's Y, and its height limit becomes the part
                                            ' of the box below that Y, plus one.
                                            TmpVerticalBeginY = TmpInitialBottom
                                            Tmph = Tmph - (TmpVerticalBeginY - Tmpj) + 1
                                        Else
                                            ' Without one, TmpSizeF and TmpFont still hold the
                                            ' measurement of the NumberLen zeros in NumberFont.
                                            ' The name's top is therefore placed from that height
                                            ' plus a quarter of NumberFont's size.
                                            TmpVerticalBeginY = Tmpj + (Tmph - TmpSizeF.Height) / 2 + TmpFont.Size / 4
                                        End If
                                        TmpVerticalBeginX = Tmpi

                                        ' 字型是否塞不進去
                                        Dim TmpCheck As Boolean = True
                                        ' The fitting loop works on an Integer size and builds a
                                        ' new Font from TextFont's family, style and unit at each
                                        ' step, so TextFont itself is left as it was.
                                        TmpFont = Me.TextFont.Font
                                        TmpY = TmpFont.Size
                                        TmpFont = New Font(TmpFont.FontFamily, TmpY, TmpFont.Style, TmpFont.Unit)
                                        TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont)
                                        ' TmpCheck is False when the name's bottom-right corner
                                        ' passes the corner gathered from the singer, pinyin and
                                        ' symbol boxes.
                                        TmpCheck = CheckSongNameNotCover(TmpVerticalBeginX, TmpVerticalBeginY, TmpSizeF, TmpSongNameBottom.X, TmpSongNameBottom.Y)

                                        ' 太寬太高 or 與底圖重疊時，重新設定字型
                                        Do While (TmpSizeF.Width >= Tmpw OrElse TmpSizeF.Height >= Tmph OrElse TmpCheck = False) AndAlso TmpY > 8
                                            TmpY = TmpY - 1
                                            TmpFont = New Font(TmpFont.FontFamily, TmpY, TmpFont.Style, TmpFont.Unit)
                                            ' 轉換字型，量測得到的字串大小就會改變。
                                            TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont)
                                            TmpCheck = CheckSongNameNotCover(TmpVerticalBeginX, TmpVerticalBeginY, TmpSizeF, TmpSongNameBottom.X, TmpSongNameBottom.Y)
                                        Loop

                                        ' Once the size is 8 or less, characters are cut from the
                                        ' end until the text fits the box's width and height,
                                        ' without rechecking the overlap corner. This also runs
                                        ' when TextFont starts at 8 or below.
                                        If TmpY <= 8 Then ' Font Size 已開始小於 8
                                            TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont)
                                            Do While (TmpSizeF.Width >= Tmpw OrElse TmpSizeF.Height >= Tmph) AndAlso TmpStr <> ""
                                                TmpStr = TmpStr.Substring(0, TmpStr.Length - 1)
                                                TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont)
                                            Loop
                                        End If

                                        ' The name is drawn at the position found above with
                                        ' whatever is left of the text; an empty string draws
                                        ' nothing.
                                        TmpPrintGraphics.DrawString(TmpStr, TmpFont, TextColor.SolidBrush, TmpBeginX + TmpVerticalBeginX, TmpBeginY + TmpVerticalBeginY)
                                    Catch ex As Exception
                                        MessageBox.Show("SongName Strings " + TmpStr + " Error", "Strings " + TmpStr + " Error", MessageBoxButtons.OK)
                                    End Try
                                End If

                        End Select
                    End If
                    Tmpi2 = Tmpi2 + 1
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when the text's right edge passes TmpCheckX and its bottom edge also
    ''' passes TmpCheckY, that is, when the text reaches into the lower-right region holding the
    ''' bottom items. Text at (100, 10) measuring 120 by 25 ends at (220, 35), so against (200, 30)
    ''' the result is False and against (200, 40) it is True.
    ''' </summary>
    Private Function CheckSongNameNotCover( _
        ByVal TmpX As Single, _
        ByVal TmpY As Single, _
        ByVal TmpSizeF As SizeF, _
        ByVal TmpCheckX As Single, _
        ByVal TmpCheckY As Single) As Boolean
        Dim TmpResult As Boolean = True
        Dim x1 As Single = TmpX + TmpSizeF.Width
        Dim y1 As Single = TmpY + TmpSizeF.Height
        If x1 > TmpCheckX Then
            If y1 > TmpCheckY Then
                TmpResult = False
            End If
        End If
        Return TmpResult
    End Function
    ''' <summary>
    ''' Adds one symbol to TmpData at the next index. It stores a clone of the colour, appends the
    ''' text to SymbolAll, and records a width measured with the symbol font less size /
    ''' WordDivisor, plus the height. TmpIndex and TmpData are carried across all of
    ''' GetSongTypeData's calls.
    ''' </summary>
    Private Sub GetSongTypeDataBase(ByVal TmpStr As String, ByRef TmpIndex As Integer, ByRef TmpColor As ClassColor, ByRef TmpData As ClassSongTypeSymbolItem, ByRef TmpPrintGraphics As Graphics)
        Dim CheckSymbol As Boolean = False
        ' A symbol is skipped only when its text matches an added symbol and the colour check
        ' passes. The first symbol is always added because TmpIndex starts at -1. Each added
        ' symbol increments TmpIndex, which the caller reads back as the last used index.
        Dim I As Integer = -1
        ' Only the entries added so far, 0 to TmpIndex, are searched. For example, DvdStr and
        ' MpgStr both set to the same text in the same colour give one symbol; in different
        ' colours they give two.
        For K As Integer = 0 To TmpIndex
            If TmpData.Items(K).Text = TmpStr Then
                I = K
                Exit For
            End If
        Next
        If TmpIndex > -1 AndAlso I > -1 Then
            If TmpData.Items(I).Color.ARGB = TmpColor.ARGB Then
                CheckSymbol = True
            End If
        End If
        If CheckSymbol = False Then
            TmpIndex = TmpIndex + 1
            TmpData.Items(TmpIndex).Text = TmpStr
            TmpData.Items(TmpIndex).Color = TmpColor.Clone
            TmpData.SymbolAll += TmpStr
            Dim TmpSizeF As SizeF = TmpPrintGraphics.MeasureString(TmpData.Items(TmpIndex).Text, TmpData.Font.Font)
            TmpData.Items(TmpIndex).Width = TmpSizeF.Width - TmpData.Font.Font.Size / WordDivisor
            TmpData.Items(TmpIndex).Height = TmpSizeF.Height
        End If
    End Sub
    ''' <summary>
    ''' Divisor for the font-size trim applied to measured widths in this class: width minus size /
    ''' 4 by default. Clone copies it.
    ''' </summary>
    Private WordDivisor As Integer = 4
    ''' <summary>
    ''' Turns a song-type string into an ordered symbol list. Types are tested as substrings in a
    ''' fixed order, DVD, MPG, AVI, MP3, MIDI, CDG, CD, SVC, which is also the left-to-right drawing
    ''' order, and a type adds a symbol only when its *Str setting is not empty. "MP3 DVD" with
    ''' FileTypeDvdStr "D" and FileTypeMp3Str "M" yields D then M and Count 2; an empty type yields
    ''' Count 0.
    ''' </summary>
    Private Function GetSongTypeData(ByVal TmpSongType As String, ByRef TmpPrintGraphics As Graphics) As ClassSongTypeSymbolItem
        Dim TmpResult As New ClassSongTypeSymbolItem
        TmpResult.Text = TmpSongType
        Dim IndexOf1 As Integer = -1
        Dim IndexOf2 As Integer = -1
        Dim TmpStr As String = ""
        Dim IndexI As Integer = -1

        If TmpSongType <> "" Then
            TmpResult.Font = _FileTypeFont.Clone
            TmpResult.Font.Size = SingerFont.Size
            ' Count is set provisionally and replaced by the number of symbols added once all
            ' types are checked.
            TmpResult.Count = 8
            TmpStr = _FileTypeDvdStr
            Dim TmpColor As ClassColor = _FileTypeDvdColor.Clone
            If TmpStr <> "" AndAlso TmpSongType.IndexOf("DVD") > -1 Then
                GetSongTypeDataBase(TmpStr, IndexI, TmpColor, TmpResult, TmpPrintGraphics)
            End If
            TmpStr = _FileTypeMpgStr
            TmpColor = _FileTypeMpgColor.Clone
            If TmpStr <> "" AndAlso TmpSongType.IndexOf("MPG") > -1 Then
                GetSongTypeDataBase(TmpStr, IndexI, TmpColor, TmpResult, TmpPrintGraphics)
            End If
            TmpStr = _FileTypeAviStr
            TmpColor = _FileTypeAviColor.Clone
            If TmpStr <> "" AndAlso TmpSongType.IndexOf("AVI") > -1 Then
                GetSongTypeDataBase(TmpStr, IndexI, TmpColor, TmpResult, TmpPrintGraphics)
            End If
            TmpStr = _FileTypeMp3Str
            TmpColor = _FileTypeMp3Color.Clone
            If TmpStr <> "" AndAlso TmpSongType.IndexOf("MP3") > -1 Then
                GetSongTypeDataBase(TmpStr, IndexI, TmpColor, TmpResult, TmpPrintGraphics)
            End If
            TmpStr = _FileTypeMidiStr
            TmpColor = _FileTypeMidiColor.Clone
            If TmpStr <> "" AndAlso TmpSongType.IndexOf("MIDI") > -1 Then
                GetSongTypeDataBase(TmpStr, IndexI, TmpColor, TmpResult, TmpPrintGraphics)
            End If
            TmpStr = _FileTypeCdgStr
            TmpColor = _FileTypeCdgColor.Clone
            If TmpStr <> "" AndAlso TmpSongType.IndexOf("CDG") > -1 Then
                GetSongTypeDataBase(TmpStr, IndexI, TmpColor, TmpResult, TmpPrintGraphics)
            End If
            TmpStr = _FileTypeCdStr
            TmpColor = _FileTypeCdColor.Clone
            ' 排除即將顯示 CDG 的可能
            IndexOf1 = TmpSongType.IndexOf("CD")
            ' Worked cases: "CDG" gives 0 for both searches, so the CD search starts at 1 and
            ' finds nothing. "CD CDG" gives 0 and 3, so the search starts at 0 and finds CD. A
            ' string with neither gives -1 twice, and a search from 0 that finds nothing.
            IndexOf2 = TmpSongType.IndexOf("CDG")
            If IndexOf1 = IndexOf2 Then
                IndexOf1 = IndexOf1 + 1
            Else
                IndexOf1 = 0
            End If
            If TmpStr <> "" AndAlso TmpSongType.IndexOf("CD", IndexOf1) > -1 Then
                GetSongTypeDataBase(TmpStr, IndexI, TmpColor, TmpResult, TmpPrintGraphics)
            End If
            TmpStr = _FileTypeSvcStr
            TmpColor = _FileTypeSvcColor.Clone
            If TmpStr <> "" AndAlso TmpSongType.IndexOf("SVC") > -1 Then
                GetSongTypeDataBase(TmpStr, IndexI, TmpColor, TmpResult, TmpPrintGraphics)
            End If
        End If
        ' With at least one symbol, the separator and its trimmed width are stored. The width goes
        ' through CStr and is later added to Single widths in PrintSongType. Count becomes the
        ' last used index plus one.
        If IndexI > -1 Then
            TmpResult.Separator = _FileTypeSeparator
            TmpResult.SeparatorWidth = CStr(0)
            If TmpResult.Separator <> "" Then
                Dim TmpSizeF As SizeF = TmpPrintGraphics.MeasureString(TmpResult.Separator, TmpResult.Font.Font)
                TmpResult.SeparatorWidth = CStr(TmpSizeF.Width - TmpResult.Font.Font.Size / WordDivisor)
            End If
            TmpResult.Count = IndexI + 1
        Else
            TmpResult.Count = 0
        End If
        Return TmpResult
    End Function
    ''' <summary>
    ''' Draws the singer name at the bottom of the content box, aligned by SingerAlignHorizontal,
    ''' cutting characters from the end until it lies inside the box's right edge and within
    ''' SingerWidth. It returns its position in table units, without TmpBeginX and TmpBeginY, for
    ''' the caller's overlap test. The ByRef box arguments are only read. A blank name, a name cut
    ''' to nothing, or a caught error returns the info with IsHave as constructed.
    ''' </summary>
    Private Function PrintSinger( _
           ByRef TmpPrintGraphics As Graphics, _
           ByVal TmpStr As String, _
           ByRef TmpBx As Single, _
           ByRef TmpBy As Single, _
           ByRef TmpBw As Single, _
           ByRef TmpBh As Single, _
           ByRef TmpBeginX As Single, _
           ByRef TmpBeginY As Single _
           ) As ClassPrintSongTableSingerInfo
        Dim Result As New ClassPrintSongTableSingerInfo
        If TmpStr.Trim <> "" Then
            Try
                Dim NewBw As Single = TmpBw
                Dim NewBh As Single = TmpBh
                Dim NewBx As Single = TmpBx
                Dim NewBy As Single = TmpBy
                Dim NewSingerWidth As Integer = SingerWidth
                Dim TmpFont As Font = SingerFont.Font
                Dim TmpSizeF As Drawing.SizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont)
                Dim VerticalBeginX, VerticalBeginY As Single
                VerticalBeginX = 0
                Select Case _SingerAlignHorizontal
                    Case ClassPrintControlEnum.AlignHorizontalType.Left
                        VerticalBeginX = NewBx + System.Math.Abs(_SingerOffsetX)
                    Case ClassPrintControlEnum.AlignHorizontalType.Center
                        VerticalBeginX = NewBx + ((NewBw - TmpSizeF.Width) / 2 + SingerOffsetX)
                    Case Else
                        VerticalBeginX = NewBx + NewBw - TmpSizeF.Width - System.Math.Abs(_SingerOffsetX)
                End Select
                ' Both sides are rounded with CInt, so an overshoot of under half a unit is
                ' accepted. Right aligned with offset 0, box X 130, width 165 and a 60-wide name
                ' give X 235 and an end at exactly 295, which fits. Left aligned with offset 5, a
                ' 170-wide name ends at 305 and is cut.
                Do While (CInt(VerticalBeginX + TmpSizeF.Width) > CInt(NewBx + NewBw) OrElse (NewSingerWidth > 0 AndAlso TmpSizeF.Width > NewSingerWidth)) AndAlso TmpStr.Length > 0
                    TmpStr = TmpStr.Substring(0, TmpStr.Length - 1)
                    TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont)
                    If TmpStr = "" Then Exit Do
                    Select Case _SingerAlignHorizontal
                        Case ClassPrintControlEnum.AlignHorizontalType.Left
                            VerticalBeginX = NewBx + System.Math.Abs(_SingerOffsetX)
                        Case ClassPrintControlEnum.AlignHorizontalType.Center
                            VerticalBeginX = NewBx + ((NewBw - TmpSizeF.Width) / 2 + SingerOffsetX)
                        Case Else
                            VerticalBeginX = NewBx + NewBw - TmpSizeF.Width - System.Math.Abs(_SingerOffsetX)
                    End Select
                Loop
                If TmpStr <> "" Then
                    ' Bottom-aligned: the text's bottom sits one unit below the box bottom before
                    ' SingerOffsetY is added.
                    VerticalBeginY = TmpBy + TmpBh - TmpSizeF.Height + 1 + _SingerOffsetY
                    TmpPrintGraphics.DrawString(TmpStr, TmpFont, SingerColor.SolidBrush, VerticalBeginX + TmpBeginX, VerticalBeginY + TmpBeginY)
                    Result.Text = TmpStr
                    Result.X = VerticalBeginX
                    Result.Y = VerticalBeginY
                    Result.Width = TmpSizeF.Width
                    Result.Height = TmpSizeF.Height
                    ' BoxHeight is the distance from the box top to the text top.
                    Result.BoxHeight = VerticalBeginY - TmpBy
                    Result.FontSize = TmpFont.Size
                    Result.IsHave = True
                End If
            Catch ex As Exception
                MessageBox.Show("SingerName Strings " + TmpStr + " Error", "Strings " + TmpStr + " Error", MessageBoxButtons.OK)
            End Try
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Draws the symbol list as one line at the bottom of the box, aligned by FileTypeShowType,
    ''' with each symbol in its own colour and separators in the table's text colour. When the group
    ''' is too wide, whole symbols are dropped from the end until it fits. Returns the group's
    ''' position in table units, as PrintSinger does.
    ''' </summary>
    Private Function PrintSongType( _
        ByRef TmpPrintGraphics As Graphics, _
        ByVal TmpSinger As ClassPrintSongTableSingerInfo, _
        ByRef TmpBx As Single, _
        ByRef TmpBy As Single, _
        ByRef TmpBw As Single, _
        ByRef TmpBh As Single, _
        ByRef TmpBeginX As Single, _
        ByRef TmpBeginY As Single, _
        ByRef TmpSongTypeData As ClassSongTypeSymbolItem _
        ) As ClassPrintSongTableSingerInfo
        Dim Result As New ClassPrintSongTableSingerInfo
        If TmpSongTypeData.Count > 0 Then
            Try
                Dim NewBw As Single = TmpBw
                Dim NewBh As Single = TmpBh
                Dim NewBx As Single = TmpBx
                Dim NewBy As Single = TmpBy
                Dim NewFiletypeOffsetX As Integer = _FiletypeOffsetX
                Dim NewFiletypeOffsetY As Integer = _FiletypeOffsetY
                Dim NewFiletypeWidth As Integer = FiletypeWidth
                Dim TmpFont As Font = FileTypeFont.Font
                Dim TmpSizeF As Drawing.SizeF
                ' The first fit test uses the list's own Width; later passes rebuild the width
                ' from the symbols kept.
                TmpSizeF.Width = TmpSongTypeData.Width
                Dim VerticalBeginX, VerticalBeginY As Single
                VerticalBeginX = 0
                Select Case _FileTypeShowType
                    Case ClassPrintControlEnum.AlignHorizontalType.Left
                        VerticalBeginX = NewBx + System.Math.Abs(NewFiletypeOffsetX)
                    Case ClassPrintControlEnum.AlignHorizontalType.Center
                        VerticalBeginX = NewBx + ((NewBw - TmpSizeF.Width) / 2 + NewFiletypeOffsetX)
                    Case Else
                        VerticalBeginX = NewBx + NewBw - TmpSizeF.Width - System.Math.Abs(NewFiletypeOffsetX)
                End Select
                Dim x As Integer = TmpSongTypeData.Count - 1 ' 第幾個，從 0 起算
                ' x is the index of the last symbol kept. Each pass drops one and recomputes the
                ' width as item 0 plus separator width and item width for items 1 to x. Widths 20,
                ' 22 and 18 with separator 6 and 50 units of room: when the full list is too wide,
                ' 20 + 6 + 22 = 48 fits, so two symbols are drawn.
                Do While (CInt(VerticalBeginX + TmpSizeF.Width) > CInt(NewBx + NewBw) OrElse (NewFiletypeWidth > 0 AndAlso TmpSizeF.Width > NewFiletypeWidth)) AndAlso x >= 0
                    x = x - 1
                    If x < 0 Then Exit Do
                    TmpSizeF.Width = TmpSongTypeData.Items(0).Width
                    For i As Integer = 1 To x
                        TmpSizeF.Width += TmpSongTypeData.SeparatorWidth + TmpSongTypeData.Items(i).Width
                    Next
                    Select Case _FileTypeShowType
                        Case ClassPrintControlEnum.AlignHorizontalType.Left
                            VerticalBeginX = NewBx + System.Math.Abs(NewFiletypeOffsetX)
                        Case ClassPrintControlEnum.AlignHorizontalType.Center
                            VerticalBeginX = NewBx + ((NewBw - TmpSizeF.Width) / 2 + NewFiletypeOffsetX)
                        Case Else
                            VerticalBeginX = NewBx + NewBw - TmpSizeF.Width - System.Math.Abs(NewFiletypeOffsetX)
                    End Select
                Loop
                ' x below 0 means not even the first symbol fits, so nothing is drawn and IsHave
                ' stays as constructed.
                If x >= 0 Then
                    Dim IsTextColor As ClassColor = Me.TextColor.Clone
                    Dim i As Integer
                    Dim TmpCore As Single = VerticalBeginX
                    ' Y comes from the list's Height, so all symbols share one line box whatever
                    ' their own measured heights.
                    VerticalBeginY = NewBy + NewBh - TmpSongTypeData.Height + 1 + NewFiletypeOffsetY
                    i = 0
                    TmpPrintGraphics.DrawString(TmpSongTypeData.Items(i).Text, TmpSongTypeData.Font.Font, TmpSongTypeData.Items(i).Color.SolidBrush, TmpCore + TmpBeginX, VerticalBeginY + TmpBeginY)
                    TmpCore += TmpSongTypeData.Items(i).Width
                    For i = 1 To x
                        ' An empty separator draws nothing and adds no width; SeparatorWidth is 0
                        ' in that case.
                        If TmpSongTypeData.Separator <> "" Then
                            TmpPrintGraphics.DrawString(TmpSongTypeData.Separator, TmpSongTypeData.Font.Font, IsTextColor.SolidBrush, TmpCore + TmpBeginX, VerticalBeginY + TmpBeginY)
                            TmpCore += TmpSongTypeData.SeparatorWidth
                        End If
                        TmpPrintGraphics.DrawString(TmpSongTypeData.Items(i).Text, TmpSongTypeData.Font.Font, TmpSongTypeData.Items(i).Color.SolidBrush, TmpCore + TmpBeginX, VerticalBeginY + TmpBeginY)
                        TmpCore += TmpSongTypeData.Items(i).Width
                    Next
                    Result.Text = TmpSongTypeData.Text
                    Result.X = VerticalBeginX
                    Result.Y = VerticalBeginY
                    Result.Width = TmpSizeF.Width
                    Result.Height = TmpSongTypeData.Height
                    Result.BoxHeight = VerticalBeginY - TmpBy
                    Result.FontSize = FileTypeFont.Size
                    Result.IsHave = True
                End If
            Catch ex As Exception
                MessageBox.Show("PrintSongType Error: " & TmpSongTypeData.Text & ControlChars.NewLine & ControlChars.NewLine & ex.Message, "PrintSongType Error", MessageBoxButtons.OK)
            End Try
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Same fitting as PrintSinger, but anchored at the left. X is the box's left plus the absolute
    ''' PinyinOffsetX, and the text is cut from the end until it ends within the box and within
    ''' PinyinWidth. It is bottom-aligned with PinyinOffsetY added, and returns its position for the
    ''' caller's overlap test.
    ''' </summary>
    Private Function PrintPinyin( _
        ByRef TmpPrintGraphics As Graphics, _
        ByVal TmpStr As String, _
        ByRef TmpBx As Single, _
        ByRef TmpBy As Single, _
        ByRef TmpBw As Single, _
        ByRef TmpBh As Single, _
        ByRef TmpBeginX As Single, _
        ByRef TmpBeginY As Single _
        ) As ClassPrintSongTableSingerInfo
        Dim Result As New ClassPrintSongTableSingerInfo
        If TmpStr.Trim <> "" Then
            Try
                Dim NewBw As Single = TmpBw
                Dim NewBh As Single = TmpBh
                Dim NewBx As Single = TmpBx
                Dim NewBy As Single = TmpBy
                Dim NewPinyinWidth As Integer = Me.PinyinWidth
                Dim TmpFont As Font = PinyinFont.Font
                Dim TmpSizeF As Drawing.SizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont)
                Dim VerticalBeginX, VerticalBeginY As Single
                VerticalBeginX = 0
                VerticalBeginX = NewBx + System.Math.Abs(_PinyinOffsetX)
                Do While (CInt(VerticalBeginX + TmpSizeF.Width) > CInt(NewBx + NewBw) OrElse (NewPinyinWidth > 0 AndAlso TmpSizeF.Width > NewPinyinWidth)) AndAlso TmpStr.Length > 0
                    TmpStr = TmpStr.Substring(0, TmpStr.Length - 1)
                    TmpSizeF = TmpPrintGraphics.MeasureString(TmpStr, TmpFont)
                    If TmpStr = "" Then Exit Do
                    VerticalBeginX = NewBx + System.Math.Abs(_PinyinOffsetX)
                Loop
                If TmpStr <> "" Then
                    VerticalBeginX = NewBx + System.Math.Abs(_PinyinOffsetX)
                    VerticalBeginY = NewBy + NewBh - TmpSizeF.Height + 1 + _PinyinOffsetY
                    TmpPrintGraphics.DrawString(TmpStr, TmpFont, PinyinColor.SolidBrush, VerticalBeginX + TmpBeginX, VerticalBeginY + TmpBeginY)
                    Result.Text = TmpStr
                    Result.X = VerticalBeginX
                    Result.Y = VerticalBeginY
                    Result.Width = TmpSizeF.Width
                    Result.Height = TmpSizeF.Height
                    Result.BoxHeight = VerticalBeginY - TmpBy
                    Result.FontSize = TmpFont.Size
                    Result.IsHave = True
                End If
            Catch ex As Exception
                MessageBox.Show("PrintPinyin Error: " & TmpStr & ControlChars.NewLine & ControlChars.NewLine & ex.Message, "PrintPinyin Error", MessageBoxButtons.OK)
            End Try
        End If
        Return Result
    End Function

#End Region

#Region "Clone"
    ''' <summary>
    ''' Builds a new table and copies settings into it. Base-class state is copied field by field,
    ''' colours and fonts are assigned through their Clone methods, and the cells come from
    ''' ItemGetAll. _Rows, _Cols and _Item are set as fields, so no rebuild clears the copied cells.
    ''' Properties set through setters raise OnChangeValue on the new object, which has no handlers
    ''' attached yet.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim NewSongTable As New ClassPrintSongTable
        NewSongTable.Name = Name
        NewSongTable.BackColor = Me.BackColor.Clone
        NewSongTable._IsShowBackColor = Me._IsShowBackColor
        NewSongTable.BackgroundImagePath = Me.BackgroundImagePath
        NewSongTable._Location.X = Me._Location.X
        NewSongTable._Location.Y = Me._Location.Y
        NewSongTable._Size.Width = Me._Size.Width
        NewSongTable._Size.Height = Me._Size.Height
        NewSongTable._AutoSize = Me._AutoSize
        NewSongTable._Align = Me._Align
        NewSongTable._Text = Me._Text
        NewSongTable._TextAlign = Me._TextAlign
        NewSongTable._LineHeight = Me._LineHeight
        NewSongTable.TextFont = Me.TextFont.Clone
        NewSongTable.TextColor = Me.TextColor.Clone
        NewSongTable.Tag = Me.Tag
        If Not IsNothing(Me.BackgroundImage) Then
            ' Any image the new table already holds is disposed before the copied bitmap replaces
            ' it.
            If NewSongTable.BackgroundImage IsNot Nothing Then NewSongTable.BackgroundImage.Dispose()
            NewSongTable.BackgroundImage = CType(Me.BackgroundImage.Clone, Bitmap)
        End If
        NewSongTable.ForeColor = Me.ForeColor.Clone
        NewSongTable._Border = Me._Border
        NewSongTable._ColBorder = Me._ColBorder
        NewSongTable._Cols = Me._Cols
        NewSongTable._IsAllShowUnderline = Me._IsAllShowUnderline
        NewSongTable._IsChangeInitialSize = Me._IsChangeInitialSize
        NewSongTable._IsShowPinyin = Me._IsShowPinyin
        NewSongTable._IsShowSinger = Me._IsShowSinger
        NewSongTable._Item = Me.ItemGetAll
        NewSongTable._RowBorder = Me._RowBorder
        NewSongTable._Rows = Me._Rows
        NewSongTable._Spacing = Me._Spacing
        NewSongTable._TopBottomLine = Me._TopBottomLine
        NewSongTable._Underline = Me._Underline
        NewSongTable.ClassifyBackColor = Me.ClassifyBackColor.Clone
        NewSongTable.ClassifyFont = Me.ClassifyFont.Clone
        NewSongTable.ClassifyForeColor = Me.ClassifyForeColor.Clone
        NewSongTable.ClassifyTextType = Me.ClassifyTextType
        NewSongTable.ClassifyBackWidth = Me.ClassifyBackWidth
        NewSongTable.ClassifyBackHeight = Me.ClassifyBackHeight
        NewSongTable.ClassifyBackIs3D = Me.ClassifyBackIs3D
        NewSongTable.InitialColor = Me.InitialColor.Clone
        NewSongTable.InitialFont = Me.InitialFont.Clone
        NewSongTable.NumberColor = Me.NumberColor.Clone
        NewSongTable.NumberFont = Me.NumberFont.Clone
        NewSongTable.NumberLen = Me.NumberLen
        NewSongTable.NumberOffsetX = Me.NumberOffsetX
        NewSongTable.NumberOffsetY = Me.NumberOffsetY
        NewSongTable.NumberSpacingName = Me.NumberSpacingName
        NewSongTable.PinyinColor = Me.PinyinColor.Clone
        NewSongTable.PinyinFont = Me.PinyinFont.Clone
        NewSongTable.PinyinOffsetX = Me.PinyinOffsetX
        NewSongTable.PinyinOffsetY = Me.PinyinOffsetY
        NewSongTable.PinyinWidth = Me.PinyinWidth
        NewSongTable.SingerColor = Me.SingerColor.Clone
        NewSongTable.SingerFont = Me.SingerFont.Clone
        NewSongTable.SingerOffsetX = Me.SingerOffsetX
        NewSongTable.SingerOffsetY = Me.SingerOffsetY
        NewSongTable.SingerWidth = Me.SingerWidth
        NewSongTable.SingerAlignHorizontal = Me.SingerAlignHorizontal
        NewSongTable.TextColor = Me.TextColor.Clone
        NewSongTable.TextFont = Me.TextFont.Clone
        NewSongTable.WordDivisor = Me.WordDivisor
        NewSongTable.FileTypeShowType = Me.FileTypeShowType
        NewSongTable.FiletypeOffsetX = Me.FiletypeOffsetX
        NewSongTable.FiletypeOffsetY = Me.FiletypeOffsetY
        NewSongTable.FiletypeWidth = Me.FiletypeWidth
        NewSongTable._FileTypeAviColor = Me._FileTypeAviColor.Clone
        NewSongTable._FileTypeAviStr = Me._FileTypeAviStr
        NewSongTable._FileTypeCdColor = Me._FileTypeCdColor.Clone
        NewSongTable._FileTypeCdgColor = Me._FileTypeCdgColor.Clone
        NewSongTable._FileTypeCdgStr = Me._FileTypeCdgStr
        NewSongTable._FileTypeCdStr = Me._FileTypeCdStr
        NewSongTable._FileTypeDvdColor = Me._FileTypeDvdColor.Clone
        NewSongTable._FileTypeDvdStr = Me._FileTypeDvdStr
        NewSongTable._FileTypeIsShow = Me._FileTypeIsShow
        NewSongTable._FileTypeFont = Me._FileTypeFont.Clone
        NewSongTable._FileTypeMidiColor = Me._FileTypeMidiColor.Clone
        NewSongTable._FileTypeMidiStr = Me._FileTypeMidiStr
        NewSongTable._FileTypeMp3Color = Me._FileTypeMp3Color.Clone
        NewSongTable._FileTypeMp3Str = Me._FileTypeMp3Str
        NewSongTable._FileTypeMpgColor = Me._FileTypeMpgColor.Clone
        NewSongTable._FileTypeMpgStr = Me._FileTypeMpgStr
        NewSongTable._FileTypeSvcColor = Me._FileTypeSvcColor.Clone
        NewSongTable._FileTypeSvcStr = Me._FileTypeSvcStr
        NewSongTable._FileTypeSeparator = Me._FileTypeSeparator
        Return NewSongTable
    End Function
#End Region

#Region "Xml"
    ''' <summary>
    ''' Builds an element named after the runtime type name, which FromXmlElement checks, and lets
    ''' ClassAddXmlData append the settings in groups. The element belongs to a private XmlDocument,
    ''' so a caller placing it in another document has to import it there first.
    ''' </summary>
    Public Overrides Function XmlElement() As XmlElement
        Dim AddXmlData As New ClassAddXmlData
        Dim doc As New XmlDocument
        Dim XmlNode As XmlNode = doc.CreateElement(Me.GetType.Name)
        AddXmlData.SongTableBasic(doc, XmlNode, Me)
        AddXmlData.SongTableNumber(doc, XmlNode, Me)
        AddXmlData.SongTableInitial(doc, XmlNode, Me)
        AddXmlData.SongTableClassify(doc, XmlNode, Me)
        AddXmlData.SongTableSinger(doc, XmlNode, Me)
        AddXmlData.SongTablePinyin(doc, XmlNode, Me)
        AddXmlData.SongTableFiletype(doc, XmlNode, Me)
        AddXmlData.SongTableOther(doc, XmlNode, Me)
        Return CType(XmlNode, XmlElement)
    End Function
    Public Overrides Sub FromXmlElement(ByRef TmpXmlElement As XmlElement)
        ' Applies a saved element only when its name matches this type's name, ignoring case. Each
        ' child's name is the setting name, and the first attribute called value (any case,
        ' trimmed) holds the text; a child without one passes an empty string. Children are
        ' applied in document order, so Rows or Cols clear the cells wherever they appear, and
        ' each child is read through its Attributes collection, so children are expected to be
        ' elements.
        If TmpXmlElement.Name.ToUpper = Me.GetType.Name.ToUpper Then
            Dim TmpAtt As String = ""
            Dim TmpValue As String = ""

            Dim I As Integer = TmpXmlElement.ChildNodes.Count - 1
            If I >= 0 Then
                For TmpI As Integer = 0 To I
                    Dim J As Integer = TmpXmlElement.ChildNodes(TmpI).Attributes.Count - 1
                    TmpValue = ""
                    For TmpJ As Integer = 0 To J
                        TmpAtt = TmpXmlElement.ChildNodes(TmpI).Attributes.Item(TmpJ).Name
                        If TmpAtt.Trim.ToUpper = "VALUE" Then
                            TmpValue = TmpXmlElement.ChildNodes(TmpI).Attributes(TmpJ).Value
                            Exit For
                        End If
                    Next
                    ChangeAttrib(TmpXmlElement.ChildNodes(TmpI).Name, TmpValue)
                Next
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Applies one setting given as text, matching names while ignoring case; an unknown name
    ''' changes nothing and still returns True. Numbers and booleans go through the range-checked
    ''' setters, so "Rows" with "150" is dropped silently while "30" rebuilds the cell array.
    ''' Colours and fonts are parsed into the existing objects. A conversion error, such as "" for a
    ''' number, is caught, shown in a message box, and returns False.
    ''' </summary>
    Public Overrides Function ChangeAttrib(ByVal TmpAttribName As String, ByVal TmpValue As String) As Boolean
        Dim ret As Boolean = False
        Try

            Select Case TmpAttribName.ToUpper
                Case "Name".ToUpper
                    ' Empty Name and BackColor values keep the current ones; other empty values go
                    ' on to their converters.
                    If Not TmpValue = "" Then Name = TmpValue
                Case "BackColor".ToUpper
                    If Not TmpValue = "" Then BackColor.RGBHex = TmpValue
                Case "IsShowBackColor".ToUpper
                    IsShowBackColor = Convert.ToBoolean(TmpValue)
                Case "BackgroundImageFilePath".ToUpper
                    BackgroundImagePath = TmpValue
                Case "Location".ToUpper
                    Dim TmpArray() As Integer
                    ' At least two integers are needed, otherwise Location stays as it was; Size
                    ' below follows the same rule.
                    TmpArray = ModuleBase.MyStr.IndexStrToArrayInteger(TmpValue, ",")
                    If TmpArray.Length > 1 Then Location = New Point(TmpArray(0), TmpArray(1))
                Case "Size".ToUpper
                    Dim TmpArray() As Integer = ModuleBase.MyStr.IndexStrToArrayInteger(TmpValue, ",")
                    If TmpArray.Length > 1 Then Size = New Size(TmpArray(0), TmpArray(1))
                Case "AutoSize".ToUpper
                    AutoSizeStr = TmpValue
                Case "Align".ToUpper
                    AlignStr = TmpValue
                Case "TextAlign".ToUpper
                    TextAlignStr = TmpValue
                Case "LineHeight".ToUpper
                    LineHeight = Convert.ToInt32(TmpValue)
                Case "TextFont".ToUpper
                    TextFont.FontStr = TmpValue
                Case "TextColor".ToUpper
                    TextColor.RGBHex = TmpValue
                Case "Tag".ToUpper
                    Tag = TmpValue
                Case "ForeColor".ToUpper
                    ForeColor.RGBHex = TmpValue
                Case "Border".ToUpper
                    Border = Convert.ToInt32(TmpValue)
                Case "Cols".ToUpper
                    Cols = Convert.ToInt32(TmpValue)
                Case "Rows".ToUpper
                    Rows = Convert.ToInt32(TmpValue)
                Case "IsAllShowUnderline".ToUpper
                    IsAllShowUnderline = Convert.ToBoolean(TmpValue)
                Case "Underline".ToUpper
                    Underline = Convert.ToInt32(TmpValue)
                Case "IsChangeInitialSize".ToUpper
                    IsChangeInitialSize = Convert.ToBoolean(TmpValue)
                Case "InitialFont".ToUpper
                    InitialFont.FontStr = TmpValue
                Case "InitialColor".ToUpper
                    InitialColor.RGBHex = TmpValue
                Case "IsShowSinger".ToUpper
                    IsShowSinger = Convert.ToBoolean(TmpValue)
                Case "SingerFont".ToUpper
                    SingerFont.FontStr = TmpValue
                Case "SingerColor".ToUpper
                    SingerColor.RGBHex = TmpValue
                Case "SingerOffsetX".ToUpper
                    SingerOffsetX = Convert.ToInt32(TmpValue)
                Case "SingerOffsetY".ToUpper
                    SingerOffsetY = Convert.ToInt32(TmpValue)
                Case "SingerWidth".ToUpper
                    SingerWidth = Convert.ToInt32(TmpValue)
                Case "SingerAlignHorizontal".ToUpper
                    SingerAlignHorizontalStr = TmpValue
                Case "IsShowPinyin".ToUpper
                    IsShowPinyinStr = TmpValue
                Case "PinyinFont".ToUpper
                    PinyinFont.FontStr = TmpValue
                Case "PinyinColor".ToUpper
                    PinyinColor.RGBHex = TmpValue
                Case "PinyinOffsetX".ToUpper
                    PinyinOffsetX = Convert.ToInt32(TmpValue)
                Case "PinyinOffsetY".ToUpper
                    PinyinOffsetY = Convert.ToInt32(TmpValue)
                Case "PinyinWidth".ToUpper
                    PinyinWidth = Convert.ToInt32(TmpValue)
                Case "ClassifyBackColor".ToUpper
                    ClassifyBackColor.RGBHex = TmpValue
                Case "ClassifyFont".ToUpper
                    ClassifyFont.FontStr = TmpValue
                ' The setting name is the text in this Case, and GetAttribValObj uses the same
                ' text, so saved data and both methods have to change together if it is altered.
                Case "ClassifyForeColo".ToUpper
                    ClassifyForeColor.RGBHex = TmpValue
                Case "ClassifyTextType".ToUpper
                    ClassifyTextTypeStr = TmpValue
                Case "ClassifyBackWidth".ToUpper
                    ClassifyBackWidth = Convert.ToInt32(TmpValue)
                Case "ClassifyBackHeight".ToUpper
                    ClassifyBackHeight = Convert.ToInt32(TmpValue)
                Case "ClassifyBackIs3D".ToUpper
                    ClassifyBackIs3D = Convert.ToBoolean(TmpValue)
                Case "NumberLen".ToUpper
                    NumberLen = Convert.ToInt32(TmpValue)
                Case "NumberFont".ToUpper
                    NumberFont.FontStr = TmpValue
                Case "NumberColor".ToUpper
                    NumberColor.RGBHex = TmpValue
                Case "NumberOffsetX".ToUpper
                    NumberOffsetX = Convert.ToInt32(TmpValue)
                Case "NumberOffsetY".ToUpper
                    NumberOffsetY = Convert.ToInt32(TmpValue)
                Case "NumberSpacingName".ToUpper
                    NumberSpacingName = Convert.ToInt32(TmpValue)
                Case "Spacing".ToUpper
                    Spacing = Convert.ToInt32(TmpValue)
                Case "TopBottomLine".ToUpper
                    TopBottomLine = Convert.ToInt32(TmpValue)
                Case "FileTypeIsShow".ToUpper
                    FileTypeIsShow = Convert.ToBoolean(TmpValue)
                Case "FileTypeFont".ToUpper
                    FileTypeFont.FontStr = TmpValue
                Case "FileTypeShowType".ToUpper
                    FileTypeShowTypeStr = TmpValue
                Case "FiletypeOffsetX".ToUpper
                    FiletypeOffsetX = Convert.ToInt32(TmpValue)
                Case "FiletypeOffsetY".ToUpper
                    FiletypeOffsetY = Convert.ToInt32(TmpValue)
                Case "FiletypeWidth".ToUpper
                    FiletypeWidth = Convert.ToInt32(TmpValue)
                Case "FileTypeSeparator".ToUpper
                    FileTypeSeparator = TmpValue
                Case "FileTypeCdStr".ToUpper
                    FileTypeCdStr = TmpValue
                Case "FileTypeCdColor".ToUpper
                    FileTypeCdColor.RGBHex = TmpValue
                Case "FileTypeCdgStr".ToUpper
                    FileTypeCdgStr = TmpValue
                Case "FileTypeCdgColor".ToUpper
                    FileTypeCdgColor.RGBHex = TmpValue
                Case "FileTypeDvdStr".ToUpper
                    FileTypeDvdStr = TmpValue
                Case "FileTypeDvdColor".ToUpper
                    FileTypeDvdColor.RGBHex = TmpValue
                Case "FileTypeMpgStr".ToUpper
                    FileTypeMpgStr = TmpValue
                Case "FileTypeMpgColor".ToUpper
                    FileTypeMpgColor.RGBHex = TmpValue
                Case "FileTypeMp3Str".ToUpper
                    FileTypeMp3Str = TmpValue
                Case "FileTypeMp3Color".ToUpper
                    FileTypeMp3Color.RGBHex = TmpValue
                Case "FileTypeMidiStr".ToUpper
                    FileTypeMidiStr = TmpValue
                Case "FileTypeMidiColor".ToUpper
                    FileTypeMidiColor.RGBHex = TmpValue
                Case "FileTypeAviStr".ToUpper
                    FileTypeAviStr = TmpValue
                Case "FileTypeAviColor".ToUpper
                    FileTypeAviColor.RGBHex = TmpValue
                Case "FileTypeSvcStr".ToUpper
                    FileTypeSvcStr = TmpValue
                Case "FileTypeSvcColor".ToUpper
                    FileTypeSvcColor.RGBHex = TmpValue
            End Select
            ret = True

        Catch ex As Exception
            MessageBox.Show("Change Attrib:" + TmpAttribName + ControlChars.NewLine + ControlChars.NewLine + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)


        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Returns the live value of a setting by name, ignoring case: Color and Font objects for
    ''' colours and fonts, enums and numbers as stored, and Nothing for an unknown name. The results
    ''' are objects, not the text ChangeAttrib accepts, so they cannot be passed back to it
    ''' directly.
    ''' </summary>
    Public Overrides Function GetAttribValObj(ByVal TmpAttribName As String) As Object
        Dim ResultVal As Object = Nothing
        Select Case TmpAttribName.ToUpper
            Case "Name".ToUpper
                ResultVal = Name
            Case "BackColor".ToUpper
                ResultVal = BackColor.Color
            Case "IsShowBackColor".ToUpper
                ResultVal = _IsShowBackColor
            Case "BackgroundImageFilePath".ToUpper
                ResultVal = BackgroundImagePath
            Case "Location".ToUpper
                ' Location and Size are structures, so the caller gets copies, and changing them
                ' does not alter the table.
                ResultVal = _Location
            Case "Size".ToUpper
                ResultVal = _Size
            Case "AutoSize".ToUpper
                ResultVal = _AutoSize
            Case "Align".ToUpper
                ResultVal = _Align
            Case "TextAlign".ToUpper
                ResultVal = _TextAlign
            Case "LineHeight".ToUpper
                ResultVal = _LineHeight
            Case "TextFont".ToUpper
                ResultVal = TextFont.Font
            Case "TextColor".ToUpper
                ResultVal = TextColor.Color
            Case "Tag".ToUpper
                ResultVal = Tag
            Case "ForeColor".ToUpper
                ResultVal = _ForeColor.Color
            Case "Border".ToUpper
                ResultVal = _Border
            Case "Cols".ToUpper
                ResultVal = _Cols
            Case "Rows".ToUpper
                ResultVal = _Rows
            Case "IsAllShowUnderline".ToUpper
                ResultVal = _IsAllShowUnderline
            Case "Underline".ToUpper
                ResultVal = _Underline
            Case "IsChangeInitialSize".ToUpper
                ResultVal = _IsChangeInitialSize
            Case "InitialFont".ToUpper
                ResultVal = InitialFont.Font
            Case "InitialColor".ToUpper
                ResultVal = InitialColor.Color
            Case "IsShowSinger".ToUpper
                ResultVal = _IsShowSinger
            Case "SingerFont".ToUpper
                ResultVal = SingerFont.Font
            Case "SingerColor".ToUpper
                ResultVal = SingerColor.Color
            Case "SingerOffsetX".ToUpper
                ResultVal = _SingerOffsetX
            Case "SingerOffsetY".ToUpper
                ResultVal = _SingerOffsetY
            Case "SingerWidth".ToUpper
                ResultVal = _SingerWidth
            Case "SingerAlignHorizontal".ToUpper
                ResultVal = _SingerAlignHorizontal
            Case "IsShowPinyin".ToUpper
                ResultVal = _IsShowPinyin
            Case "PinyinFont".ToUpper
                ResultVal = _PinyinFont.Font
            Case "PinyinColor".ToUpper
                ResultVal = _PinyinColor.Color
            Case "PinyinOffsetX".ToUpper
                ResultVal = _PinyinOffsetX
            Case "PinyinOffsetY".ToUpper
                ResultVal = _PinyinOffsetY
            Case "PinyinWidth".ToUpper
                ResultVal = _PinyinWidth
            Case "ClassifyBackColor".ToUpper
                ResultVal = _ClassifyBackColor.Color
            Case "ClassifyFont".ToUpper
                ResultVal = _ClassifyFont.Font
            Case "ClassifyForeColo".ToUpper
                ResultVal = _ClassifyForeColor.Color
            Case "ClassifyTextType".ToUpper
                ResultVal = _ClassifyTextType
            Case "ClassifyBackWidth".ToUpper
                ResultVal = _ClassifyBackWidth
            Case "ClassifyBackHeight".ToUpper
                ResultVal = _ClassifyBackHeight
            Case "ClassifyBackIs3D".ToUpper
                ResultVal = _ClassifyBackIs3D
            Case "NumberLen".ToUpper
                ResultVal = _NumberLen
            Case "NumberFont".ToUpper
                ResultVal = _NumberFont.Font
            Case "NumberColor".ToUpper
                ResultVal = _NumberColor.Color
            Case "NumberOffsetX".ToUpper
                ResultVal = NumberOffsetX
            Case "NumberOffsetY".ToUpper
                ResultVal = NumberOffsetY
            Case "NumberSpacingName".ToUpper
                ResultVal = NumberSpacingName
            Case "Spacing".ToUpper
                ResultVal = _Spacing
            Case "TopBottomLine".ToUpper
                ResultVal = _TopBottomLine
            Case "FileTypeIsShow".ToUpper
                ResultVal = _FileTypeIsShow
            Case "FileTypeFont".ToUpper
                ResultVal = FileTypeFont.Font
            Case "FileTypeShowType".ToUpper
                ResultVal = _FileTypeShowType
            Case "FiletypeOffsetX".ToUpper
                ResultVal = _FiletypeOffsetX
            Case "FiletypeOffsetY".ToUpper
                ResultVal = _FiletypeOffsetY
            Case "FiletypeWidth".ToUpper
                ResultVal = _FiletypeWidth
            Case "FileTypeSeparator".ToUpper
                ResultVal = FileTypeSeparator
            Case "FileTypeCdStr".ToUpper
                ResultVal = FileTypeCdStr
            Case "FileTypeCdColor".ToUpper
                ResultVal = FileTypeCdColor.Color
            Case "FileTypeCdgStr".ToUpper
                ResultVal = FileTypeCdgStr
            Case "FileTypeCdgColor".ToUpper
                ResultVal = FileTypeCdgColor.Color
            Case "FileTypeDvdStr".ToUpper
                ResultVal = FileTypeDvdStr
            Case "FileTypeDvdColor".ToUpper
                ResultVal = FileTypeDvdColor.Color
            Case "FileTypeMpgStr".ToUpper
                ResultVal = FileTypeMpgStr
            Case "FileTypeMpgColor".ToUpper
                ResultVal = FileTypeMpgColor.Color
            Case "FileTypeMp3Str".ToUpper
                ResultVal = FileTypeMp3Str
            Case "FileTypeMp3Color".ToUpper
                ResultVal = FileTypeMp3Color.Color
            Case "FileTypeMidiStr".ToUpper
                ResultVal = FileTypeMidiStr
            Case "FileTypeMidiColor".ToUpper
                ResultVal = FileTypeMidiColor.Color
            Case "FileTypeAviStr".ToUpper
                ResultVal = FileTypeAviStr
            Case "FileTypeAviColor".ToUpper
                ResultVal = FileTypeAviColor.Color
            Case "FileTypeSvcStr".ToUpper
                ResultVal = FileTypeSvcStr
            Case "FileTypeSvcColor".ToUpper
                ResultVal = FileTypeSvcColor.Color
        End Select
        Return ResultVal
    End Function
End Class
#End Region
