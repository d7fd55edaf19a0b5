' Draws a table of text cells onto a printer page (Print) or onto a preview bitmap (ViewPaint),
' extending ClassPrintLabel. The Rows and Cols setters reallocate three parallel per-cell arrays
' for text, alignment and size mode, which resets every cell, and then call ChangeHeightWidth. The
' drawing methods call ChangeHeightWidth and ChangeAlign again before they read ColsWidth,
' RowsHeight, Location and Size. Both walk the grid column by column, draw each cell border, fit
' the cell text by stepping the font size or by cutting trailing characters, and place it by its
' alignment.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Partial Public Class ClassPrintTable
    Inherits ClassPrintLabel


#Region "  表格參數  "

    ''' <summary>
    ''' Kept between 1 and 99 by the Rows setter, and used as the first dimension of TableText,
    ''' TableTextAlign and TableTextAutoSize when they are reallocated.
    ''' </summary>
    Private _Rows As Integer = 3                                   '行數
    ''' <summary>
    ''' Read by index 0 to _Rows - 1 while drawing, so it must hold at least _Rows entries when
    ''' Print or ViewPaint runs.
    ''' </summary>
    Private RowsHeight() As Integer                                'Rows行高
    ''' <summary>
    ''' Kept between 1 and 99 by the Cols setter, and used as the second dimension of the per-cell
    ''' arrays.
    ''' </summary>
    Private _Cols As Integer = 2                                   '列數行數
    ''' <summary>
    ''' Indexed (row, column). When drawing, a cell whose text is blank or only spaces gets its
    ''' border but no text.
    ''' </summary>
    Public TableText(,) As String                                 '單元格內容
    Public TableTextAlign(,) As ClassPrintControlEnum.DataAlignType        '單元格內容對齊方式
    ''' <summary>
    ''' BorderSize makes drawing scale the font to fit the cell. Any other value keeps the font and
    ''' cuts characters from the end instead.
    ''' </summary>
    Public TableTextAutoSize(,) As ClassPrintControlEnum.AutoSizeType      '單元格文字是否自動調整大小
    ''' <summary>
    ''' Read by index 0 to _Cols - 1 while drawing, so it must hold at least _Cols entries; each
    ''' entry is one column's width.
    ''' </summary>
    Private ColsWidth() As Integer                                 'Cols列寬
    ''' <summary>
    ''' Stored trimmed. The constructor sets three comma-separated values, one per column.
    ''' </summary>
    Private _ColWidth As String = ""                               '每列寬度
    Private _RowHeight As String = ""                              '每行高度
    ''' <summary>
    ''' Pen width for every cell border. The Border setter accepts only 1 to 100.
    ''' </summary>
    Private _Border As Integer = 2                                 '邊框寬度
    Protected _BorderColor As Color = Color.FromArgb(255, 0, 0, 0) '邊框顏色

#End Region

    '構造函數
    Public Sub New()
        MyBase.New()
        ' Setting Cols and then Rows reallocates the cell arrays twice and leaves all text empty,
        ' so the sample text below has to be filled in after both.
        Cols = 3
        Rows = 5
        ColWidth = "200,200,200"
        RowHeight = "100"

        ' Fills every one of the 5 x 3 cells with placeholder text. Alignment and size mode keep
        ' the defaults set by ChangeRowsOrCols.
        For i1 As Integer = 0 To _Rows - 1
            For i As Integer = 0 To _Cols - 1
                TableText(i1, i) = "表格測試"
            Next
        Next

    End Sub

#Region "  增加Table行數Rows參數  "

    Public Property Rows() As Integer
        Get
            Rows = _Rows
        End Get
        Set(ByVal Value As Integer)
            ' Values outside 1 to 99 are ignored without notice. Any accepted value, even the
            ' current one, clears all cell text and per-cell formatting through ChangeRowsOrCols,
            ' so set Rows and Cols before filling TableText.
            If Value > 0 AndAlso Value < 100 Then
                _Rows = Value
                '********************更改TableText,TableTextAlign,TableTextAutosize數組行數
                ChangeRowsOrCols()
                '********************重新設定TableText各行高寬
                ChangeHeightWidth()
            End If
        End Set
    End Property

