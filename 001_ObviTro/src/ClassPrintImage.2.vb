Partial Public Class ClassPrintImage
    ''' <summary>
    ''' White back colour (shown only with IsShowBackColor), empty name, tag and image path, and a
    ''' 100 x 100 box, so that a box with no picture yet shows its placeholder.
    ''' </summary>
    Public Sub New()
        BackColor = New ClassColor(Color.White)
        Tag = ""
        _Name = ""
        _ImagePath = ""
        _Size = New Size(100, 100)
    End Sub

#Region "AutoSize"
    ''' <summary>
    ''' ImageSize: Size becomes the size of the loaded picture; with no picture Size stays. The
    ''' picture is drawn unscaled in every mode, so the other modes change nothing.
    ''' </summary>
    Private Sub ChangeAutoSize()
        If _AutoSize = AutoSizeType.ImageSize AndAlso _Image IsNot Nothing Then
            _Size = _Image.Size
        End If
    End Sub
#End Region

#Region "Align"
    ''' <summary>
    ''' Places the box in the printable area of TmpArea, by the same rules as ClassPrintLabel:
    ''' TopLeft to BottomRight set X and Y, Left/Center/Right only X, Top/Middle/Bottom only Y,
    ''' None keeps Location.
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
