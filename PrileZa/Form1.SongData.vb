' Holds a song table as parallel column arrays, where one index across every array is one song
' row, plus a few text helpers. ReDimArray sizes all columns together and sets SongCount.
' DataErase, Copy and Remove then work on rows by index, so they must list the same columns as
' ReDimArray or rows fall out of line. Remove fills holes with rows taken from the end and shrinks
' the table through ReDimArray, so row order is not kept. LeftB, GetNdxPH, MySplit and GetLangNdx
' are formatting and grouping helpers; of these, only GetLangNdx reads the song columns.
Imports System.Text
Imports System.Data.OleDb
Imports System.ComponentModel

Public Class ClassSongDataType
#Region "Field"
    ''' <summary>
    ''' Count of rows to show, kept separately from SongCount. The setter silently ignores negative
    ''' values, so assigning -1 leaves the old value in place.
    ''' </summary>
    Dim _ShowCount As Integer = 0
    Public Property ShowCount() As Integer
        Set(ByVal Value As Integer)
            If (Value >= 0) Then _ShowCount = Value
        End Set
        Get
            Return _ShowCount
        End Get
    End Property
#Region "Original Data,from database Song table"
    ''' <summary>
    ''' Column arrays: element i of every array belongs to the same song. ReDimArray resizes them
    ''' all at once, and DataErase, Copy and Remove touch each of them per row.
    ''' </summary>
    Public SongID() As Integer
    Public SongNumber() As String
    Public SongName() As String
    Public SongNamePH() As String
    Public SongNameLPH() As String
    Public SongSinger() As String
    Public SongSinger1Index() As Integer
    Public SongSinger1Address() As Integer
    Public SongSinger2Index() As Integer
    Public SongSinger2Address() As Integer
    Public SongSingerPh() As String
    Public SongSingerLPH() As String
    Public SongFileTypeId() As String
    Public SongFileTypeIdStr() As String
    Public SongFileIsHave() As String
    Public SongLang() As Int16
    Public SongLangStr() As String
    Public SongNdx() As Int16
    Public SongNdxStr() As String
    Public SongGender() As Byte
    Public SongFilePathName() As String
    Public SongFilePath() As String
    Public SongNote() As String
    Public Groups() As Byte
    Public Party() As Byte
    Public GroupsStr() As String
    Public PartyStr() As String
    Public RecordVolume() As Byte
    Public SongNewDate() As String
    Public SongHot() As Integer
#End Region
    ''' <summary>
    ''' Number of rows in use. It can be smaller than the array length: New allocates one slot but
    ''' leaves the count at 0.
    ''' </summary>
    Dim _SongCount As Integer = 0

#Region "手工添加字段"
    '收藏
    Public SongFavorites() As String

    '保护
    Public SongProtect() As String
#End Region

