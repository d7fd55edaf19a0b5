' Converts between raw disc images made of 2448-byte sectors (2352 audio bytes followed by 96 CDG
' bytes) and separate wave and CDG data, either as files or as byte arrays. Setting File fills
' FileLen and picks SouMode and DstFile from the extension; for .WAV it also sets the matching
' CDGFile. Go then runs CheckInfo and the converter for that mode, leaving the result code in
' ReValue and progress in Rate. The public byte and file helpers do not use that state, except
' Bin2CdgBytes, which overwrites FileLen and SouMode. Every routine that walks CDG packs works on
' a clone of CdgAddrBase, a table of 24 byte offsets, so the shared table is never changed.
Imports System.Runtime.InteropServices

''' <summary>
''' Cdg相關
''' </summary>
Public Class ClassCdgBase
#Region "Declare"
    ''' <summary>
    ''' Native routine used only by ChangeDiscCdg2FileCdg. It receives the first element of a byte
    ''' buffer by reference together with the buffer length, and its Integer return is handed
    ''' straight back to the caller.
    ''' </summary>
    Private Declare Function CDIO_DiskCdg2FileCdg Lib "CDIO.dll" (ByRef CdgData As Byte, ByVal DataLen As Integer) As Integer

#End Region

#Region "Constructors"
#Region "內部使用之Const"
    ''' <summary>
    ''' 是否在執行Go
    ''' </summary>
    ''' <remarks></remarks>
    Public IsRun As Boolean = False

    ''' <summary>
    ''' Cdg標準表 I為圖檔顯示，第0 Offset、L為指令
    ''' </summary>
    ''' <remarks></remarks>
    Dim CdgAddrBase() As Long = {0, 66, 125, 191, 100, 50, 150, 175, 8, 33, 58, 83, 108, 133, 158, 183, 16, 41, 25, 91, 116, 141, 166, 75}
#End Region

    ''' <summary>
    ''' Source kind chosen by GetDstFile from the last four characters of File. CheckInfo and Go
    ''' branch on it, and Bin2CdgBytes forces it to Bin.
    ''' </summary>
    Enum SouModeType As Integer
        No = 0
        Wave = 1
        Bin = 2
    End Enum
    ''' <summary>
    ''' 來源為何，有 0.未設定 1.Wav 2.Bin
    ''' </summary>
    ''' <remarks></remarks>
    Public SouMode As SouModeType = SouModeType.No

#End Region

#Region "Fields"
    ''' <summary>
    ''' Result code of the last Go or Bin2CdgBytes call, holding an ErrorType value; 0 means
    ''' success.
    ''' </summary>
    Dim _Value As Integer

    ''' <summary>
    ''' 回傳值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>回傳之數值為各回傳之值，0代表成功，其他為錯誤代碼</remarks>
    Public ReadOnly Property ReValue() As Integer
        Get
            Return _Value
        End Get
    End Property


    ''' <summary>
    ''' Raised only from GetDstFile, with ErrVal -99, when a file set through File has an extension
    ''' other than .WAV or .BIN.
    ''' </summary>
    Public Event OnErr(ByVal Sender As Object, ByVal ErrMsg As String, ByVal ErrVal As Integer)


    ''' <summary>
    ''' Progress counter. After each sector handled by the Bin conversions it holds the index of
    ''' that sector's last byte, so dividing it by FileLen gives a fraction. Go resets it to 0.
    ''' </summary>
    Dim _Rate As Long

    ''' <summary>
    ''' User可從這個變數轉換進度用
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Bin轉Wav時，會以Bin之進度做為數值；Wav轉Bin時，會以Wav之進度做為數值</remarks>
    Public ReadOnly Property Rate() As Long
        Get
            Return _Rate
        End Get
    End Property


    Dim _File As String

    ''' <summary>
    ''' 檔案名稱，請帶入完整路徑
    ''' </summary>
    ''' <value>檔案名稱，請帶入完整路徑</value>
    ''' <remarks>檢查不到檔案時，會自動改為""</remarks>
    Public Property File() As String
        Get
            Return _File
        End Get
        Set(ByVal value As String)
            ' The old name is cleared first, so a missing or empty path leaves File as an empty
            ' string. FileLen, DstFile and SouMode then keep whatever values they had before.
            _File = ""
            If value <> "" Then
                If My.Computer.FileSystem.FileExists(value) = True Then
                    _File = value

                    Dim Reader As System.IO.BinaryReader
                    ' The stream is opened only to read the file's length, and both objects are
                    ' closed straight after.
                    Dim Stream As New System.IO.FileStream(_File, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    Reader = New System.IO.BinaryReader(Stream)
                    _FileLen = Reader.BaseStream.Length
                    Reader.Close()
                    Stream.Close()

                    ' Must come after _File is set, because GetDstFile derives every name from it
                    ' and also sets SouMode and, for wave input, CDGFile.
                    _DstFile = GetDstFile()
                End If
            End If
        End Set
    End Property


    Dim _FileLen As Long = 0

    ''' <summary>
    ''' 檔案長度，由程式自動帶入值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FileLen() As Long
        Get
            Return _FileLen
        End Get
    End Property

    Dim _CDGFile As String

    ''' <summary>
    ''' CDG檔案名稱，請帶入完整路徑
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>請不要使用，因為程式作業會將副檔名改為CDG然後帶入，檢查不到檔案時，會自動改為""</remarks>
    Public Property CDGFile() As String
        Get
            Return _CDGFile
        End Get
        Set(ByVal value As String)
            ' Same rule as File: the name is cleared first and filled only for an existing path,
            ' so CDGLen keeps its old value when the path is missing.
            _CDGFile = ""
            If value <> "" Then
                If My.Computer.FileSystem.FileExists(value) = True Then
                    _CDGFile = value

                    Dim Reader As System.IO.BinaryReader
                    Dim Stream As New System.IO.FileStream(_CDGFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    Reader = New System.IO.BinaryReader(Stream)
                    _CDGLen = Reader.BaseStream.Length
                    Reader.Close()
                    Stream.Close()
                End If
            End If
        End Set
    End Property


    Dim _CDGLen As Long = 0

    ''' <summary>
    ''' CDG檔案長度，由程式自動帶入值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CDGLen() As Long
        Get
            Return _CDGLen
        End Get
    End Property

    ''' <summary>
    ''' 取得目的檔案路徑，內定規則為來源檔名接續_OK
    ''' </summary>
    ''' <returns>目的檔案路徑，內定規則為來源檔名接續_OK</returns>
    ''' <remarks>會視副檔名自動改變</remarks>
    Private Function GetDstFile() As String
        ' Only the last four characters are compared, upper-cased, so song.wav and SONG.WAV both
        ' match. A name shorter than four characters is compared whole and falls to Case Else.
        Dim TmpFileHz As String = UCase(Strings.Right(_File, 4))
        Select Case TmpFileHz
            Case ".WAV"
                ' Wav檔案
                CDGFile = Strings.Left(_File, _File.Length - 4) & ".CDG"
                SouMode = SouModeType.Wave
                Return Strings.Left(_File, _File.Length - 4) & "_OK.CDG"
            Case ".BIN"
                ' Bin檔案
                SouMode = SouModeType.Bin
                ' Bin input needs no companion file; song.bin gives song_OK.CDG.
                Return Strings.Left(_File, _File.Length - 4) & "_OK.CDG"
            Case Else
                SouMode = SouModeType.No
                ' Handlers run before the return, so they see SouMode already set to No while
                ' DstFile still holds its previous value; the File setter then stores the empty
                ' string returned here.
                RaiseEvent OnErr(Me, "檔案副檔名類型，與內定之類型不符合。", -99)
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Unlike File and CDGFile, this name is not checked for existence. The setter ignores an empty
    ''' string, so a name can be replaced but not cleared.
    ''' </summary>
    Dim _DstFile As String = ""

    ''' <summary>
    ''' 目的檔案名稱，內定為來源檔名接續_OK
    ''' </summary>
    ''' <value>目的檔案名稱，內定為來源檔名接續_OK</value>
    ''' <returns>目的檔案名稱，內定為來源檔名接續_OK</returns>
    ''' <remarks>因目的檔案不能為空所以不檢查，Write時會直接覆蓋，Write不成功則Value為10</remarks>
    Public Property DstFile() As String
        Get
            Return _DstFile
        End Get
        Set(ByVal value As String)
            If value <> "" Then
                _DstFile = value
            End If
        End Set
    End Property
