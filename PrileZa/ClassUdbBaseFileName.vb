''' <summary>
''' Default folder and file names for the UDB song and singer data of 4th- and 8th-generation
''' machines, plus font and system files. All of them are public instance fields, so each instance
''' can be changed on its own.
''' </summary>
Public Class ClassUdbBaseFileName

    Public DirNameUdbData As String = "UDB"
    Public DirNameSongFile As String = "Songs"

    '4代机 默认 文件名
    Public Menu4_SongData As String = "SONGDATA.UDB"
    Public Menu4_SongDataBack As String = "Bak.4Menu.SONGDATA.UDB"
    Public Menu4_SingerDataBack As String = "Bak.4Menu.SINGER.UDB"
    Public Menu4_Append As String = "APPENDSD.UDB"

    '8代机 默认 文件名
    Public Menu8_SongData As String = "SONGV1.UDB"
    ''' <summary>
    ''' The TMP and BAK names keep the SONGV1 base name and change only the extension.
    ''' </summary>
    Public Menu8_SongDataTmp As String = "SONGV1.TMP"
    Public Menu8_SongDataBak As String = "SONGV1.BAK"
    Public Menu8_SongDataBack As String = "Bak.8Menu.SONGV1.UDB"
    Public Menu8_SingerDataBack As String = "Bak.8Menu.SINGER.UDB"
    Public Menu8_Append As String = "APPENDV1.UDB"

    '8/9代机 歌手数据
    Public SingerData As String = "SINGER.UDB"
    Public SingerDataTmp As String = "SINGER.TMP"
    Public SingerDataBak As String = "SINGER.BAK"

    '字库 (8代机)
    Public DirFontName As String = "FONTS"
    Public DirFontSubName As String = "UFT"
    ''' <summary>
    ''' Each of the three font faces has a .U32 file and a .UFT file, listed in pairs.
    ''' </summary>
    Public FontNames As String() = {"UNI0_HEI.U32", "UNI0_HEI.UFT", _
                                    "UNI0_KAI.U32", "UNI0_KAI.UFT", _
                                    "UNI0_SON.U32", "UNI0_SON.UFT"}


    '系统数据
    Public DirSystemName As String = "SYSTEM"
    Public SystemNames As String() = {"EDIT.TBL", _
                                      "POWER_ON.MPG"}


End Class