#End Region
    Public ReadOnly Property SongCount() As Integer
        Get
            Return _SongCount
        End Get
    End Property

    ''' <summary>
    ''' ReDimArray(0) makes every column exist with one slot before any row is added. The count is
    ''' then reset to 0, giving an empty table backed by length-1 arrays.
    ''' </summary>
    Public Sub New()
        Call ReDimArray(0)
        _SongCount = 0
        _ShowCount = 0
    End Sub

    ''' <summary>
    ''' TmpIndex is the new upper bound, not the count: ReDimArray(4) gives five slots and SongCount
    ''' 5. Without TmpPreserve every column is reallocated empty, with Nothing strings and zero
    ''' numbers. With TmpPreserve, rows up to TmpIndex survive and any beyond it are cut off. A
    ''' negative TmpIndex only sets SongCount to 0 and leaves the arrays as they were.
    ''' </summary>
    Public Sub ReDimArray(ByVal TmpIndex As Integer, Optional ByVal TmpPreserve As Boolean = False)

        _SongCount = 0
        If TmpIndex >= 0 Then
            _SongCount = TmpIndex + 1
            If Not TmpPreserve Then
                ReDim SongID(TmpIndex)
                ReDim SongNumber(TmpIndex)
                ReDim SongName(TmpIndex)
                ReDim SongNamePH(TmpIndex)
                ReDim SongNameLPH(TmpIndex)
                ReDim SongSinger(TmpIndex)
                ReDim SongSinger1Index(TmpIndex)
                ReDim SongSinger2Index(TmpIndex)
                ReDim SongSinger1Address(TmpIndex)
                ReDim SongSinger2Address(TmpIndex)
                ReDim SongSingerPh(TmpIndex)
                ReDim SongSingerLPH(TmpIndex)
                ReDim SongFileTypeId(TmpIndex)
                ReDim SongFileTypeIdStr(TmpIndex)
                ReDim SongFileIsHave(TmpIndex)
                ReDim SongLang(TmpIndex)
                ReDim SongNdx(TmpIndex)
                ReDim SongLangStr(TmpIndex)
                ReDim SongNdxStr(TmpIndex)
                ReDim SongGender(TmpIndex)
                ReDim SongFilePathName(TmpIndex)
                ReDim SongFilePath(TmpIndex)
                ReDim SongNote(TmpIndex)
                ReDim Groups(TmpIndex)
                ReDim Party(TmpIndex)
                ReDim GroupsStr(TmpIndex)
                ReDim PartyStr(TmpIndex)
                ReDim RecordVolume(TmpIndex)
                ReDim SongNewDate(TmpIndex)
                ReDim SongHot(TmpIndex)
                ReDim SongFavorites(TmpIndex)
                ReDim SongProtect(TmpIndex)

                If TmpIndex = 0 Then
                End If

            Else
                ReDim Preserve SongID(TmpIndex)
                ReDim Preserve SongNumber(TmpIndex)
                ReDim Preserve SongName(TmpIndex)
                ReDim Preserve SongNamePH(TmpIndex)
                ReDim Preserve SongNameLPH(TmpIndex)
                ReDim Preserve SongSinger(TmpIndex)
                ReDim Preserve SongSinger1Index(TmpIndex)
                ReDim Preserve SongSinger2Index(TmpIndex)
                ReDim Preserve SongSinger1Address(TmpIndex)
                ReDim Preserve SongSinger2Address(TmpIndex)
                ReDim Preserve SongSingerPh(TmpIndex)
                ReDim Preserve SongSingerLPH(TmpIndex)
                ReDim Preserve SongFileTypeId(TmpIndex)
                ReDim Preserve SongFileTypeIdStr(TmpIndex)
                ReDim Preserve SongFileIsHave(TmpIndex)
                ReDim Preserve SongLang(TmpIndex)
                ReDim Preserve SongNdx(TmpIndex)
                ReDim Preserve SongLangStr(TmpIndex)
                ReDim Preserve SongNdxStr(TmpIndex)
                ReDim Preserve SongGender(TmpIndex)
                ReDim Preserve SongFilePathName(TmpIndex)
                ReDim Preserve SongFilePath(TmpIndex)
                ReDim Preserve SongNote(TmpIndex)
                ReDim Preserve Groups(TmpIndex)
                ReDim Preserve Party(TmpIndex)
                ReDim Preserve GroupsStr(TmpIndex)
                ReDim Preserve PartyStr(TmpIndex)
                ReDim Preserve RecordVolume(TmpIndex)
                ReDim Preserve SongNewDate(TmpIndex)
                ReDim Preserve SongHot(TmpIndex)
                ReDim Preserve SongFavorites(TmpIndex)
                ReDim Preserve SongProtect(TmpIndex)

            End If
        Else
            _SongCount = 0
        End If

    End Sub

    ''' <summary>
    ''' Blanks one row in place without changing the table size: strings become empty, singer index
    ''' and address columns become -1, SongFileIsHave becomes "X" and numbers become 0. SongID keeps
    ''' its value. Indices outside 0..SongCount-1 are ignored.
    ''' </summary>
    Public Sub DataErase(ByVal TmpIndex As Integer)

        If TmpIndex >= 0 AndAlso TmpIndex < SongCount Then

            SongNumber(TmpIndex) = ""
            SongName(TmpIndex) = ""
            SongNamePH(TmpIndex) = ""
            SongNameLPH(TmpIndex) = ""
            SongSinger(TmpIndex) = ""
            SongSinger1Index(TmpIndex) = -1
            SongSinger2Index(TmpIndex) = -1
            SongSinger1Address(TmpIndex) = -1
            SongSinger2Address(TmpIndex) = -1
            SongSingerPh(TmpIndex) = ""
            SongSingerLPH(TmpIndex) = ""
            ' SongFileTypeId is a String column, so the 0 is stored as the text "0".
            SongFileTypeId(TmpIndex) = 0
            SongFileTypeIdStr(TmpIndex) = ""
            SongFileIsHave(TmpIndex) = "X"
            SongLang(TmpIndex) = 0
            SongNdx(TmpIndex) = 0
            SongLangStr(TmpIndex) = ""
            SongNdxStr(TmpIndex) = ""
            SongGender(TmpIndex) = 0
            SongFilePathName(TmpIndex) = ""
            SongFilePath(TmpIndex) = ""
            SongNote(TmpIndex) = ""
            Groups(TmpIndex) = 0
            Party(TmpIndex) = 0
            GroupsStr(TmpIndex) = ""
            PartyStr(TmpIndex) = ""
            RecordVolume(TmpIndex) = 0
            SongNewDate(TmpIndex) = ""
            SongHot(TmpIndex) = 0
            SongFavorites(TmpIndex) = ""
            SongProtect(TmpIndex) = ""

        End If

    End Sub

    ''' <summary>
    ''' Deletes the given rows by moving rows from the end of the arrays into the holes, then
    ''' shrinking every column with ReDimArray, so surviving rows can change position. Indices are
    ''' expected to be distinct and inside the array bounds. Sizes come from SongNumber.Length, not
    ''' from SongCount.
    ''' </summary>
    Public Sub Remove(ByVal TmpRemoveIndex() As Integer)
        Dim TmpLoop As Integer
        Dim TmpOldSize As Integer = SongNumber.Length
        Dim TmpNewSize As Integer
        Dim TmpDtsIdx As Integer

        Dim TmpRemoveLimit As Integer


        ' Sorts the caller's array in place. Working from the largest index down means each tail
        ' row copied into a hole is either a surviving row or the hole itself.
        System.Array.Sort(TmpRemoveIndex)
        TmpRemoveLimit = TmpRemoveIndex.Length
        TmpLoop = TmpRemoveLimit - 1

        Do While TmpLoop >= 0

            ' Example: 10 rows, remove {2,7}. On the first pass (TmpLoop 1), TmpNewSize is 9, so
            ' row 9 moves into 7. On the second pass, TmpNewSize is 8, so row 8 moves into 2. If a
            ' removed index lies in the tail, as with {2,8}, row 9 first moves into 8 and that row
            ' then moves into 2.
            TmpNewSize = TmpOldSize - (TmpRemoveLimit - TmpLoop)
            TmpDtsIdx = TmpRemoveIndex(TmpLoop)
            SongID(TmpDtsIdx) = SongID(TmpNewSize)
            SongNumber(TmpDtsIdx) = SongNumber(TmpNewSize)
            SongName(TmpDtsIdx) = SongName(TmpNewSize)
            SongNamePH(TmpDtsIdx) = SongNamePH(TmpNewSize)
            SongNameLPH(TmpDtsIdx) = SongNameLPH(TmpNewSize)
            SongSinger(TmpDtsIdx) = SongSinger(TmpNewSize)
            SongSinger1Index(TmpDtsIdx) = SongSinger1Index(TmpNewSize)
            SongSinger2Index(TmpDtsIdx) = SongSinger2Index(TmpNewSize)
            SongSinger1Address(TmpDtsIdx) = SongSinger1Address(TmpNewSize)
            SongSinger2Address(TmpDtsIdx) = SongSinger2Address(TmpNewSize)
            SongSingerPh(TmpDtsIdx) = SongSingerPh(TmpNewSize)
            SongSingerLPH(TmpDtsIdx) = SongSingerLPH(TmpNewSize)
            SongFileTypeId(TmpDtsIdx) = SongFileTypeId(TmpNewSize)
            SongFileTypeIdStr(TmpDtsIdx) = SongFileTypeIdStr(TmpNewSize)
            SongFileIsHave(TmpDtsIdx) = SongFileIsHave(TmpNewSize)
            SongLang(TmpDtsIdx) = SongLang(TmpNewSize)
            SongNdx(TmpDtsIdx) = SongNdx(TmpNewSize)
            SongLangStr(TmpDtsIdx) = SongLangStr(TmpNewSize)
            SongNdxStr(TmpDtsIdx) = SongNdxStr(TmpNewSize)
            SongGender(TmpDtsIdx) = SongGender(TmpNewSize)
            SongFilePathName(TmpDtsIdx) = SongFilePathName(TmpNewSize)
            SongFilePath(TmpDtsIdx) = SongFilePath(TmpNewSize)
            SongNote(TmpDtsIdx) = SongNote(TmpNewSize)
            Groups(TmpDtsIdx) = Groups(TmpNewSize)
            Party(TmpDtsIdx) = Party(TmpNewSize)
            GroupsStr(TmpDtsIdx) = GroupsStr(TmpNewSize)
            PartyStr(TmpDtsIdx) = PartyStr(TmpNewSize)

            RecordVolume(TmpDtsIdx) = RecordVolume(TmpNewSize)

            SongNewDate(TmpDtsIdx) = SongNewDate(TmpNewSize)
            SongHot(TmpDtsIdx) = SongHot(TmpNewSize)
            SongFavorites(TmpDtsIdx) = SongFavorites(TmpNewSize)
            SongProtect(TmpDtsIdx) = SongProtect(TmpNewSize)

            TmpLoop = TmpLoop - 1
        Loop

        ' The new upper bound is the old length minus the removed count minus one; for the {2,7}
        ' example, ReDimArray(7, True) keeps rows 0..7. With an empty TmpRemoveIndex nothing moves
        ' and SongCount becomes the array length.
        Call ReDimArray(TmpOldSize - TmpRemoveLimit - 1, True)


        If TmpDtsIdx >= 0 AndAlso TmpDtsIdx < SongCount - 1 Then


        End If

    End Sub


    ''' <summary>
    ''' Copies every column of one row from TmpSrcData into a row of TmpDtsData. Both indices must
    ''' be below their own table's SongCount, or nothing happens. It does not use the instance it is
    ''' called on, and source and destination may be the same object. The destination must already
    ''' be sized to hold the row.
    ''' </summary>
    Public Sub Copy(ByVal TmpSrcData As ClassSongDataType, ByVal TmpIndex As Integer, ByRef TmpDtsData As ClassSongDataType, ByVal TmpDtsIndex As Integer)

        If TmpIndex >= 0 AndAlso TmpIndex < TmpSrcData.SongCount AndAlso TmpDtsIndex >= 0 AndAlso TmpDtsIndex < TmpDtsData.SongCount Then


            '============== Original Data,from database Song table =============
            TmpDtsData.SongFileIsHave(TmpDtsIndex) = TmpSrcData.SongFileIsHave(TmpIndex)
            TmpDtsData.SongFileTypeId(TmpDtsIndex) = TmpSrcData.SongFileTypeId(TmpIndex)
            TmpDtsData.SongFileTypeIdStr(TmpDtsIndex) = TmpSrcData.SongFileTypeIdStr(TmpIndex)
            TmpDtsData.SongFilePathName(TmpDtsIndex) = TmpSrcData.SongFilePathName(TmpIndex)


            TmpDtsData.SongFilePath(TmpDtsIndex) = TmpSrcData.SongFilePath(TmpIndex)
            TmpDtsData.SongGender(TmpDtsIndex) = TmpSrcData.SongGender(TmpIndex)
            TmpDtsData.SongID(TmpDtsIndex) = TmpSrcData.SongID(TmpIndex)
            TmpDtsData.SongName(TmpDtsIndex) = TmpSrcData.SongName(TmpIndex)
            TmpDtsData.SongNameLPH(TmpDtsIndex) = TmpSrcData.SongNameLPH(TmpIndex)
            TmpDtsData.SongNamePH(TmpDtsIndex) = TmpSrcData.SongNamePH(TmpIndex)
            TmpDtsData.SongNumber(TmpDtsIndex) = TmpSrcData.SongNumber(TmpIndex)
            TmpDtsData.SongSinger(TmpDtsIndex) = TmpSrcData.SongSinger(TmpIndex)
            TmpDtsData.SongSinger1Index(TmpDtsIndex) = TmpSrcData.SongSinger1Index(TmpIndex)
            TmpDtsData.SongSinger2Index(TmpDtsIndex) = TmpSrcData.SongSinger2Index(TmpIndex)
            TmpDtsData.SongSinger1Address(TmpDtsIndex) = TmpSrcData.SongSinger1Address(TmpIndex)
            TmpDtsData.SongSinger2Address(TmpDtsIndex) = TmpSrcData.SongSinger2Address(TmpIndex)
            TmpDtsData.SongSingerLPH(TmpDtsIndex) = TmpSrcData.SongSingerLPH(TmpIndex)
            TmpDtsData.SongSingerPh(TmpDtsIndex) = TmpSrcData.SongSingerPh(TmpIndex)
            TmpDtsData.SongLang(TmpDtsIndex) = TmpSrcData.SongLang(TmpIndex)
            TmpDtsData.SongNdx(TmpDtsIndex) = TmpSrcData.SongNdx(TmpIndex)
            TmpDtsData.SongLangStr(TmpDtsIndex) = TmpSrcData.SongLangStr(TmpIndex)
            TmpDtsData.SongNdxStr(TmpDtsIndex) = TmpSrcData.SongNdxStr(TmpIndex)
            TmpDtsData.SongNote(TmpDtsIndex) = TmpSrcData.SongNote(TmpIndex)
            TmpDtsData.Groups(TmpDtsIndex) = TmpSrcData.Groups(TmpIndex)
            TmpDtsData.Party(TmpDtsIndex) = TmpSrcData.Party(TmpIndex)
            TmpDtsData.GroupsStr(TmpDtsIndex) = TmpSrcData.GroupsStr(TmpIndex)
            TmpDtsData.PartyStr(TmpDtsIndex) = TmpSrcData.PartyStr(TmpIndex)
            TmpDtsData.RecordVolume(TmpDtsIndex) = TmpSrcData.RecordVolume(TmpIndex)

            TmpDtsData.SongNewDate(TmpDtsIndex) = TmpSrcData.SongNewDate(TmpIndex)
            TmpDtsData.SongHot(TmpDtsIndex) = TmpSrcData.SongHot(TmpIndex)


#Region "手工添加字段"
            '收藏
            TmpDtsData.SongFavorites(TmpDtsIndex) = TmpSrcData.SongFavorites(TmpIndex)

            '保护
            TmpDtsData.SongProtect(TmpDtsIndex) = TmpSrcData.SongProtect(TmpIndex)

#End Region


        Else

        End If

    End Sub

    ''' <summary>
    ''' Fits text to exactly TmpLen bytes in the system default code page. Bytes are counted as the
    ''' length of the array myWideCharToMultiByte returns, so a character that takes two bytes there
    ''' counts as 2. Text that is too long is cut and ended with dots; text that is too short is
    ''' padded with spaces. A TmpLen of 0 or less returns the text unchanged.
    ''' </summary>
    Public Function LeftB(ByVal TmpText As String, ByVal TmpLen As Integer, Optional ByVal TmpIsLeft As Boolean = False) As String

        Dim TmpCount As Integer
        Dim TmpStr As String

        '  逐个字符截取并计算字节数，直至等于指定字节长度或前一个字符为止

        TmpStr = TmpText
        ' myWideCharToMultiByte 能将 Unicode 字符串转换为指定(这里即为当前语言状态)字符集，返回字节码数组，从中可以比较容易获取原始字符串Bytes长度    CodePage 即Windows Locale ID
        TmpCount = myWideCharToMultiByte(TmpStr, System.Text.Encoding.Default.CodePage).Length

        ' Example with single-byte text of 14 bytes and TmpLen 10: characters come off the end
        ' until the count is at most 7, then 10 - 7 = 3 dots bring it back to 10. With two-byte
        ' characters the count drops 14, 12, 10, 8, 6, and 4 dots are added, so the dots fill
        ' whatever space trimming left.
        If TmpLen > 0 AndAlso TmpCount > TmpLen Then

            ' 大于指定长度时方进行如下步骤

            Do While TmpCount > TmpLen - 3

                TmpStr = TmpStr.Substring(0, TmpStr.Length - 1)
                TmpCount = myWideCharToMultiByte(TmpStr, System.Text.Encoding.Default.CodePage).Length

            Loop

            ' 添加省略符号，调整字节长度

            TmpStr = TmpStr & StrDup(TmpLen - TmpCount, ".")
            ' Records the result as exactly TmpLen bytes so the padding step below is skipped.
            TmpCount = TmpLen

        End If

        ' 调整字符串长度，保证等于指定字节长度

        If TmpCount < TmpLen Then

            If Not IsNothing(TmpIsLeft) Then

                ' By default the spaces go on the right, leaving the text left-aligned. A
                ' TmpIsLeft of True puts the spaces in front, which right-aligns the text.
                If Not TmpIsLeft Then

                    TmpStr = TmpStr & Space(TmpLen - TmpCount)

                Else

                    TmpStr = Space(TmpLen - TmpCount) & TmpStr

                End If

            End If

        End If

        LeftB = TmpStr

    End Function


    ''' <summary>
    ''' Replaces each character with the character found at its UTF-16 code in TmpPhTable, which
    ''' serves as a lookup string indexed by character code. A blank table entry keeps the original
    ''' character; codes past the end of the table keep the character as is. Empty text or an empty
    ''' table returns TmpStr unchanged. Example with a table whose position 65 holds "x" and whose
    ''' positions 32 and 66 are blank: "A B" gives "xB".
    ''' </summary>
    Public Function GetNdxPH(ByVal TmpStr As String, ByRef TmpPhTable As String) As String

        Dim TmpNdx As Integer
        ' 每一汉字的首字符
        Dim TmpChar As String
        ' 分割出的单个拼音字符

        Dim TmpPH As String
        Dim TmpLoop As Integer
        Dim TmpLimit As Integer

        GetNdxPH = TmpStr

        TmpNdx = 0

        If TmpPhTable <> "" AndAlso TmpStr <> "" Then

            ' 使用 AscW 函数获取双字节unicode 字符索引号，再用相应字符取代，单字节保持不变

            TmpLoop = 0
            TmpChar = ""
            TmpPH = ""
            GetNdxPH = ""
            TmpLimit = TmpStr.Length - 1
            For TmpLoop = TmpLoop To TmpLimit

                TmpChar = TmpStr.Substring(TmpLoop, 1)

                TmpNdx = AscW(TmpChar)

                If TmpNdx < TmpPhTable.Length AndAlso TmpNdx >= 0 Then
                    TmpPH = TmpPhTable.Substring(TmpNdx, 1).Trim

                    If TmpPH = "" Then

                        ' Whitespace with a blank table entry is dropped, which is why the space
                        ' disappears in the "A B" example.
                        If TmpChar.Trim <> "" Then GetNdxPH = GetNdxPH & TmpChar

                    Else
                        GetNdxPH = GetNdxPH & TmpPH

                    End If

                Else
                    GetNdxPH = GetNdxPH & TmpChar

                End If

            Next TmpLoop

        End If

    End Function

    ''' <summary>
    ''' Splits text at its first character that is not an ASCII digit (codes 48 to 57) and returns
    ''' {leading digits, that character, the rest}, with the first and last parts trimmed. Example:
    ''' "12-3 ab" gives {"12", "-", "3 ab"}, and "A12" gives {"", "A", "12"}. Text with no
    ''' non-digit, or empty text, comes back as a one-element array holding the input, so callers
    ''' must check the length.
    ''' </summary>
    Public Function MySplit(ByVal TmpStr As String) As String()
        Dim myRes(0) As String
        Dim TmpNdx As Integer
        Dim TmpChar As String
        Dim TmpLeft As String
        Dim TmpRight As String
        Dim TmpLoop As Integer


        Dim TmpLimit As Integer

        myRes(0) = TmpStr

        TmpStr = TmpStr

        TmpLeft = ""
        TmpRight = ""


        If TmpStr <> "" Then

            TmpLoop = 0
            TmpLimit = TmpStr.Length - 1


            ' Exit For leaves TmpLoop at the first non-digit. After a full run with no break, the
            ' counter ends at TmpStr.Length, so the Substring below throws and the Catch leaves
            ' myRes as the one-element input.
            For TmpLoop = TmpLoop To TmpLimit

                TmpNdx = AscW(TmpStr.Substring(TmpLoop, 1))
                If TmpNdx < 48 OrElse TmpNdx > 57 Then

                    Exit For

                End If
            Next TmpLoop

            If TmpLoop >= 0 Then
                Try

                    TmpLeft = TmpStr.Substring(0, TmpLoop).Trim

                    TmpChar = TmpStr.Substring(TmpLoop, 1)

                    TmpRight = TmpStr.Substring(TmpLoop + 1).Trim
                    ReDim myRes(2)
                    myRes(0) = TmpLeft
                    myRes(1) = TmpChar
                    myRes(2) = TmpRight

                Catch ex As Exception

                End Try

            End If ' If TmpLoop >=0

        End If

        Return myRes

    End Function

    ''' <summary>
    ''' Groups songs by language and returns a two-column array with one row per distinct SongLang,
    ''' in first-seen order. Column 0 holds the language number as text, and column 1 holds its
    ''' distinct SongNdx values joined by CrLf, also in first-seen order. Example: rows (Lang, Ndx)
    ''' = (1,3), (2,5), (1,4), (1,3) give {"1", "3" CrLf "4"} and {"2", "5"}. When SongCount is 0 it
    ''' returns Nothing.
    ''' </summary>
    Public Function GetLangNdx() As String(,)

        Dim TmpArray(,) As String = Nothing
        Dim TmpLoop As Integer
        Dim TmpSearch As Integer
        Dim TmpLimit As Integer
        Dim TmpFind As Integer
        Dim TmpLangArray() As String
        Dim TmpNdxArray() As String
        Dim TmpCmpLang As String
        Dim TmpCmpNdx As String
        Dim TmpLastLangNdx As Integer
        Dim TmpLastNdx As Integer

        ' Slot 0 starts as Nothing, which matches no language text, so the first song always lands
        ' in slot 0 through the not-found branch.
        ReDim TmpLangArray(0)
        ReDim TmpNdxArray(0)

        If SongCount > 0 Then

            TmpLastLangNdx = -1

            For TmpLoop = 0 To SongCount - 1

                TmpCmpLang = SongLang(TmpLoop).ToString.Trim
                TmpCmpNdx = SongNdx(TmpLoop).ToString.Trim

                TmpFind = Array.IndexOf(TmpLangArray, TmpCmpLang)

                If TmpFind < 0 Then

                    TmpLastLangNdx = TmpLastLangNdx + 1
                    ReDim Preserve TmpLangArray(TmpLastLangNdx)
                    ReDim Preserve TmpNdxArray(TmpLastLangNdx)

                    TmpLangArray(TmpLastLangNdx) = TmpCmpLang
                    ' Each list keeps a CrLf before and after every value, so the IndexOf test
                    ' below matches only whole values; searching for 1 will not hit inside 12.
                    TmpNdxArray(TmpLastLangNdx) = vbCrLf & TmpCmpNdx & vbCrLf

                Else

                    TmpLastNdx = TmpNdxArray(TmpFind).IndexOf(vbCrLf & TmpCmpNdx & vbCrLf)

                    If TmpLastNdx < 0 Then

                        TmpNdxArray(TmpFind) = TmpNdxArray(TmpFind) & TmpCmpNdx & vbCrLf

                    End If
                End If

            Next TmpLoop

            TmpSearch = UBound(TmpLangArray)

            ReDim TmpArray(TmpSearch, 1)

            For TmpLoop = 0 To TmpSearch

                TmpArray(TmpLoop, 0) = TmpLangArray(TmpLoop)

                ' Trim strips the outer CrLf pair, leaving the values separated by single CrLf.
                TmpArray(TmpLoop, 1) = TmpNdxArray(TmpLoop).Trim

            Next TmpLoop


        End If


        GetLangNdx = TmpArray

    End Function

End Class
