''' <summary>
''' Holds the state of the last singer placed in a printed song table: whether one is shown yet, its
''' text, position, width, font height, box height and font size.
''' </summary>
Public Class ClassPrintSongTableSingerInfo
    Public IsHave As Boolean = False          '是否已競顯示
    Public Text As String = ""                '歌者
    Public X As Single = 0                    '最後一個歌者的X
    Public Y As Single = 0                    '最後一個歌者的Y
    Public Width As Single = 0                '最後一個歌者的寬度
    Public Height As Single = 0               '最後一個歌者的字體高
    Public BoxHeight As Single = 0            '最後一個歌者的盒子高
    Public FontSize As Single = 0             '字號
End Class