#End Region

#Region "  增加Table列數Cols參數  "

    Public Property Cols() As Integer
        Get
            Cols = _Cols
        End Get
        Set(ByVal Value As Integer)
            ' Same rule as Rows: only 1 to 99 is taken, and each accepted assignment wipes the
            ' cell contents and formatting.
            If Value > 0 AndAlso Value < 100 Then
                _Cols = Value
                '********************更改TableText,TableTextAlign,TableTextAutosize數組行數
                ChangeRowsOrCols()
                '********************重新設定TableText各行高寬
                ChangeHeightWidth()
            End If
        End Set
    End Property

#End Region

#Region "  更改Table行數列數記憶體配置  "

    ''' <summary>
    ''' Replaces the three per-cell arrays with new ones sized _Rows x _Cols. ReDim without Preserve
    ''' drops the old contents, and every cell is then reset to empty text, MiddleCenter and
    ''' BorderSize.
    ''' </summary>
    Private Sub ChangeRowsOrCols()
        '********************更改TableText,TableTextAlign,TableTextAutosize數組行數
        ReDim TableText(_Rows - 1, _Cols - 1)
        ReDim TableTextAlign(_Rows - 1, _Cols - 1)
        ReDim TableTextAutoSize(_Rows - 1, _Cols - 1)
        For i1 As Integer = 0 To _Rows - 1
            For i As Integer = 0 To _Cols - 1
                TableText(i1, i) = ""
                TableTextAlign(i1, i) = ClassPrintControlEnum.DataAlignType.MiddleCenter    '單元格內容對齊方式
                TableTextAutoSize(i1, i) = ClassPrintControlEnum.AutoSizeType.BorderSize   '單元格文字是否自動調整大小
            Next
        Next
    End Sub

#End Region

#Region "  更改每列的參數  "

    ''' <summary>
    ''' Applies one alignment and one size mode to every row of column TmpColIndex; an index equal
    ''' to or above Cols is ignored. A later change to Rows or Cols resets these settings, so call
    ''' this after sizing the table.
    ''' </summary>
    Public Sub TableTextColType(ByVal TmpColIndex As Integer, ByVal TmpAlign As ClassPrintControlEnum.DataAlignType, ByVal TmpAutoSize As ClassPrintControlEnum.AutoSizeType)
        If TmpColIndex < _Cols Then
            For i As Integer = 0 To _Rows - 1
                TableTextAlign(i, TmpColIndex) = TmpAlign
                TableTextAutoSize(i, TmpColIndex) = TmpAutoSize
            Next
        End If
    End Sub

#End Region

#Region "  增加每列寬度ColWidth參數  "

    Public Property ColWidth() As String
        Get
            ColWidth = _ColWidth
        End Get
        Set(ByVal Value As String)
            ' Trimmed before storing; ChangeHeightWidth then runs on the new value.
            _ColWidth = Value.Trim
            '********************重新設定TableText各行高寬
            ChangeHeightWidth()
        End Set
    End Property

#End Region

#Region "  增加每行高度RowHeight參數  "

    Public Property RowHeight() As String
        Get
            RowHeight = _RowHeight
        End Get
        Set(ByVal Value As String)
            ' As with ColWidth, the value is stored trimmed and ChangeHeightWidth runs again.
            _RowHeight = Value.Trim
            '********************重新設定TableText各行高寬
            ChangeHeightWidth()
        End Set
    End Property

#End Region

#Region "  表格邊框寬度Border參數定義  "

    Public Property Border() As Integer
        Get
            Border = _Border
        End Get
        Set(ByVal Value As Integer)
            ' Only widths 1 to 100 are stored; other values leave the border unchanged.
            If Value > 0 AndAlso Value < 101 Then
                _Border = Value
            End If
        End Set
    End Property

#End Region

#Region "  表格邊框顏色BorderColor參數定義  "

    Public Property BorderColor() As Color
        Get
            BorderColor = _BorderColor
        End Get
        Set(ByVal Value As Color)
            _BorderColor = Value
        End Set
    End Property


#End Region

