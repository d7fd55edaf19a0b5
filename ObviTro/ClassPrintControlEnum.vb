''' <summary>
''' Container for the alignment and sizing enums used by the print controls. Members are saved to
''' XML by name and read back by name, so renaming a member stops saved layouts from loading that
''' setting.
''' </summary>
Public Class ClassPrintControlEnum
    ''' <summary>
    ''' 物件對齊指定位置之方式
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ControlAlignType
        ''' <summary>
        ''' None is the value an uninitialised ControlAlignType field holds. AlignStr ignores any
        ''' saved name that is not listed here and keeps the current value.
        ''' </summary>
        None = 0
        ''' <summary>
        ''' 靠左上角對齊
        ''' </summary>
        ''' <remarks></remarks>
        TopLeft = 1
        ''' <summary>
        ''' 靠中上對齊
        ''' </summary>
        ''' <remarks></remarks>
        TopCenter = 2
        ''' <summary>
        ''' 靠右上對齊
        ''' </summary>
        ''' <remarks></remarks>
        TopRight = 3
        ''' <summary>
        ''' 靠左中對齊
        ''' </summary>
        ''' <remarks></remarks>
        MiddleLeft = 4
        ''' <summary>
        ''' 垂直與水平置中對齊
        ''' </summary>
        ''' <remarks></remarks>
        MiddleCenter = 5
        ''' <summary>
        ''' 靠右中對齊
        ''' </summary>
        ''' <remarks></remarks>
        MiddleRight = 6
        ''' <summary>
        ''' 靠左下對齊
        ''' </summary>
        ''' <remarks></remarks>
        BottomLeft = 7
        ''' <summary>
        ''' 靠中下對齊
        ''' </summary>
        ''' <remarks></remarks>
        BottomCenter = 8
        ''' <summary>
        ''' 靠右下對齊
        ''' </summary>
        ''' <remarks></remarks>
        BottomRight = 9
        ''' <summary>
        ''' 垂直置中對齊-左對齊
        ''' </summary>
        ''' <remarks></remarks>
        Left = 10
        ''' <summary>
        ''' 垂直與水平置中對齊
        ''' </summary>
        ''' <remarks></remarks>
        Center = 11
        ''' <summary>
        ''' 垂直置中對齊-右對齊
        ''' </summary>
        ''' <remarks></remarks>
        Right = 12
        ''' <summary>
        ''' 水平置中對齊-上對齊
        ''' </summary>
        ''' <remarks></remarks>
        Top = 13
        ''' <summary>
        ''' 水平置中對齊-中對齊
        ''' </summary>
        ''' <remarks></remarks>
        Middle = 14
        ''' <summary>
        ''' 水平置中對齊-下對齊
        ''' </summary>
        ''' <remarks></remarks>
        Bottom = 15
    End Enum
    ''' <summary>
    ''' 資料在物件裡之對齊方式
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DataAlignType
        ''' <summary>
        ''' 文字靠左上
        ''' </summary>
        ''' <remarks></remarks>
        TopLeft = 1
        ''' <summary>
        ''' 文字置中上
        ''' </summary>
        ''' <remarks></remarks>
        TopCenter = 2
        ''' <summary>
        ''' 文字靠右上
        ''' </summary>
        ''' <remarks></remarks>
        TopRight = 3
        ''' <summary>
        ''' 文字靠左中
        ''' </summary>
        ''' <remarks></remarks>
        MiddleLeft = 4
        ''' <summary>
        ''' 文字置中
        ''' </summary>
        ''' <remarks></remarks>
        MiddleCenter = 5
        ''' <summary>
        ''' 文字靠右中
        ''' </summary>
        ''' <remarks></remarks>
        MiddleRight = 6
        ''' <summary>
        ''' 文字靠左下
        ''' </summary>
        ''' <remarks></remarks>
        BottomLeft = 7
        ''' <summary>
        ''' 文字置中下
        ''' </summary>
        ''' <remarks></remarks>
        BottomCenter = 8
        ''' <summary>
        ''' 文字靠右下
        ''' </summary>
        ''' <remarks></remarks>
        BottomRight = 9
    End Enum
    ''' <summary>
    ''' 資料的樣式種類
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ClassifyTextShowType
        ''' <summary>
        ''' None is the default value of a new field of this type. The other members start at 1.
        ''' </summary>
        None = 0
        ''' <summary>
        ''' 傍邊側
        ''' </summary>
        ''' <remarks></remarks>
        Side = 1
        ''' <summary>
        ''' 靠左側
        ''' </summary>
        ''' <remarks></remarks>
        [Left] = 2
        ''' <summary>
        ''' 置中
        ''' </summary>
        ''' <remarks></remarks>
        Center = 3
        ''' <summary>
        ''' 靠右側
        ''' </summary>
        ''' <remarks></remarks>
        Right = 4
        ''' <summary>
        ''' The song table draws a category heading centred in its band.
        ''' </summary>
        CenterNone = 5
        ''' <summary>
        ''' Drawn centred, like CenterNone.
        ''' </summary>
        CenterVertical = 6
        ''' <summary>
        ''' Drawn at the left of the band.
        ''' </summary>
        LeftNone = 7
        ''' <summary>
        ''' Drawn at the right of the band.
        ''' </summary>
        RightNone = 8
        ''' <summary>
        ''' The characters are spread evenly across the band.
        ''' </summary>
        Vertical = 9
    End Enum
    ''' <summary>
    ''' 調整物件大小方式
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum AutoSizeType
        ''' <summary>
        ''' ClassPrintImage declares its own nested AutoSizeType with the same names and values. It
        ''' saves and parses against that nested type, so a member added here must be added there
        ''' too.
        ''' </summary>
        None = 0
        ''' <summary>
        ''' 依文字內容方式改變物件大小
        ''' </summary>
        ''' <remarks></remarks>
        TextSize = 1
        ''' <summary>
        ''' 限制改變物件大小方式
        ''' </summary>
        ''' <remarks></remarks>
        BorderSize = 2
        ''' <summary>
        ''' 依圖像大小方式改變物件大小
        ''' </summary>
        ''' <remarks></remarks>
        ImageSize = 3
    End Enum
    ''' <summary>
    ''' 物件在版面中水平對齊方式
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum AlignHorizontalType
        ''' <summary>
        ''' 物件靠左對齊
        ''' </summary>
        ''' <remarks></remarks>
        Left = 1
        ''' <summary>
        ''' 物件置中對齊
        ''' </summary>
        ''' <remarks></remarks>
        Center = 2
        ''' <summary>
        ''' 物件靠右對齊
        ''' </summary>
        ''' <remarks></remarks>
        Right = 3
    End Enum
End Class