#End Region

#Region "Read/Write/Trans專用"

    ''' <summary>
    ''' 檢查資訊，是否可以進行運作
    ''' </summary>
    ''' <returns>0.成功 1.Wave長度過短 2.非Wave檔案 3.Cdg長度有問題 4.非CDG檔案 5.目的檔案未設定 6.目的已有同路徑檔案 7.Bin長度有問題 8.Bin檔案未設定 9.不屬於所知來源</returns>
    ''' <remarks></remarks>
    Public Function CheckInfo() As ErrorType
        ' The first failing check is returned, and the length checks come before the name checks.
        ' So a Bin source whose FileLen is too short reports Bin_Len_Error even when File is
        ' empty.
        Select Case SouMode
            Case SouModeType.Wave
                ' 檢查Wav相關資訊     
                If _FileLen < (&H930 * 2) Then
                    Return ErrorType.Wave_Len_Error '' "來源：Wav檔案長度過短"
                End If

                ' 檢查Cdg相關資訊
                If _CDGLen < 192 Then
                    Return ErrorType.CDG_Len_Error '' "來源：CDG檔案長度過短"
                ElseIf (_CDGLen Mod 96) <> 0 Then
                    Return ErrorType.CDG_Len_Error '' "來源：CDG檔案長度有問題"
                End If

                ' 檢查目的檔案 目的是否已有同目錄同名檔案
                If My.Computer.FileSystem.FileExists(_DstFile) Then
                    Return ErrorType.Dst_File_Have_Error '' 目的檔案：目的檔案已存在
                End If

                If _File = "" Then
                    Return ErrorType.Not_Wave_File_Error ' 來源檔案：非指定之Wav檔案
                End If

                If _CDGFile = "" Then
                    Return ErrorType.Not_CDG_File_Error '' 來源檔案：非指定之CDG檔案
                End If

                If _DstFile = "" Then
                    Return ErrorType.Not_Dst_File_Error '' 目的檔案：目的檔案不可為空
                End If
            Case SouModeType.Bin
                ' 檢查Bin相關資訊      Bin檔案    BIN＿１：
                If _FileLen < (&H990 * 2) Then ' 2448*2 = 4896 = &H1320
                    Return ErrorType.Bin_Len_Error '  "來源：Bin檔案長度過短"
                ElseIf (_FileLen Mod (&H990)) <> 0 Then
                    Return ErrorType.Bin_Len_Error '  "來源：Bin檔案長度不正常"
                End If

                If _File = "" Then
                    Return ErrorType.Not_Bin_File '  "來源：Bin檔案為空"
                End If

                ' 檢查目的檔案 目的是否已有同目錄同名檔案
                If My.Computer.FileSystem.FileExists(_DstFile) Then
                    Return ErrorType.Dst_File_Have_Error '' 目的檔案：目的檔案已存在
                End If

                If _DstFile = "" Then
                    Return ErrorType.Not_Dst_File_Error '' 目的檔案：目的檔案不可為空
                End If

            Case Else
                Return ErrorType.Not_Source
        End Select

        Return ErrorType.No_Error
    End Function

    ''' <summary>
    ''' 執行轉換
    ''' </summary>
    Public Sub Go()
        ' IsRun stays True until both the check and the conversion finish, and Rate starts again
        ' from 0 for each run.
        IsRun = True
        _Rate = 0
        _Value = CheckInfo()
        ' The converter runs only when every check passes; otherwise ReValue keeps the code from
        ' CheckInfo.
        If _Value = 0 Then
            Select Case SouMode
                Case SouModeType.Wave
                    _Value = RunWave2Cdg()
                Case SouModeType.Bin
                    _Value = RunFileBin2DiscBin()
            End Select
        End If
        IsRun = False
    End Sub
