Public Class ClassEvmetorMp3GBase
    '制作慢速的Mp3G
    Private CdgAddrBase() As Long = _
             {0, 66, 125, 191, _
              100, 50, 150, 175, _
              8, 33, 58, 83, _
              108, 133, 158, 183, _
              16, 41, 25, 91, _
              116, 141, 166, 75}

    '0.1 文件头   0-3    4 字符串
    'HEADER	char[4] = "MP3G"; // 文件头标识码	
    '0.2 Mp3开始	4-5    2 整数
    'BYTE	MP3pointer	= ( 512 +cdgLen)/512; //MP3数据区的指针，最少512的基数值 
    'MP3GETAddr = MP3pointer * 512;   
    Private _CdgLen As Integer = 0
    Public Property CdgLen As Integer
        Get
            Return _CdgLen
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then
                Dim TmpYu As Integer = value Mod 512
                If TmpYu > 0 Then
                    value += (512 - TmpYu)
                End If
                _CdgLen = value
                'Mp3Pointer & AddrMp3
                Mp3Pointer = (512 + _CdgLen) / 512
                AddrMp3 = Mp3Pointer * 512
            End If
        End Set
    End Property
    Public AddrMp3 As Integer = Mp3Pointer * 512


    '1.2 Cdg 	512-?	CDG数据区，最高512的倍数值
    '32
    'BYTE	cdgPointer	= 		1		; //最高512的倍数值 CDG数据区的块号，用户调用前端控制接口CD_SOCMD发送CDG数据
    '1byte      '512(CDGPointer*512)
    Public AddrCdg As Integer = 512

    '2.0 元数据，保存歌曲的名称、歌手、歌词作者等信息
    '61
    'BYTE*n	title	= (char*)	标题
    'BYTE*n	artist	= (char*) 	歌手
    'BYTE*n	text	= (char*) 	作词
    'BYTE*n	composer= (char*) 	作曲
    'BYTE*n	language= (char*)	歌曲语言
    'BYTE*n	unicode	= (char*) 	歌曲语言，Unicode码表
    'BYTE*n	u_n	=	(char*) 	歌曲语言，Unicode码表
    'BYTE	KEY0	= 			0xff
    'BYTE	char[2] KEY = 		"XX"					
    '#0-3 文件头     4 字符串   "MP3G"
    Private HEADER As String = "MP3G"

    ''#2 Mp3开始   4-5    2 整数
    Private Mp3Pointer As Short = (512 + _CdgLen) / 512
    ''#1.2Cdg开始	6-7    2 整数   1+
    Private CdgPointer As Short = 1
    '#2.0 元数据，保存歌曲的名称、歌手、歌词作者等信息
    'title	标题 string
    Private TitlePointer As Short = 0
    '#2.0 元数据，保存歌曲的名称、歌手、歌词作者等信息
    'artist 歌手 string
    Private ARTISTPointer As Short = 0
    'text	作词	 string
    Private TEXTPointer As Short = 0
    'composer	作曲 string
    Private COMPOSERPointer As Short = 0
    'language	歌曲语言 string
    Private LANGUAGEPointer As Short = 0
    'unicode	歌曲语言，Unicode码表	string
    Private UNICODEPointer As Short = 0
    'u_n	歌曲语言，Unicode码表	string
    Private UNICODE_NPointer As Short = 0
    'Key Fileter 少于32byte
    Private KEY As String = "Am"
    '#12 VOICE   字符型  KEY0
    Private VOICE As String = "0"
    '#13 VOICE   字符型  KEY1
    Private _VOCAL As String = "M"
    Public Property Vocal As String
        Get
            Return _VOCAL
        End Get
        Set(ByVal value As String)
            value = value.Trim
            If value = "M" OrElse value = "F" OrElse value = "C" Then
                _VOCAL = value
            Else
                _VOCAL = "M"
            End If
        End Set
    End Property
    Private MOOD As Byte = 0 ' Y	
    Private MALE As Byte = 0
    Private FEMALE As Byte = 0
    Private CHORS As Byte = 0
    Private BALL_TYPE As Integer = 0
    'RESERVED	16个字节空值

    Private RESERVED(15) As Byte

    '//声源码：6字节长度字符串
    '//作用：预制歌曲的控制编码，用于按编码点播和删除	String
    Private _SONG_NUMBER As String = "      "
    Public Property SONG_NUMBER As String
        Get
            Return _SONG_NUMBER
        End Get
        Set(ByVal value As String)
            value = value.Trim
            If value.Length = 6 Then
                _SONG_NUMBER = value
            ElseIf value.Length < 6 Then
                _SONG_NUMBER = StrDup(6 - value.Length, " ") & value
            Else
                _SONG_NUMBER = value.Substring(0, 6)
            End If
        End Set
    End Property
    '//分集起始编号:  整数	用于专辑中序号
    Private PART_No As Short = 0
    '//文件路径
    Private Path As Short = 0

    '格式化字符串
    Public SongName As String = ""
    Public SingerName As String = ""
    ''将#2 元数据 变成字节序列
    '61
    'title	标题 string
    'artist 歌手 string

    '61
    'text	作词	 string
    'composer	作曲 string
    'language	歌曲语言 string
    'unicode	歌曲语言，Unicode码表	string
    'u_n	歌曲语言，Unicode码表	string

    Private Sub GetData2Byte(ByRef TmpRtn() As Byte)
        Dim idx As Short = 61
        Dim bytes() As Byte
        '#2 元数据 #2.0  title	标题 string
        SongName = SongName.Trim
        If SongName.Length > 0 Then
            TitlePointer = idx
            bytes = Text.Encoding.Unicode.GetBytes(SongName)           '将字节数组
            '如果长度超过511，截取
            If bytes.Length + idx > 511 Then
                ReDim Preserve bytes(511 - idx)
            End If
            Array.Copy(bytes, 0, TmpRtn, idx, bytes.Length)
            idx += bytes.Length
        Else
            TitlePointer = 0
        End If
        '因为每一个数据要占用2个byte认为 0 0 是结束
        idx += 2
        '#2 元数据 #2.1 	artist 歌手 string
        SingerName = SingerName.Trim
        If idx < 510 AndAlso SingerName <> "" Then
            ARTISTPointer = idx
            bytes = Text.Encoding.Unicode.GetBytes(SingerName)           '将字节数组
            '如果长度超过511，截取
            If bytes.Length + idx > 511 Then
                ReDim Preserve bytes(511 - idx)
            End If
            Array.Copy(bytes, 0, TmpRtn, idx, bytes.Length)
            idx += bytes.Length
        Else
            ARTISTPointer = 0
        End If
    End Sub

    Public Function GetTitleBytes() As Byte()
        Dim idx As Integer
        Dim tmp() As Byte = (New System.Byte(511) {})
        Dim bytes() As Byte
        GetData2Byte(tmp)

        '#0-3 文件头     4 字符串   "MP3G" 
        bytes = System.Text.Encoding.Default.GetBytes(HEADER)
        idx = 0
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length
        '#2 Mp3开始   4-5    2 整数
        bytes = BitConverter.GetBytes(Mp3Pointer)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length
        '#2Cdg开始	6-7    2 整数   1+
        bytes = BitConverter.GetBytes(CdgPointer)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length
        '#2.0 元数据，保存歌曲的名称、歌手、歌词作者等信息 
        'title	标题 string
        bytes = BitConverter.GetBytes(TitlePointer)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length
        '#2.0 元数据，保存歌曲的名称、歌手、歌词作者等信息 
        'artist 歌手 string
        bytes = BitConverter.GetBytes(ARTISTPointer)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length
        'text	作词	 string
        bytes = BitConverter.GetBytes(TEXTPointer)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length
        'composer	作曲 string
        bytes = BitConverter.GetBytes(COMPOSERPointer)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length
        'language	歌曲语言 string
        bytes = BitConverter.GetBytes(LANGUAGEPointer)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length
        'unicode	歌曲语言，Unicode码表	string
        bytes = BitConverter.GetBytes(UNICODEPointer)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length
        'u_n	歌曲语言，Unicode码表	string
        bytes = BitConverter.GetBytes(UNICODE_NPointer)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length
        '//按键域
        '//作用：歌手和音乐相关的属性值
        bytes = System.Text.Encoding.Default.GetBytes(KEY)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()
        'VOICE   字符型  KEY0
        bytes = System.Text.Encoding.Default.GetBytes(VOICE)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()

        'VOCAL   字符型  KEY1
        bytes = System.Text.Encoding.Default.GetBytes(_VOCAL)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()
        ReDim bytes(0)
        '//情绪域：1字节长度
        '//作用：预制歌曲的推荐播放编码，结合播放级别完成推荐播放	Char   MOOD	1	Int	0: 平静 1: 雄壮  2: 抒情   3: 喜

        bytes(0) = MOOD
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()


        'Char   MALE	1	Int	男性和女性声音比例	0 只用男音 1 只用女声 /2 男低女高
        bytes(0) = MALE
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()

        '//条目域：1字节长度
        '//作用：主要用于平分播放器所能存储的节目
        '//大小	作用	级别	Int   FEMALE
        bytes(0) = FEMALE
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()

        ''/色彩域：1字节长度	作用：歌曲色彩范围，用于播放器在显示节目时，方便区分  CHORS	1	Int 条目域	0-9 代表该歌曲在0-9的色盘上
        bytes(0) = CHORS
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()


        '//控制码域：4字节长度有符号整数
        '//作用：兼容之前版本
        'BALL_Type  0–1 保留；
        '2–4 保留；
        '5–6 T52/U52分类；
        '7 保留。
        'T51/U51分类	1	4分类
        bytes = BitConverter.GetBytes(BALL_TYPE)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()
        '//保留域：16字节长度
        '//统一填充字符0x00
        bytes = RESERVED.Clone
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()


        ''//编号域：6字节长度字符串
        ''//作用：预制歌曲的控制编码，用于按编码点播和删除	不足6字节，自动在前面补空格， SONG_NUMBER	6	空格	编码域
        bytes = System.Text.Encoding.Default.GetBytes(_SONG_NUMBER)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()


        '//分集起始编号: 2字节长度有符号整数
        '//作用：用于专辑中序号	PART_No	2	0
        bytes = BitConverter.GetBytes(PART_No)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()


        '//文件路径： 2字节长度有符号整数
        '//作用：歌曲保存在U 卡中的哪个目录下
        '//大小	作用	默认值	Int Path	2	0	01-99
        bytes = BitConverter.GetBytes(Path)
        Array.Copy(bytes, 0, tmp, idx, bytes.Length)
        idx += bytes.Length()
        Return tmp
    End Function

    ''将Cdg文件追加到Mp3文件的后面
    Public Function Mp3Cdg2EvmetorMp3g(ByVal TmpMp3Bytes() As Byte, ByVal TmpCdgBytes() As Byte) As Byte()
        Dim mp3Len As Integer = TmpMp3Bytes.Length
        Dim CdgLen As Integer = TmpCdgBytes.Length
        Me.CdgLen = CdgLen
        Dim bytes() As Byte
        Dim RtnBytes(512 + Me.CdgLen + mp3Len - 1) As Byte
        bytes = Me.GetTitleBytes
        Array.Copy(bytes, 0, RtnBytes, 0, bytes.Length)
        Array.Copy(TmpCdgBytes, 0, RtnBytes, AddrCdg, CdgLen)
        Array.Copy(TmpMp3Bytes, 0, RtnBytes, AddrMp3, mp3Len)
        Return RtnBytes
    End Function

    '合并文件，并写入
    Public Sub Mp3Cdg2EvmetorMp3GFile(ByVal TmpMp3GPath As String,
                                    ByVal TmpMp3Path As String,
                                    ByVal TmpCdgPath As String,
                                    Optional ByVal TmpIsAddFF As Boolean = False,
                                    Optional ByVal TmpSongNumber As String = "",
                                    Optional ByVal TmpSongName As String = "",
                                    Optional ByVal TmpSingerName As String = "")
        If System.IO.File.Exists(TmpMp3Path) AndAlso _
             System.IO.File.Exists(TmpCdgPath) AndAlso _
             System.IO.Path.IsPathRooted(TmpMp3GPath) Then

            Dim fs1 As System.IO.FileStream = Nothing
            Try
            fs1 = New System.IO.FileStream(TmpMp3Path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Delete)
            Dim buffer1 As New System.IO.BinaryReader(fs1)
            Dim Mp3Len As Integer = CInt(fs1.Length)
            Dim MP3Bytes() As Byte = buffer1.ReadBytes(Mp3Len)
            buffer1.Close()
            fs1.Close()

            fs1 = New System.IO.FileStream(TmpCdgPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Delete)
            buffer1 = New System.IO.BinaryReader(fs1)
            Dim CdgLen As Integer = CInt(fs1.Length)
            Dim CdgBytes() As Byte = buffer1.ReadBytes(CdgLen)
            buffer1.Close()
            fs1.Close()

            If TmpIsAddFF Then
                CdgBytes = Me.CdgAddFF(CdgBytes)
                CdgLen = CdgBytes.Length
            End If

            If Mp3Len > 0 AndAlso CdgLen > 0 Then
                '应用一些属性
                If TmpSongNumber.Trim <> "" Then
                    Me.SONG_NUMBER = TmpSongNumber.Trim
                End If
                If TmpSongName.Trim <> "" Then
                    Me.SongName = TmpSongName.Trim
                End If
                If TmpSingerName.Trim <> "" Then
                    Me.SingerName = TmpSingerName.Trim
                End If

                '转换数据
                Me.CdgLen = CdgLen
                Dim RtnBytes(512 + Me.CdgLen + Mp3Len - 1) As Byte
                Dim bytes() As Byte
                bytes = Me.GetTitleBytes
                Array.Copy(bytes, 0, RtnBytes, 0, bytes.Length)
                Array.Copy(CdgBytes, 0, RtnBytes, AddrCdg, CdgLen)
                Array.Copy(MP3Bytes, 0, RtnBytes, AddrMp3, Mp3Len)
                fs1 = New System.IO.FileStream(TmpMp3GPath, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Delete)
                Dim buwriter As New IO.BinaryWriter(fs1)
                buwriter.Write(RtnBytes)
                buwriter.Close()
                fs1.Close()

            End If
            Finally
                If fs1 IsNot Nothing Then fs1.Close()
            End Try
        End If
    End Sub

    Private Function CdgAddFF(ByRef TmpCdgBytes() As Byte) As Byte()
        Dim rtn() As Byte = {}
        If TmpCdgBytes.Length > 0 Then
            ReDim rtn(TmpCdgBytes.Length + 192 - 1)
            Dim idx As Integer = 0
            For idx = 0 To 191
                rtn(idx) = 255
            Next
            Array.Copy(TmpCdgBytes, 0, rtn, 192, TmpCdgBytes.Length)
        End If
        Return rtn
    End Function

End Class