#Region "  製作打印  "

    ''' <summary>
    ''' Draws the table on a printer page. Location is shifted by the printer's hard margins, the
    ''' background is filled if enabled, and cells are drawn column by column, with x1 and y1 as
    ''' offsets from the table's top-left corner.
    ''' </summary>
    Public Overrides Sub Print(ByRef TmpPrintGraphics As System.Drawing.Graphics, _
                               ByRef TmpPrinter As System.Drawing.Printing.PrintDocument, _
                               ByVal TmpArea As ClassPrintAreaInfo)
        Dim heng1 As Double        '橫向偏差
        Dim shu1 As Double         '縱向偏差
        Dim Left1 As Single        '左邊距
        Dim Top1 As Single         '上邊距
        Dim Right1 As Single       '右邊距
        Dim Bottom1 As Single      '下邊距
        Dim Wtmp As Single
        Dim Htmp As Single
        Dim i As Single
        Dim j As Single
        Dim TmpFontSize As Single       '字號
        Dim TmpFont As Font             '字體
        If Not TmpPrintGraphics Is Nothing Then
            '**********************獲取偏差
            heng1 = TmpPrinter.PrinterSettings.DefaultPageSettings.HardMarginX
            ' Subtracting these hard margins from Location moves the drawing up and left by the
            ' unprintable border, so Location counts from the paper edge rather than from the
            ' printable-area origin of the page Graphics.
            shu1 = TmpPrinter.PrinterSettings.DefaultPageSettings.HardMarginY

            '****************檢查行高寬
            ChangeHeightWidth()
            ' This call and ChangeHeightWidth both run before Location, Size, ColsWidth and
            ' RowsHeight are read below.
            ChangeAlign(TmpArea)
            '********************開始顯示
            Left1 = Location.X - heng1
            Top1 = Location.Y - shu1
            ' Right1 and Bottom1 hold the table's width and height, not edge coordinates, and
            ' FillRectangle takes them as width and height.
            Right1 = Size.Width
            Bottom1 = Size.Height
            Dim showText As String
            showText = ""

            ' A zero or negative width or height draws nothing, the background included.
            If Right1 > 0 AndAlso Bottom1 > 0 Then
                Dim pen1 As Pen
                pen1 = New Pen(_BorderColor, _Border)
                If _IsShowBackColor Then
                    TmpPrintGraphics.FillRectangle(BackColor.SolidBrush, Left1, Top1, Right1, Bottom1)
                End If
                Dim x1 As Single = 0
                Dim y1 As Single = 0
                ' Columns form the outer loop: x1 grows by each column width, and y1 restarts at 0
                ' for every column. The Single counters are converted to array indices.
                For j = 0 To _Cols - 1
                    Wtmp = ColsWidth(j)
                    For i = 0 To _Rows - 1
                        Htmp = RowsHeight(i)
                        ' The border is drawn before the text, so text placed at offset 0 overlaps
                        ' the border line.
                        TmpPrintGraphics.DrawRectangle(pen1, x1 + Left1, y1 + Top1, Wtmp, Htmp)
                        ' Trim drops leading and trailing spaces from what is drawn, and a cell of
                        ' only spaces counts as empty.
                        showText = CStr(TableText(i, j)).Trim
                        If showText <> "" Then
                            Dim xg As SizeF
                            ' Each cell starts again from TextFont.Font, so fitting one cell does
                            ' not carry its size into the next.
                            TmpFont = TextFont.Font
                            TmpFontSize = TmpFont.Size

                            xg = TmpPrintGraphics.MeasureString(showText, TmpFont)
                            ' Fitting uses two passes. The first grows the font by 0.1 while the
                            ' measured text is strictly smaller than the cell both ways. The
                            ' second shrinks it by 0.1 while the text reaches or exceeds the cell
                            ' either way, never going below 0.1. Example: a 100 x 40 cell with
                            ' text measuring 80 x 20 at size 10 grows to about 12.5, where the
                            ' width reaches 100, then steps back to about 12.4, width about 99.2.
                            If TableTextAutoSize(i, j) = ClassPrintControlEnum.AutoSizeType.BorderSize Then
                                '***************************自動調整字體大小
                                Dim IsNewFont As Boolean
                                ' IsNewFont stops the grow loop from disposing the first font,
                                ' which came from TextFont.Font rather than being created here.
                                IsNewFont = False
                                '**************************縮小(增加字符數,縮小字體大小)
                                Do While xg.Height < Htmp AndAlso xg.Width < Wtmp
                                    TmpFontSize = TmpFontSize + 0.1
                                    Dim OldFont As Font = TmpFont
                                    TmpFont = New Font(TmpFont.FontFamily, TmpFontSize, TmpFont.Style, TmpFont.Unit)
                                    If IsNewFont Then OldFont.Dispose()
                                    IsNewFont = True
                                    xg = TmpPrintGraphics.MeasureString(showText, TmpFont)
                                Loop

                                '**************************放大(減少字符數,放大字體大小)
                                Do While (xg.Height >= Htmp OrElse xg.Width >= Wtmp) AndAlso TmpFontSize > 0.1
                                    ' This loop also handles text that overflows from the start,
                                    ' where the grow loop never ran; the 0.1 floor ends it for
                                    ' text that cannot fit at any size.
                                    TmpFontSize = TmpFontSize - 0.1
                                    TmpFont = New Font(TmpFont.FontFamily, TmpFontSize, TmpFont.Style, TmpFont.Unit)
                                    xg = TmpPrintGraphics.MeasureString(showText, TmpFont)
                                Loop
                            Else
                                '***************************切斷顯示字符數
                                '************************************從後面一個一個刪除顯示字符,直到符合顯示寬度
                                Do While xg.Height > Htmp OrElse xg.Width > Wtmp
                                    ' Cuts one character from the end per pass until the text
                                    ' fits. The test is strict greater-than, so text exactly as
                                    ' wide as the cell is kept. If even a single character
                                    ' overflows, the text becomes empty and nothing visible is
                                    ' drawn.
                                    If showText.Length < 2 Then
                                        showText = ""
                                        Exit Do
                                    Else
                                        '***************************切斷顯示字符數
                                        showText = showText.Substring(0, showText.Length - 1)
                                        xg = TmpPrintGraphics.MeasureString(showText, TmpFont)
                                    End If
                                Loop
                            End If

                            '********************顯示裁剪後的訊息布局確定
                            Dim WW As Single '文字寬度
                            Dim HH As Single '文字高度
                            Dim W As Single  '實際顯示X坐標
                            Dim H As Single  '實際顯示Y坐標
                            WW = xg.Width
                            HH = xg.Height
                            W = 0 '文字的開始坐標
                            H = 0
                            ' W and H offset the measured text box inside the cell. TopLeft, and
                            ' any value not listed, falls through with both at 0. Example: for a
                            ' 200 x 100 cell and 150 x 20 text, MiddleCenter gives W = 25, H = 40,
                            ' and BottomRight gives W = 50, H = 80.
                            Select Case TableTextAlign(i, j)
                                Case ClassPrintControlEnum.DataAlignType.TopCenter             '頂中
                                    '水平方向
                                    W = (Wtmp - WW) / 2
                                    H = 0
                                Case ClassPrintControlEnum.DataAlignType.TopRight              '頂右
                                    '水平方向
                                    W = Wtmp - WW
                                    H = 0
                                Case ClassPrintControlEnum.DataAlignType.MiddleLeft             '中左
                                    '水平方向
                                    W = 0
                                    H = (Htmp - HH) / 2
                                Case ClassPrintControlEnum.DataAlignType.MiddleCenter           '中中
                                    '水平方向
                                    W = (Wtmp - WW) / 2
                                    H = (Htmp - HH) / 2
                                Case ClassPrintControlEnum.DataAlignType.MiddleRight            '中右
                                    '水平方向
                                    W = Wtmp - WW
                                    H = (Htmp - HH) / 2
                                Case ClassPrintControlEnum.DataAlignType.BottomLeft             '底左
                                    '水平方向
                                    W = 0
                                    H = Htmp - HH
                                Case ClassPrintControlEnum.DataAlignType.BottomCenter           '底中
                                    W = (Wtmp - WW) / 2
                                    H = Htmp - HH
                                Case ClassPrintControlEnum.DataAlignType.BottomRight            '底右
                                    W = Wtmp - WW
                                    H = Htmp - HH
                            End Select
                            ' Text wider or taller than the cell gives a negative offset. Clamping
                            ' it to 0 starts the text at the cell's left or top edge, so it spills
                            ' only right or down.
                            If W < 0 Then W = 0
                            If H < 0 Then H = 0
                            TmpPrintGraphics.DrawString(showText, TmpFont, TextColor.SolidBrush, W + x1 + Left1, H + y1 + Top1)
                        End If
                        ' Moves to the next row's top within the current column.
                        y1 = y1 + Htmp
                    Next
                    x1 = x1 + Wtmp
                    y1 = 0
                Next
                pen1.Dispose()
            End If
        End If
    End Sub

#End Region

#Region "  顯示鏡向圖像  "

    ''' <summary>
    ''' Draws the same table onto a preview bitmap, using Location directly with no hard-margin
    ''' shift. A Graphics is created from the image and disposed at the end. Text fitting and
    ''' alignment work as in Print, but the text is drawn through a ClassFont rebuilt from the
    ''' fitted font.
    ''' </summary>
    Public Overrides Sub ViewPaint(ByRef TmpImage As Bitmap, _
                                   ByVal TmpArea As ClassPrintAreaInfo)
        Dim showText As String
        Dim Wtmp As Single
        Dim Htmp As Single
        Dim i As Single
        Dim j As Single
        Dim TmpFontSize As Single       '字號
        Dim TmpFont1 As ClassFont
        Dim TmpFont2 As Font
        If Not TmpImage Is Nothing Then
            ChangeHeightWidth()
            Dim Graphics1 As Graphics
            Graphics1 = Graphics.FromImage(TmpImage)
            ChangeAlign(TmpArea)
            '********************開始顯示
            Dim Left1 As Single
            Dim Top1 As Single
            Left1 = Location.X
            Top1 = Location.Y
            ' Built from TextFont here, then rebuilt for each cell from the fitted font just
            ' before drawing.
            TmpFont1 = New ClassFont(TextFont.FontName, TextFont.Size, TextFont.Style, TextFont.Unit)
            Dim Right1 As Single
            Dim Bottom1 As Single
            Right1 = Size.Width
            Bottom1 = Size.Height

            showText = ""

            If Right1 > 0 AndAlso Bottom1 > 0 Then

                Dim pen1 As Pen
                Dim TmpX As Single
                Dim TmpY As Single
                Dim TmpW As Single
                Dim TmpH As Single
                pen1 = New Pen(_BorderColor, _Border)
                If _IsShowBackColor Then
                    TmpX = Left1
                    TmpY = Top1
                    TmpW = Right1
                    TmpH = Bottom1
                    Graphics1.FillRectangle(BackColor.SolidBrush, Left1, Top1, Right1, Bottom1)
                End If
                Dim x1 As Single = 0
                Dim y1 As Single = 0
                For j = 0 To _Cols - 1
                    Wtmp = ColsWidth(j)
                    For i = 0 To _Rows - 1
                        Htmp = RowsHeight(i)
                        TmpX = x1 + Left1
                        TmpY = y1 + Top1
                        TmpW = Wtmp
                        TmpH = Htmp
                        Dim PenTemp As Pen
                        ' A new pen copying pen1's colour and width is created and disposed for
                        ' every cell.
                        PenTemp = New Pen(pen1.Color, pen1.Width)
                        Graphics1.DrawRectangle(PenTemp, TmpX, TmpY, TmpW, TmpH)
                        PenTemp.Dispose()
                        showText = CStr(TableText(i, j)).Trim
                        If showText <> "" Then
                            Dim xg As SizeF
                            TmpFont2 = TextFont.Font
                            TmpFontSize = TmpFont2.Size
                            xg = Graphics1.MeasureString(showText, TmpFont2)

                            If TableTextAutoSize(i, j) = ClassPrintControlEnum.AutoSizeType.BorderSize Then
                                Dim IsNewFont As Boolean
                                IsNewFont = False
                                '**************************縮小(增加字符數,縮小字體大小)
                                Do While xg.Height < Htmp AndAlso xg.Width < Wtmp
                                    '***************************自動調整字體大小
                                    TmpFontSize = TmpFontSize + 0.1
                                    ' Same fitting as Print: grow while the text fits both ways,
                                    ' then shrink while it overflows either way.
                                    Dim OldFont As Font = TmpFont2
                                    TmpFont2 = New Font(TmpFont2.FontFamily, TmpFontSize, TmpFont2.Style, TmpFont2.Unit)
                                    If IsNewFont Then OldFont.Dispose()
                                    IsNewFont = True
                                    xg = Graphics1.MeasureString(showText, TmpFont2)
                                Loop
                                '**************************放大(減少字符數,放大字體大小)
                                Do While (xg.Height >= Htmp OrElse xg.Width >= Wtmp) AndAlso TmpFontSize > 0.1
                                    TmpFontSize = TmpFontSize - 0.1
                                    TmpFont2 = New Font(TmpFont2.FontFamily, TmpFontSize, TmpFont2.Style, TmpFont2.Unit)
                                    xg = Graphics1.MeasureString(showText, TmpFont2)
                                Loop
                            Else
                                '***************************切斷顯示字符數
                                '************************************從後面一個一個刪除顯示字符,直到符合顯示寬度
                                Do While xg.Height > Htmp OrElse xg.Width > Wtmp
                                    If showText.Length < 2 Then
                                        showText = ""
                                        Exit Do
                                    Else
                                        '***************************切斷顯示字符數
                                        showText = showText.Substring(0, showText.Length - 1)
                                        xg = Graphics1.MeasureString(showText, TmpFont2)
                                    End If
                                Loop
                            End If


                            '********************顯示裁剪後的訊息布局確定
                            Dim WW As Single '文字寬度
                            Dim HH As Single '文字高度
                            Dim W As Single  '實際顯示X坐標
                            Dim H As Single  '實際顯示Y坐標
                            WW = xg.Width
                            HH = xg.Height
                            W = 0 '文字的開始坐標
                            H = 0
                            Select Case TableTextAlign(i, j)
                                Case ClassPrintControlEnum.DataAlignType.TopCenter             '頂中
                                    '水平方向
                                    W = (Wtmp - WW) / 2
                                    H = 0
                                Case ClassPrintControlEnum.DataAlignType.TopRight              '頂右
                                    '水平方向
                                    W = Wtmp - WW
                                    H = 0
                                Case ClassPrintControlEnum.DataAlignType.MiddleLeft             '中左
                                    '水平方向
                                    W = 0
                                    H = (Htmp - HH) / 2
                                Case ClassPrintControlEnum.DataAlignType.MiddleCenter           '中中
                                    '水平方向
                                    W = (Wtmp - WW) / 2
                                    H = (Htmp - HH) / 2
                                Case ClassPrintControlEnum.DataAlignType.MiddleRight            '中右
                                    '水平方向
                                    W = Wtmp - WW
                                    H = (Htmp - HH) / 2
                                Case ClassPrintControlEnum.DataAlignType.BottomLeft             '底左
                                    '水平方向
                                    W = 0
                                    H = Htmp - HH
                                Case ClassPrintControlEnum.DataAlignType.BottomCenter           '底中
                                    W = (Wtmp - WW) / 2
                                    H = Htmp - HH
                                Case ClassPrintControlEnum.DataAlignType.BottomRight            '底右
                                    W = Wtmp - WW
                                    H = Htmp - HH
                            End Select
                            If W < 0 Then W = 0
                            If H < 0 Then H = 0
                            ' Rebuilds a ClassFont from the fitted font's name, size, style and
                            ' unit; DrawString uses its Font.
                            TmpFont1 = New ClassFont(TmpFont2.Name, TmpFont2.Size, TmpFont2.Style, TmpFont2.Unit)
                            TmpX = W + x1 + Left1
                            TmpY = H + y1 + Top1
                            Graphics1.DrawString(showText, TmpFont1.Font, TextColor.SolidBrush, TmpX, TmpY)
                        End If
                        y1 = y1 + Htmp
                    Next
                    x1 = x1 + Wtmp
                    y1 = 0
                Next
                pen1.Dispose()
            End If
            ' Disposes only the Graphics made here; the bitmap stays with the caller.
            Graphics1.Dispose()
        End If
    End Sub

#End Region

End Class
