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
        _Location = TmpArea.AlignLocation(_Align, _Location, _Size)
    End Sub
#End Region
End Class
