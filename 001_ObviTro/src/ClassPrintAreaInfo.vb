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

End Class
