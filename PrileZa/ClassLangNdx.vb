' Loads a table of languages and a table of grouped index entries from two UTF-16 text files,
' builds id-keyed lookup tables from them, and can copy both lists into an Access database.
' LoadData runs from either constructor or from LoadFile. It reads the index file first, because
' each language line names an index group and takes on that group's entries in the id-keyed
' tables. The other methods only read the state LoadData leaves in Lang, Ndx and the four arrays,
' so their results mean something only after a successful load. LangStrToLangId and NdxStrToNdxId
' map display text to numeric ids, mostly through fixed alias lists.
Imports System.IO
Imports System.Text


Public Class ClassLangNdx

    ''' <summary>
    ''' Language entries, sorted by LoadData once read. Positions in this list are what
    ''' AllDataLangId2Index stores and what NdxIndex2Id's first argument refers to.
    ''' </summary>
    Public Lang As ClassGroupItem = New ClassGroupItem
    ''' <summary>
    ''' Index entries grouped by the first field of each index file line. Each group is sorted after
    ''' loading, and its positions are the ones stored in AllDataNdxId2Index.
    ''' </summary>
    Public Ndx As ClassNdxGroup = New ClassNdxGroup
    ''' <summary>
    ''' Keyed by (language id, index id) and holds the entry's trimmed text. Every cell is Nothing
    ''' until LoadData resets them to empty strings. Ids must lie in 0 to 255 to fit.
    ''' </summary>
    Public AllDataNdxId2Str(255, 255) As String
    ''' <summary>
    ''' Same keys as AllDataNdxId2Str. Holds the entry's position within its sorted Ndx group, or -1
    ''' when the language's group has no entry with that id.
    ''' </summary>
    Public AllDataNdxId2Index(255, 255) As Integer
    ''' <summary>
    ''' Keyed by language id. Holds that language's text, or Nothing if no loaded line carried the
    ''' id.
    ''' </summary>
    Public AllDataLangId2Str() As String = New String(255) {}
    ''' <summary>
    ''' Keyed by language id. Holds the language's position in the sorted Lang list, or 0 when the
    ''' id was never loaded, so check AllDataLangId2Str before trusting it.
    ''' </summary>
    Public AllDataLangId2Index() As Integer = New Integer(255) {}

    Private LangDataFile As String = ""
    Private NdxDataFile As String = ""

    ''' <summary>
    ''' Loads only when both files exist. Otherwise the object stays empty with no error, and
    ''' LoadFile can fill it later.
    ''' </summary>
    Public Sub New(ByVal TmpLangIdFile As String, ByVal TmpNdxIdFile As String)
        LangDataFile = TmpLangIdFile
        NdxDataFile = TmpNdxIdFile
        If File.Exists(LangDataFile) = True AndAlso File.Exists(NdxDataFile) = True Then
            LoadData()
        End If
    End Sub

    Public Sub New()
        ' The parameterless form reads a fixed file pair under App.LangPath.
        LangDataFile = App.LangPath & "Lang_ID_CHT.txt"
        NdxDataFile = App.LangPath & "Ndx_ID_CHT.txt"
        If File.Exists(LangDataFile) = True AndAlso File.Exists(NdxDataFile) = True Then
            LoadData()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the constructors, LoadFile does not check that the files exist, so a missing path
    ''' makes ReadAllText in LoadData throw FileNotFoundException.
    ''' </summary>
    Public Sub LoadFile(ByVal TmpLangIdFile As String, ByVal TmpNdxIdFile As String)
        LangDataFile = TmpLangIdFile
        NdxDataFile = TmpNdxIdFile
        LoadData()
    End Sub

    ''' <summary>
    ''' Rebuilds all state from the two files, each holding one group=id=text entry per line. Lines
    ''' shorter than two characters, lines starting with //, lines with fewer than three '=' fields,
    ''' and lines with a non-numeric group or id are skipped. Fields after the third are dropped, so
    ''' the text cannot itself contain '='.
    ''' </summary>
    Private Sub LoadData()
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer

        Dim AllData() As String
        Dim AllDataText As String
        ' Resets the id tables so a reload does not keep entries from an earlier file pair.
        For I = 0 To 255
            For J = 0 To 255
                AllDataNdxId2Str(I, J) = ""
                AllDataNdxId2Index(I, J) = -1
            Next
        Next
        ' ReDim without Preserve gives fresh arrays, so the language tables fall back to Nothing
        ' and 0 rather than "" and -1.
        ReDim AllDataLangId2Str(255)
        ReDim AllDataLangId2Index(255)
        Ndx.GroupUbound(255, False)


        Dim TmpOneLine As String = ""

        Dim TmpSplitStr() As String


        Dim TmpNdxGroupId As Integer
        Dim TmpNdxId As Integer
        Dim TmpNdxText As String
        Dim MaxNdxGroupId As Integer

        ' Files are read as UTF-16 (Encoding.Unicode) and split on CR LF only, so a file using
        ' bare LF line ends arrives as a single line.
        AllDataText = My.Computer.FileSystem.ReadAllText(NdxDataFile, System.Text.Encoding.Unicode).Trim
        AllData = Split(AllDataText, vbCrLf)
        Dim DataUbound As Integer = AllData.Length - 1

        TmpNdxText = ""
        MaxNdxGroupId = 0
        For I = 0 To DataUbound
            TmpOneLine = AllData(I).Trim
            ' Length > 1 guards the Substring(0, 2) below against one-character lines.
            If TmpOneLine.Length > 1 Then
                If TmpOneLine.Substring(0, 2) <> "//" Then
                    TmpSplitStr = TmpOneLine.Split("="c)
                    If TmpSplitStr.Length > 2 Then
                        TmpNdxGroupId = -1
                        TmpNdxId = -1
                        If IsNumeric(TmpSplitStr(0)) = True Then
                            TmpNdxGroupId = Convert.ToInt32(TmpSplitStr(0))
                        End If
                        If IsNumeric(TmpSplitStr(1)) = True Then
                            TmpNdxId = Convert.ToInt32(TmpSplitStr(1))
                        End If
                        TmpNdxText = TmpSplitStr(2).ToString
                        ' A group is created on first use and its entries are appended in file
                        ' order. MaxNdxGroupId tracks the highest group seen, so the pass below
                        ' knows how far to go.
                        If TmpNdxGroupId > -1 AndAlso TmpNdxId > -1 Then
                            If TmpNdxGroupId > MaxNdxGroupId Then
                                MaxNdxGroupId = TmpNdxGroupId
                            End If
                            If IsNothing(Ndx.Group(TmpNdxGroupId)) = True Then
                                Ndx.Group(TmpNdxGroupId) = New ClassGroupItem
                                Ndx.Group(TmpNdxGroupId).ItemUbound(255, False)
                                Ndx.Group(TmpNdxGroupId).Count = 0
                            End If
                            Ndx.Group(TmpNdxGroupId).Count += 1
                            K = Ndx.Group(TmpNdxGroupId).Count - 1
                            Ndx.Group(TmpNdxGroupId).Item(K) = New ClassGroupItemBase
                            Ndx.Group(TmpNdxGroupId).Item(K).Id = TmpNdxId
                            Ndx.Group(TmpNdxGroupId).Item(K).Text = TmpNdxText.Trim
                            ' TextUpper is what NdxIndexOf compares against.
                            Ndx.Group(TmpNdxGroupId).Item(K).TextUpper = TmpNdxText.ToUpper
                        End If
                    End If
                End If
            End If

        Next
        ' Called again with the highest group id actually used, after the 255 used while reading.
        Ndx.GroupUbound(MaxNdxGroupId, True)
        ' Each group that has entries is cut to its count and sorted. Sorting here, before the
        ' language pass, is what makes AllDataNdxId2Index hold sorted positions.
        For I = 0 To MaxNdxGroupId
            If IsNothing(Ndx.Group(I)) = False Then
                K = Ndx.Group(I).Count - 1
                If K >= 0 Then
                    Ndx.Group(I).ItemUbound(K, True)
                    Ndx.Group(I).ItemSort()
                Else
                    Ndx.Group(I) = New ClassGroupItem
                End If
            End If
        Next

        Dim TmpLangGroupId As Integer
        Dim TmpLangId As Integer

        Dim TmpLangText As String
        Dim TmpLangIndex As Integer

        AllDataText = My.Computer.FileSystem.ReadAllText(LangDataFile, System.Text.Encoding.Unicode).Trim
        AllData = Split(AllDataText, vbCrLf)
        DataUbound = AllData.Length - 1
        ' Presized to one slot per line plus one, since the number of valid lines is not known
        ' yet.
        Lang.ItemUbound(DataUbound + 1, False)
        Lang.Count = 0
        TmpLangText = ""
        TmpLangIndex = -1
        For I = 0 To DataUbound
            TmpOneLine = AllData(I).Trim
            If TmpOneLine.Length > 1 Then
                If TmpOneLine.Substring(0, 2) <> "//" Then
                    TmpSplitStr = TmpOneLine.Split("="c)
                    If TmpSplitStr.Length > 2 Then
                        TmpLangGroupId = -1
                        TmpLangId = -1
                        If IsNumeric(TmpSplitStr(0)) = True Then
                            TmpLangGroupId = Convert.ToInt32(TmpSplitStr(0))
                        End If
                        If IsNumeric(TmpSplitStr(1)) = True Then
                            TmpLangId = Convert.ToInt32(TmpSplitStr(1))
                        End If
                        ' Text is trimmed here, so Text and TextUpper agree for languages.
                        TmpLangText = TmpSplitStr(2).Trim
                        If TmpLangGroupId > -1 AndAlso TmpLangId > -1 Then
                            Lang.Count += 1
                            TmpLangIndex = Lang.Count - 1
                            Lang.Item(TmpLangIndex) = New ClassGroupItemBase
                            ' A group id above the highest index group loaded is replaced by 0.
                            If TmpLangGroupId > MaxNdxGroupId Then
                                TmpLangGroupId = 0
                            End If
                            Lang.Item(TmpLangIndex).GroupId = TmpLangGroupId
                            Lang.Item(TmpLangIndex).Id = TmpLangId
                            Lang.Item(TmpLangIndex).Text = TmpLangText
                            Lang.Item(TmpLangIndex).TextUpper = TmpLangText.ToUpper
                            If TmpLangGroupId >= 0 AndAlso TmpLangGroupId <= MaxNdxGroupId Then
                                If IsNothing(Ndx.Group(TmpLangGroupId)) = False Then
                                    AllDataLangId2Str(TmpLangId) = TmpLangText
                                    AllDataLangId2Index(TmpLangId) = TmpLangIndex
                                    For J = 0 To Ndx.Group(TmpLangGroupId).Count - 1
                                        K = J
                                        TmpNdxId = Ndx.Group(TmpLangGroupId).Item(J).Id
                                        TmpNdxText = Ndx.Group(TmpLangGroupId).Item(J).Text.Trim
                                        AllDataNdxId2Str(TmpLangId, TmpNdxId) = TmpNdxText
                                        AllDataNdxId2Index(TmpLangId, TmpNdxId) = K
                                    Next
                                End If
                            End If

                        End If
                    End If
                End If
            End If

        Next
        ' After sorting, AllDataLangId2Index is moved from load positions to sorted positions. The
        ' text comparison means that when two lines share a language id, only the entry whose text
        ' won in the tables gets its position updated.
        If Lang.Count > 0 Then
            Lang.ItemUbound(Lang.Count - 1, True)
            Lang.ItemSort()
            For I = 0 To Lang.Count - 1
                TmpLangId = Lang.Item(I).Id
                If IsNothing(Ndx.Group(Lang.Item(I).GroupId)) = False AndAlso AllDataLangId2Str(TmpLangId) = Lang.Item(I).Text Then
                    AllDataLangId2Index(TmpLangId) = I
                End If
            Next
        Else
            ' With no valid language lines, Lang is replaced by an empty item.
            Lang = New ClassGroupItem
        End If

    End Sub

    ''' <summary>
    ''' Turns positions into an id. TmpLangIndex is a position in the sorted Lang list and
    ''' TmpNdxIndex a position within that language's index group. Returns -1 when either is out of
    ''' range or the group is missing. Example: if Lang.Item(2) has GroupId 1 and
    ''' Ndx.Group(1).Item(0).Id is 3, NdxIndex2Id(2, 0) returns 3.
    ''' </summary>
    Public Function NdxIndex2Id(ByVal TmpLangIndex As Integer, ByVal TmpNdxIndex As Integer) As Integer
        Dim Nd, Lg As Integer
        Nd = -1
        If TmpLangIndex >= 0 AndAlso TmpLangIndex < Lang.Count Then
            Lg = Lang.Item(TmpLangIndex).GroupId
            If TmpNdxIndex >= 0 AndAlso IsNothing(Ndx.Group(Lg)) = False AndAlso TmpNdxIndex < Ndx.Group(Lg).Count Then
                Nd = Ndx.Group(Lg).Item(TmpNdxIndex).Id
            End If
        End If
        NdxIndex2Id = Nd
    End Function

    ''' <summary>
    ''' Matches the whole trimmed input without regard to case and returns the first matching
    ''' position in the sorted Lang list, or -1.
    ''' </summary>
    Public Function LangIndexOf(ByVal TmpStr As String) As Integer
        Dim I As Integer
        LangIndexOf = -1
        TmpStr = TmpStr.Trim.ToUpper
        For I = 0 To Lang.Count - 1
            If Lang.Item(I).TextUpper = TmpStr Then
                LangIndexOf = I
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' TmpGroupIndex is a group id, bounded by Ndx.GroupCount. Returns the item's sorted position, or
    ''' -1.
    ''' </summary>
    Public Function NdxIndexOf(ByVal TmpGroupIndex As Integer, ByVal TmpStr As String) As Integer
        Dim I As Integer
        NdxIndexOf = -1
        ' Matching works as in LangIndexOf, but within a single group.
        If TmpGroupIndex > -1 AndAlso TmpGroupIndex < Ndx.GroupCount Then
            TmpStr = TmpStr.Trim.ToUpper
            For I = 0 To Ndx.Group(TmpGroupIndex).Count - 1
                If Ndx.Group(TmpGroupIndex).Item(I).TextUpper = TmpStr Then
                    NdxIndexOf = I
                    Exit Function
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Resolves a language name to an id in three stages, returning 0 if none applies: a fixed
    ''' alias list, then the first character alone, then a lookup of the whole text in the loaded
    ''' Lang list. The fixed numbers take priority over ids from the language file. Example: a
    ''' string starting with 台 followed by other text misses the Select Case, then returns 2 from
    ''' the first-character check.
    ''' </summary>
    Public Function LangStrToLangId(ByVal TmpLangStr As String) As Integer
        Dim I As Integer
        LangStrToLangId = 0
        TmpLangStr = TmpLangStr.Trim.ToUpper

        ' Blank input skips every stage and returns 0, which also keeps Substring(0, 1) below from
        ' failing.
        If TmpLangStr <> "" Then
            ' ToUpper leaves these CJK aliases unchanged. It matters only for the Lang lookup.
            Select Case TmpLangStr
                Case "國語", "華語", "國"
                    LangStrToLangId = 1
                Case "台語", "福建", "台"
                    LangStrToLangId = 2
                Case "客語", "客"
                    LangStrToLangId = 3
                Case "粵語", "粵"
                    LangStrToLangId = 4
                Case "日語", "日文", "日"
                    LangStrToLangId = 5
                Case "英語", "英文", "英"
                    LangStrToLangId = 6
                Case "山地", "山"
                    LangStrToLangId = 7
                Case "韓語", "韓文", "韓"
                    LangStrToLangId = 8
                Case "馬來", "馬來西亞"
                    LangStrToLangId = 9
                Case "泰國", "泰"
                    LangStrToLangId = 10
                Case "越南", "越"
                    LangStrToLangId = 11
                Case "菲律賓", "菲"
                    LangStrToLangId = 12
                Case "印尼", "印"
                    LangStrToLangId = 13
                Case "緬甸", "緬"
                    LangStrToLangId = 14
                Case "舞曲"
                    LangStrToLangId = 81
                Case "音樂"
                    LangStrToLangId = 82
            End Select
            If LangStrToLangId = 0 Then
                Dim TmpFword As String = TmpLangStr.Substring(0, 1)
                If TmpFword = "國" Then
                    LangStrToLangId = 1
                ElseIf TmpFword = "台" Then
                    LangStrToLangId = 2
                ElseIf TmpFword = "客" Then
                    LangStrToLangId = 3
                ElseIf TmpFword = "粵" Then
                    LangStrToLangId = 4
                ElseIf TmpFword = "日" Then
                    LangStrToLangId = 5
                ElseIf TmpFword = "英" Then
                    LangStrToLangId = 6
                ElseIf TmpFword = "山" Then
                    LangStrToLangId = 7
                ElseIf TmpFword = "韓" Then
                    LangStrToLangId = 8
                ElseIf TmpFword = "馬" Then
                    LangStrToLangId = 9
                ElseIf TmpFword = "泰" Then
                    LangStrToLangId = 10
                ElseIf TmpFword = "越" Then
                    LangStrToLangId = 11
                ElseIf TmpFword = "菲" Then
                    LangStrToLangId = 12
                ElseIf TmpFword = "印" Then
                    LangStrToLangId = 13
                ElseIf TmpFword = "緬" Then
                    LangStrToLangId = 14
                ElseIf TmpFword = "舞" Then
                    LangStrToLangId = 81
                ElseIf TmpFword = "音" Then
                    LangStrToLangId = 82
                End If
            End If

            ' LangIndexOf trims and upper-cases again, which changes nothing on text already
            ' normalized.
            If LangStrToLangId = 0 Then
                I = LangIndexOf(TmpLangStr)
                If I >= 0 Then
                    LangStrToLangId = Lang.Item(I).Id
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Maps an index label to its id by exact match, with no trimming or case folding, so a
    ''' lowercase letter returns 0. Anything unmatched also returns 0, the same value as ANOTHER.
    ''' Separate label families reuse the same numbers: Latin letters give 1 to 26, with full-width
    ''' and ASCII forms equal, and kana give 1 to 51, with voiced and small forms sharing the base
    ''' id.
    ''' </summary>
    Public Function NdxStrToNdxId(ByVal TmpStr As String) As Integer
        NdxStrToNdxId = 0
        Dim TmpName As String = TmpStr
        Select Case TmpName
            Case "ANOTHER"
                NdxStrToNdxId = 0
            Case "搖頭"
                NdxStrToNdxId = 1
            Case "電音"
                NdxStrToNdxId = 2
            Case "音效"
                NdxStrToNdxId = 1
            Case "社團"
                NdxStrToNdxId = 2
            Case "一字部"
                NdxStrToNdxId = 1
            Case "二字部"
                NdxStrToNdxId = 2
            Case "三字部"
                NdxStrToNdxId = 3
            Case "四字部"
                NdxStrToNdxId = 4
            Case "五字部"
                NdxStrToNdxId = 5
            Case "六字部"
                NdxStrToNdxId = 6
            Case "七字部"
                NdxStrToNdxId = 7
            Case "八字部"
                NdxStrToNdxId = 8
            Case "九字部"
                NdxStrToNdxId = 9
            Case "多字部"
                NdxStrToNdxId = 10
            Case "Ａ", "A"
                NdxStrToNdxId = 1
            Case "Ｂ", "B"
                NdxStrToNdxId = 2
            Case "Ｃ", "C"
                NdxStrToNdxId = 3
            Case "Ｄ", "D"
                NdxStrToNdxId = 4
            Case "Ｅ", "E"
                NdxStrToNdxId = 5
            Case "Ｆ", "F"
                NdxStrToNdxId = 6
            Case "Ｇ", "G"
                NdxStrToNdxId = 7
            Case "Ｈ", "H"
                NdxStrToNdxId = 8
            Case "Ｉ", "I"
                NdxStrToNdxId = 9
            Case "Ｊ", "J"
                NdxStrToNdxId = 10
            Case "Ｋ", "K"
                NdxStrToNdxId = 11
            Case "Ｌ", "L"
                NdxStrToNdxId = 12
            Case "Ｍ", "M"
                NdxStrToNdxId = 13
            Case "Ｎ", "N"
                NdxStrToNdxId = 14
            Case "Ｏ", "O"
                NdxStrToNdxId = 15
            Case "Ｐ", "P"
                NdxStrToNdxId = 16
            Case "Ｑ", "Q"
                NdxStrToNdxId = 17
            Case "Ｒ", "R"
                NdxStrToNdxId = 18
            Case "Ｓ", "S"
                NdxStrToNdxId = 19
            Case "Ｔ", "T"
                NdxStrToNdxId = 20
            Case "Ｕ", "U"
                NdxStrToNdxId = 21
            Case "Ｖ", "V"
                NdxStrToNdxId = 22
            Case "Ｗ", "W"
                NdxStrToNdxId = 23
            Case "Ｘ", "X"
                NdxStrToNdxId = 24
            Case "Ｙ", "Y"
                NdxStrToNdxId = 25
            Case "Ｚ", "Z"
                NdxStrToNdxId = 26
            Case "あ", "ぁ", "ア", "ァ"
                NdxStrToNdxId = 1
            Case "い", "ぃ", "イ", "ィ"
                NdxStrToNdxId = 2
            Case "う", "ぅ", "ウ", "ゥ", "ヴ"
                NdxStrToNdxId = 3
            Case "え", "ぇ", "エ", "ェ"
                NdxStrToNdxId = 4
            Case "お", "ぉ", "オ", "ォ"
                NdxStrToNdxId = 5
            Case "か", "が", "カ", "ガ", "ヵ"
                NdxStrToNdxId = 6
            Case "き", "ぎ", "キ", "ギ"
                NdxStrToNdxId = 7
            Case "く", "ぐ", "ク", "グ"
                NdxStrToNdxId = 8
            Case "け", "げ", "ケ", "ゲ", "ヶ"
                NdxStrToNdxId = 9
            Case "こ", "ご", "コ", "ゴ"
                NdxStrToNdxId = 10
            Case "さ", "ざ", "サ", "ザ"
                NdxStrToNdxId = 11
            Case "し", "じ", "シ", "ジ"
                NdxStrToNdxId = 12
            Case "す", "ず", "ス", "ズ"
                NdxStrToNdxId = 13
            Case "せ", "ぜ", "セ", "ゼ"
                NdxStrToNdxId = 14
            Case "そ", "ぞ", "ソ", "ゾ"
                NdxStrToNdxId = 15
            Case "た", "だ", "タ", "ダ"
                NdxStrToNdxId = 16
            Case "ち", "ぢ", "チ", "ヂ"
                NdxStrToNdxId = 17
            Case "つ", "っ", "づ", "ツ", "ッ", "ヅ"
                NdxStrToNdxId = 18
            Case "て", "で", "テ", "デ"
                NdxStrToNdxId = 19
            Case "と", "ど", "ト", "ド"
                NdxStrToNdxId = 20
            Case "な", "ナ"
                NdxStrToNdxId = 21
            Case "に", "ニ"
                NdxStrToNdxId = 22
            Case "ぬ", "ヌ"
                NdxStrToNdxId = 23
            Case "ね", "ネ"
                NdxStrToNdxId = 24
            Case "の", "ノ"
                NdxStrToNdxId = 25
            Case "は", "ば", "ぱ", "ハ", "バ", "パ"
                NdxStrToNdxId = 26
            Case "ひ", "び", "ぴ", "ヒ", "ビ", "ピ"
                NdxStrToNdxId = 27
            Case "ふ", "ぶ", "ぷ", "フ", "ブ", "プ"
                NdxStrToNdxId = 28
            Case "へ", "べ", "ぺ", "ヘ", "ベ", "ペ"
                NdxStrToNdxId = 29
            Case "ほ", "ぼ", "ぽ", "ホ", "ボ", "ポ"
                NdxStrToNdxId = 30
            Case "ま", "マ"
                NdxStrToNdxId = 31
            Case "み", "ミ"
                NdxStrToNdxId = 32
            Case "む", "ム"
                NdxStrToNdxId = 33
            Case "め", "メ"
                NdxStrToNdxId = 34
            Case "も", "モ"
                NdxStrToNdxId = 35
            ' The ids skip 37 and 39 here and 47 below, so those numbers are never returned.
            Case "や", "ゃ", "ヤ", "ャ"
                NdxStrToNdxId = 36
            Case "ゆ", "ゅ", "ユ", "ュ"
                NdxStrToNdxId = 38
            Case "よ", "ょ", "ヨ", "ョ"
                NdxStrToNdxId = 40
            Case "ら", "ラ"
                NdxStrToNdxId = 41
            Case "り", "リ"
                NdxStrToNdxId = 42
            Case "る", "ル"
                NdxStrToNdxId = 43
            Case "れ", "レ"
                NdxStrToNdxId = 44
            Case "ろ", "ロ"
                NdxStrToNdxId = 45
            Case "わ", "ゎ", "ワ", "ヮ"
                NdxStrToNdxId = 46
            Case "ゐ", "ヰ"
                NdxStrToNdxId = 48
            Case "ゑ", "ヱ"
                NdxStrToNdxId = 49
            Case "を", "ヲ"
                NdxStrToNdxId = 50
            Case "ん", "ン"
                NdxStrToNdxId = 51
        End Select
    End Function

    ''' <summary>
    ''' Replaces the contents of two tables in an Access file with the loaded lists. All rows of
    ''' both tables are deleted, then one row is inserted per language and one per index entry. If
    ''' the connection cannot be opened, a message box is shown and nothing is written.
    ''' </summary>
    Public Sub OutPut2Mdb(ByVal TmpMdbPath As String, ByVal TmpLangTableName As String, ByVal TmpNdxTableName As String)
        Dim objectConnection As OleDb.OleDbConnection = New OleDb.OleDbConnection
        Dim objCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand
        Dim objectDataReader As OleDb.OleDbDataReader

        Dim strSQL As String = ""
        Dim SQLStr As String = ""
        ' The Jet 4.0 OLE DB provider reads .mdb files and runs only in a 32-bit process.
        Dim DbPath As Object = " Provider = Microsoft.Jet.OLEDB.4.0 ; Data Source = " & TmpMdbPath
        Dim TmpRunOk As Boolean = False
        Try
            objectConnection.ConnectionString = DbPath
            objectConnection.Open()
            With objCommand
                .Connection = objectConnection
            End With
            TmpRunOk = True

        Catch ex As Exception
            MessageBox.Show("Link Mdb Error : " & TmpMdbPath & vbCrLf & vbCrLf & ex.Message, "Link Mdb Error : ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TmpRunOk = False
        End Try

        ' Errors from here on are not caught: the Finally only closes the connection. With no
        ' transaction, any rows already deleted or inserted stay that way.
        If TmpRunOk = True AndAlso objectConnection.State = ConnectionState.Open Then
            Dim I, J As Integer
            Dim K, L As Integer
            Dim SQLValue As String
            Try
            strSQL = "delete from " & TmpLangTableName
            objCommand.CommandText = strSQL
            ' ExecuteReader runs the statement, and the reader is closed straight away before the
            ' command is reused.
            objectDataReader = objCommand.ExecuteReader(CommandBehavior.Default)
            objectDataReader.Close()

            strSQL = "delete from " & TmpNdxTableName
            objCommand.CommandText = strSQL
            objectDataReader = objCommand.ExecuteReader(CommandBehavior.Default)
            objectDataReader.Close()

            ' Backquotes quote the column names for Jet. Table names are inserted into the SQL as
            ' given.
            SQLStr = "`LangGroup`,`LangID`,`LangText`"
            SQLValue = ""
            J = Lang.Count - 1
            For I = 0 To J
                ' OLE DB binds ? placeholders by position, not by the @ names, so the AddWithValue
                ' calls must stay in column order.
                SQLValue = "?,?,?"
                strSQL = String.Format("Insert into " & TmpLangTableName & " ({0}) VALUES ({1})", SQLStr, SQLValue)
                objCommand.CommandText = strSQL
                objCommand.Parameters.Clear()
                ' Rows are written in the sorted Lang order.
                objCommand.Parameters.AddWithValue("@LangGroup", Lang.Item(I).GroupId)
                objCommand.Parameters.AddWithValue("@LangID", Lang.Item(I).Id)
                objCommand.Parameters.AddWithValue("@LangText", Lang.Item(I).Text)
                objectDataReader = objCommand.ExecuteReader(CommandBehavior.Default)
                objectDataReader.Close()
            Next

            SQLStr = "`NdxGroup`,`NdxID`,`NdxText`"
            ' Every group up to Ndx.GroupCount - 1 is written. NdxGroup is the group id J, not a
            ' language id.
            K = Ndx.GroupCount - 1
            For J = 0 To K
                ' A missing group yields the empty range 0 To -1, so it writes no rows.
                For I = 0 To If(IsNothing(Ndx.Group(J)), -1, Ndx.Group(J).Count - 1)
                    L = I
                    SQLValue = "?,?,?"
                    strSQL = String.Format("Insert into " & TmpNdxTableName & " ({0}) VALUES ({1})", SQLStr, SQLValue)
                    objCommand.CommandText = strSQL
                    objCommand.Parameters.Clear()
                    objCommand.Parameters.AddWithValue("@NdxGroup", J)
                    objCommand.Parameters.AddWithValue("@NdxID", Ndx.Group(J).Item(I).Id)
                    objCommand.Parameters.AddWithValue("@NdxText", Ndx.Group(J).Item(I).Text)
                    objectDataReader = objCommand.ExecuteReader(CommandBehavior.Default)
                    objectDataReader.Close()
                Next
            Next
            Finally
            objectConnection.Close()
            End Try
        End If
    End Sub

End Class
