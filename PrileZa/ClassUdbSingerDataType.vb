' Keeps a singer table as parallel arrays indexed by singer id and turns it into a binary block
' that begins with the sign "SI". Singers enter through CheckAndAddSinger, which reuses an entry
' whose uppercase name matches in its given, traditional or simplified form, or through AddSinger,
' which appends without checking; both grow every array by one through ReUbound. Each singer's
' gender and country are packed into one 16-bit value by ClassUdbSingerAttrType, with gender in
' the top 3 bits and country in the low 13. ToUdbBytes sorts ids, writes each record and stores
' its byte offset back into Address; its second overload first fills SongCount from a JkDataView
' and writes only singers that have songs. ClassUdbSingerAttrTypeBase uses the same packing and
' maps gender and country ids to names, with the countries read from a text file.
#Region " Imports "

Imports JkDataView
Imports Microsoft.International.Converters.TraditionalChineseToSimplifiedConverter

#End Region

''' <summary>
''' The entry for singer id i sits at index i of every array, and Count holds how many ids exist;
''' the arrays must stay the same length, which ReUbound and Clear keep by resizing all of them
''' together.
''' </summary>
Public Class ClassUdbSingerDataType

#Region " Class Data "

    ''' <summary>
    ''' Display name as given, trimmed and cut to UdbBase.SingerNameMaxLen characters; this is the
    ''' text written into each record's body.
    ''' </summary>
    Public Name() As String = New String() {}
    ''' <summary>
    ''' Uppercase copy of Name, the key that every lookup and the name sort compare against.
    ''' </summary>
    Public NameUpper() As String = New String() {}
    ''' <summary>
    ''' Packed gender and country per singer; a new instance is created for each added singer.
    ''' </summary>
    Public Attr() As ClassUdbSingerAttrType = New ClassUdbSingerAttrType() {}
    ''' <summary>
    ''' Pinyin text per singer, either passed in or generated when the singer was added, cut to
    ''' SingerNamePinyinMaxLen characters.
    ''' </summary>
    Public PinYinTw() As String = New String() {}
    ''' <summary>
    ''' Byte offset of the singer's record inside the block last produced by ToUdbBytes; 0 for a
    ''' singer added since then.
    ''' </summary>
    Public Address() As UInt32 = New UInt32() {}
    ''' <summary>
    ''' Number of song rows naming this singer in either singer column; zero until SumSongCount
    ''' recounts it.
    ''' </summary>
    Public SongCount() As Integer = New Integer() {}
    ''' <summary>
    ''' Gender and country name tables with their own AttrValue, separate from the per-singer Attr
    ''' entries.
    ''' </summary>
    Public AttrBase As New ClassUdbSingerAttrTypeBase

    ''' <summary>
    ''' Number of singers; after ReUbound it equals the length of every array.
    ''' </summary>
    Public Count As Integer = 0

#End Region

#Region " Class Function "

#Region " Reset Count "

    ''' <summary>
    ''' Drops every singer by swapping in empty arrays; AttrBase and any country table it has loaded
    ''' are left as they are.
    ''' </summary>
    Public Sub Clear()
        Name = New String() {}
        NameUpper = New String() {}
        Attr = New ClassUdbSingerAttrType() {}
        PinYinTw = New String() {}
        Address = New UInt32() {}
        SongCount = New Integer() {}
        Count = 0
    End Sub


#End Region

#Region " ReUbound "

    ''' <summary>
    ''' Sets the last valid index of all six arrays to TmpUbound, so Count becomes TmpUbound + 1;
    ''' with IsPreserve False every array comes back filled with default values. Adding a singer
    ''' passes the current Count: for example, Count 3 gives upper bound 3, four slots, and the new
    ''' singer at index 3.
    ''' </summary>
    Public Sub ReUbound(ByVal TmpUbound As UInt32, Optional ByVal IsPreserve As Boolean = True)
        If IsPreserve Then
            ReDim Preserve Name(CInt(TmpUbound))
            ReDim Preserve NameUpper(CInt(TmpUbound))
            ReDim Preserve Attr(CInt(TmpUbound))

            ReDim Preserve PinYinTw(CInt(TmpUbound))
            ReDim Preserve Address(CInt(TmpUbound))
            ReDim Preserve SongCount(CInt(TmpUbound))
            Count = CInt(TmpUbound + 1)
        Else
            ReDim Name(CInt(TmpUbound))
            ReDim NameUpper(CInt(TmpUbound))
            ReDim Attr(CInt(TmpUbound))

            ReDim PinYinTw(CInt(TmpUbound))
            ReDim Address(CInt(TmpUbound))
            ReDim SongCount(CInt(TmpUbound))
            Count = CInt(TmpUbound + 1)
        End If
    End Sub

#End Region

