''' <summary>
''' Converts a RIFF-headed sector image into a plain MPEG file. It copies the 2324-byte payload out
''' of each 2352-byte sector that follows a 44-byte header, with the layout given by the DatDataType
''' field sizes. Callers set Source, Distance and the option fields, then call GetMpeg, which runs
''' RunGetMpeg and stores its result in EndCode while IsRun and Rate can be polled. When Source was
''' assigned through its property and the file is at most MaxFileLength, conversion happens wholly
''' in memory and output is written only if every sector passes the check; otherwise sectors are
''' streamed one by one. Output can be passed through ClassEvmeTorEnc, and a source without the RIFF
''' tag can be copied unchanged.
''' </summary>
Public Class Dat2Mpeg

#Region "变更记录"

    '2012-03-01
    '更新成只有成功和没有成功没有取消

#End Region

#Region "公共变量"

    '源文件
    Public Property Source() As String
        Get
            Return _Source
        End Get
        Set(ByVal value As String)
            _Source = value
            _SourceLen = 0
            ' Only a non-empty path reads the file size; ActRam becomes True when the size is at
            ' most MaxFileLength (61440000 bytes), which selects the in-memory branch of
            ' RunGetMpeg, and an empty path leaves ActRam as it was.
            If value <> "" Then
                GetFileLength()
                If _SourceLen > MaxFileLength Then
                    ActRam = False
                Else
                    ActRam = True
                End If
            End If
        End Set
    End Property
    Private _Source As String = ""

    '目标文件
    Public Distance As String = ""

    '是否覆盖原来文件
    Public Over As Boolean = True

    '源文件大小
    Public ReadOnly Property SourceLen() As Long
        Get
            Return _SourceLen
        End Get
    End Property
    Private _SourceLen As Long = 0

    '当前转换的位置
    Public Rate As Long = 0

    '是否正在运行中
    Public IsRun As Boolean = False

    '退出代码
    Public ReadOnly Property EndCode() As Integer
        Get
            Return _Value
        End Get
    End Property
    ''' <summary>
    ''' Holds the RunGetMpeg result: 0 on success, a negative code for each failed check, or -99 for
    ''' an exception with its message in ErrStr.
    ''' </summary>
    Private _Value As Integer

    '错误时出现的错误信息
    Public ErrStr As String = ""

#End Region

#Region "全局变量"

    '定义最大文件大小 60M
    Private MaxFileLength As Integer = 61440000

    '是否能读入内存
    Private ActRam As Boolean = False

#End Region

#Region "新增属性"

    '正文自动复制
    Public AutoCopy As Boolean = False

    '是否加密使用
    Public Property IsEnc() As Boolean
        Get
            Return _IsEnc
        End Get
        Set(ByVal value As Boolean)
            _IsEnc = value
        End Set
    End Property
    Private _IsEnc As Boolean = False

    '加密代码
    Public EncCode As String = 23205

