''' <summary>
''' Every field starts at 0, so a new instance describes an empty area. Print and ViewPaint pass it
''' to ChangeAlign.
''' </summary>
Public Class ClassPrintAreaInfo
    ''' <summary>
    ''' 座標軸左邊界
    ''' </summary>
    ''' <remarks></remarks>
    Public Left As Single = 0
    ''' <summary>
    ''' 座標軸上邊界
    ''' </summary>
    ''' <remarks></remarks>
    Public Top As Single = 0
    ''' <summary>
    ''' 座標軸右邊界
    ''' </summary>
    ''' <remarks></remarks>
    Public Right As Single = 0
    ''' <summary>
    ''' 座標軸下邊界
    ''' </summary>
    ''' <remarks></remarks>
    Public Bottom As Single = 0
    ''' <summary>
    ''' 夾格寬度
    ''' </summary>
    ''' <remarks></remarks>
    Public Width As Single = 0
    ''' <summary>
    ''' 夾格高度
    ''' </summary>
    ''' <remarks></remarks>
    Public Height As Single = 0
    ''' <summary>
    ''' 整頁寬度
    ''' </summary>
    ''' <remarks></remarks>
    Public PageWidth As Single = 0
    ''' <summary>
    ''' 整頁高度
    ''' </summary>
    ''' <remarks></remarks>
    Public PageHeight As Single = 0

    ''' <summary>
    ''' Where an element of size TmpSize goes in this area by its Align: TopLeft to BottomRight set X
    ''' and Y, Left/Center/Right only X, Top/Middle/Bottom only Y, None keeps TmpLocation.
    ''' </summary>
    Public Function AlignLocation(ByVal TmpAlign As ClassPrintControlEnum.ControlAlignType, ByVal TmpLocation As Point, ByVal TmpSize As Size) As Point
        ' A printer that reports no printable area (Mono's) aligns against the whole page.
        Dim TmpWidth As Single = If(Width > 0, Width, PageWidth)
        Dim TmpHeight As Single = If(Height > 0, Height, PageHeight)
        Dim TmpLeft As Single = Left
        Dim TmpCenter As Single = Left + (TmpWidth - TmpSize.Width) / 2
        Dim TmpRight As Single = Left + TmpWidth - TmpSize.Width
        Dim TmpTop As Single = Top
        Dim TmpMiddle As Single = Top + (TmpHeight - TmpSize.Height) / 2
        Dim TmpBottom As Single = Top + TmpHeight - TmpSize.Height
        Select Case TmpAlign
            Case ClassPrintControlEnum.ControlAlignType.TopLeft
                TmpLocation = New Point(CInt(TmpLeft), CInt(TmpTop))
            Case ClassPrintControlEnum.ControlAlignType.TopCenter
                TmpLocation = New Point(CInt(TmpCenter), CInt(TmpTop))
            Case ClassPrintControlEnum.ControlAlignType.TopRight
                TmpLocation = New Point(CInt(TmpRight), CInt(TmpTop))
            Case ClassPrintControlEnum.ControlAlignType.MiddleLeft
                TmpLocation = New Point(CInt(TmpLeft), CInt(TmpMiddle))
            Case ClassPrintControlEnum.ControlAlignType.MiddleCenter
                TmpLocation = New Point(CInt(TmpCenter), CInt(TmpMiddle))
            Case ClassPrintControlEnum.ControlAlignType.MiddleRight
                TmpLocation = New Point(CInt(TmpRight), CInt(TmpMiddle))
            Case ClassPrintControlEnum.ControlAlignType.BottomLeft
                TmpLocation = New Point(CInt(TmpLeft), CInt(TmpBottom))
            Case ClassPrintControlEnum.ControlAlignType.BottomCenter
                TmpLocation = New Point(CInt(TmpCenter), CInt(TmpBottom))
            Case ClassPrintControlEnum.ControlAlignType.BottomRight
                TmpLocation = New Point(CInt(TmpRight), CInt(TmpBottom))
            Case ClassPrintControlEnum.ControlAlignType.Left
                TmpLocation.X = CInt(TmpLeft)
            Case ClassPrintControlEnum.ControlAlignType.Center
                TmpLocation.X = CInt(TmpCenter)
            Case ClassPrintControlEnum.ControlAlignType.Right
                TmpLocation.X = CInt(TmpRight)
            Case ClassPrintControlEnum.ControlAlignType.Top
                TmpLocation.Y = CInt(TmpTop)
            Case ClassPrintControlEnum.ControlAlignType.Middle
                TmpLocation.Y = CInt(TmpMiddle)
            Case ClassPrintControlEnum.ControlAlignType.Bottom
                TmpLocation.Y = CInt(TmpBottom)
        End Select
        Return TmpLocation
    End Function
End Class