#End Region

#Region "轉換相關"

    ''' <summary>
    ''' Codes stored in ReValue. CheckInfo returns the codes 0 to 9, while Write_DstFile_Error and
    ''' Read_SouFile_Error come only from the converters.
    ''' </summary>
    Public Enum ErrorType As Integer
        No_Error = 0
        Wave_Len_Error = 1      ''  "來源：Wav檔案長度過短"
        Not_Wave_File_Error = 2  ''来源檔案：非指定之Wav檔案
        CDG_Len_Error = 3      '' Cdg長度有問題(過短)
        Not_CDG_File_Error = 4  ''来源檔案：非指定之CDG檔案
        Not_Dst_File_Error = 5  '' 目的檔案：目的檔案不可為空
        Dst_File_Have_Error = 6  ''  "目的檔案：目的檔案已存在"
        Bin_Len_Error = 7  '  "來源：Bin檔案長度過短"
        '  "來源：Bin檔案長度有問題"
        Not_Bin_File = 8   '  "來源：Bin檔案為空"
        Not_Source = 9 ' 不屬於所知來源
        Write_DstFile_Error = 10

        Read_SouFile_Error = 11
    End Enum


    Private Function RunWave2Cdg() As ErrorType
        Return ErrorType.No_Error
    End Function

    ''' <summary>
    ''' 執行寫入實體CDG
    ''' </summary>
    Private Function RunFileBin2DiscBin() As ErrorType
        ' The output buffer has exactly the input length and starts zeroed. Audio blocks are
        ' copied in sector by sector and the 96-byte CDG areas are rebuilt by scattering, so any
        ' byte that neither step reaches stays 0.
        Dim TmpSrcBin(_FileLen - 1) As Byte
        Dim TmpSubBin(23) As Byte
        Dim CdgAddr() As Long
        Dim SyncPos As Long
        Dim SectorChg As Long
        '------
        Dim Pos As Long
        Dim Offset As Long
        Dim Counter1 As Long
        Dim TotalSector As Long
        Dim SectorPos As Long


        Try
            Dim Stream As New System.IO.FileStream(_File, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim Reader As System.IO.BinaryReader = New System.IO.BinaryReader(Stream)
            Dim TmpFileBin() As Byte = Reader.ReadBytes(_FileLen - 1)
            ' Working copy of the table. Each of its 24 entries is advanced by 24 after every
            ' pack, so cloning keeps the shared table at its starting offsets for the next run.
            CdgAddr = CType(CdgAddrBase.Clone, Long())
            Reader.Close()
            Stream.Close()
            Pos = 1

            '「圖檔顯示區」轉換 Ｂin：　SrcBin Sector
            TotalSector = (_FileLen \ &H990) - 2

            For Pos = 1 To TotalSector
                SyncPos = (Pos - 1) * &H990
                SectorPos = SyncPos + &H930
                ' The 2352 bytes in front of each sector's CDG area are copied unchanged to the
                ' same position.
                Array.Copy(TmpFileBin, SyncPos, TmpSrcBin, SyncPos, 2352)
                For Offset = 0 To 3
                    ' Each sector's 96 CDG bytes are read as four 24-byte packs, and byte k of a
                    ' pack is placed by entry k of the table.
                    Array.Copy(TmpFileBin, SectorPos + Offset * 24, TmpSubBin, 0, 24)
                    For Counter1 = 0 To 23
                        ' Turns a running CDG offset into a position in the image: the quotient by
                        ' 96 picks the sector, 2352 skips its audio, and the remainder picks the
                        ' byte. For entry 1 (start 66), the first sector's four packs land at 2418
                        ' and 2442, then at 4818 and 4842 in the next sector, since 114 and 138
                        ' exceed 95.
                        SectorChg = (CdgAddr(Counter1) \ 96) * &H990 + 2352 + (CdgAddr(Counter1) Mod 96)
                        TmpSrcBin(SectorChg) = TmpSubBin(Counter1)
                        ' The 24 starting offsets leave 24 different remainders modulo 24, and
                        ' each step adds 24, so no two writes in one run hit the same CDG byte.
                        CdgAddr(Counter1) += 24
                    Next
                Next
                ' The progress value is the last byte index of the sector just finished, e.g. 2447
                ' after the first.
                _Rate = SyncPos + &H990 - 1
            Next
        Catch ex As Exception
            ' Any exception while reading or rearranging is reported as a read error, and the
            ' destination is not created.
            Return ErrorType.Read_SouFile_Error
        End Try
        Dim Stream2 As System.IO.FileStream = Nothing
        Try
            ' FileMode.Create replaces an existing file, but CheckInfo has already refused an
            ' existing DstFile before Go gets here.
            Stream2 = New System.IO.FileStream(_DstFile, System.IO.FileMode.Create)
            Dim Writer As System.IO.BinaryWriter = New System.IO.BinaryWriter(Stream2)
            Writer.BaseStream.Write(TmpSrcBin, 0, TmpSrcBin.Length)
            Writer.Close()
            Stream2.Close()
        Catch ex As Exception
            ' Closing is tried again here so a failed write does not leave the destination open; a
            ' second failure while closing is ignored.
            If Stream2 IsNot Nothing Then
                Try
                    Stream2.Close()
                Catch
                End Try
            End If
            Return ErrorType.Write_DstFile_Error
        End Try

        Return ErrorType.No_Error
    End Function

    ''' <summary>
    ''' 執行寫入實體CDG
    ''' </summary>
    Private Function RunFileBin2DiscBin(ByVal TmpSrcFile As String, ByVal TmpDstFile As String) As ErrorType
        ' Same conversion as the parameterless version: it reads _File, writes _DstFile and
        ' updates Rate the same way.
        Dim TmpSrcBin(_FileLen - 1) As Byte
        Dim TmpSubBin(23) As Byte
        Dim CdgAddr() As Long
        Dim SyncPos As Long
        Dim SectorChg As Long
        '------
        Dim Pos As Long
        Dim Offset As Long
        Dim Counter1 As Long
        Dim TotalSector As Long
        Dim SectorPos As Long


        Try
            Dim Stream As New System.IO.FileStream(_File, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim Reader As System.IO.BinaryReader = New System.IO.BinaryReader(Stream)
            Dim TmpFileBin() As Byte = Reader.ReadBytes(_FileLen - 1)
            CdgAddr = CType(CdgAddrBase.Clone, Long())
            Reader.Close()
            Stream.Close()
            Pos = 1

            '「圖檔顯示區」轉換 Ｂin：　SrcBin Sector
            TotalSector = (_FileLen \ &H990) - 2

            For Pos = 1 To TotalSector
                SyncPos = (Pos - 1) * &H990
                SectorPos = SyncPos + &H930
                Array.Copy(TmpFileBin, SyncPos, TmpSrcBin, SyncPos, 2352)
                For Offset = 0 To 3
                    Array.Copy(TmpFileBin, SectorPos + Offset * 24, TmpSubBin, 0, 24)
                    For Counter1 = 0 To 23
                        SectorChg = (CdgAddr(Counter1) \ 96) * &H990 + 2352 + (CdgAddr(Counter1) Mod 96)
                        TmpSrcBin(SectorChg) = TmpSubBin(Counter1)
                        CdgAddr(Counter1) += 24
                    Next
                Next
                _Rate = SyncPos + &H990 - 1
            Next
        Catch ex As Exception
            Return ErrorType.Read_SouFile_Error
        End Try
        Try
            Dim Stream2 As New System.IO.FileStream(_DstFile, System.IO.FileMode.Create)
            Dim Writer As System.IO.BinaryWriter = New System.IO.BinaryWriter(Stream2)
            Writer.BaseStream.Write(TmpSrcBin, 0, TmpSrcBin.Length)
            Writer.Close()
            Stream2.Close()
        Catch ex As Exception
            Return ErrorType.Write_DstFile_Error
        End Try
        Return ErrorType.No_Error
    End Function

#End Region

#Region "為了Function存在"

    ''' <summary>
    ''' Runs the same sector rearrangement on an array instead of files. It sets FileLen and
    ''' SouMode, so later calls to Go or CheckInfo see these values.
    ''' </summary>
    Public Function Bin2CdgBytes(ByVal TmpSrcBin() As Byte) As Byte()
        _FileLen = TmpSrcBin.Length
        SouMode = SouModeType.Bin
        _Value = CheckInfo()
        Dim Result(-1) As Byte
        ' Only Bin_Len_Error stops the work. Other codes from CheckInfo, such as an unset File or
        ' DstFile, are kept in ReValue, but the array is still converted. On a length error the
        ' result is an empty array.
        If _Value <> ErrorType.Bin_Len_Error Then
            ReDim Result(_FileLen - 1)
            Dim SyncPos As Long
            Dim SectorChg As Long
            '------
            Dim Pos As Long
            Dim Offset As Long
            Dim Counter1 As Long
            Dim TotalSector As Long
            Dim SectorPos As Long
            Dim TmpSubBin(23) As Byte
            Dim CdgAddr() As Long
            Dim TmpBin() As Byte = TmpSrcBin.Clone()

            Pos = 1

            '「圖檔顯示區」轉換 Ｂin：　SrcBin Sector
            TotalSector = (_FileLen \ &H990) - 2
            CdgAddr = CType(CdgAddrBase.Clone, Long())
            For Pos = 1 To TotalSector
                SyncPos = (Pos - 1) * &H990
                SectorPos = SyncPos + &H930
                Array.Copy(TmpBin, SyncPos, Result, SyncPos, 2352)
                For Offset = 0 To 3
                    Array.Copy(TmpBin, SectorPos + Offset * 24, TmpSubBin, 0, 24)
                    For Counter1 = 0 To 23
                        SectorChg = (CdgAddr(Counter1) \ 96) * &H990 + 2352 + (CdgAddr(Counter1) Mod 96)
                        Result(SectorChg) = TmpSubBin(Counter1)
                        CdgAddr(Counter1) += 24
                    Next
                Next
                _Rate = SyncPos + &H990 - 1
            Next
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Splits a raw image into audio and CDG arrays like Bin2WaveCdgByte, but puts a 44-byte wave
    ''' header in front of the audio. The ByRef arrays are replaced by new ones rather than filled
    ''' in place.
    ''' </summary>
    Public Sub Bin2WaveCdgByteAddWaveTitle(ByVal TmpDiscCdBytes() As Byte, ByRef TmpWavBytes() As Byte, ByRef TmpDiscCdgBytes() As Byte)
        Dim TmpSrcBytes() As Byte = TmpDiscCdBytes
        Dim TmpLen As Integer = TmpSrcBytes.Length
        ' "\" is integer division, so a partial last sector is not counted.
        ' Whole-sector input therefore gives the exact count: 4896 bytes gives 4896 \ 2448 =
        ' 2.
        Dim TmpSector As Integer = TmpLen \ 2448
        Dim TmpWavBytesLen As Integer = TmpSector * 2352

        Dim TmpCdgBytesLen As Integer = TmpSector * 96
        ' For 4896 input bytes (two sectors), the audio array is 4704 + 44 = 4748 bytes and the
        ' CDG array is 192 bytes. With no whole sector, the audio array holds only the 44-byte
        ' header and the CDG array is empty.
        ReDim TmpWavBytes(TmpWavBytesLen + 44 - 1)
        ReDim TmpDiscCdgBytes(TmpCdgBytesLen - 1)

        Dim TmpSectorTotal As Integer = TmpSector - 1
        Dim CdgPos As Integer, TmpCounter As Integer
        Dim CdgSrcPos As Integer
        Dim WavDstPos As Integer, CdgDstPos As Integer
        For TmpCounter = 0 To TmpSectorTotal
            CdgPos = TmpCounter * 2448
            CdgSrcPos = TmpCounter * 2448 + 2352
            ' Audio starts after the header, hence the +44. Each sector's 2352 audio bytes and 96
            ' CDG bytes land back to back in their own arrays.
            WavDstPos = TmpCounter * 2352 + 44
            CdgDstPos = TmpCounter * 96
            Array.Copy(TmpSrcBytes, CdgPos, TmpWavBytes, WavDstPos, 2352)
            Array.Copy(TmpSrcBytes, CdgSrcPos, TmpDiscCdgBytes, CdgDstPos, 96)
        Next
        Dim CKID As String = "RIFF"
        ' The RIFF size counts everything after its own 8 bytes, that is the remaining 36 header
        ' bytes plus the audio, e.g. 36 + 4704 = 4740.
        Dim RIFFLen As Integer = 36 + TmpWavBytesLen
        Dim WAVEID As String = "WAVE"
        Dim fmtID As String = "fmt "

        Dim StrageSize As Integer = 16
        '----- Format area -----        
        Dim waveFormat As Short = 1
        Dim channelSum As Short = 2
        Dim sampleRate As Integer = 44100
        Dim bitPerSample As Short = 16
        ' 44100 * 2 * 16 / 8 = 176400 bytes per second, and a block is 4 bytes. Because the
        ' division uses '/', the Double result is converted back to Integer and Short.
        Dim BytesPerSecond As Integer = (sampleRate * channelSum * bitPerSample) / 8
        Dim BlockAlign As Short = (channelSum * bitPerSample) / 8
        Dim DataID As String = "data"
        Dim StrageData As Integer = TmpWavBytesLen
        Dim TmpByte() As Byte
        TmpByte = System.Text.Encoding.Default.GetBytes(CKID)
        Array.Copy(TmpByte, 0, TmpWavBytes, 0, 4)
        ' The numbers come from BitConverter in the machine's byte order, which is little-endian
        ' on the usual Windows machines, as the wave layout expects.
        TmpByte = BitConverter.GetBytes(RIFFLen)
        Array.Copy(TmpByte, 0, TmpWavBytes, 4, 4)
        TmpByte = System.Text.Encoding.Default.GetBytes(WAVEID)
        Array.Copy(TmpByte, 0, TmpWavBytes, 8, 4)
        TmpByte = System.Text.Encoding.Default.GetBytes(fmtID)
        Array.Copy(TmpByte, 0, TmpWavBytes, 12, 4)
        TmpByte = BitConverter.GetBytes(StrageSize)
        Array.Copy(TmpByte, 0, TmpWavBytes, 16, 4)
        TmpByte = BitConverter.GetBytes(waveFormat)
        Array.Copy(TmpByte, 0, TmpWavBytes, 20, 2)
        TmpByte = BitConverter.GetBytes(channelSum)
        Array.Copy(TmpByte, 0, TmpWavBytes, 22, 2)
        TmpByte = BitConverter.GetBytes(sampleRate)
        Array.Copy(TmpByte, 0, TmpWavBytes, 24, 4)
        TmpByte = BitConverter.GetBytes(BytesPerSecond)
        Array.Copy(TmpByte, 0, TmpWavBytes, 28, 4)
        TmpByte = BitConverter.GetBytes(BlockAlign)
        Array.Copy(TmpByte, 0, TmpWavBytes, 32, 2)
        TmpByte = BitConverter.GetBytes(bitPerSample)
        Array.Copy(TmpByte, 0, TmpWavBytes, 34, 2)
        TmpByte = System.Text.Encoding.Default.GetBytes(DataID)
        Array.Copy(TmpByte, 0, TmpWavBytes, 36, 4)
        TmpByte = BitConverter.GetBytes(StrageData)
        Array.Copy(TmpByte, 0, TmpWavBytes, 40, 4)
    End Sub

    ''' <summary>
    ''' File version of the split. It streams the image one 2448-byte sector at a time, writing 2352
    ''' bytes to the wave file and 96 to the CDG file, with an optional header from GetWavHeader. It
    ''' returns without any report when the image is missing or either output name is empty.
    ''' </summary>
    Public Sub Bin2WaveCdgFileAddWaveTitle(ByVal TmpBinFile As String, ByVal TmpWavFile As String, ByVal TmpCdgFile As String, ByVal TmpIsAddWavHeader As Boolean)
        If IO.File.Exists(TmpBinFile) = False OrElse TmpWavFile = "" OrElse TmpCdgFile = "" Then
            Return
        End If
        Dim TmpByteLen As Integer
        Dim TmpSector As Integer
        Dim BinReader As IO.BinaryReader
        Dim BinStream As New IO.FileStream(TmpBinFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Delete)
        Dim WavStream As IO.FileStream = Nothing
        Dim CdgStream As IO.FileStream = Nothing
        Try
        BinReader = New IO.BinaryReader(BinStream)
        TmpByteLen = CInt(BinReader.BaseStream.Length)
        ' A trailing partial sector is ignored, and an image shorter than 2448 bytes creates no
        ' output files at all.
        TmpSector = TmpByteLen \ 2448
        Dim TmpWavBytesLen As Integer = TmpSector * 2352
        If TmpSector > 0 Then
            Dim WavWrite As IO.BinaryWriter
            WavStream = New IO.FileStream(TmpWavFile, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Delete)
            WavWrite = New System.IO.BinaryWriter(WavStream)
            Dim CdgWrite As IO.BinaryWriter
            CdgStream = New IO.FileStream(TmpCdgFile, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Delete)
            CdgWrite = New System.IO.BinaryWriter(CdgStream)

            Dim TmpSourceByte() As Byte
            Dim TmpCounter As Integer
            Dim TmpTotalCounter As Integer
            If TmpIsAddWavHeader = True Then
                ' The header's data size is computed from the sector count before any sector is
                ' read, e.g. 3 sectors give 7056 audio bytes.
                TmpSourceByte = GetWavHeader(TmpWavBytesLen)
                WavWrite.Write(TmpSourceByte)
            End If
            TmpTotalCounter = TmpSector - 1
            For TmpCounter = 0 To TmpTotalCounter
                TmpSourceByte = BinReader.ReadBytes(2448)
                WavWrite.Write(TmpSourceByte, 0, 2352)
                CdgWrite.Write(TmpSourceByte, 2352, 96)
            Next
            WavWrite.Close()
            WavStream.Close()
            CdgWrite.Close()
            CdgStream.Close()
        End If
        BinReader.Close()
        BinStream.Close()
        Finally
            If WavStream IsNot Nothing Then WavStream.Close()
            If CdgStream IsNot Nothing Then CdgStream.Close()
            BinStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same 44-byte PCM header as Bin2WaveCdgByteAddWaveTitle (stereo, 16-bit, 44100 Hz)
    ''' for TmpWavLen audio bytes. The caller must write exactly that many audio bytes after it for
    ''' the sizes to agree.
    ''' </summary>
    Private Function GetWavHeader(ByVal TmpWavLen As Integer) As Byte()
        Dim WavHead(43) As Byte
        Dim CKID As String = "RIFF"
        Dim RIFFLen As Integer = 36 + TmpWavLen
        Dim WAVEID As String = "WAVE"
        Dim fmtID As String = "fmt "

        Dim StrageSize As Integer = 16
        '----- Format area -----        
        Dim waveFormat As Short = 1
        Dim channelSum As Short = 2
        Dim sampleRate As Integer = 44100
        Dim bitPerSample As Short = 16
        Dim BytesPerSecond As Integer = (sampleRate * channelSum * bitPerSample) / 8
        Dim BlockAlign As Short = (channelSum * bitPerSample) / 8
        Dim DataID As String = "data"
        Dim StrageData As Integer = TmpWavLen
        Dim TmpByte() As Byte
        TmpByte = System.Text.Encoding.Default.GetBytes(CKID)
        Array.Copy(TmpByte, 0, WavHead, 0, 4)
        TmpByte = BitConverter.GetBytes(RIFFLen)
        Array.Copy(TmpByte, 0, WavHead, 4, 4)
        TmpByte = System.Text.Encoding.Default.GetBytes(WAVEID)
        Array.Copy(TmpByte, 0, WavHead, 8, 4)
        TmpByte = System.Text.Encoding.Default.GetBytes(fmtID)
        Array.Copy(TmpByte, 0, WavHead, 12, 4)
        TmpByte = BitConverter.GetBytes(StrageSize)
        Array.Copy(TmpByte, 0, WavHead, 16, 4)
        TmpByte = BitConverter.GetBytes(waveFormat)
        Array.Copy(TmpByte, 0, WavHead, 20, 2)
        TmpByte = BitConverter.GetBytes(channelSum)
        Array.Copy(TmpByte, 0, WavHead, 22, 2)
        TmpByte = BitConverter.GetBytes(sampleRate)
        Array.Copy(TmpByte, 0, WavHead, 24, 4)
        TmpByte = BitConverter.GetBytes(BytesPerSecond)
        Array.Copy(TmpByte, 0, WavHead, 28, 4)
        TmpByte = BitConverter.GetBytes(BlockAlign)
        Array.Copy(TmpByte, 0, WavHead, 32, 2)
        TmpByte = BitConverter.GetBytes(bitPerSample)
        Array.Copy(TmpByte, 0, WavHead, 34, 2)
        TmpByte = System.Text.Encoding.Default.GetBytes(DataID)
        Array.Copy(TmpByte, 0, WavHead, 36, 4)
        TmpByte = BitConverter.GetBytes(StrageData)
        Array.Copy(TmpByte, 0, WavHead, 40, 4)
        Return WavHead
    End Function

    ''' <summary>
    ''' Splits a raw image into a header-less audio array and a CDG array; the ByRef parameters
    ''' receive new arrays.
    ''' </summary>
    Public Sub Bin2WaveCdgByte(ByVal TmpDiscCdBytes() As Byte, ByRef TmpWavBytes() As Byte, ByRef TmpDiscCdgBytes() As Byte)
        Dim TmpSrcBytes() As Byte = TmpDiscCdBytes
        Dim TmpLen As Integer = TmpSrcBytes.Length
        ' The count uses '/' and is then rounded to an Integer. 4896 bytes give 4895 / 2448 =
        ' 1.9996, so 2 sectors; 2448 gives 1; an empty or one-byte array gives 0 and two empty
        ' outputs.
        Dim TmpSector As Integer = ((TmpLen - 1) / 2448)
        Dim TmpWavBytesLen As Integer = TmpSector * 2352

        Dim TmpCdgBytesLen As Integer = TmpSector * 96
        ReDim TmpWavBytes(TmpWavBytesLen - 1)
        ReDim TmpDiscCdgBytes(TmpCdgBytesLen - 1)

        Dim TmpSectorTotal As Integer = TmpSector - 1
        Dim CdgPos As Integer, TmpCounter As Integer
        Dim CdgSrcPos As Integer
        Dim WavDstPos As Integer, CdgDstPos As Integer
        For TmpCounter = 0 To TmpSectorTotal
            CdgPos = TmpCounter * 2448
            CdgSrcPos = TmpCounter * 2448 + 2352
            WavDstPos = TmpCounter * 2352
            CdgDstPos = TmpCounter * 96
            Array.Copy(TmpSrcBytes, CdgPos, TmpWavBytes, WavDstPos, 2352)
            Array.Copy(TmpSrcBytes, CdgSrcPos, TmpDiscCdgBytes, CdgDstPos, 96)
        Next
    End Sub


    ''' <summary>
    ''' Interleaves 2352-byte audio blocks with 96-byte CDG blocks into 2448-byte sectors. Only the
    ''' audio length decides the size, and an empty audio array gives an empty result.
    ''' </summary>
    Public Function WaveCdg2Bin(ByVal TmpWaveBytes() As Byte, ByVal TmpCdgBytes() As Byte) As Byte()
        Dim Result(-1) As Byte
        Dim TmpLen As Integer = TmpWaveBytes.Length
        If TmpLen > 0 Then
            ' Math.Round rounds halves to even: 4704 bytes give 2 sectors (4896 bytes out), 3528
            ' bytes (1.5 blocks) give 2, and 5880 bytes (2.5 blocks) also give 2.
            Dim TmpSector As Integer = Math.Round((TmpLen / 2352))
            Dim TmpBinLen As Integer = TmpSector * 2448
            ReDim Result(TmpBinLen - 1)
            Dim Wavelen As Integer = 2352
            Dim Cdglen As Integer = 96
            Dim TmpSectorLen As Integer = Wavelen + Cdglen
            Dim TmpSectorTotal As Integer = TmpSector - 1

            Dim WavePos As Integer, TmpCounter As Integer, CdgPos As Integer
            Dim TmpCdgResultPosS As Integer
            Dim CdgResultPosS As Integer
            For TmpCounter = 0 To TmpSectorTotal
                WavePos = TmpCounter * Wavelen
                CdgPos = TmpCounter * Cdglen
                TmpCdgResultPosS = TmpCounter * TmpSectorLen
                CdgResultPosS = TmpCdgResultPosS + Wavelen

                ' A block is copied only when all of it exists in the source, so a partial last
                ' audio block or missing CDG data leaves that part of the sector zero.
                If CdgResultPosS <= TmpBinLen AndAlso WavePos + Wavelen <= TmpLen Then
                    Array.Copy(TmpWaveBytes, WavePos, Result, TmpCdgResultPosS, Wavelen)
                End If
                If CdgResultPosS + Cdglen <= TmpBinLen AndAlso CdgPos + Cdglen <= TmpCdgBytes.Length Then
                    Array.Copy(TmpCdgBytes, CdgPos, Result, CdgResultPosS, Cdglen)
                End If
            Next
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Loads the whole CDG file and converts it with FileCdg2DiscCdg, optionally after CdgAddFF
    ''' puts 192 bytes of &amp;HFF in front. The wave file is copied in 2352-byte pieces from its
    ''' very start, with no header parsed or skipped. Nothing here catches I/O errors, so they reach
    ''' the caller; otherwise it returns No_Error, even when an input is empty and no output is
    ''' written.
    ''' </summary>
    Public Function WaveCdgFile2BinFile(ByVal TmpDstBinPath As String, ByVal TmpWaveFile As String, ByVal TmpCdgfile As String, ByVal TmpIsAddFF As Boolean) As ErrorType
        Dim CdgByte() As Byte, TmpCdgLen As Integer
        Dim CdgStream As New System.IO.FileStream(TmpCdgfile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Delete)
        Dim CdgReader As System.IO.BinaryReader = New System.IO.BinaryReader(CdgStream)
        TmpCdgLen = CdgStream.Length
        CdgByte = CdgReader.ReadBytes(TmpCdgLen)
        CdgReader.Close()
        CdgStream.Close()

        Dim WaveStream As New System.IO.FileStream(TmpWaveFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Delete)
        Dim WaveReader As System.IO.BinaryReader = New System.IO.BinaryReader(WaveStream)

        Dim TmpWaveLen As Integer = WaveStream.Length

        If TmpCdgLen > 0 AndAlso WaveReader.BaseStream.Length > 0 Then
            If TmpIsAddFF = True Then
                CdgByte = CdgAddFF(CdgByte)
                TmpCdgLen = CdgByte.Length
            End If

            Dim TmpDiscCdgByte() As Byte = FileCdg2DiscCdg(CdgByte)

            Dim WaveStream2 As New System.IO.FileStream(TmpDstBinPath, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Delete)
            Dim BinWriter As System.IO.BinaryWriter = New System.IO.BinaryWriter(WaveStream2)

            ' The sector count rounds the wave length divided by 2352 to the nearest whole number,
            ' halves to even, as in WaveCdg2Bin.
            Dim TmpSector As Integer = Math.Round((TmpWaveLen / 2352))
            Dim TmpBinLen As Integer = TmpSector * 2448
            Dim Wavelen As Integer = 2352
            Dim Cdglen As Integer = 96
            Dim TmpSectorLen As Integer = Wavelen + Cdglen
            Dim WaveByte() As Byte, CdgByte2(Cdglen - 1) As Byte
            Dim TmpSectorTotal As Integer = TmpSector - 1
            Dim WavePos As Integer, TmpCounter As Integer, CdgPos As Integer
            Dim ResultPos As Integer, TmpResultPos As Integer, TmpCdgPos As Integer

            For TmpCounter = 0 To TmpSectorTotal
                WavePos = TmpCounter * Wavelen
                CdgPos = TmpCounter * Cdglen
                TmpResultPos = TmpCounter * TmpSectorLen
                ResultPos = TmpResultPos + Wavelen

                If ResultPos <= TmpBinLen Then
                    ' BinaryReader.ReadBytes returns fewer bytes at the end of the stream, so a
                    ' short last block is written as it is.
                    WaveByte = WaveReader.ReadBytes(Wavelen)
                    BinWriter.Write(WaveByte)
                End If

                If TmpCdgPos + Cdglen <= TmpBinLen Then
                    ' CDG block k is taken at k * 96 of the converted data, so the copy needs
                    ' TmpDiscCdgByte to reach that far.
                    Array.Copy(TmpDiscCdgByte, CdgPos, CdgByte2, 0, Cdglen)
                    BinWriter.Write(CdgByte2)
                End If
            Next
            BinWriter.Close()
            WaveStream2.Close()
        End If
        WaveReader.Close()
        WaveStream.Close()

        Return ErrorType.No_Error
    End Function

    ''' <summary>
    ''' Converts CDG data laid out in disc order back to file order. The input needs at least 192
    ''' bytes.
    ''' </summary>
    Public Function DiscCdg2FileCdg(ByVal TmpDiscCdgBytes() As Byte) As Byte()

        Dim Result(-1) As Byte
        If TmpDiscCdgBytes.Length > 191 Then
            Dim TmpPreBytes(8) As Byte
            TmpPreBytes(0) = 1
            TmpPreBytes(1) = 2
            TmpPreBytes(2) = 6
            TmpPreBytes(3) = 20
            TmpPreBytes(4) = 24
            TmpPreBytes(5) = 28
            TmpPreBytes(6) = 30
            TmpPreBytes(7) = 31
            TmpPreBytes(8) = 38
            Dim TmpDiscCdCheck() As Byte = TmpPreBytes
            Dim TmpDiscCdgLen As Integer = TmpDiscCdgBytes.Length
            ' Four packs fewer than the input holds: 960 bytes give 40 - 4 = 36 packs, a result of
            ' 864 bytes.
            Dim TmpCdgLen As Integer = (TmpDiscCdgLen / 24) - 4
            ReDim Result(TmpCdgLen * 24 - 1)

            ' &HA8 is 168 bytes, seven packs. Each pack read at PosOffset is written seven packs
            ' later, the reverse of the seven-pack shift in FileCdg2DiscCdg.
            Dim TmpStart As Integer = &HA8

            Dim TmpEndPos As Integer = TmpCdgLen * 24 - 1

            Dim CmdCode As Byte = 0    ' CmdCode と ID1 はコマンドを表す
            Dim ID1 As Byte = 0
            Dim cdgChkStatus As Boolean

            ' The table is not advanced here, so pack Pos gathers byte k from PosOffset plus entry
            ' k. The largest entry is 191, which the PosOffset + 191 test below keeps inside the
            ' input.
            Dim CdgAddr() As Long = CType(Me.CdgAddrBase.Clone, Long())
            Dim Pos As Integer, Counter1 As Integer
            For Pos = 0 To TmpCdgLen - 1
                Dim PosOffset As Integer = Pos * 24
                cdgChkStatus = False

                ' Both bounds must hold: the gather stays inside the input, and the 24 output
                ' bytes end before TmpEndPos.
                If PosOffset + 191 < TmpDiscCdgLen AndAlso _
              TmpStart + PosOffset + 24 <= TmpEndPos Then
                    cdgChkStatus = True
                End If

                If cdgChkStatus Then
                    ' Only the low six bits of each byte are used, both for the tests and for the
                    ' stored values.
                    CmdCode = TmpDiscCdgBytes(PosOffset) And &H3F
                    ID1 = TmpDiscCdgBytes(PosOffset + CdgAddr(1)) And &H3F

                    ' A pack is copied only when its first byte is 9 and its byte at entry 1 is in
                    ' TmpDiscCdCheck; every other pack stays zero in the result.
                    If CmdCode = 9 AndAlso _
                   Array.IndexOf(Of Byte)(TmpDiscCdCheck, ID1) >= 0 Then
                        For Counter1 = 0 To 23
                            Result(TmpStart + PosOffset + Counter1) = TmpDiscCdgBytes(PosOffset + CdgAddr(Counter1)) And &H3F
                        Next
                    End If
                End If
            Next
        End If
        Return Result
    End Function


    ''' <summary>
    ''' Spreads file-order CDG packs into disc order using the table. Input of 24 bytes or less
    ''' gives an empty array. Otherwise the result is the input length divided by 24, rounded to a
    ''' whole pack (halves to even), times 24.
    ''' </summary>
    Public Function FileCdg2DiscCdg(ByVal TmpFileCdgBytes() As Byte) As Byte()
        Dim Result(-1) As Byte
        If TmpFileCdgBytes.Length > 24 Then
            Dim TmpFileCdgLen As Integer = TmpFileCdgBytes.Length
            Dim TmpCdgLen As Integer = (TmpFileCdgLen / 24)
            Dim TmpDiscCdgLen As Integer = TmpCdgLen * 24
            ReDim Result(TmpDiscCdgLen - 1)
            Dim CdgAddr() As Long = CType(CdgAddrBase.Clone, Long())

            Dim StatusStart As Integer, cdgChkStatus As Boolean
            Dim TmpStart As Integer
            Dim Pos As Integer, Counter1 As Integer

            ' File pack Pos, starting at 7, is written with its base at (Pos - 7) * 24, so the
            ' first seven file packs (168 bytes) are not copied. Byte k goes to the base plus
            ' entry k, and since the entries leave 24 different remainders modulo 24, no two
            ' writes land on the same position.
            For Pos = 7 To TmpCdgLen
                StatusStart = (Pos - 7) * 24
                TmpStart = Pos * 24
                cdgChkStatus = False

                ' Keeps the base + 191, the farthest write, inside the result and the read inside
                ' the input. For a 4800-byte file, the last pack copied is 199.
                If StatusStart < TmpDiscCdgLen - 191 AndAlso _
                    TmpStart < TmpFileCdgLen Then
                    cdgChkStatus = True
                End If
                If cdgChkStatus = True Then
                    For Counter1 = 0 To 23
                        Result(StatusStart + CdgAddr(Counter1)) = TmpFileCdgBytes(TmpStart + Counter1)
                    Next
                End If
            Next
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Passes a clone of CdgByte and its length to the native routine, then hands that clone back
    ''' through FileCdgByte. Returns -1 without calling the routine when the input is empty,
    ''' otherwise whatever the routine returns.
    ''' </summary>
    Public Function ChangeDiscCdg2FileCdg(ByVal CdgByte() As Byte, ByRef FileCdgByte() As Byte) As Integer
        Dim TxtLen As Integer
        Dim Result As Integer = -1

        TxtLen = CdgByte.Length
        If TxtLen > 0 Then
            Dim TmpByte() As Byte
            TmpByte = CdgByte.Clone
            Result = CDIO_DiskCdg2FileCdg(TmpByte(0), TxtLen)
            FileCdgByte = TmpByte
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Puts 192 bytes of &amp;HFF in front of the CDG data, e.g. 960 bytes become 1152, and empty
    ''' input gives an empty array. The ByRef argument itself is not replaced.
    ''' </summary>
    Private Function CdgAddFF(ByRef TmpCdgBytes() As Byte) As Byte()
        Dim Result(-1) As Byte
        Dim TmpLen As Integer = TmpCdgBytes.Length
        If TmpLen > 0 Then
            ReDim Result((TmpLen + 192 - 1))

            For i As Integer = 0 To 191
                Result(i) = &HFF
            Next
            Array.Copy(TmpCdgBytes, 0, Result, 192, TmpCdgBytes.Length)
        End If
        Return Result
    End Function

#End Region


End Class
