''' <summary>
''' The join-songs window (加入歌曲).
''' </summary>
Public Class FormJoinSong
    Inherits System.Windows.Forms.Form

    Friend ToolTip1 As New ToolTip
End Class
