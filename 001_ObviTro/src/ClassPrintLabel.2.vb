Imports System.Drawing

Partial Public Class ClassPrintLabel
    ''' <summary>
    ''' Shared surface for measuring text outside a paint; units are pixels, as on the preview.
    ''' </summary>
    Private Shared MeasureGraphics As Graphics = Graphics.FromImage(New Bitmap(1, 1))

    ''' <summary>
    ''' Arial 20 px black text on a white back colour (shown only with IsShowBackColor), empty
    ''' name, text and tag, so that painting, cloning and saving find every field set.
    ''' </summary>
    Public Sub New()
        DefFontUnit = GraphicsUnit.Pixel
        DefFontStyle = FontStyle.Regular
        TextFont = New ClassFont("Arial", 20, DefFontStyle, DefFontUnit)
        TextColor = New ClassColor(Color.Black)
        BackColor = New ClassColor(Color.White)
        Tag = ""
        _Name = ""
        _Text = ""
    End Sub

#Region "AutoSize ************************************************************************************************************"
    ''' <summary>
    ''' TextSize: Size becomes the measured size of the text. BorderSize: the font size becomes the
    ''' largest whole size at which the text fits inside Size. ImageSize: Size becomes the size of
    ''' the background image. None changes nothing; PaintPrint cuts the text instead.
    ''' </summary>
    Private Sub ChangeAutoSize()
        Dim TmpBounds As SizeF
        Select Case _AutoSize
            Case ClassPrintControlEnum.AutoSizeType.TextSize
                If _Text <> "" Then
                    TmpBounds = MeasureGraphics.MeasureString(_Text, TextFont.Font)
                    _Size = New Size(CInt(Math.Ceiling(TmpBounds.Width)), CInt(Math.Ceiling(TmpBounds.Height)))
                Else
                    _Size = New Size(0, 0)
                End If
            Case ClassPrintControlEnum.AutoSizeType.BorderSize
                If _Text <> "" AndAlso _Size.Width > 0 AndAlso _Size.Height > 0 Then
                    Dim TmpFontSize As Integer = CInt(TextFont.Size)
                    Dim TmpFont As Font = New Font(TextFont.Font.FontFamily, TmpFontSize, TextFont.Style, TextFont.Unit)
                    TmpBounds = MeasureGraphics.MeasureString(_Text, TmpFont)
                    ' Grows while the text still fits, then shrinks until it fits again.
                    Do While TmpBounds.Width <= _Size.Width AndAlso TmpBounds.Height <= _Size.Height
                        TmpFontSize += 1
                        TmpFont = New Font(TmpFont.FontFamily, TmpFontSize, TmpFont.Style, TmpFont.Unit)
                        TmpBounds = MeasureGraphics.MeasureString(_Text, TmpFont)
                    Loop
                    Do While TmpFontSize > 1 AndAlso (TmpBounds.Width > _Size.Width OrElse TmpBounds.Height > _Size.Height)
                        TmpFontSize -= 1
                        TmpFont = New Font(TmpFont.FontFamily, TmpFontSize, TmpFont.Style, TmpFont.Unit)
                        TmpBounds = MeasureGraphics.MeasureString(_Text, TmpFont)
                    Loop
                    TextFont.Font = TmpFont
                End If
            Case ClassPrintControlEnum.AutoSizeType.ImageSize
                If BackgroundImage IsNot Nothing Then _Size = BackgroundImage.Size
        End Select
    End Sub
#End Region

#Region "Align ************************************************************************************************************"
    ''' <summary>
    ''' Places the element in the printable area of TmpArea (Left, Top, Width, Height, in hundredths
    ''' of an inch from the paper edge). TopLeft to BottomRight set both X and Y; Left, Center and
    ''' Right set only X; Top, Middle and Bottom set only Y; None keeps Location.
    ''' </summary>
    Protected Sub ChangeAlign(ByVal TmpArea As ClassPrintAreaInfo)
        ' A printer that reports no printable area (Mono's) aligns against the whole page.
        Dim TmpWidth As Single = If(TmpArea.Width > 0, TmpArea.Width, TmpArea.PageWidth)
        Dim TmpHeight As Single = If(TmpArea.Height > 0, TmpArea.Height, TmpArea.PageHeight)
        Dim TmpLeft As Single = TmpArea.Left
        Dim TmpCenter As Single = TmpArea.Left + (TmpWidth - _Size.Width) / 2
        Dim TmpRight As Single = TmpArea.Left + TmpWidth - _Size.Width
        Dim TmpTop As Single = TmpArea.Top
        Dim TmpMiddle As Single = TmpArea.Top + (TmpHeight - _Size.Height) / 2
        Dim TmpBottom As Single = TmpArea.Top + TmpHeight - _Size.Height
        Select Case _Align
            Case ClassPrintControlEnum.ControlAlignType.TopLeft
                _Location = New Point(CInt(TmpLeft), CInt(TmpTop))
            Case ClassPrintControlEnum.ControlAlignType.TopCenter
                _Location = New Point(CInt(TmpCenter), CInt(TmpTop))
            Case ClassPrintControlEnum.ControlAlignType.TopRight
                _Location = New Point(CInt(TmpRight), CInt(TmpTop))
            Case ClassPrintControlEnum.ControlAlignType.MiddleLeft
                _Location = New Point(CInt(TmpLeft), CInt(TmpMiddle))
            Case ClassPrintControlEnum.ControlAlignType.MiddleCenter
                _Location = New Point(CInt(TmpCenter), CInt(TmpMiddle))
            Case ClassPrintControlEnum.ControlAlignType.MiddleRight
                _Location = New Point(CInt(TmpRight), CInt(TmpMiddle))
            Case ClassPrintControlEnum.ControlAlignType.BottomLeft
                _Location = New Point(CInt(TmpLeft), CInt(TmpBottom))
            Case ClassPrintControlEnum.ControlAlignType.BottomCenter
                _Location = New Point(CInt(TmpCenter), CInt(TmpBottom))
            Case ClassPrintControlEnum.ControlAlignType.BottomRight
                _Location = New Point(CInt(TmpRight), CInt(TmpBottom))
            Case ClassPrintControlEnum.ControlAlignType.Left
                _Location.X = CInt(TmpLeft)
            Case ClassPrintControlEnum.ControlAlignType.Center
                _Location.X = CInt(TmpCenter)
            Case ClassPrintControlEnum.ControlAlignType.Right
                _Location.X = CInt(TmpRight)
            Case ClassPrintControlEnum.ControlAlignType.Top
                _Location.Y = CInt(TmpTop)
            Case ClassPrintControlEnum.ControlAlignType.Middle
                _Location.Y = CInt(TmpMiddle)
            Case ClassPrintControlEnum.ControlAlignType.Bottom
                _Location.Y = CInt(TmpBottom)
        End Select
    End Sub
#End Region
End Class
