''' <summary>
''' Builds song-library paths and binary song database images for a song-request machine. Song
''' numbers are left-padded with "F" to SongNumberMaxLen characters and split into two two-character
''' folder levels under a Songs folder. NumberToPathMain, NumberToPath and NumberToFile share that
''' scheme, and each passes the root through AddPath, which also picks the separator.
''' JkDataViewToS0Bytes and JkDataViewToS1Bytes pack the rows of a JkDataView into one byte array:
''' an 8-byte header, an index of 8-byte entries with a key and a record offset, then
''' variable-length records aligned to 4 bytes. Both read singer addresses from a
''' ClassUdbSingerDataType, by default the SingerData field, so that object must already hold an
''' address for every singer index the rows use.
''' </summary>
Public Class ClassUdbBase
    Public SingerData As New ClassUdbSingerDataType
    ''' <summary>
    ''' Every method pads numbers to this width with leading "F", then uses the first four padded
    ''' characters as two folder levels, so the value must stay at least 4. A number longer than
    ''' this makes StrDup's count negative, which raises ArgumentException.
    ''' </summary>
    Public SongNumberMaxLen As Integer = 6 '編號最大長度
    ''' <summary>
    ''' In the encoders this only sizes the output buffer (255 * 2 = 510 bytes per song). Names are
    ''' not cut to this length before they are written.
    ''' </summary>
    Public SongNameMaxLen As Integer = 255 '歌名最大長度
    ''' <summary>
    ''' Counted in characters. The encoders cut pinyin to this many characters and reserve twice as
    ''' many bytes per record, so 6 gives a fixed 12-byte field.
    ''' </summary>
    Public SongNamePinyinMaxLen As Integer = 3 * 2 '歌名拼音最大長度
    Public SingerNameMaxLen As Integer = 255 '歌手名最大長度
    Public SingerNamePinyinMaxLen As Integer = 3 * 2 '歌手名拼音最大長度

    Public UdbFilePath As String = "UDB" 'UDB資料路徑
    Public UdbSongsFilePath As String = "Songs" 'UDB歌曲路徑

    Public UdbSongFileNameS0 As String = "SONGDATA.UDB" '歌曲資料庫檔第一代
    Public UdbSongFileNameS0Bak As String = "Bak.4Menu.SONGDATA.UDB" '歌曲資料庫檔第一代
    Public UdbSongFileNameS1 As String = "SONGV1.UDB" '歌曲資料庫檔第二代
    Public UdbSongFileNameS1Bak As String = "Bak.8Menu.SONGV1.UDB" '歌曲資料庫檔第二代
    Public UdbSingerFileName As String = "SINGER.UDB" '歌手資料庫檔
    Public UdbSingerFileNameS0Bak As String = "Bak.4Menu.SINGER.UDB" '歌手資料庫檔第一代備份
    Public UdbSingerFileNameS1Bak As String = "Bak.8Menu.SINGER.UDB" '歌手資料庫檔第二代備份

    Public UdbAppendFileNameS0 As String = "APPENDSD.UDB" '增加庫
    Public UdbAppendFileNameS1 As String = "APPENDV1.UDB" '增加庫

    Public ExtensionS As String() = {".CD", ".CDX",
                                     ".CDG", ".CGX",
                                     ".DVD", ".DVX",
                                     ".MPG", ".MGX",
                                     ".MP3", ".M3X",
                                     ".UBT", ".UBX",
                                     ".MP4", ".M4X",
                                     ".AVI", ".AVX",
                                     ".SVC", ".SVX"} '檔案解壓縮名

    Public SongFileType As New ClassElriliaSongFileType '電腦歌的語系種類
    Public SongType As New ClassUdbSongType '歌曲種類(點歌機歌曲型態)
    Public GroupsParty As New ClassLangNdx '語系種類
    Public UdbFormat As ClassUdbSongType.UdbFormatType = ClassUdbSongType.UdbFormatType.None '點歌機內碼型態

    Public IsEnc As Boolean = True '是否啟動編碼

    Public LangIdxStr As New ClassGroupParty '語系定義字串
    Public GroupPartyStr As New ClassGroupParty '場次定義字串
    Public SingerCountryStr As New ClassGroupParty '國別定義字串

    ''' <summary>
    ''' Starting value of the code. Only an assignment through EncCode copies a value into Enc.Code.
    ''' </summary>
    Private _EncCode As Integer = &H6B7A
    ''' <summary>
    ''' The setter stores the value and pushes it into Enc.Code, so the property and the encoder
    ''' object stay in step after any assignment.
    ''' </summary>
    Public Property EncCode As Integer
        Get
            Return _EncCode
        End Get
        Set(value As Integer)
            _EncCode = value
            Enc.Code = _EncCode
        End Set
    End Property
    Public Enc As New ClassEvmeTorEnc

    Public Sub New()

        ' Each definition object gets a file path prefixed with App.Relation. The constructor sets
        ' only these paths; it reads no files itself.
        LangIdxStr.DefinitionPath = App.Relation & "LangIdxStr.txt"
        GroupPartyStr.DefinitionPath = App.Relation & "GroupPartyStr.txt"
        SingerCountryStr.DefinitionPath = App.Relation & "SingerCountryStr.txt"

    End Sub

    '將編號改成udb資料夾路徑
    Public Function NumberToPathMain(TmpNumber As String, Optional TmpRoot As String = "") As String

        ' Returns "" when the trimmed number is empty. Otherwise it returns the song's folder path
        ' ending in the padded number, with no trailing separator, optionally prefixed by the
        ' root.
        Dim Result As String = ""
        Dim PathChar As String
        Dim Path As String
        Dim TmpNumber1 As String
        Dim PathParamS As String()

        TmpNumber = TmpNumber.Trim
        TmpRoot = TmpRoot.Trim

        If TmpNumber <> "" Then
            PathChar = "\"
            Path = ""
            ' Worked example: "123" becomes "FFF123". With a root of "D:\KTV" the result is
            ' "D:\KTV\Songs\FF\F1\FFF123"; with no root it is the relative "Songs\FF\F1\FFF123".
            TmpNumber1 = (StrDup(SongNumberMaxLen - TmpNumber.Length, "F")) & TmpNumber
            If TmpRoot <> "" Then
                ' AddPath takes PathChar by reference. A root containing "/" switches the
                ' separator to "/" for the folder part built next. With no root, PathChar stays
                ' "\".
                TmpRoot = AddPath(TmpRoot, PathChar)
            End If

            ' The two folder levels are characters 0-1 and 2-3 of the padded number. Padding
            ' guarantees at least four characters, so both Substring calls succeed for numbers up
            ' to SongNumberMaxLen long.
            PathParamS = {"Songs", PathChar,
                          TmpNumber1.Substring(0, 2), PathChar,
                          TmpNumber1.Substring(2, 2), PathChar,
                          TmpNumber1}

            Path = String.Concat(PathParamS)
            Result = TmpRoot & Path

        End If

        Return Result

    End Function
    '編號轉換成路徑、檔案清單
    Public Function NumberToFile(TmpNumber As String,
                                 TmpType As Integer, 'UdbFormat=UDB時為1~4;N71為1~3
                                 TmpRoot As String) As String()
        Dim Result As String()
        Dim PathChar As String
        Dim Path As String
        Dim TmpNumber1 As String
        Dim TmpTypeStr As String
        Dim TmpTypeS As String()
        Dim FileCount As Integer
        Dim i As Integer
        Dim j As Integer
        Dim PathParamS As String()

        ' Starts as an empty array, which is returned unchanged when the number or root is blank,
        ' when the type id is not positive, or when the extension lookup yields "".
        ReDim Result(-1)
        ' Only the number is guarded against Nothing. The root must not be Nothing, because it is
        ' trimmed right away.
        If TmpNumber Is Nothing Then
            TmpNumber = ""
        End If
        TmpNumber = TmpNumber.Trim
        TmpRoot = TmpRoot.Trim

        If TmpNumber <> "" AndAlso
         TmpRoot <> "" AndAlso
         TmpType > 0 Then

            PathChar = "\"
            Path = ""
            TmpNumber1 = ""
            ' The root is required here and always gets a trailing separator, so each full name is
            ' the root, the folder part, the padded number and an extension.
            TmpRoot = AddPath(TmpRoot, PathChar)
            TmpNumber1 = (StrDup(SongNumberMaxLen - TmpNumber.Length, "F")) & TmpNumber

            PathParamS = {"Songs", PathChar,
                         TmpNumber1.Substring(0, 2), PathChar,
                         TmpNumber1.Substring(2, 2), PathChar}

            Path = String.Concat(PathParamS)

            ' The type id is turned into a comma-separated extension string by SongFileType. Each
            ' non-blank part yields one full file name.
            TmpTypeStr = SongFileType.TypeIdToFileExtension(TmpType, True)

            If TmpTypeStr <> "" Then
                TmpTypeS = TmpTypeStr.Split(","c)
                FileCount = TmpTypeS.Length - 1
                ' The array has one slot per comma-separated part. Blank parts are skipped without
                ' shrinking it, so their slots stay Nothing at the end.
                ReDim Result(FileCount)
                i = -1
                For j = 0 To FileCount
                    TmpTypeS(j) = TmpTypeS(j).Trim
                    If TmpTypeS(j) <> "" Then
                        i = i + 1
                        ' Example: number "123", root "D:\KTV" and a list ".MPG,.MGX" give
                        ' "D:\KTV\Songs\FF\F1\FFF123.MPG" and "D:\KTV\Songs\FF\F1\FFF123.MGX".
                        Result(i) = TmpRoot & Path & TmpNumber1 & TmpTypeS(j)
                    End If
                Next
                If j < 0 Then
                    ReDim Result(-1)
                End If
            End If

        End If

        Return Result

    End Function

    '編號轉換為udb歌庫存取路徑
    Public Function NumberToPath(TmpNumber As String, TmpRoot As String) As String

        ' Same padding and folders as NumberToPathMain, but the root is required and the result is
        ' the folder only, ending in a separator. "123" under "D:\KTV" gives
        ' "D:\KTV\Songs\FF\F1\".
        Dim Result As String = ""
        Dim PathChar As String
        Dim Path As String
        Dim TmpNumber1 As String
        Dim PathParamS As String()

        TmpNumber = TmpNumber.Trim
        TmpRoot = TmpRoot.Trim

        ' Either value blank, after trimming, returns "".
        If TmpNumber <> "" AndAlso
         TmpRoot <> "" Then
            PathChar = "\"
            Path = ""
            TmpNumber1 = ""
            TmpRoot = AddPath(TmpRoot, PathChar)
            TmpNumber1 = (StrDup(SongNumberMaxLen - TmpNumber.Length, "F")) & TmpNumber

            PathParamS = {"Songs", PathChar,
              TmpNumber1.Substring(0, 2), PathChar,
              TmpNumber1.Substring(2, 2), PathChar}
            Path = String.Concat(PathParamS)
            Result = TmpRoot & Path

        End If

        Return Result

    End Function

    '添加路徑符號
    Private Function AddPath(TmpStr As String, ByRef TmpPathChar As String) As String

        ' An empty input returns "" unchanged.
        Dim Result As String = ""
        Dim Str1 As String

        ' The separator is reset to "\" on every call. If the text already ends in "/" or "\", the
        ' caller gets "\" back even for a "/"-style root.
        TmpPathChar = "\"

        If TmpStr <> "" Then
            Result = TmpStr
            Str1 = Right(TmpStr, 1)
            If Str1 <> "\" AndAlso
             Str1 <> "/" Then
                ' A root containing any "/" is treated as slash-style and gets "/" appended. All
                ' other roots get "\".
                If TmpStr.IndexOf("/") >= 0 Then
                    Result = TmpStr & "/"
                    TmpPathChar = "/"
                Else
                    Result = TmpStr & "\"
                End If
            End If
        End If
        Return Result
    End Function

    'JkDataView內容轉UdbS0內碼
    Public Function JkDataViewToS0Bytes(ByRef TmpJkDataView As JkDataView.JkDataView, Optional TmpSortType As EnumOutPutSortType = EnumOutPutSortType.None, Optional TmpSingerData As ClassUdbSingerDataType = Nothing) As Byte()

        Dim i As Integer
        Dim i1 As Integer
        Dim j As Integer
        Dim StartHeadLen As Integer
        Dim StartLen As Integer
        Dim MaxSingerNum As Integer
        Dim SingerAddressLen As Integer
        Dim BytesLen As Integer
        Dim BytesHeadIndexLen As Integer
        Dim StartIndexLen As Integer
        Dim SongDataLen As Integer
        Dim SongNameLen As Integer
        Dim PinYinLen As Integer
        Dim GroupsPartyLen As Integer
        Dim LangIdxLen As Integer
        Dim CopyTypeLen As Integer
        Dim InputCodeLen As Integer
        Dim Result As Byte()
        Dim TempResult As Byte()
        Dim HeadTempResult As Byte()
        Dim UdbSongCount As UInt16
        Dim TmpNumber As String
        Dim TmpStr As String
        Dim TmpLen As Integer
        Dim FreeLen As Integer
        Dim j1 As Integer
        Dim SortType As JkDataView.ClassSortType
        Dim SortValues1 As String()
        Dim SortValues2 As String()
        Dim SortValues As Integer()
        Dim SingerAddress As Integer
        ' Passing Nothing uses this instance's SingerData for the singer address lookups.
        If TmpSingerData Is Nothing Then
            TmpSingerData = SingerData
        End If

        ' Output layout: bytes 0-1 are the signature and bytes 2-3 the song count. Bytes 4-7 hold
        ' the final length. From byte 8 comes one 8-byte index entry per song, a 4-byte key then a
        ' 4-byte record offset.
        BytesHeadIndexLen = 4 '記錄歌曲資料庫資料長度以4個bytes計算
        StartIndexLen = 4 '記錄資料起始長度以4個bytes計算
        MaxSingerNum = 65536 '最多支援6WXXX個歌手
        StartHeadLen = 8 '檔頭長度
        ' The count is stored as UInt16, so the view must hold at most 65535 rows or the
        ' assignment overflows.
        UdbSongCount = TmpJkDataView.DataItem.SourceItemCount '歌曲數量
        SingerAddressLen = 4 '歌手名稱在歌手資料庫中的位址
        BytesLen = 2 '歌名拼音長度
        SongNameLen = SongNameMaxLen * 2 '歌名最大長度,unicode,故乘以2
        PinYinLen = SongNamePinyinMaxLen * 2 '歌名拼音最大長度,unicode,故乘以2
        GroupsPartyLen = 1 '場次,語系長度
        LangIdxLen = 1 '語系陣列長度
        CopyTypeLen = 1
        InputCodeLen = 1

        ' Records always start at 65536 * 8 + 8 = 524296. This reserves room for a full index
        ' regardless of how many songs there are. An empty view still yields a 524296-byte array
        ' of header plus zeros.
        StartLen = MaxSingerNum * 8 + 8
        SongDataLen = StartLen - 1
        If UdbSongCount > 0 Then
            ' Upper bound per song: 4 + 4 + 12 + 2 + 1 + 1 + 1 + 1 + 510 + 2 = 538 bytes. The
            ' array is trimmed to the bytes actually used at the end.
            SongDataLen = StartLen + (SingerAddressLen + SingerAddressLen + PinYinLen + BytesLen + GroupsPartyLen + LangIdxLen + CopyTypeLen + InputCodeLen + SongNameLen + 2) * UdbSongCount
        End If

        ' The new array is zero-filled. Skipped fields (a missing singer, short pinyin) and the
        ' name terminator are therefore read back as zero without being written.
        ReDim Result(SongDataLen)
        TempResult = System.Text.Encoding.Default.GetBytes("SO")
        Result(0) = TempResult(0)
        Result(1) = TempResult(1)

        ' Written little-endian, so 300 songs store as 2C 01.
        TempResult = BitConverter.GetBytes(UdbSongCount)
        Result(2) = TempResult(0)
        Result(3) = TempResult(1)

        ' j is -1 for an empty view, which skips every loop below.
        j = UdbSongCount - 1
        ReDim SortValues(j)
        ' SortValues ends up as a permutation of row indices. Both the index table and the records
        ' are written in that order, so record offsets always increase.
        If TmpSortType = EnumOutPutSortType.Name Then
            ReDim SortValues2(j)
            For i = 0 To j
                SortValues(i) = i
                SortValues2(i) = TmpJkDataView.DataItem.SourceItem(ClassColumnIndex.ColumnIndexType.Name).Data(i).ToString.ToUpper
            Next
            ' The uppercased names are sorted with the default string comparer, and the row
            ' indices are reordered in step.
            Array.Sort(Of String, Integer)(SortValues2, SortValues)

        ElseIf TmpSortType = EnumOutPutSortType.PinYin Then
            ReDim SortValues1(j)
            ReDim SortValues2(j)
            SortType = New JkDataView.ClassSortType
            For i = 0 To j
                SortValues(i) = i
                SortValues1(i) = TmpJkDataView.DataItem.SourceItem(ClassColumnIndex.ColumnIndexType.PinYin).Data(i)
                SortValues2(i) = TmpJkDataView.DataItem.SourceItem(ClassColumnIndex.ColumnIndexType.Name).Data(i).ToString.ToUpper
            Next
            SortType.Sort2Mode = JkDataView.ClassSortType.SortModeEnum.Add
            SortType.SortMode = JkDataView.ClassSortType.SortModeEnum.Add
            SortType.Type = JkDataView.ClassSortType.TypeEnum.TW_Stroke
            ' The row indices are handed to Sort2 together with the pinyin keys and uppercased
            ' names. The loop below reads rows in whatever order Sort2 leaves in SortValues.
            SortType.Sort2(SortValues1, SortValues2, SortValues)
        Else
            ' None keeps the view's own row order.
            For i = 0 To j
                SortValues(i) = i
            Next
        End If


        For i = 0 To j
            ' SongDataLen now marks where this record starts, so the padding step at the end can
            ' measure the record's length.
            SongDataLen = StartLen
            i1 = SortValues(i)

            TmpNumber = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Number, True, "")
            TmpNumber = TmpNumber.Trim()
            TmpNumber = (StrDup(SongNumberMaxLen - TmpNumber.Length, "F")) & TmpNumber
            ' The key's top byte starts as FF. A non-blank Favorites value subtracts 1 and a
            ' non-blank Protect value subtracts 2, giving FE, FD or FC.
            TmpLen = 255
            TmpStr = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Favorites, True, "")
            TmpStr = TmpStr.Trim
            If TmpStr <> "" Then
                TmpLen = TmpLen - 1
            End If
            TmpStr = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Protect, True, "")
            TmpStr = TmpStr.Trim
            If TmpStr <> "" Then
                TmpLen = TmpLen - 2
            End If

            ' Example: number "123" with only Favorites set gives "FE" & "FFF123" = "FEFFF123".
            ' The index entry then stores the bytes 23 F1 FF FE.
            TmpStr = Hex(TmpLen)
            TmpNumber = TmpStr & TmpNumber

            ' Base-16 Convert.ToInt32 reads eight hex digits as two's complement, so keys at
            ' 0x80000000 and above parse without overflow.
            HeadTempResult = BitConverter.GetBytes(Convert.ToInt32(TmpNumber, 16))
            j1 = HeadTempResult.Length
            If j1 > BytesHeadIndexLen Then
                j1 = BytesHeadIndexLen
            End If
            Array.Copy(HeadTempResult, 0, Result, StartHeadLen, j1)
            ' The next index entry holds StartLen, which is this record's offset from the start of
            ' the array.
            StartHeadLen = StartHeadLen + BytesHeadIndexLen

            '寫入歌曲資料內容起始位置索引
            HeadTempResult = BitConverter.GetBytes(StartLen)
            j1 = HeadTempResult.Length
            If j1 > StartIndexLen Then
                j1 = StartIndexLen
            End If
            Array.Copy(HeadTempResult, 0, Result, StartHeadLen, j1)
            StartHeadLen = StartHeadLen + StartIndexLen

            '資料歌手位址
            SingerAddress = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Singer1Index, False, Nothing)
            ' A negative singer index leaves the 4 address bytes zero. Either way, the position
            ' below advances by the full field width.
            If SingerAddress >= 0 Then
                TempResult = BitConverter.GetBytes(TmpSingerData.Address(SingerAddress))
                j1 = TempResult.Length
                If j1 > SingerAddressLen Then
                    j1 = SingerAddressLen
                End If
                Array.Copy(TempResult, 0, Result, StartLen, j1)
            End If
            StartLen = StartLen + SingerAddressLen

            '資料第二歌手位址
            SingerAddress = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Singer2Index, False, Nothing)
            If SingerAddress >= 0 Then
                TempResult = BitConverter.GetBytes(TmpSingerData.Address(SingerAddress))
                j1 = TempResult.Length
                If j1 > SingerAddressLen Then
                    j1 = SingerAddressLen
                End If
                Array.Copy(TempResult, 0, Result, StartLen, j1)
            End If
            StartLen = StartLen + SingerAddressLen

            '寫入歌名拼音
            TmpNumber = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.PinYin, True, "")
            ' The pinyin is cut to SongNamePinyinMaxLen characters, then written as UTF-16. The
            ' cursor then skips the full 12 bytes, so shorter pinyin is followed by zeros.
            If TmpNumber.Length > SongNamePinyinMaxLen Then
                TmpNumber = TmpNumber.Substring(0, SongNamePinyinMaxLen)
            End If
            HeadTempResult = System.Text.Encoding.Unicode.GetBytes(TmpNumber)
            j1 = HeadTempResult.Length
            If j1 > (SongNamePinyinMaxLen * 2) Then
                j1 = SongNamePinyinMaxLen * 2
            End If
            Array.Copy(HeadTempResult, 0, Result, StartLen, j1)
            StartLen = StartLen + (SongNamePinyinMaxLen * 2)
            '場次,語系
            ' The two bytes before them hold the song's hot count (column Hot).
            Array.Copy(BitConverter.GetBytes(CShort(Val(TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Hot, True, 0)))), 0, Result, StartLen, BytesLen)
            ' The Hot value goes through Val and CShort, so it must fit a 16-bit signed value.
            ' Four single bytes follow: Lang, Ndx, FileTypeId and Gender.
            StartLen = StartLen + BytesLen
            ' Each of these column values is converted to Byte, so it must lie between 0 and 255.
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Lang, True, 0)
            StartLen = StartLen + 1
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Ndx, True, 0)
            StartLen = StartLen + 1
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.FileTypeId, True, 0)
            StartLen = StartLen + 1
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Gender, True, 0)
            StartLen = StartLen + 1

            TmpNumber = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Name, True, "")

            ' The name is written in full as UTF-16, with no cut to SongNameMaxLen.
            HeadTempResult = System.Text.Encoding.Unicode.GetBytes(TmpNumber)

            j1 = HeadTempResult.Length
            Array.Copy(HeadTempResult, 0, Result, StartLen, j1)
            ' Two more bytes are skipped as the terminator. They are already zero in the fresh
            ' array.
            j1 = j1 + 2 '結束符號
            StartLen = StartLen + j1

            ' Records are padded to a multiple of 4 bytes from their own start. Example: the fixed
            ' 26 bytes plus "ABC" (6 bytes) and the 2-byte terminator make 34; 34 Mod 4 = 2, so 2
            ' padding bytes give 36.
            TmpLen = StartLen - SongDataLen
            FreeLen = TmpLen Mod 4
            If FreeLen > 0 Then
                StartLen += (4 - FreeLen)
            End If

        Next

        ' The end offset of the last record is stored in bytes 4-7 as the total data length.
        HeadTempResult = BitConverter.GetBytes(StartLen)
        Result(4) = HeadTempResult(0)
        Result(5) = HeadTempResult(1)
        Result(6) = HeadTempResult(2)
        Result(7) = HeadTempResult(3)

        ' The array is shrunk to exactly StartLen bytes. The unused room from the upper-bound
        ' estimate is dropped.
        ReDim Preserve Result(StartLen - 1)
        Return Result

    End Function


    'JkDataView內容轉UdbS1內碼
    Public Function JkDataViewToS1Bytes(ByRef TmpJkDataView As JkDataView.JkDataView, Optional TmpSortType As EnumOutPutSortType = EnumOutPutSortType.None, Optional TmpSingerData As ClassUdbSingerDataType = Nothing) As Byte()

        Dim i As Integer
        Dim i1 As Integer
        Dim j As Integer
        Dim StartHeadLen As Integer
        Dim StartLen As Integer
        Dim MaxSingerNum As Integer
        Dim SingerAddressLen As Integer
        Dim BytesLen As Integer
        Dim BytesHeadIndexLen As Integer
        Dim StartIndexLen As Integer
        Dim SongDataLen As Integer
        Dim SongNameLen As Integer
        Dim PinYinLen As Integer
        Dim GroupsPartyLen As Integer
        Dim LangIdxLen As Integer
        Dim OrgTypeLen As Integer
        Dim CopyTypeLen As Integer
        Dim DzType1Len As Integer
        Dim DzType2Len As Integer
        Dim InputCodeLen As Integer
        Dim RecNumTempLen As Integer
        Dim BufLen As Integer
        Dim Result As Byte()
        Dim TempResult As Byte()
        Dim HeadTempResult As Byte()
        Dim UdbSongCount As UInt16
        Dim TmpNumber As String
        Dim TmpStr As String
        Dim TmpLen As Integer
        Dim FreeLen As Integer
        Dim j1 As Integer
        Dim SortType As JkDataView.ClassSortType
        Dim SortValues1 As String()
        Dim SortValues2 As String()
        Dim SortValues As Integer()
        Dim LangIdxStrTempResult As Byte()
        Dim SingerAddress As Integer
        Dim KeyType As UInt16
        Dim PinYin As Byte()
        ' Same default as the S0 encoder: Nothing means this instance's SingerData.
        If TmpSingerData Is Nothing Then
            TmpSingerData = SingerData
        End If

        BytesHeadIndexLen = 4 '記錄歌曲資料庫資料長度以4個bytes計算
        StartIndexLen = 4 '記錄資料起始長度以4個bytes計算
        MaxSingerNum = 65536 '最多支援6WXXX個歌手
        StartHeadLen = 8 '檔頭長度
        UdbSongCount = TmpJkDataView.DataItem.SourceItemCount '歌曲數量
        SingerAddressLen = 4 '歌手名稱在歌手資料庫中的位址
        BytesLen = 2 '歌名拼音長度
        SongNameLen = SongNameMaxLen * 2 '歌名最大長度,unicode,故乘以2
        PinYinLen = SongNamePinyinMaxLen * 2 '歌名拼音最大長度,unicode,故乘以2
        GroupsPartyLen = 1 '場次,語系長度
        LangIdxLen = 1 '語系陣列長度
        OrgTypeLen = 1
        CopyTypeLen = 1
        DzType1Len = 1
        DzType2Len = 1
        InputCodeLen = 1
        RecNumTempLen = 1 '致能選項
        BufLen = 2
        StartLen = MaxSingerNum * 8 + 8
        SongDataLen = StartLen - 1
        If UdbSongCount > 0 Then

            ' The upper bound per song rises to 544 bytes, because the fixed part grows from 26 to
            ' 32 bytes. Header, index area and record start are the same as in the S0 layout.
            SongDataLen = StartLen + (SingerAddressLen + SingerAddressLen + PinYinLen + BytesLen + GroupsPartyLen + LangIdxLen + OrgTypeLen + CopyTypeLen + DzType1Len + DzType2Len + InputCodeLen + RecNumTempLen + BufLen + SongNameLen + 2) * UdbSongCount
        End If

        ReDim Result(SongDataLen)
        ' The signature "S1" is the only header difference from the S0 output.
        TempResult = System.Text.Encoding.Default.GetBytes("S1")
        Result(0) = TempResult(0)
        Result(1) = TempResult(1)

        '寫入歌曲數量
        TempResult = BitConverter.GetBytes(UdbSongCount)
        Result(2) = TempResult(0)
        Result(3) = TempResult(1)

        ' KeyType is only overwritten when a row has a numeric NewDate. Rows without one leave
        ' their two bytes zero rather than repeating an earlier value.
        KeyType = 0

        j = UdbSongCount - 1
        ReDim SortValues(j)
        If TmpSortType = EnumOutPutSortType.Name Then
            ReDim SortValues2(j)
            For i = 0 To j
                SortValues(i) = i
                SortValues2(i) = TmpJkDataView.DataItem.SourceItem(ClassColumnIndex.ColumnIndexType.Name).Data(i).ToString.ToUpper
            Next
            Array.Sort(Of String, Integer)(SortValues2, SortValues)

        ElseIf TmpSortType = EnumOutPutSortType.PinYin Then
            ReDim SortValues1(j)
            ReDim SortValues2(j)
            SortType = New JkDataView.ClassSortType
            For i = 0 To j
                SortValues(i) = i
                SortValues1(i) = TmpJkDataView.DataItem.SourceItem(ClassColumnIndex.ColumnIndexType.PinYin).Data(i)
                SortValues2(i) = TmpJkDataView.DataItem.SourceItem(ClassColumnIndex.ColumnIndexType.Name).Data(i).ToString.ToUpper
            Next
            SortType.Sort2Mode = JkDataView.ClassSortType.SortModeEnum.Add
            SortType.SortMode = JkDataView.ClassSortType.SortModeEnum.Add
            SortType.Type = JkDataView.ClassSortType.TypeEnum.TW_Stroke
            SortType.Sort2(SortValues1, SortValues2, SortValues)
        Else
            For i = 0 To j
                SortValues(i) = i
            Next
        End If


        ' Key, index entry, singer addresses and padding follow the same rules as in
        ' JkDataViewToS0Bytes. Only the record body differs.
        For i = 0 To j
            SongDataLen = StartLen
            i1 = SortValues(i)

            TmpNumber = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Number, True, "")
            TmpNumber = TmpNumber.Trim()
            TmpNumber = (StrDup(SongNumberMaxLen - TmpNumber.Length, "F")) & TmpNumber
            TmpLen = 255
            TmpStr = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Favorites, True, "")
            TmpStr = TmpStr.Trim
            If TmpStr <> "" Then
                TmpLen = TmpLen - 1
            End If
            TmpStr = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Protect, True, "")
            TmpStr = TmpStr.Trim
            If TmpStr <> "" Then
                TmpLen = TmpLen - 2
            End If

            TmpStr = Hex(TmpLen)
            TmpNumber = TmpStr & TmpNumber

            HeadTempResult = BitConverter.GetBytes(Convert.ToInt32(TmpNumber, 16))
            j1 = HeadTempResult.Length
            If j1 > BytesHeadIndexLen Then
                j1 = BytesHeadIndexLen
            End If
            Array.Copy(HeadTempResult, 0, Result, StartHeadLen, j1)
            StartHeadLen = StartHeadLen + BytesHeadIndexLen

            '寫入歌曲資料內容起始位置索引
            HeadTempResult = BitConverter.GetBytes(StartLen)
            j1 = HeadTempResult.Length
            If j1 > StartIndexLen Then
                j1 = StartIndexLen
            End If
            Array.Copy(HeadTempResult, 0, Result, StartHeadLen, j1)
            StartHeadLen = StartHeadLen + StartIndexLen

            '資料歌手位址
            SingerAddress = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Singer1Index, False, Nothing)
            If SingerAddress >= 0 Then
                TempResult = BitConverter.GetBytes(TmpSingerData.Address(SingerAddress))
                j1 = TempResult.Length
                If j1 > SingerAddressLen Then
                    j1 = SingerAddressLen
                End If
                Array.Copy(TempResult, 0, Result, StartLen, j1)
            End If
            StartLen = StartLen + SingerAddressLen

            '資料第二歌手位址
            SingerAddress = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Singer2Index, False, Nothing)
            If SingerAddress >= 0 Then
                TempResult = BitConverter.GetBytes(TmpSingerData.Address(SingerAddress))
                j1 = TempResult.Length
                If j1 > SingerAddressLen Then
                    j1 = SingerAddressLen
                End If
                Array.Copy(TempResult, 0, Result, StartLen, j1)
            End If
            StartLen = StartLen + SingerAddressLen

            '寫入歌名拼音
            TmpNumber = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.PinYin, True, "")
            ' Unlike the S0 output, pinyin is first passed through Tw2PinYin. The 6-character
            ' limit applies to the converted text.
            TmpNumber = ModuleBase.MyPinYin.Tw2PinYin(TmpNumber)

            If TmpNumber.Length > SongNamePinyinMaxLen Then
                TmpNumber = TmpNumber.Substring(0, SongNamePinyinMaxLen)
            End If

            PinYin = System.Text.Encoding.Unicode.GetBytes(TmpNumber)
            j1 = PinYin.Length
            If j1 > (SongNamePinyinMaxLen * 2) Then
                j1 = SongNamePinyinMaxLen * 2
            End If
            Array.Copy(PinYin, 0, Result, StartLen, j1)
            StartLen = StartLen + (SongNamePinyinMaxLen * 2)

            '場次,語系
            ' The two bytes before them hold the song's hot count (column Hot).
            Array.Copy(BitConverter.GetBytes(CShort(Val(TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Hot, True, 0)))), 0, Result, StartLen, BytesLen)
            StartLen = StartLen + BytesLen
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Lang, True, 0)
            StartLen = StartLen + 1
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Ndx, True, 0)
            StartLen = StartLen + 1
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.FileTypeId, True, 0)
            StartLen = StartLen + 1
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Gender, True, 0)

            StartLen = StartLen + 1
            ' After Gender come three more single bytes, from Groups, Party and RecordVolume, then
            ' one byte that is always written as 0.
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Groups, True, 0) 'RecNumTemp

            StartLen = StartLen + 1
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Party, True, 0)

            StartLen = StartLen + 1
            Result(StartLen) = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.RecordVolume, True, 0)

            StartLen = StartLen + 1
            Result(StartLen) = 0

            StartLen = StartLen + 1
            TmpNumber = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.NewDate, True, "")
            TmpNumber = TmpNumber.Trim
            ' The text only has to pass IsNumeric, but it is then parsed as hexadecimal. "2301"
            ' becomes 0x2301 and is stored as 01 23. Blank or non-numeric text leaves both bytes
            ' zero.
            If TmpNumber <> "" AndAlso IsNumeric(TmpNumber) Then
                KeyType = Convert.ToUInt16(TmpNumber, 16)
                LangIdxStrTempResult = BitConverter.GetBytes(KeyType)
                Result(StartLen) = LangIdxStrTempResult(0)
                Result(StartLen + 1) = LangIdxStrTempResult(1)
            End If
            StartLen = StartLen + 2

            TmpNumber = TmpJkDataView.SourceItem(i1, ClassColumnIndex.ColumnIndexType.Name, True, "")

            HeadTempResult = System.Text.Encoding.Unicode.GetBytes(TmpNumber)

            j1 = HeadTempResult.Length
            Array.Copy(HeadTempResult, 0, Result, StartLen, j1)
            ' Same 2-byte terminator as in the S0 records, left zero by the fresh array.
            j1 = j1 + 2
            StartLen = StartLen + j1

            ' Padding example for this layout: a 32-byte fixed part plus "AB" (4 bytes) and the
            ' terminator gives 38; 38 Mod 4 = 2, so the record grows to 40.
            TmpLen = StartLen - SongDataLen
            FreeLen = TmpLen Mod 4
            If FreeLen > 0 Then
                StartLen += (4 - FreeLen)
            End If

        Next

        HeadTempResult = BitConverter.GetBytes(StartLen)
        Result(4) = HeadTempResult(0)
        Result(5) = HeadTempResult(1)
        Result(6) = HeadTempResult(2)
        Result(7) = HeadTempResult(3)

        ' As in the S0 encoder, the array is trimmed to the bytes written. Bytes 4-7 already hold
        ' that same length.
        ReDim Preserve Result(StartLen - 1)
        Return Result

    End Function

    ''' <summary>
    ''' Picks the output order of both encoders. None keeps the view's row order. Name sorts by
    ''' uppercased name. PinYin passes the pinyin keys and names to ClassSortType.Sort2 in TW_Stroke
    ''' mode.
    ''' </summary>
    Public Enum EnumOutPutSortType
        None
        Name
        PinYin
    End Enum

End Class