#Region " Add Singer "
    ''' <summary>
    ''' Returns the id of a singer whose uppercase name matches, or else appends a new singer and
    ''' returns its id; returns -1 only for a blank name. The optional attribute, gender, country
    ''' and pinyin values apply only when a new singer is created; a matching singer is returned
    ''' unchanged.
    ''' </summary>
    Public Function CheckAndAddSinger(ByVal TmpSingerName As String _
                                      , ByVal TmpPinyinIsCn As Boolean _
                                      , Optional ByVal TmpPinyin As String = "" _
                                      , Optional ByVal TmpAttr As UInt16 = 0 _
                                      , Optional ByVal TmpGender As UInt16 = 0 _
                                      , Optional ByVal TmpCountry As UInt16 = 0 _
                                      ) As Integer
        Dim ResData As Integer = -1
        Dim TmpS, TmpT, TmpU As String
        ' Names are trimmed and cut to the length limit before matching, so two names that differ
        ' only past the limit map to the same singer.
        TmpSingerName = TmpSingerName.Trim
        If Not TmpSingerName = "" Then
            If TmpSingerName.Length > UdbBase.SingerNameMaxLen Then
                TmpSingerName = TmpSingerName.Substring(0, UdbBase.SingerNameMaxLen)
            End If
            TmpU = TmpSingerName.ToUpper
            ' Converting the uppercase name in both directions lets a name typed in traditional
            ' script find a stored simplified one, and the reverse.
            TmpS = ChineseConverter.Convert(TmpU, ChineseConversionDirection.TraditionalToSimplified)
            TmpT = ChineseConverter.Convert(TmpU, ChineseConversionDirection.SimplifiedToTraditional)
            ' Lookup tries the name as given, then its traditional form, then its simplified form,
            ' and the first hit wins; Array.IndexOf compares by plain string equality, so only
            ' case is folded.
            ResData = Array.IndexOf(NameUpper, TmpU)
            If ResData < 0 Then
                ResData = Array.IndexOf(NameUpper, TmpT)
                If ResData < 0 Then
                    ResData = Array.IndexOf(NameUpper, TmpS)
                    If ResData < 0 Then
                        ' The new id is the current Count; ReUbound grows every array by one slot
                        ' to hold it.
                        ResData = Count
                        ReUbound(CUInt(ResData))
                        Name(ResData) = TmpSingerName
                        NameUpper(ResData) = TmpU
                        Attr(ResData) = New ClassUdbSingerAttrType
                        ' A nonzero TmpAttr wins. Gender and country are packed only when TmpAttr
                        ' is 0 and at least one of them is above 0. For example, TmpAttr 0, gender
                        ' 2 and country 5 store (2 << 13) Or 5 = 16389.
                        If TmpAttr = 0 AndAlso _
                            (0 < TmpGender OrElse 0 < TmpCountry) Then
                            '有指定性別與地區
                            '沒有值則使用TmpAttr的值
                            '都為空則全為0
                            Attr(ResData).SetAttr(TmpGender, TmpCountry)
                        Else
                            '使用TmpAttr
                            Attr(ResData).AttrValue = TmpAttr
                        End If
                        ' When no pinyin is given, it is generated from the uppercase name by
                        ' MyPinYin.GetPinyinQuick when TmpPinyinIsCn is True, or by
                        ' GetPinyinTwQuick otherwise.
                        If TmpPinyin = "" Then
                            If TmpPinyinIsCn Then
                                TmpPinyin = MyPinYin.GetPinyinQuick(TmpU)
                            Else
                                TmpPinyin = MyPinYin.GetPinyinTwQuick(TmpU)
                            End If
                        End If
                        ' Passed-in and generated pinyin are both cut to SingerNamePinyinMaxLen
                        ' characters.
                        If TmpPinyin.Length > UdbBase.SingerNamePinyinMaxLen Then
                            TmpPinyin = TmpPinyin.Substring(0, UdbBase.SingerNamePinyinMaxLen)
                        End If
                        PinYinTw(ResData) = TmpPinyin
                        ' Address stays 0 until ToUdbBytes lays the singer out.
                        Address(ResData) = 0
                    End If
                End If
            End If
        End If
        Return ResData
    End Function

    ''' <summary>
    ''' Uses the same normalising and three-step lookup as CheckAndAddSinger but never adds; returns
    ''' -1 for a blank or unknown name.
    ''' </summary>
    Public Function IndexOf(ByVal TmpSingerName As String) As Integer
        Dim ResData As Integer = -1
        Dim TmpS, TmpT, TmpU As String
        TmpSingerName = TmpSingerName.Trim
        If Not TmpSingerName = "" Then
            If TmpSingerName.Length > UdbBase.SingerNameMaxLen Then
                TmpSingerName = TmpSingerName.Substring(0, UdbBase.SingerNameMaxLen)
            End If
            TmpU = TmpSingerName.ToUpper
            TmpS = ChineseConverter.Convert(TmpU, ChineseConversionDirection.TraditionalToSimplified)
            TmpT = ChineseConverter.Convert(TmpU, ChineseConversionDirection.SimplifiedToTraditional)
            ResData = Array.IndexOf(NameUpper, TmpU)
            If ResData < 0 Then
                ResData = Array.IndexOf(NameUpper, TmpT)
                If ResData < 0 Then ResData = Array.IndexOf(NameUpper, TmpS)
            End If
        End If
        Return ResData
    End Function

    ''' <summary>
    ''' Appends a singer without looking for an existing one, so calling it twice with one name
    ''' yields two ids; returns the new id, or -1 for a blank name. Unlike CheckAndAddSinger, it
    ''' generates the pinyin from the trimmed name in its original case, and TmpAttr is an Integer
    ''' that CUShort narrows, raising OverflowException for values outside 0 to 65535.
    ''' </summary>
    Public Function AddSinger(ByVal TmpSingerName As String _
                              , ByVal TmpPinyinIsCn As Boolean _
                              , Optional ByVal TmpPinyin As String = "" _
                              , Optional ByVal TmpAttr As Integer = 0 _
                              , Optional ByVal TmpGender As UInt16 = 0 _
                              , Optional ByVal TmpCountry As UInt16 = 0 _
                              ) As Integer
        Dim ResData As Integer = -1
        TmpSingerName = TmpSingerName.Trim
        If Not TmpSingerName = "" Then
            If TmpSingerName.Length > UdbBase.SingerNameMaxLen Then
                TmpSingerName = TmpSingerName.Substring(0, UdbBase.SingerNameMaxLen)
            End If
            ResData = Count
            ReUbound(CUInt(ResData))
            Name(ResData) = TmpSingerName
            NameUpper(ResData) = TmpSingerName.ToUpper
            Attr(ResData) = New ClassUdbSingerAttrType
            If TmpAttr = 0 AndAlso _
                (0 < TmpGender OrElse 0 < TmpCountry) Then
                '有指定性別與地區
                '沒有值則使用TmpAttr的值
                '都為空則全為0
                Attr(ResData).SetAttr(TmpGender, TmpCountry)
            Else
                '使用TmpAttr
                Attr(ResData).AttrValue = CUShort(TmpAttr)
            End If
            If TmpPinyin = "" Then
                If TmpPinyinIsCn Then
                    TmpPinyin = MyPinYin.GetPinyinQuick(TmpSingerName)
                Else
                    TmpPinyin = MyPinYin.GetPinyinTwQuick(TmpSingerName)
                End If
            End If
            If TmpPinyin.Length > UdbBase.SingerNamePinyinMaxLen Then
                TmpPinyin = TmpPinyin.Substring(0, UdbBase.SingerNamePinyinMaxLen)
            End If
            PinYinTw(ResData) = TmpPinyin
            Address(ResData) = 0
        End If
        Return ResData
    End Function
