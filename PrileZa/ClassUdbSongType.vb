''' <summary>
''' Converts free-text song attributes (singer type, language, index heading) into small byte codes,
''' with 0 as the shared fallback for anything unrecognised. The functions keep no state.
''' GetSongKeyNames and SongKeyIndexToByte work as a pair because both walk the GenderType members
''' in the same order, so a list position picked from the names maps straight to a code. The code
''' ranges of LangToByte and IdxToByte overlap, so a returned byte only has meaning alongside the
''' function that produced it.
''' </summary>
Public Class ClassUdbSongType
    Public Enum GenderType
        NoTypeKey = 0
        MaleKey = 1
        FemaleKey = 2
        ChoirKey = 3
    End Enum
    ''' <summary>
    ''' Only the first character of the trimmed, upper-cased text decides the result, so " female
    ''' voice" becomes "F" and gives 2, and "mixed" gives 1. Empty or unmatched text gives 0
    ''' (NoTypeKey), and a Nothing argument throws at Trim.
    ''' </summary>
    Public Function SongKeyToByte(ByVal TmpSongKey As String) As Byte
        SongKeyToByte = 0
        Dim tmpStr As String = TmpSongKey.Trim().ToUpper()
        ' The empty check must come before Substring, which would throw on a zero-length string.
        If (tmpStr <> "") Then
            tmpStr = tmpStr.Substring(0, 1)
            Select Case tmpStr
                Case "M", "1", "男"
                    SongKeyToByte = GenderType.MaleKey
                Case "F", "2", "女"
                    SongKeyToByte = GenderType.FemaleKey
                Case "C", "3", "合"
                    SongKeyToByte = GenderType.ChoirKey
            End Select
        End If
    End Function
    ''' <summary>
    ''' Enum.GetNames lists members in ascending value order (NoTypeKey, MaleKey, FemaleKey,
    ''' ChoirKey), the same order SongKeyIndexToByte indexes into.
    ''' </summary>
    Public Function GetSongKeyNames() As String()
        Return System.Enum.GetNames(GetType(GenderType))
    End Function
    ''' <summary>
    ''' The GenderType values run 0 to 3 with no gaps, so index and code coincide: index 2 gives
    ''' FemaleKey, 2. An index of -1, as from a list with no selection, or 4 and above falls back to
    ''' 0.
    ''' </summary>
    Public Function SongKeyIndexToByte(ByVal TmpIndex As Integer) As Byte
        SongKeyIndexToByte = 0
        Dim b() As Integer = CType(System.Enum.GetValues(GetType(GenderType)), Integer())
        If TmpIndex > -1 And TmpIndex < b.Length Then
            SongKeyIndexToByte = CByte(b(TmpIndex))
        End If
    End Function
    ''' <summary>
    ''' Unlike GenderType, these values have gaps (-1, 0, 1, 10, 11), so a member's position differs
    ''' from its value.
    ''' </summary>
    Public Enum UdbFormatType
        None = -1
        SongS0 = 0
        SongS1 = 1
        AppendS0 = 10
        AppEndS1 = 11
    End Enum
    ''' <summary>
    ''' Matching is on the whole trimmed string, so synonyms are listed together and share one code:
    ''' "國語" and "華語" both give 1, while "國語歌" matches nothing and gives 0. Codes run 1 to 14, and
    ''' Nothing input throws at Trim.
    ''' </summary>
    Public Function LangToByte(ByVal TmpStr As String) As Byte
        LangToByte = 0
        TmpStr = TmpStr.Trim()
        Select Case TmpStr
            Case "國語", "華語"
                LangToByte = 1
            Case "台語", "福建"
                LangToByte = 2
            Case "客語"
                LangToByte = 3
            Case "粵語", "廣東"
                LangToByte = 4
            Case "日語", "日文"
                LangToByte = 5
            Case "英語", "英文"
                LangToByte = 6
            Case "山地"
                LangToByte = 7
            Case "韓語", "韓文"
                LangToByte = 8
            ' Four spellings, including the combined forms joined by "&", all collapse to code 9.
            Case "馬來", "馬來西亞", "馬來西亞&印尼", "馬來&印尼"
                LangToByte = 9
            Case "泰國"
                LangToByte = 10
            Case "越南"
                LangToByte = 11
            Case "菲律賓"
                LangToByte = 12
            Case "印度"
                LangToByte = 13
            Case "緬甸"
                LangToByte = 14
            Case Else
                LangToByte = 0
        End Select
    End Function
    ''' <summary>
    ''' The whole string must match, so "AB" gives 0 rather than the code of its first letter. Three
    ''' numbering schemes share one Select: the 字部 headings 1 to 10, Latin letters 1 to 26 and kana
    ''' 1 to 51, so "一字部", "A" and "あ" all return 1.
    ''' </summary>
    Public Function IdxToByte(ByVal TmpStr As String) As Byte
        IdxToByte = 0
        ' Upper-casing first lets a lower-case "a" match the "A" case and give 1. Kana and CJK
        ' text pass through unchanged.
        TmpStr = TmpStr.ToUpper().Trim
        Select Case TmpStr
            Case "一字部"
                IdxToByte = 1
            Case "二字部"
                IdxToByte = 2
            Case "三字部"
                IdxToByte = 3
            Case "四字部"
                IdxToByte = 4
            Case "五字部"
                IdxToByte = 5
            Case "六字部"
                IdxToByte = 6
            Case "七字部"
                IdxToByte = 7
            Case "八字部"
                IdxToByte = 8
            Case "九字部"
                IdxToByte = 9
            Case "多字部"
                IdxToByte = 10
            ' Full-width and ASCII forms of each letter are listed side by side, so either input
            ' width gives the same code.
            Case "Ａ", "A"
                IdxToByte = 1
            Case "Ｂ", "B"
                IdxToByte = 2
            Case "Ｃ", "C"
                IdxToByte = 3
            Case "Ｄ", "D"
                IdxToByte = 4
            Case "Ｅ", "E"
                IdxToByte = 5
            Case "Ｆ", "F"
                IdxToByte = 6
            Case "Ｇ", "G"
                IdxToByte = 7
            Case "Ｈ", "H"
                IdxToByte = 8
            Case "Ｉ", "I"
                IdxToByte = 9
            Case "Ｊ", "J"
                IdxToByte = 10
            Case "Ｋ", "K"
                IdxToByte = 11
            Case "Ｌ", "L"
                IdxToByte = 12
            Case "Ｍ", "M"
                IdxToByte = 13
            Case "Ｎ", "N"
                IdxToByte = 14
            Case "Ｏ", "O"
                IdxToByte = 15
            Case "Ｐ", "P"
                IdxToByte = 16
            Case "Ｑ", "Q"
                IdxToByte = 17
            Case "Ｒ", "R"
                IdxToByte = 18
            Case "Ｓ", "S"
                IdxToByte = 19
            Case "Ｔ", "T"
                IdxToByte = 20
            Case "Ｕ", "U"
                IdxToByte = 21
            Case "Ｖ", "V"
                IdxToByte = 22
            Case "Ｗ", "W"
                IdxToByte = 23
            Case "Ｘ", "X"
                IdxToByte = 24
            Case "Ｙ", "Y"
                IdxToByte = 25
            Case "Ｚ", "Z"
                IdxToByte = 26
            ' Hiragana and katakana, and the small and voiced forms of a kana, share the code of
            ' the base sound: "が" and "ガ" give 6, like "か".
            Case "あ", "ぁ", "ア", "ァ"
                IdxToByte = 1
            Case "い", "ぃ", "イ", "ィ"
                IdxToByte = 2
            Case "う", "ぅ", "ウ", "ゥ", "ヴ"
                IdxToByte = 3
            Case "え", "ぇ", "エ", "ェ"
                IdxToByte = 4
            Case "お", "ぉ", "オ", "ォ"
                IdxToByte = 5
            Case "か", "が", "カ", "ガ", "ヵ"
                IdxToByte = 6
            Case "き", "ぎ", "キ", "ギ"
                IdxToByte = 7
            Case "く", "ぐ", "ク", "グ"
                IdxToByte = 8
            Case "け", "げ", "ケ", "ゲ", "ヶ"
                IdxToByte = 9
            Case "こ", "ご", "コ", "ゴ"
                IdxToByte = 10
            Case "さ", "ざ", "サ", "ザ"
                IdxToByte = 11
            Case "し", "じ", "シ", "ジ"
                IdxToByte = 12
            Case "す", "ず", "ス", "ズ"
                IdxToByte = 13
            Case "せ", "ぜ", "セ", "ゼ"
                IdxToByte = 14
            Case "そ", "ぞ", "ソ", "ゾ"
                IdxToByte = 15
            Case "た", "だ", "タ", "ダ"
                IdxToByte = 16
            Case "ち", "ぢ", "チ", "ヂ"
                IdxToByte = 17
            Case "つ", "っ", "づ", "ツ", "ッ", "ヅ"
                IdxToByte = 18
            Case "て", "で", "テ", "デ"
                IdxToByte = 19
            Case "と", "ど", "ト", "ド"
                IdxToByte = 20
            Case "な", "ナ"
                IdxToByte = 21
            Case "に", "ニ"
                IdxToByte = 22
            Case "ぬ", "ヌ"
                IdxToByte = 23
            Case "ね", "ネ"
                IdxToByte = 24
            Case "の", "ノ"
                IdxToByte = 25
            Case "は", "ば", "ぱ", "ハ", "バ", "パ"
                IdxToByte = 26
            Case "ひ", "び", "ぴ", "ヒ", "ビ", "ピ"
                IdxToByte = 27
            Case "ふ", "ぶ", "ぷ", "フ", "ブ", "プ"
                IdxToByte = 28
            Case "へ", "べ", "ぺ", "ヘ", "ベ", "ペ"
                IdxToByte = 29
            Case "ほ", "ぼ", "ぽ", "ホ", "ボ", "ポ"
                IdxToByte = 30
            Case "ま", "マ"
                IdxToByte = 31
            Case "み", "ミ"
                IdxToByte = 32
            Case "む", "ム"
                IdxToByte = 33
            Case "め", "メ"
                IdxToByte = 34
            Case "も", "モ"
                IdxToByte = 35
            ' The ya row skips codes 37 and 39 and the wa row skips 47, so those codes are never
            ' returned.
            Case "や", "ゃ", "ヤ", "ャ"
                IdxToByte = 36
            Case "ゆ", "ゅ", "ユ", "ュ"
                IdxToByte = 38
            Case "よ", "ょ", "ヨ", "ョ"
                IdxToByte = 40
            Case "ら", "ラ"
                IdxToByte = 41
            Case "り", "リ"
                IdxToByte = 42
            Case "る", "ル"
                IdxToByte = 43
            Case "れ", "レ"
                IdxToByte = 44
            Case "ろ", "ロ"
                IdxToByte = 45
            Case "わ", "ゎ", "ワ", "ヮ"
                IdxToByte = 46
            Case "ゐ", "ヰ"
                IdxToByte = 48
            Case "ゑ", "ヱ"
                IdxToByte = 49
            Case "を", "ヲ"
                IdxToByte = 50
            Case "ん", "ン"
                IdxToByte = 51
            ' Anything else, including empty text, gives 0.
            Case Else
                IdxToByte = 0
        End Select
    End Function
End Class
