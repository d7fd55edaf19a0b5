''' <summary>
''' One song row prepared for printing. LangSort and NdxSort start at 999 and every other field
''' starts empty or zero until the caller fills it.
''' </summary>
Public Class ClassPrintMdbColumnValue
	Public ID As Integer = 0            '序号
	Public Number As String = ""        '歌号
	Public SongName As String = ""      '歌名
	Public Singer As String = ""        '歌手名
	Public Lyric As String = ""         '作词
	Public Suit As String = ""          '套
	Public Gender As Integer = 0        '性别
	Public FileFullName As String = ""  '全路径 
	Public FileType As String = ""      '文件类型 
	Public Lang As String = ""          '语种  
	Public LangSort As Integer = 999    '语言排序
	Public Ndx As String = ""
	Public NdxSort As Integer = 999     '按部首排序	
	Public Strokes As String = ""       '笔划数
	Public PinyinQuick As String = ""   '拼音首字符简拼
	Public PinyinTwQuick As String = "" '台拼音首字母简拼
	Public Pinyin As String = ""        '拼音
	Public PinyinTw As String = ""      '台拼音
	Public PinyinNdx As String = ""     '拼音
	Public PinyinTwNdx As String = ""   '台拼音
End Class