#End Region

#Region " Sum SongCount "

    ''' <summary>
    ''' Recounts SongCount from scratch. The ReDim gives a zeroed array sized to Count; then each
    ''' row's Singer1 and Singer2 values are taken as singer ids, and every id of 0 or more gets one
    ''' count. For example, a row with Singer1 4 and Singer2 -1 adds one to SongCount(4), while a
    ''' row naming id 4 in both columns adds two. With Count 0, SongCount is left untouched.
    ''' </summary>
    Public Sub SumSongCount(ByRef TmpJkDataView As JkDataView.JkDataView)

        If Count > 0 Then
            ReDim SongCount(Count - 1)

            '歌手
            Dim Singer() As Object = TmpJkDataView.DataItem.SourceItem(ClassColumnIndex.ColumnIndexType.Singer1Index).Data
            Dim Singer2() As Object = TmpJkDataView.DataItem.SourceItem(ClassColumnIndex.ColumnIndexType.Singer2Index).Data

            Dim I As Integer
            Dim TmpValue As Integer
            If Not IsNothing(Singer) Then
                If Singer.Length > 0 Then
                    Dim J As Integer = Singer.Length - 1
                    For I = 0 To J
                        TmpValue = CInt(Singer(I))
                        If TmpValue > -1 Then SongCount(TmpValue) += 1
                        ' Singer2 is read at the same row index as Singer, so one pass covers both
                        ' columns.
                        TmpValue = CInt(Singer2(I))
                        If TmpValue > -1 Then SongCount(TmpValue) += 1
                    Next
                End If
            End If
        End If
    End Sub

#End Region