#End Region

    '构造函数
    Public Sub New()
        _Source = ""
        Distance = ""
    End Sub

    '构造函数
    Public Sub New(ByVal TmpSource As String, ByVal TmpDistance As String)
        _Source = TmpSource
        Distance = TmpDistance
        ' GetFileLength fills SourceLen but, unlike the Source setter, leaves ActRam untouched, so
        ' a source given here is converted by the streaming branch.
        GetFileLength()
    End Sub

    '构造函数
    Public Sub New(ByVal TmpSource As String, ByVal TmpDistance As String, ByVal TmpOver As Boolean)
        _Source = TmpSource
        Distance = TmpDistance
        Over = TmpOver
        GetFileLength()
    End Sub

    '获得源文件的长度
    Private Sub GetFileLength()
        ' A missing file yields length 0 rather than an exception.
        If Not System.IO.File.Exists(_Source) Then
            _SourceLen = 0
            Exit Sub
        End If
        Dim TmpFile As New System.IO.FileInfo(_Source)
        _SourceLen = TmpFile.Length
    End Sub

    '主函数
    Public Sub GetMpeg()
        ' _Value is cleared and IsRun raised before the work so a poller on another thread sees a
        ' running job; IsRun falls back to False once EndCode holds the result.
        _Value = 0
        IsRun = True
        _Value = RunGetMpeg()
        IsRun = False
    End Sub

    '执行函数
    Private Function RunGetMpeg() As Integer
        ' Declared outside the Try so the outer handler can close whichever streams were opened
        ' before an exception.
        Dim FileStat As System.IO.FileStream = Nothing
        Dim mpegstat As System.IO.FileStream = Nothing
        Try

            '初始化错误
            ErrStr = ""

            '去掉无效部分
            _Source = _Source.Trim
            ' Both paths are written back trimmed, so later reads of Source and Distance return
            ' the trimmed values.
            Distance = Distance.Trim

            '自我检测
            '1.是否有源文件没有值
            If _Source = "" Then
                Return -1
            End If
            '2.是否目标文件没有值
            If Distance = "" Then
                Return -11
            End If
            '3.原文件是否存在
            If Not System.IO.File.Exists(_Source) Then
                Return -2
            End If
            '4.是否目标文件已经存在
            If System.IO.File.Exists(Distance) And Over = False Then
                Return -3
            End If

            '获得文件分割符体
            Dim TmpChar As String
            ' The target must contain a backslash; a bare file name with no folder part returns
            ' -4, the same code as a missing folder.
            If Distance.IndexOf("\") >= 0 Then
                TmpChar = "\"
            Else
                Return -4
            End If

            '获得文件夹名称
            Dim TmpPath As String
            ' TmpPath keeps the trailing backslash, e.g. "C:\a\b.mpg" has its last backslash at
            ' index 4, giving length 5 and "C:\a\".
            Dim TmpChangeLen As Integer = Distance.LastIndexOf(TmpChar) + 1
            TmpPath = Distance.Substring(0, TmpChangeLen)

            If Not System.IO.Directory.Exists(TmpPath) Then
                Return -4
            End If

            '声明变量
            Dim DataType As New DatDataType
            Dim BinR As System.IO.BinaryReader
            Dim DataTitle As String
            Dim iOpen As Boolean
            Dim TmpStr As String
            Dim BinW As System.IO.BinaryWriter

            '转换数据
            FileStat = New System.IO.FileStream(_Source, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            BinR = New System.IO.BinaryReader(FileStat)
            ' The length is refreshed from the open stream, so the size checks and the in-memory
            ' buffers below use the size at open time.
            _SourceLen = BinR.BaseStream.Length

            '判断是否已经读取到尾部,且是2352的整数倍
            BinR.BaseStream.Position = 0

            '开始赋值于文件头
            DataType.DatTitle = BinR.ReadBytes(DataType.DatTitle.Length)

            '判断是否文件是正常的数据
            DataTitle = ""
            ' Only the first four of the 44 header bytes are compared with "RIFF"; a source
            ' shorter than four bytes makes the indexing throw and ends in -99.
            DataTitle = Microsoft.VisualBasic.Chr(DataType.DatTitle(0)) & _
                        Microsoft.VisualBasic.Chr(DataType.DatTitle(1)) & _
                        Microsoft.VisualBasic.Chr(DataType.DatTitle(2)) & _
                        Microsoft.VisualBasic.Chr(DataType.DatTitle(3))

            '数据初始化
            If DataTitle = "RIFF" Then

                '长度没有超过标准的话(44+2352)
                If BinR.BaseStream.Length < 2396 Or (BinR.BaseStream.Length - 44) Mod 2352 <> 0 Then
                    '关闭流
                    BinR.Close()
                    ' Reached when the length is not 44 plus a whole number of sectors, e.g. 4700
                    ' gives (4700 - 44) Mod 2352 = 2304; 2396 is the smallest accepted size.
                    FileStat.Close()
                    Return -7
                End If

                '初始化数据
                iOpen = True
                ' iOpen stays True only while every sector passes the start check; at the end it
                ' decides between returning 0 and deleting the output.
                Dim iLast As Integer = 0
                TmpStr = ""

                '判断是否已经存在目标文件
                If System.IO.File.Exists(Distance) Then
                    ' Clearing attributes first lets Delete remove a read-only target, which would
                    ' otherwise throw.
                    System.IO.File.SetAttributes(Distance, IO.FileAttributes.Normal)
                    System.IO.File.Delete(Distance)
                End If

                '赋值于MPEG文件
                mpegstat = New System.IO.FileStream(Distance, System.IO.FileMode.Create)
                BinW = New System.IO.BinaryWriter(mpegstat)

                '判断是否能读入内存
                If ActRam = False Then

                    '容量太大,读取，转换，关闭一起进行
                    Do

                        '开始循环2352KB
                        DataType.Block = BinR.ReadBytes(DataType.Block.Length)
                        ' Each pass consumes 24 + 2324 + 4 = 2352 bytes, so the position steps 44,
                        ' 2396, 4748 and so on, and only the middle 2324 bytes are kept.
                        DataType.Data = BinR.ReadBytes(DataType.Data.Length)
                        DataType.CheckSum = BinR.ReadBytes(DataType.CheckSum.Length)

                        '设置当前进度
                        Rate = BinR.BaseStream.Position

                        '检查是否是流的最后
                        iLast = CInt(DataType.Data(0)) + DataType.Data(1) + DataType.Data(2) + DataType.Data(3)

                        '中间写法
                        TmpStr = Hex(DataType.Data(0)) & "," & Hex(DataType.Data(1)) & "," & Hex(DataType.Data(2)) & "," & Hex(DataType.Data(3))
                        ' iLast is zero only when all four bytes are zero, so a sector is accepted
                        ' when its payload starts with four zero bytes or with 00 00 01 BA (Hex
                        ' drops leading zeros, giving "0,0,1,BA"); any other start stops the loop
                        ' before that sector is written.
                        If iLast <> 0 And TmpStr <> "0,0,1,BA" Then iOpen = False : Exit Do

                        '开始写入数据
                        BinW.BaseStream.Write(DataType.Data, 0, DataType.Data.Length)

                        '判断是否到最后了
                        If Rate >= _SourceLen Then Exit Do

                    Loop

                    '关闭流
                    BinW.Close()
                    BinR.Close()
                    FileStat.Close()
                    mpegstat.Close()

                    '加密
                    If _IsEnc = True Then
                        ' The output was closed above, so its data is flushed before the encryptor
                        ' rewrites the same path in place; this also runs when iOpen is False, and
                        ' the file is then deleted afterwards.
                        Dim tmpEnc As New ClassEvmeTorEnc
                        tmpEnc.ReadToBytes = True
                        tmpEnc.SouFile = Distance
                        tmpEnc.DstFile = Distance
                        tmpEnc.Code = CInt(EncCode)
                        Rate = 0
                        tmpEnc.IsRun = True
                        ' Run executes on a new thread while this loop spins, copying the
                        ' encryptor's Rate into Rate until its IsRun drops to False, so GetMpeg
                        ' still blocks until encryption ends.
                        Dim tmpThread As New System.Threading.Thread(AddressOf tmpEnc.Run)
                        tmpThread.Start()
                        Do
                            Rate = tmpEnc.Rate
                            If tmpEnc.IsRun = False Then Exit Do
                        Loop
                        Rate = 0
                    End If

                Else

                    '流数量小则程序一次性读入
                    Dim BlockCount As Integer = (_SourceLen - 44) / 2352
                    ' BlockCount is exact because the size check guarantees whole sectors; e.g.
                    ' 7100 bytes gives 3 sectors, a 7056-byte ByteAll and a 6972-byte ByteMPG.
                    Dim ByteAll(_SourceLen - 44 - 1) As Byte
                    ByteAll = BinR.ReadBytes(ByteAll.Length)
                    Dim ByteMPG(BlockCount * 2324 - 1) As Byte
                    Dim SouiInt As Integer
                    Dim DstiInt As Integer
                    For i As Integer = 1 To BlockCount

                        '读入内存
                        SouiInt = (i - 1) * 2352 + 24
                        ' The payload of sector i starts 24 bytes into it, e.g. i = 2 reads from
                        ' 2376 and writes at 2324, packing payloads back to back.
                        DstiInt = (i - 1) * 2324
                        Array.Copy(ByteAll, SouiInt, ByteMPG, DstiInt, 2324)

                        '判断是否已经到了部分
                        iLast = CInt(ByteMPG(DstiInt)) + ByteMPG(DstiInt + 1) + ByteMPG(DstiInt + 2) + ByteMPG(DstiInt + 3)

                        '中间写法
                        TmpStr = Hex(ByteMPG(DstiInt)) & "," & Hex(ByteMPG(DstiInt + 1)) & "," & Hex(ByteMPG(DstiInt + 2)) & "," & Hex(ByteMPG(DstiInt + 3))
                        ' Same start check as the streaming branch, but nothing has been written
                        ' yet, so a failing sector leaves an empty output that is deleted below.
                        If iLast <> 0 And TmpStr <> "0,0,1,BA" Then iOpen = False : Exit For

                        '修改进度
                        Rate = SouiInt + 2352 + 20 - 1

                    Next

                    '读写
                    If iOpen = True Then

                        '到结尾了则开始加密
                        If _IsEnc = True Then
                            ' Here encryption works on the byte array: ByteMPG goes in as Sou and
                            ' is replaced by Dst once the thread reports IsRun False, before
                            ' anything is written.
                            Dim tmpEnc As New ClassEvmeTorEnc
                            tmpEnc.Code = CInt(EncCode)
                            tmpEnc.Sou = ByteMPG
                            Rate = 0
                            tmpEnc.IsRun = True
                            Dim tmpThread As New System.Threading.Thread(AddressOf tmpEnc.Run)
                            tmpThread.Start()
                            Do
                                Rate = tmpEnc.Rate
                                If tmpEnc.IsRun = False Then Exit Do
                            Loop
                            Rate = 0
                            ByteMPG = tmpEnc.Dst
                        End If

                        '开始写入数据

                        BinW.BaseStream.Write(ByteMPG, 0, ByteMPG.Length)

                    End If

                    '关闭流
                    BinW.Close()
                    BinR.Close()
                    FileStat.Close()
                    mpegstat.Close()

                End If

                '读写流
                If iOpen = True Then Return 0

                ' A failed sector check in either branch removes the partial or empty output and
                ' returns -7.
                If System.IO.File.Exists(Distance) Then
                    System.IO.File.SetAttributes(Distance, IO.FileAttributes.Normal)
                    System.IO.File.Delete(Distance)
                End If
                Return -7

            End If

            ' Reached only for sources without the RIFF tag; the reader is closed quietly since no
            ' output stream was opened.
            Try
                BinR.Close()
            Catch ex As Exception

            End Try
            Try
                FileStat.Close()
            Catch ex As Exception

            End Try

            '是否复制
            Try

                ' AutoCopy copies the source unchanged over the target, optionally encrypting it
                ' in place, and -8 is returned whether or not a copy was made.
                If AutoCopy = True Then

                    System.IO.File.Copy(_Source, Distance, True)

                    '加密
                    If _IsEnc = True Then
                        Dim tmpEnc As New ClassEvmeTorEnc
                        tmpEnc.ReadToBytes = True
                        tmpEnc.SouFile = Distance
                        tmpEnc.DstFile = Distance
                        tmpEnc.Code = CInt(EncCode)
                        Rate = 0
                        tmpEnc.IsRun = True
                        Dim tmpThread As New System.Threading.Thread(AddressOf tmpEnc.Run)
                        tmpThread.Start()
                        Do
                            Rate = tmpEnc.Rate
                            If tmpEnc.IsRun = False Then Exit Do
                        Loop
                        Rate = 0
                    End If

                End If

                Return -8

            Catch ex As Exception

                ErrStr = ex.Message
                ' Failures in the copy or its encryption report -99 with the message in ErrStr.
                Return -99

            End Try

        Catch ex As Exception

            ' Any stream opened before the failure is closed here so the source and target files
            ' are released.
            ErrStr = ex.Message
            If mpegstat IsNot Nothing Then mpegstat.Close()
            If FileStat IsNot Nothing Then FileStat.Close()
            Return -99

        End Try

    End Function

End Class

''' <summary>
''' Field sizes fix the sector layout used by Dat2Mpeg: a 44-byte header, then per sector a 24-byte
''' prefix, 2324 data bytes and a 4-byte trailer, 2352 in all; VB bounds are upper indexes, so
''' DatTitle(43) holds 44 bytes.
''' </summary>
Public Class DatDataType

    Public DatTitle(43) As Byte
    Public Block(23) As Byte
    Public Data(2323) As Byte
    Public CheckSum(3) As Byte

    Public Sub New()

    End Sub

End Class
