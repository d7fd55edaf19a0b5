''' <summary>
''' Loads a song main menu definition into several public tables: a ten-by-eleven grid of language
''' names and their category names, the names of the favourite items, a text block for each
''' favourite item, and a list of name/value pairs taken from lines that end in a double backslash
''' and a number. LoadMainMenu reads the file line by line and passes each line through
''' GetLangNdxList first. A step state then decides which table the following plain lines fill. When
''' no language header is found, it falls back to DefMainMenu.Txt and then to BaseLangNdx.
''' GetAllLangNdx turns the grid into language\category paths.
''' </summary>
Public Class ClassSongMainMenu
    ''' <summary>
    ''' Each row is one language: column 0 holds its name and columns 1 to 10 hold its category
    ''' names. LoadMainMenu clears every cell before it parses, so any cell the file does not name
    ''' stays empty.
    ''' </summary>
    Public LangNdx(9, 10) As String

    ''' <summary>
    ''' These parallel arrays grow by one for each line that GetLangNdxList accepts. They hold the
    ''' text before the double backslash and the number after it. Each load sets them to Nothing, so
    ''' they stay Nothing when no line matches.
    ''' </summary>
    Public LangNdxListName() As String
    Public LangNdxListValue() As String

    ''' <summary>
    ''' Favourite item names, copied from category columns 1 to 10 of the favourites language into
    ''' indexes 0 to 9.
    ''' </summary>
    Public MyFavoriteItemName(9) As String
    ''' <summary>
    ''' One text block per favourite item, with one trimmed line per entry, built from the lines
    ''' under a matching \My Favorite\name header.
    ''' </summary>
    Public MyFavorite(9) As String

    ''' <summary>
    ''' Returns one path per grid cell, written as the language name, a backslash and the category
    ''' name, row by row. Empty cells still produce an entry, so a blank category gives a path that
    ''' ends in a backslash.
    ''' </summary>
    Public Function GetAllLangNdx() As String()
        Dim iLang As Integer
        Dim iType As Integer
        Dim i As Integer

        Dim tmpLang As String
        Dim tmpType As String

        Dim AllLangNdx() As String = New String(100) {}

        ' i starts at -1 so that it ends on the last index used, which ReDim Preserve then uses to
        ' trim the array.
        i = -1
        For iLang = 0 To 9
            tmpLang = LangNdx(iLang, 0)

            For iType = 1 To 10
                tmpType = LangNdx(iLang, iType)

                i += 1
                AllLangNdx(i) = tmpLang & "\" & tmpType
            Next
        Next

        If i >= 0 Then
            ReDim Preserve AllLangNdx(i)
        Else
            ReDim AllLangNdx(-1)
        End If

        Return AllLangNdx
    End Function

    ''' <summary>
    ''' Returns the final iLangNow when a language header was matched. It returns -1 whenever the
    ''' fallback path runs, even if the default file then loads.
    ''' </summary>
    Public Function LoadMainMenu(ByVal TmpMainMenuFile As String) As Integer
        '下拉式選單 載入
        '回傳    ＝ -1
        'LangNdx 語    言
        'LangNdx 類    型
        '---------------

        Dim iLangNow As Integer
        Dim iType As Integer
        Dim [Step] As Integer
        Dim i As Integer
        Dim j As Integer
        Dim iList As Integer = -1
        Dim TmpHasLang As Boolean = False

        Dim Lang As String
        Dim TmpSplit() As String = Nothing

        LangNdxListName = Nothing
        LangNdxListValue = Nothing

        ' When the file is missing, the grid and favourites are not cleared here; only the
        ' fallback below changes them.
        If IO.File.Exists(TmpMainMenuFile) = True Then
            Dim FileC As String = ""

            Dim tmpFT As New ClassFileTools
            tmpFT.ReadAllText(TmpMainMenuFile, FileC, System.Text.Encoding.GetEncoding(950))
            FileC = ModuleBase.MyStr.ReplaceJapanCharF0to30(FileC)

            ' One builder per favourite item. Lines under a \My Favorite\name header are appended
            ' here and copied into MyFavorite after parsing.
            Dim TmpData(9) As System.Text.StringBuilder
            For i = 0 To 9
                For j = 0 To 10
                    LangNdx(i, j) = ""
                Next
                MyFavoriteItemName(i) = ""

                TmpData(i) = New System.Text.StringBuilder("")
                MyFavorite(i) = ""
            Next

            Dim TmpIsMyFavorite As Boolean = False
            If FileC.Trim = "" = False Then
                ' Lines are split on CR LF only, so a file that uses bare LF line ends reaches the
                ' loop as a single line.
                Dim strData() As String = Split(FileC, vbCrLf)
                Dim sData As String

                FileC = ""
                iLangNow = 0
                iType = 0

                ' Step is the parser state: 0 ignores plain lines, 1 takes language names, 2 takes
                ' the category names of the current language, and 3 appends to a favourite block.
                [Step] = 0

                For Each sData In strData
                    sData = sData.Trim
                    If sData = "" = False Then
                        ' A line such as Rock \\ 7 is recorded as name Rock and value 7, and
                        ' parsing continues with Rock, so a header still works when it carries a
                        ' numeric suffix.
                        If GetLangNdxList(sData, TmpSplit) = True Then
                            iList += 1

                            ReDim Preserve LangNdxListName(iList)
                            ReDim Preserve LangNdxListValue(iList)

                            LangNdxListName(iList) = TmpSplit(0)
                            LangNdxListValue(iList) = TmpSplit(1)

                            sData = TmpSplit(0)
                        End If

                        ' A lone backslash starts the language-name list. Names are placed from
                        ' the current iLangNow onward, which is 0 unless an earlier header has
                        ' moved it.
                        If sData = "\" Then
                            [Step] = 1
                        ElseIf sData.Substring(0, 1) = "\" Then
                            ' A second backslash after the first character marks a favourite
                            ' header. Any other line of this shape only returns the parser to step
                            ' 0.
                            If sData.IndexOf("\", 1) > 0 Then
                                [Step] = 0
                                If Left(sData, 5) = "\我的最愛" OrElse _
                                    Left(sData, 12) = "\My Favorite" Then

                                    Lang = sData
                                    ' For \My Favorite\Top 10 the parts are an empty string, My
                                    ' Favorite and Top 10. Part 1 must match a language name in
                                    ' column 0, and part 2 must match a favourite item name.
                                    TmpSplit = Lang.Split("\")
                                    If TmpSplit.Length > 1 Then
                                        TmpSplit(1) = TmpSplit(1).Trim
                                        TmpSplit(2) = TmpSplit(2).Trim

                                        iLangNow = -1
                                        iType = -1

                                        For i = 0 To 9
                                            If LangNdx(i, 0) = TmpSplit(1) Then
                                                iLangNow = i
                                                Exit For
                                            End If
                                        Next

                                        ' There is no Exit For here, so when names repeat, the
                                        ' last matching index wins.
                                        For i = 0 To 9
                                            If MyFavoriteItemName(i) = TmpSplit(2) Then
                                                iType = i
                                            End If
                                        Next

                                        ' Both lookups must succeed. Otherwise the step stays 0
                                        ' and the lines of the block are dropped.
                                        If iLangNow > -1 AndAlso iType > -1 Then
                                            [Step] = 3
                                        End If
                                    End If
                                End If
                            Else
                                [Step] = 0
                                ' A single leading backslash names a language. That name must
                                ' already be in column 0, so the language list has to come earlier
                                ' in the file.
                                sData = sData.Substring(1).Trim
                                For i = 0 To 9
                                    If LangNdx(i, 0) = sData Then
                                        [Step] = 2
                                        TmpHasLang = True
                                        iLangNow = i
                                        ' iType restarts at 0 and step 2 increments it before use,
                                        ' so the first following line fills column 1.
                                        iType = 0

                                        ' Only the favourites language also copies its category
                                        ' names into MyFavoriteItemName.
                                        If sData = "我的最愛" OrElse _
                                            sData.ToUpper = "My Favorite".ToUpper Then

                                            TmpIsMyFavorite = True
                                        Else
                                            TmpIsMyFavorite = False
                                        End If

                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            Select Case [Step]
                                Case 1
                                    ' Language names beyond the tenth row are ignored.
                                    If iLangNow <= 9 Then
                                        LangNdx(iLangNow, 0) = sData
                                        iLangNow += 1
                                    End If

                                Case 2
                                    iType += 1
                                    ' Category lines beyond the tenth are dropped. For the
                                    ' favourites language, column n also goes to
                                    ' MyFavoriteItemName(n - 1).
                                    If iType <= 10 AndAlso iType > 0 Then
                                        LangNdx(iLangNow, iType) = sData

                                        If TmpIsMyFavorite = True Then
                                            MyFavoriteItemName(iType - 1) = sData
                                        End If
                                    End If

                                Case 3
                                    TmpData(iType).AppendLine(sData.Trim)

                            End Select
                        End If
                    End If
                Next
            End If

            For i = 0 To 9
                MyFavorite(i) = TmpData(i).ToString
            Next
        End If

        ' A missing file, or one without a usable language header, leaves iLangNow below 1 and
        ' TmpHasLang False.
        If iLangNow < 1 AndAlso TmpHasLang = False Then
            ' The default file in ModuleBase.App.Relation is tried unless it is the file just
            ' read. The comparison ignores case, and this check limits the recursion to one level.
            Dim DefMainMenuFile As String = ModuleBase.App.Relation & "DefMainMenu.Txt"
            iLangNow = -1
            If String.Compare(TmpMainMenuFile, DefMainMenuFile, True) <> 0 Then
                iLangNow = LoadMainMenu(DefMainMenuFile)
            End If
            ' A result of -1 from the default file, or skipping that file, means the built-in
            ' table is used.
            If iLangNow < 0 Then
                BaseLangNdx()

                i = 1
            End If

            ' The fallback path always reports -1 to the caller, whether the default file or
            ' BaseLangNdx supplied the table.
            Return -1
        Else
            Return iLangNow
        End If
    End Function

    ''' <summary>
    ''' Accepts a line longer than three characters whose text after the last double backslash is
    ''' numeric and whose text before it is not blank. A separator at position 0 is refused. On
    ''' success, TmpStr is cut to the part before the separator and TmpSplit holds that part and the
    ''' number. On failure, TmpSplit is Nothing and TmpStr is unchanged.
    ''' </summary>
    Public Function GetLangNdxList(ByRef TmpStr As String, ByRef TmpSplit() As String) As Boolean
        Dim i As Integer

        GetLangNdxList = False

        Dim TM_Str As String = ""
        Dim MG_Str As String = ""

        TmpSplit = Nothing

        If TmpStr.Length > 3 Then
            ' For Rock \\ 7, i is 5, MG_Str is Rock and TM_Str is 7.
            i = TmpStr.LastIndexOf("\\")
            If i > 0 Then
                MG_Str = TmpStr.Substring(0, i).Trim
                TM_Str = TmpStr.Substring(i + 2).Trim
                If IsNumeric(TM_Str) = True AndAlso MG_Str = "" = False Then
                    TmpStr = TmpStr.Substring(0, i).Trim

                    ReDim TmpSplit(1)
                    TmpSplit(0) = MG_Str
                    TmpSplit(1) = TM_Str

                    GetLangNdxList = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Built-in table used when neither the given file nor DefMainMenu.Txt yields a language. It
    ''' fills rows 0 to 8 and blanks row 9, and it leaves MyFavoriteItemName and MyFavorite
    ''' untouched.
    ''' </summary>
    Private Sub BaseLangNdx()
        LangNdx(0, 0) = "國語"
        LangNdx(0, 1) = "一字部"
        LangNdx(0, 2) = "二字部"
        LangNdx(0, 3) = "三字部"
        LangNdx(0, 4) = "四字部"
        LangNdx(0, 5) = "五字部"
        LangNdx(0, 6) = "六字部"
        LangNdx(0, 7) = "七字部"
        LangNdx(0, 8) = "八字部"
        LangNdx(0, 9) = "九字部"
        LangNdx(0, 10) = "多字部"

        LangNdx(1, 0) = "台語"
        LangNdx(1, 1) = "一字部"
        LangNdx(1, 2) = "二字部"
        LangNdx(1, 3) = "三字部"
        LangNdx(1, 4) = "四字部"
        LangNdx(1, 5) = "五字部"
        LangNdx(1, 6) = "六字部"
        LangNdx(1, 7) = "七字部"
        LangNdx(1, 8) = "八字部"
        LangNdx(1, 9) = "九字部"
        LangNdx(1, 10) = "多字部"

        LangNdx(2, 0) = "英文"
        LangNdx(2, 1) = "ＡＢＣ"
        LangNdx(2, 2) = "ＤＥＦ"
        LangNdx(2, 3) = "ＧＨＩ"
        LangNdx(2, 4) = "ＪＫＬ"
        LangNdx(2, 5) = "ＭＮＯ"
        LangNdx(2, 6) = "ＰＱＲ"
        LangNdx(2, 7) = "ＳＴＵ"
        LangNdx(2, 8) = "ＶＷＸ"
        LangNdx(2, 9) = "ＹＺ"
        LangNdx(2, 10) = ""

        LangNdx(3, 0) = "日語"
        LangNdx(3, 1) = "あいうえ"
        LangNdx(3, 2) = "おかきく"
        LangNdx(3, 3) = "けこさし"
        LangNdx(3, 4) = "すせそた"
        LangNdx(3, 5) = "ちつてと"
        LangNdx(3, 6) = "なにぬね"
        LangNdx(3, 7) = "のはひふ"
        LangNdx(3, 8) = "へほまみ"
        LangNdx(3, 9) = "むめもや"
        LangNdx(3, 10) = "ゆtoん"

        LangNdx(4, 0) = "客語"
        LangNdx(4, 1) = "一字部"
        LangNdx(4, 2) = "二字部"
        LangNdx(4, 3) = "三字部"
        LangNdx(4, 4) = "四字部"
        LangNdx(4, 5) = "五字部"
        LangNdx(4, 6) = "六字部"
        LangNdx(4, 7) = "七字部"
        LangNdx(4, 8) = "八字部"
        LangNdx(4, 9) = "九字部"
        LangNdx(4, 10) = "多字部"

        LangNdx(5, 0) = "粵語"
        LangNdx(5, 1) = "一字部"
        LangNdx(5, 2) = "二字部"
        LangNdx(5, 3) = "三字部"
        LangNdx(5, 4) = "四字部"
        LangNdx(5, 5) = "五字部"
        LangNdx(5, 6) = "六字部"
        LangNdx(5, 7) = "七字部"
        LangNdx(5, 8) = "八字部"
        LangNdx(5, 9) = "九字部"
        LangNdx(5, 10) = "多字部"

        LangNdx(6, 0) = "童謠"
        LangNdx(6, 1) = "西洋童謠"
        LangNdx(6, 2) = "一字部"
        LangNdx(6, 3) = "二字部"
        LangNdx(6, 4) = "三字部"
        LangNdx(6, 5) = "四字部"
        LangNdx(6, 6) = "五字部"
        LangNdx(6, 7) = "六字部"
        LangNdx(6, 8) = "七字部"
        LangNdx(6, 9) = "八字部"
        LangNdx(6, 10) = "九字部"

        LangNdx(7, 0) = "山地"
        LangNdx(7, 1) = "一字部"
        LangNdx(7, 2) = "二字部"
        LangNdx(7, 3) = "三字部"
        LangNdx(7, 4) = "四字部"
        LangNdx(7, 5) = "五字部"
        LangNdx(7, 6) = "六字部"
        LangNdx(7, 7) = "七字部"
        LangNdx(7, 8) = "八字部"
        LangNdx(7, 9) = "九字部"
        LangNdx(7, 10) = "多字部"

        LangNdx(8, 0) = "其它"
        LangNdx(8, 1) = "節目音效"
        LangNdx(8, 2) = "社團音樂"
        LangNdx(8, 3) = "勁歌熱舞"
        LangNdx(8, 4) = "中國歌曲"
        LangNdx(8, 5) = "音樂(1)"
        LangNdx(8, 6) = "音樂(2)"
        LangNdx(8, 7) = "音樂(3)"
        LangNdx(8, 8) = "音樂(4)"
        LangNdx(8, 9) = "音樂(5)"
        LangNdx(8, 10) = "音樂(6)"

        LangNdx(9, 0) = ""
        LangNdx(9, 1) = ""
        LangNdx(9, 2) = ""
        LangNdx(9, 3) = ""
        LangNdx(9, 4) = ""
        LangNdx(9, 5) = ""
        LangNdx(9, 6) = ""
        LangNdx(9, 7) = ""
        LangNdx(9, 8) = ""
        LangNdx(9, 9) = ""
        LangNdx(9, 10) = ""
    End Sub

End Class