#Region " ToUdbBytes "

    ''' <summary>
    ''' Builds the block for all Count singers: a 6-byte header holding the sign and the total
    ''' length, then one record per singer in the chosen order. Each record holds the pinyin in
    ''' UTF-16 in a fixed slot of MaxLen + 2 bytes, then the 2-byte attribute, then the name in
    ''' UTF-16 followed by a 2-byte zero.
    ''' </summary>
    Public Overloads Function ToUdbBytes(ByVal TmpSortType As ClassUdbBase.EnumOutPutSortType _
                              , ByVal ChangePinyin As Boolean) As Byte()
        Dim HeadLen As Integer = 6
        Dim AttrLen As Integer = 2
        ' MaxLen is the pinyin byte budget: one character fewer than the pinyin limit, counted in
        ' 2-byte UTF-16 units, so a slot of MaxLen + 2 bytes always ends in at least one zero
        ' character. If SingerNamePinyinMaxLen were 10, MaxLen would be 18 and the slot 20 bytes.
        Dim MaxLen As Integer = UdbBase.SingerNamePinyinMaxLen - 1
        MaxLen *= 2
        ' ItemMaxLen is the name length limit in UTF-16 bytes; it is used only to size the buffer.
        Dim ItemMaxLen As Integer = UdbBase.SingerNameMaxLen
        ItemMaxLen *= 2

        '#Item的區塊大小
        'Item區的固定大小
        'TotalPinyinLen + 2 + TotalAttrLen  + TotalStringLen + 2
        Dim TotalLen As Integer = 5
        Dim Length As Integer

        Dim ResData() As Byte
        If Count > 0 Then
            ' The buffer is sized from the length limits rather than the actual text, then trimmed
            ' at the end; with no singers TotalLen stays 5 and ReDim gives 6 bytes, exactly the
            ' header.
            TotalLen = (MaxLen + ItemMaxLen + AttrLen + 2) * Count + HeadLen
        End If

        ReDim ResData(TotalLen)

        '#Sign
        Dim SignBytes() As Byte = System.Text.Encoding.Default.GetBytes("SI")
        ResData(0) = SignBytes(0)
        ResData(1) = SignBytes(1)
        '#ItemStartAddress
        Dim ItemAddress As Integer
        Dim I, J As Integer
        Dim SingerName As String = ""


        J = Count - 1
        ' Records start right after the 6-byte header; ItemAddress is the write position and,
        ' after the loop, the total length.
        ItemAddress = 6


        If J >= 0 Then
            'SingeCount>0
            Dim SortID() As Integer
            ReDim SortID(J)
            '計算出SortID
            For I = 0 To J
                ' SortID starts as the identity order 0 to Count-1 and is permuted by the sort, so
                ' the singer arrays themselves never move and ids stay valid.
                SortID(I) = I
            Next
            If TmpSortType = ClassUdbBase.EnumOutPutSortType.Name Then
                '搜尋資料
                Dim SortNameUpper() As String = NameUpper.Clone
                Array.Sort(SortNameUpper, SortID)
            ElseIf TmpSortType = ClassUdbBase.EnumOutPutSortType.PinYin Then
                ' For pinyin order, the JkDataView sorter gets copies of the pinyin and the
                ' uppercase names along with SortID, in TW_Stroke mode; any other sort type leaves
                ' the ids in insertion order.
                Dim SortName() As String = PinYinTw.Clone
                Dim SortNameUpper() As String = NameUpper.Clone

                Dim Tmp As New JkDataView.ClassSortType
                Tmp.Sort2Mode = JkDataView.ClassSortType.SortModeEnum.Add
                Tmp.SortMode = JkDataView.ClassSortType.SortModeEnum.Add
                Tmp.Type = JkDataView.ClassSortType.TypeEnum.TW_Stroke
                Tmp.Sort2(SortName, SortNameUpper, SortID)
            End If
            Dim TmpID As Integer
            Dim ByteTmp() As Byte
            For I = 0 To J
                TmpID = SortID(I)
                ' Recording the offset before writing makes Address point at the start of the
                ' record, which is its pinyin slot.
                Address(TmpID) = CUInt(ItemAddress)
                '處理Pinyin
                SingerName = PinYinTw(TmpID).Trim()

                ' ChangePinyin converts the stored pinyin with MyPinYin.Tw2PinYin for the output
                ' only; PinYinTw keeps its value.
                If ChangePinyin Then
                    SingerName = MyPinYin.Tw2PinYin(SingerName)
                End If
                If SingerName.Length > UdbBase.SingerNamePinyinMaxLen Then
                    SingerName = SingerName.Substring(0, UdbBase.SingerNamePinyinMaxLen)
                End If
                ' Both the character cut and the byte cap apply: a pinyin of exactly
                ' SingerNamePinyinMaxLen characters has its last character dropped by the MaxLen
                ' cap.
                ByteTmp = System.Text.Encoding.Unicode.GetBytes(SingerName)
                Length = ByteTmp.Length
                If Length > MaxLen Then
                    Length = MaxLen
                End If
                ' Bytes not copied stay zero from the fresh buffer, which pads the slot and
                ' terminates the pinyin; ItemAddress then advances by the full slot whatever the
                ' pinyin's length.
                Array.Copy(ByteTmp, 0, ResData, ItemAddress, Length)
                ItemAddress += (MaxLen + 2)
                '設定屬性
                ByteTmp = System.BitConverter.GetBytes(Attr(TmpID).AttrValue)
                Length = ByteTmp.Length
                If Length > AttrLen Then
                    Length = AttrLen
                End If
                Array.Copy(ByteTmp, 0, ResData, ItemAddress, Length)
                ItemAddress += AttrLen
                '複製字串
                SingerName = Name(TmpID).Trim()
                ByteTmp = System.Text.Encoding.Unicode.GetBytes(SingerName)
                Length = ByteTmp.Length

                Array.Copy(ByteTmp, 0, ResData, ItemAddress, Length)
                '2為字尾
                Length += 2
                ItemAddress += Length

            Next

        End If

        '複製數字
        Dim B() As Byte

        ' Header bytes 2 to 5 receive the total length as an Int32 from BitConverter, then the
        ' buffer is cut to exactly that many bytes. For example, one singer with a 3-character
        ' name and the 20-byte slot above gives 6 + 20 + 2 + 8 = 36.
        B = BitConverter.GetBytes(ItemAddress)
        ResData(2) = B(0)
        ResData(3) = B(1)
        ResData(4) = B(2)
        ResData(5) = B(3)
        ReDim Preserve ResData(ItemAddress - 1)

        Return ResData

    End Function

    ''' <summary>
    ''' Uses the same layout, but first recounts songs with SumSongCount and writes only singers
    ''' whose SongCount is above 0. Skipped singers get no record, and their Address keeps whatever
    ''' it held before. The buffer is still sized for all Count singers and trimmed afterward.
    ''' </summary>
    Public Overloads Function ToUdbBytes(ByRef TmpJKdataView As JkDataView.JkDataView _
                              , ByVal TmpSortType As ClassUdbBase.EnumOutPutSortType _
                              , ByVal ChangePinyin As Boolean) As Byte()

        ' SongCount is rebuilt here, so counts from any earlier call are replaced before the
        ' filter below reads them.
        SumSongCount(TmpJKdataView)


        Dim HeadLen As Integer = 6
        Dim AttrLen As Integer = 2
        Dim MaxLen As Integer = UdbBase.SingerNamePinyinMaxLen - 1
        MaxLen *= 2
        Dim ItemMaxLen As Integer = UdbBase.SingerNameMaxLen
        ItemMaxLen *= 2

        '#Item的區塊大小
        'Item區的固定大小
        'TotalPinyinLen + 2 + TotalAttrLen  + TotalStringLen + 2
        Dim TotalLen As Integer = 5
        Dim Length As Integer

        Dim ResData() As Byte
        Dim SingerCount As Integer = 0
        Dim I, J As Integer
        J = Count - 1
        SingerCount = Count
        If SingerCount > 0 Then
            TotalLen = (MaxLen + ItemMaxLen + AttrLen + 2) * SingerCount + HeadLen
        End If

        ReDim ResData(TotalLen)

        '#Sign
        Dim SignBytes() As Byte = System.Text.Encoding.Default.GetBytes("SI")
        ResData(0) = SignBytes(0)
        ResData(1) = SignBytes(1)
        '#ItemStartAddress
        Dim ItemAddress As Integer
        Dim SingerName As String = ""


        J = Count - 1
        ItemAddress = 6


        If J >= 0 Then
            'SingeCount>0
            Dim SortID() As Integer
            ReDim SortID(J)
            '計算出SortID
            For I = 0 To J
                If SongCount(I) > 0 Then
                    SingerCount += 1
                End If
                SortID(I) = I
            Next
            If TmpSortType = ClassUdbBase.EnumOutPutSortType.Name Then
                '搜尋資料
                Dim SortNameUpper() As String = NameUpper.Clone
                Array.Sort(SortNameUpper, SortID)
            ElseIf TmpSortType = ClassUdbBase.EnumOutPutSortType.PinYin Then
                Dim SortName() As String = PinYinTw.Clone
                Dim SortNameUpper() As String = NameUpper.Clone

                Dim Tmp As New JkDataView.ClassSortType
                Tmp.Sort2Mode = JkDataView.ClassSortType.SortModeEnum.Add
                Tmp.SortMode = JkDataView.ClassSortType.SortModeEnum.Add
                Tmp.Type = JkDataView.ClassSortType.TypeEnum.TW_Stroke
                Tmp.Sort2(SortName, SortNameUpper, SortID)
            End If
            Dim TmpID As Integer
            Dim ByteTmp() As Byte
            For I = 0 To J
                TmpID = SortID(I)
                ' The sort still covers every id and the filter only removes ids, so the records
                ' that are written keep the chosen order.
                If SongCount(TmpID) > 0 Then
                    ' Only singers that are written get a new offset.
                    Address(TmpID) = CUInt(ItemAddress)
                    '處理Pinyin
                    SingerName = PinYinTw(TmpID).Trim()

                    If ChangePinyin Then
                        SingerName = MyPinYin.Tw2PinYin(SingerName)
                    End If
                    If SingerName.Length > UdbBase.SingerNamePinyinMaxLen Then
                        SingerName = SingerName.Substring(0, UdbBase.SingerNamePinyinMaxLen)
                    End If
                    ByteTmp = System.Text.Encoding.Unicode.GetBytes(SingerName)
                    Length = ByteTmp.Length
                    If Length > MaxLen Then
                        Length = MaxLen
                    End If
                    Array.Copy(ByteTmp, 0, ResData, ItemAddress, Length)
                    ItemAddress += (MaxLen + 2)
                    '設定屬性
                    ByteTmp = System.BitConverter.GetBytes(Attr(TmpID).AttrValue)
                    Length = ByteTmp.Length
                    If Length > AttrLen Then
                        Length = AttrLen
                    End If
                    Array.Copy(ByteTmp, 0, ResData, ItemAddress, Length)
                    ItemAddress += AttrLen
                    '複製字串
                    SingerName = Name(TmpID).Trim()
                    ByteTmp = System.Text.Encoding.Unicode.GetBytes(SingerName)
                    Length = ByteTmp.Length

                    Array.Copy(ByteTmp, 0, ResData, ItemAddress, Length)
                    '2為字尾
                    Length += 2
                    ItemAddress += Length
                End If
            Next

        End If

        '複製數字
        Dim B() As Byte

        B = BitConverter.GetBytes(ItemAddress)
        ResData(2) = B(0)
        ResData(3) = B(1)
        ResData(4) = B(2)
        ResData(5) = B(3)
        ReDim Preserve ResData(ItemAddress - 1)

        Return ResData

    End Function

#End Region


#End Region

End Class

#Region " ClassUdbSingerAttrType "

''' <summary>
''' One singer's gender and country packed into a single UInt16, with gender in bits 13 to 15 and
''' country in bits 0 to 12. For example, gender 1 and country 5 give 8192 + 5 = 8197.
''' </summary>
Public Class ClassUdbSingerAttrType

    Public AttrValue As UInt16 = 0
    ''' <summary>
    ''' The shift of 13 and the mask 8191 (thirteen one-bits) set the split;
    ''' ClassUdbSingerAttrTypeBase uses the same pair, so packed values move between the two classes
    ''' unchanged.
    ''' </summary>
    Private GenderDisplacement As Integer = 13
    Private CountryAndValue As Integer = 8191

    ''' <summary>
    ''' Gender is the top three bits, so its value runs from 0 to 7.
    ''' </summary>
    Public Property GenderValue() As UInt16
        Get
            Return CUShort(AttrValue >> GenderDisplacement)
        End Get

        Set(ByVal Value As UInt16)
            ' Keeps the country bits and replaces the gender. The shift is done in UInt16, so a
            ' gender above 7 loses its high bits; for example, 9 is stored as 1.
            Dim TmpValue As UInt16 = Value
            AttrValue = CUShort(AttrValue And CountryAndValue)
            TmpValue <<= GenderDisplacement
            AttrValue = CUShort(TmpValue Or AttrValue)
        End Set
    End Property


    ''' <summary>
    ''' Country is the low 13 bits, so its value runs from 0 to 8191.
    ''' </summary>
    Public Property CountryValue() As UInt16
        Get
            Return CUShort(AttrValue And CountryAndValue)
        End Get

        Set(ByVal Value As UInt16)
            Dim TmpValue As UInt16 = Value
            ' Shifting right and then left by 13 clears the country bits while keeping the gender,
            ' before the new country is ORed in.
            AttrValue = CUShort(AttrValue >> GenderDisplacement)
            AttrValue = CUShort(AttrValue << GenderDisplacement)
            AttrValue = CUShort(TmpValue Or AttrValue)
        End Set
    End Property

    ''' <summary>
    ''' Replaces both fields at once. The country is masked to 13 bits, so 8197 keeps only 5, and
    ''' the gender is truncated by the UInt16 shift as in GenderValue.
    ''' </summary>
    Public Sub SetAttr(ByVal TmpGender As UInt16 _
                       , ByVal TmpCountry As UInt16)
        TmpCountry = CUShort(TmpCountry And CountryAndValue)
        TmpGender <<= GenderDisplacement
        AttrValue = CUShort(TmpCountry Or TmpGender)
    End Sub

