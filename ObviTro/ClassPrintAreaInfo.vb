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
        Select Case TmpAlign
            Case ClassPrintControlEnum.ControlAlignType.TopLeft, ClassPrintControlEnum.ControlAlignType.MiddleLeft, ClassPrintControlEnum.ControlAlignType.BottomLeft, ClassPrintControlEnum.ControlAlignType.Left
                TmpLocation.X = CInt(Left)
            Case ClassPrintControlEnum.ControlAlignType.TopCenter, ClassPrintControlEnum.ControlAlignType.MiddleCenter, ClassPrintControlEnum.ControlAlignType.BottomCenter, ClassPrintControlEnum.ControlAlignType.Center
                TmpLocation.X = CInt(Left + (TmpWidth - TmpSize.Width) / 2)
            Case ClassPrintControlEnum.ControlAlignType.TopRight, ClassPrintControlEnum.ControlAlignType.MiddleRight, ClassPrintControlEnum.ControlAlignType.BottomRight, ClassPrintControlEnum.ControlAlignType.Right
                TmpLocation.X = CInt(Left + TmpWidth - TmpSize.Width)
        End Select
        Select Case TmpAlign
            Case ClassPrintControlEnum.ControlAlignType.TopLeft, ClassPrintControlEnum.ControlAlignType.TopCenter, ClassPrintControlEnum.ControlAlignType.TopRight, ClassPrintControlEnum.ControlAlignType.Top
                TmpLocation.Y = CInt(Top)
            Case ClassPrintControlEnum.ControlAlignType.MiddleLeft, ClassPrintControlEnum.ControlAlignType.MiddleCenter, ClassPrintControlEnum.ControlAlignType.MiddleRight, ClassPrintControlEnum.ControlAlignType.Middle
                TmpLocation.Y = CInt(Top + (TmpHeight - TmpSize.Height) / 2)
            Case ClassPrintControlEnum.ControlAlignType.BottomLeft, ClassPrintControlEnum.ControlAlignType.BottomCenter, ClassPrintControlEnum.ControlAlignType.BottomRight, ClassPrintControlEnum.ControlAlignType.Bottom
                TmpLocation.Y = CInt(Top + TmpHeight - TmpSize.Height)
        End Select
        Return TmpLocation
    End Function
End Class