End Class

#End Region

''' <summary>
''' Holds a packed attribute like ClassUdbSingerAttrType plus name tables, converting between gender
''' or country ids, their positions in the tables and their display texts. Genders come from the
''' private GenderType enum; countries are loaded from the text file set through CountryIdFilePath.
''' Setters that take an id or an index fall back to 0 when it is not in the table.
''' </summary>
Public Class ClassUdbSingerAttrTypeBase
    ''' <summary>
    ''' The values look like flags but are stored as whole 3-bit values: a combination such as 3 is
    ''' not in the table, and the GenderValue setter turns it into 0. The largest value, 4, becomes
    ''' 32768 once shifted.
    ''' </summary>
    Private Enum GenderType As Integer
        '0為HasNotChosen，元件這設定
        HasNotChosen = 0

        MaleSinger = 1
        FemaleSinger = 2
        ChoirSinger = 4
    End Enum

    ''' <summary>
    ''' Packed value that the property setters edit; GetGenderShowText, GetCountryText and the index
    ''' getters read it back.
    ''' </summary>
    Public AttrValue As UInt16 = 0
    Private GenderDisplacement As Integer = 13
    Private CountryAndValue As Integer = 8191

#Region " Gender "

    ''' <summary>
    ''' GenderText, GenderShowText and GenderId are parallel, so index i names and numbers the same
    ''' gender. GenderShowText is public so callers can replace the display labels without changing
    ''' the internal names.
    ''' </summary>
    Private GenderText() As String = New String() {}
    Public GenderShowText() As String = New String() {}
    Private GenderId() As Integer = New Integer() {}
    Private _GenderCount As Integer = 0

    ''' <summary>
    ''' Enum.GetNames and Enum.GetValues both list members in ascending value order, which keeps the
    ''' three arrays aligned: indexes 0 to 3 hold values 0, 1, 2 and 4. Cloning makes GenderShowText
    ''' a separate array, so relabelling it leaves GenderText intact.
    ''' </summary>
    Sub New()
        GenderText = System.Enum.GetNames(GetType(GenderType))
        GenderShowText = GenderText.Clone
        GenderId = DirectCast(System.Enum.GetValues(GetType(GenderType)), Integer())
        _GenderCount = GenderId.Length
    End Sub
    ''' <summary>
    ''' Get GenderCount
    ''' </summary>
    Public ReadOnly Property GenderCount() As Integer
        Get
            Return _GenderCount
        End Get
    End Property

    ''' <summary>
    '''取得所有內定Gender的名稱
    ''' </summary>
    Public Function GetGenderTexts() As String()
        ' Returns the array itself, not a copy, so any change the caller makes alters this table;
        ' GetGenderShowTexts, GetGenderIds, GetCountryTexts and GetCountryIds behave the same way.
        Return GenderText
    End Function

    ''' <summary>
    '''取得所有Gender的顯示名稱
    ''' </summary>
    Public Function GetGenderShowTexts() As String()
        Return GenderShowText
    End Function

    ''' <summary>
    '''取得現在的Gender的名稱
    ''' </summary>
    Public Function GetGenderShowText() As String
        ' Reads the gender bits of AttrValue and returns their display text, or an empty string
        ' when the bits are not an enum value, such as 3 or 5.
        Dim ResData As String = ""
        Dim TmpValue As UInt16 = CUShort(AttrValue >> GenderDisplacement)
        Dim TmpIndex As Integer
        TmpIndex = Array.IndexOf(GenderId, CInt(TmpValue))
        If TmpIndex > -1 Then
            ResData = GenderShowText(TmpIndex)
        End If
        Return ResData
    End Function

    ''' <summary>
    '''取得指定Index的Gender名稱
    ''' </summary>
    Public Function GetGenderShowText(ByVal TmpIndex As Integer) As String
        Dim ResData As String = ""
        ' An index outside 0 to GenderCount-1 yields an empty string.
        If 0 <= TmpIndex AndAlso TmpIndex < _GenderCount Then
            ResData = GenderShowText(TmpIndex)
        End If
        Return ResData
    End Function


    ''' <summary>
    '''取得所有內定Gender的IDs
    ''' </summary>
    Public Function GetGenderIds() As Integer()
        Return GenderId
    End Function

    ''' <summary>
    ''' Get/Set GenderValue
    ''' </summary>
    Public Property GenderValue() As Integer
        Get
            Return CUShort(AttrValue >> GenderDisplacement)
        End Get

        Set(ByVal Value As Integer)
            ' CUShort raises OverflowException for a negative value or one above 65535; any other
            ' value not in GenderId is stored as 0, HasNotChosen. For example, 4 puts 32768 in the
            ' top bits, while 3 stores 0.
            Dim TmpValue As UInt16 = CUShort(Value)
            Dim TmpIndex As Integer
            '檢查有沒有這個值
            TmpIndex = Array.IndexOf(GenderId, CInt(TmpValue))
            If TmpIndex < 0 Then
                TmpValue = 0
            End If
            AttrValue = CUShort(AttrValue And CountryAndValue)
            TmpValue <<= GenderDisplacement
            AttrValue = CUShort(TmpValue Or AttrValue)
        End Set
    End Property
    ''' <summary>
    ''' 取得Index的GenderID
    ''' </summary>
    Public Function GetGenderID(ByVal TmpIndex As Integer) As Integer
        ' An out-of-range index returns 0, the same value as HasNotChosen.
        Dim ResData As Integer = 0
        If 0 <= TmpIndex AndAlso TmpIndex < _GenderCount Then
            ResData = GenderId(TmpIndex)
        End If
        Return ResData
    End Function
    ''' <summary>
    ''' Get/Set GenderIndex
    ''' </summary>
    Public Property GenderIndex() As Integer
        Get
            ' Gives the current gender's index in the tables, or -1 when the gender bits hold a
            ' value not in GenderType. For example, AttrValue 32768 gives gender 4 and index 3.
            Dim TmpValue As Integer = CUShort(AttrValue >> GenderDisplacement)
            Dim TmpIndex As Integer
            '檢查有沒有這個值
            TmpIndex = Array.IndexOf(GenderId, TmpValue)
            Return TmpIndex
        End Get
        Set(ByVal Value As Integer)
            ' An index outside the table sets gender 0. The shift is done in Integer and CUShort
            ' narrows the result, which fits because the largest id, 4, becomes 32768.
            Dim TmpIndex As Integer = Value
            Dim TmpValue As Integer = 0
            If 0 <= TmpIndex AndAlso TmpIndex < _GenderCount Then
                TmpValue = GenderId(TmpIndex)
            End If
            AttrValue = CUShort(AttrValue And CountryAndValue)
            TmpValue <<= GenderDisplacement
            AttrValue = CUShort(TmpValue Or AttrValue)
        End Set
    End Property

    ''' <summary>
    ''' 取得某一個Gender的Index
    ''' </summary>
    Public Function GetGenderIndex(ByVal TmpAttrValue As UInt16) As Integer
        ' Same lookup as the GenderIndex getter, but on a packed value passed in, leaving
        ' AttrValue alone; returns -1 when not found.
        Dim ResData As Integer = 0
        Dim TmpValue As Integer = CUShort(TmpAttrValue >> GenderDisplacement)
        ResData = Array.IndexOf(GenderId, TmpValue)

        Return ResData
    End Function

#End Region

#Region " Country "

    ''' <summary>
    ''' CountryText and CountryID are parallel and are filled only by LoadCountryId; they stay empty
    ''' until a file is loaded.
    ''' </summary>
    Private CountryText() As String = New String() {}
    Private CountryID() As UInt16 = New UInt16() {}
    Private _CountryCount As Integer = 0
    Private _CountryIdFilePath As String = ""

    ''' <summary>
    ''' Get CountryCount
    ''' </summary>
    Public ReadOnly Property CountryCount() As Integer
        Get
            Return _CountryCount
        End Get
    End Property
    ''' <summary>
    ''' 設定Country and ID
    ''' </summary>

    Public Property CountryIdFilePath() As String
        Get
            Return _CountryIdFilePath
        End Get
        Set(ByVal Value As String)
            ' A blank path is ignored, keeping the previous path and tables; any other value is
            ' stored and the tables are reloaded at once, even when the path is unchanged.
            Dim A As String = Value.Trim
            If Not A = "" Then
                _CountryIdFilePath = A
                LoadCountryId()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clears the country tables, then reads the file as UTF-16 text with one "ID=name" entry per
    ''' line. A line is kept only if its ID part is nonblank, does not start with "/", parses as
    ''' UInt16 and is at most 8191, and its name after the first "=" is nonblank; text after a
    ''' second "=" is dropped. Kept entries are packed to the front in file order, so lines "/x=y",
    ''' "3=A" and "9000=B" keep only id 3.
    ''' </summary>
    Private Sub LoadCountryId()
        Dim MyFile As New IO.FileInfo(_CountryIdFilePath)
        CountryText = New String() {}
        CountryID = New UInt16() {}
        _CountryCount = 0
        Dim I, J As Integer
        Dim TmpIntID As UInt16
        Dim Index As Integer
        ' A missing file, or one of at most 1 byte, leaves both tables empty and CountryCount at
        ' 0.
        If MyFile.Exists Then
            If MyFile.Length > 1 Then
                '"ID=名稱"
                Dim MyReader As New IO.StreamReader(_CountryIdFilePath, System.Text.Encoding.Unicode)
                Dim DataAllText As String = MyReader.ReadToEnd.Trim
                Dim Data() As String
                Dim TmpData() As String
                Dim TmpStr2, TmpStr As String
                MyReader.Close()
                ' Only CRLF separates lines, so a file with bare LF line ends reads as a single
                ' line.
                Data = Split(DataAllText, vbCrLf)
                TmpStr2 = ""
                J = Data.Length - 1
                ReDim CountryText(J)
                ReDim CountryID(J)
                Index = -1

                For I = 0 To J
                    TmpStr = Data(I).Trim
                    TmpData = TmpStr.Split("="c)
                    TmpData(0) = TmpData(0).Trim
                    If Not TmpData(0) = "" AndAlso 1 < TmpData.Length Then
                        If Not TmpData(0).Substring(0, 1) = "/" Then
                            If UInt16.TryParse(TmpData(0), TmpIntID) Then

                                TmpIntID = Convert.ToUInt16(TmpData(0))
                                TmpStr2 = TmpData(1).Trim
                                ' The limit of 8191 keeps every loaded id inside the 13 country
                                ' bits. A repeated id is stored again, and lookups by id find only
                                ' its first entry.
                                If TmpIntID <= CountryAndValue AndAlso Not TmpStr2 = "" Then
                                    Index += 1
                                    CountryText(Index) = TmpStr2
                                    CountryID(Index) = TmpIntID
                                End If


                            End If
                        End If
                    End If
                Next

                If 0 <= Index Then
                    ReDim Preserve CountryText(Index)
                    ReDim Preserve CountryID(Index)
                    _CountryCount = Index + 1
                Else
                    ' ReDim to upper bound -1 yields zero-length arrays, so a file with no valid
                    ' line ends with empty tables rather than the presized ones.
                    ReDim CountryText(-1)
                    ReDim CountryID(-1)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    '''取得所有內定Country的名稱
    ''' </summary>
    Public Function GetCountryTexts() As String()
        Return CountryText
    End Function

    ''' <summary>
    '''取得現在的Country的名稱
    ''' </summary>
    Public Function GetCountryText() As String
        Dim ResData As String = ""
        ' Returns the country text for the low 13 bits, or an empty string when that id is not in
        ' the loaded table; this includes id 0 unless the file defines it.
        Dim TmpValue As UInt16 = CUShort(AttrValue And CountryAndValue)
        Dim TmpIndex As Integer
        TmpIndex = Array.IndexOf(CountryID, TmpValue)
        If TmpIndex > -1 Then
            ResData = CountryText(TmpIndex)
        End If
        Return ResData
    End Function

    ''' <summary>
    '''取得指定Index的Country名稱
    ''' </summary>
    Public Function GetCountryText(ByVal TmpIndex As Integer) As String
        Dim ResData As String = ""
        If 0 <= TmpIndex AndAlso TmpIndex < _CountryCount Then
            ResData = CountryText(TmpIndex)
        End If
        Return ResData
    End Function
    ''' <summary>
    '''取得所有內定Country的IDs
    ''' </summary>
    Public Function GetCountryIds() As UInt16()
        Return CountryID
    End Function

    ''' <summary>
    ''' Get/Set Country
    ''' </summary>
    Public Property CountryValue() As UInt16
        Get
            Return CUShort(AttrValue And CountryAndValue)
        End Get

        Set(ByVal Value As UInt16)
            ' An id not in the loaded table is stored as 0, so with no file loaded every country
            ' set here becomes 0; the right-then-left shift keeps the gender bits.
            Dim TmpValue As UInt16 = Value
            Dim TmpIndex As Integer
            '檢查有沒有這個值
            TmpIndex = Array.IndexOf(CountryID, TmpValue)
            If TmpIndex < 0 Then
                TmpValue = 0
            End If
            AttrValue = CUShort(AttrValue >> GenderDisplacement)
            AttrValue = CUShort(AttrValue << GenderDisplacement)
            AttrValue = CUShort(TmpValue Or AttrValue)
        End Set
    End Property
    ''' <summary>
    ''' 取得Index的Country ID
    ''' </summary>
    Public Function GetCountryID(ByVal TmpIndex As Integer) As UInt16
        ' An out-of-range index returns 0.
        Dim ResData As UInt16 = 0
        If 0 <= TmpIndex AndAlso TmpIndex < _CountryCount Then
            ResData = CountryID(TmpIndex)
        End If
        Return ResData
    End Function

    ''' <summary>
    ''' Get/Set CountryIndex
    ''' </summary>
    Public Property CountryIndex() As Integer
        Get
            ' Returns -1 when the country bits are not a loaded id.
            Dim TmpValue As UInt16 = CUShort(AttrValue And CountryAndValue)
            Dim TmpIndex As Integer
            '檢查有沒有這個值
            TmpIndex = Array.IndexOf(CountryID, TmpValue)
            Return TmpIndex
        End Get
        Set(ByVal Value As Integer)
            ' An index outside 0 to CountryCount-1 sets country 0.
            Dim TmpIndex As Integer = Value
            Dim TmpValue As UInt16 = 0
            If 0 <= TmpIndex AndAlso TmpIndex < _CountryCount Then
                TmpValue = CountryID(TmpIndex)
            End If
            AttrValue = CUShort(AttrValue >> GenderDisplacement)
            AttrValue = CUShort(AttrValue << GenderDisplacement)
            AttrValue = CUShort(TmpValue Or AttrValue)
        End Set
    End Property

    ''' <summary>
    ''' 取得某一個國家的Index
    ''' </summary>
    Public Function GetCountryIndex(ByVal TmpAttrValue As UInt16) As Integer
        ' Looks up a packed value passed in without touching AttrValue; -1 means not found.
        Dim ResData As Integer = 0
        Dim TmpValue As UInt16 = CUShort(TmpAttrValue And CountryAndValue)
        ResData = Array.IndexOf(CountryID, TmpValue)

        Return ResData
    End Function

#End Region

#Region " SetAttrValue "

    ''' <summary>
    ''' Sets both fields without checking the tables, unlike the GenderValue and CountryValue
    ''' setters; the country is masked to 13 bits, and the gender is shifted in UInt16, so values
    ''' above 7 lose their high bits.
    ''' </summary>
    Public Sub SetAttrValue(ByVal TmpGender As UInt16 _
                            , ByVal TmpCountry As UInt16)
        TmpCountry = CUShort(TmpCountry And CountryAndValue)
        TmpGender <<= GenderDisplacement
        AttrValue = CUShort(TmpCountry Or TmpGender)
    End Sub

    ''' <summary>
    ''' Packs without storing. Gender is an Integer here, so its shift is not cut to 16 bits, and a
    ''' gender of 8 or more gives a value above 65535, on which CUShort raises OverflowException.
    ''' For example, gender 2 and country 5 return 16389.
    ''' </summary>
    Public Function GetAttrValue(ByVal TmpGender As Integer _
                            , ByVal TmpCountry As UInt16) As UInt16
        Dim ResData As Integer = 0
        TmpCountry = CUShort(TmpCountry And CountryAndValue)
        TmpGender <<= GenderDisplacement
        ResData = TmpCountry Or TmpGender
        Return CUShort(ResData)
    End Function

#End Region

End Class
