' Reads a text definition of groups and the parties under each into arrays, and resolves
' user-entered group and party strings, by ID or by any alias, into IDs. Assigning DefinitionPath
' makes ClassGroupPartyFunction parse the file. AnalysisTxt builds one ClassGroupPartyItem per
' group line and attaches the party list of its block, then AnalysisAllText sorts groups by ID and
' flattens every alias into parallel lookup arrays. The lookup methods of ClassGroupParty only
' read those flattened arrays through the public Data field, so Data must be loaded before any
' lookup. Lookups compare trimmed, uppercased input with the uppercase aliases.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Public Class ClassGroupParty

    ''' <summary>
    ''' Replaced as a whole on every DefinitionPath assignment; references taken earlier keep
    ''' pointing at the previous data.
    ''' </summary>
    Public Data As New ClassGroupPartyData
    ''' <summary>
    ''' Kept for the life of this object, so the parse mode left by one load carries into the next,
    ''' because AnalysisTxt never resets AnalysisActMode.
    ''' </summary>
    Private Fun As New ClassGroupPartyFunction

    Private _DefinitionPath As String = ""
    Public Property DefinitionPath() As String
        Get
            Return _DefinitionPath
        End Get
        Set(ByVal value As String)
            ' The path is stored before loading, so if parsing throws, DefinitionPath changes
            ' while Data keeps its old contents.
            _DefinitionPath = value
            ' Loads at once; a missing file gives an empty ClassGroupPartyData, so a bad path
            ' clears whatever was loaded before.
            Data = Fun.LoadDefinition(_DefinitionPath)
        End Set
    End Property

    ''' <summary>
    ''' Resolves a group, then a party within that group, and writes both IDs through the ByRef
    ''' arguments. A result of 0 means not found, so an unknown party still leaves the group ID set.
    ''' Example: with the group line "1=North=N" holding party 2, inputs " n " and "2" give
    ''' TmpGroupId 1 and TmpPartyId 2.
    ''' </summary>
    Public Sub GroupPartyToID(ByVal TmpGroupStr As String, ByVal TmpPartyStr As String, _
                              ByRef TmpGroupId As Integer, ByRef TmpPartyId As Integer)
        TmpGroupId = 0
        TmpPartyId = 0
        ' Uppercased to match ItemAllTexts and SubItemAllTexts, which hold only the uppercase
        ' aliases.
        TmpGroupStr = TmpGroupStr.ToUpper.Trim
        TmpPartyStr = TmpPartyStr.ToUpper.Trim

        Dim TmpGroupIndex As Integer
        TmpGroupIndex = GroupStrToIdIndex(TmpGroupStr)
        If TmpGroupIndex > -1 Then
            ' TmpGroupIndex is a position in the ID-sorted Data.Item, not an ID, so the ID is read
            ' from the item.
            TmpGroupId = Data.Item(TmpGroupIndex).ID
            Dim TmpPartyIndex As Integer
            Dim TmpPartyNumber As Integer
            TmpPartyIndex = -1
            ' Numeric input is looked up as an ID. Negative numbers, decimals, numbers past the
            ' Integer range and non-numeric text are looked up by name among every alias of the
            ' group's parties.
            If IsNumeric(TmpPartyStr) Then
                ' StrConv Narrow turns full-width characters into half-width before
                ' Integer.TryParse parses them.
                TmpPartyStr = StrConv(TmpPartyStr, VbStrConv.Narrow)
                If Not Integer.TryParse(TmpPartyStr, TmpPartyNumber) Then TmpPartyNumber = -1
                If TmpPartyNumber > -1 Then
                    TmpPartyIndex = Array.IndexOf(Data.Item(TmpGroupIndex).SubItemAllIDs, Convert.ToInt32(TmpPartyNumber))
                Else
                    ' Reached when TryParse fails. The narrowed string is what gets compared here,
                    ' while the non-numeric branch compares the text without narrowing.
                    TmpPartyIndex = Array.IndexOf(Data.Item(TmpGroupIndex).SubItemAllTexts, TmpPartyStr)
                End If
            Else
                TmpPartyIndex = Array.IndexOf(Data.Item(TmpGroupIndex).SubItemAllTexts, TmpPartyStr)
            End If
            If TmpPartyIndex > -1 Then
                ' SubItemAllIDs runs parallel to SubItemAllTexts, one entry per alias, so the
                ' matched position gives the party's ID. With duplicate aliases IndexOf returns
                ' the first, which is the earliest party in the file.
                TmpPartyId = Data.Item(TmpGroupIndex).SubItemAllIDs(TmpPartyIndex)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the matched party's ID rather than a position, or -1 when nothing matches or
    ''' TmpGroupIndex is negative. TmpGroupIndex must be a position in Data.Item, as returned by
    ''' GroupStrToIdIndex, and below Data.Item.Length. Matching works as in GroupPartyToID; an empty
    ''' party string is not filtered out and is looked up as text.
    ''' </summary>
    Public Function PartyStrToIndex(ByVal TmpGroupIndex As Integer, _
                                        ByVal TmpPartyStr As String) As Integer
        PartyStrToIndex = -1
        TmpPartyStr = TmpPartyStr.ToUpper.Trim
        If TmpGroupIndex > -1 Then
            Dim TmpPartyIndex As Integer
            Dim TmpPartyID As Integer
            TmpPartyIndex = -1
            If IsNumeric(TmpPartyStr) Then
                TmpPartyStr = StrConv(TmpPartyStr, VbStrConv.Narrow)
                If Not Integer.TryParse(TmpPartyStr, TmpPartyID) Then TmpPartyID = -1
                If TmpPartyID > -1 Then
                    TmpPartyIndex = Array.IndexOf(Data.Item(TmpGroupIndex).SubItemAllIDs, Convert.ToInt32(TmpPartyID))
                Else
                    TmpPartyIndex = Array.IndexOf(Data.Item(TmpGroupIndex).SubItemAllTexts, TmpPartyStr)
                End If
            Else
                TmpPartyIndex = Array.IndexOf(Data.Item(TmpGroupIndex).SubItemAllTexts, TmpPartyStr)
            End If
            If TmpPartyIndex > -1 Then
                PartyStrToIndex = Data.Item(TmpGroupIndex).SubItemAllIDs(TmpPartyIndex)
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the group's position in Data.Item, or -1 for empty or unknown input. A non-negative
    ''' integer is matched against ItemAllIDs, and anything else against the uppercase aliases in
    ''' ItemAllTexts. Example: groups 1 with "NORTH","N" and 2 with "SOUTH" give ItemAllIDs {1,1,2}
    ''' and ItemAllIndexs {0,0,1}, so input "2" matches position 2 and returns 1.
    ''' </summary>
    Public Function GroupStrToIdIndex(ByVal TmpGroupStr As String) As Integer
        GroupStrToIdIndex = -1
        TmpGroupStr = TmpGroupStr.ToUpper.Trim
        If TmpGroupStr <> "" Then
            Dim TmpGroupIndex As Integer
            Dim TmpGroupId As Integer
            TmpGroupIndex = -1
            If IsNumeric(TmpGroupStr) Then
                TmpGroupStr = StrConv(TmpGroupStr, VbStrConv.Narrow)
                If Not Integer.TryParse(TmpGroupStr, TmpGroupId) Then TmpGroupId = -1
                If TmpGroupId > -1 Then
                    TmpGroupIndex = Array.IndexOf(Data.ItemAllIDs, Convert.ToInt32(TmpGroupId))
                Else
                    TmpGroupIndex = Array.IndexOf(Data.ItemAllTexts, TmpGroupStr)
                End If
            Else
                TmpGroupIndex = Array.IndexOf(Data.ItemAllTexts, TmpGroupStr)
            End If
            If TmpGroupIndex > -1 Then
                ' Converts an alias position into the group's position. Duplicate aliases resolve
                ' to the lowest group ID because Item was sorted before the arrays were built.
                GroupStrToIdIndex = Data.ItemAllIndexs(TmpGroupIndex)
            End If
        End If
    End Function
End Class

''' <summary>編組對應資料</summary>
''' <remarks></remarks>
Public Class ClassGroupPartyData
    ''' <summary>項目資料</summary>
    ''' <remarks></remarks>
    Public Item(-1) As ClassGroupPartyItem
    ''' <summary>所有文字</summary>
    ''' <remarks></remarks>
    Public ItemAllTexts(-1) As String
    ''' <summary>所有編號</summary>
    ''' <remarks></remarks>
    Public ItemAllIDs(-1) As Integer
    ''' <summary>所有數值</summary>
    ''' <remarks></remarks>
    Public ItemAllIndexs(-1) As Integer
    ''' <summary>項目所有第一個文字</summary>
    ''' <remarks></remarks>
    Public ItemFirstTexts(-1) As String
    ''' <summary>項目所有第一個ID</summary>
    ''' <remarks></remarks>
    Public ItemFirstIds(-1) As Integer
End Class

''' <summary>編組資料項目</summary>
''' <remarks></remarks>
Public Class ClassGroupPartyItem
    Implements IComparable
    ''' <summary>編號</summary>
    ''' <remarks></remarks>
    Public ID As Integer = 0
    ''' <summary>文字</summary>
    ''' <remarks></remarks>
    Public Text As String = ""
    ''' <summary>全部文字</summary>
    ''' <remarks></remarks>
    Public AllTexts(-1) As String
    ''' <summary>全部文字-大寫</summary>
    ''' <remarks></remarks>
    Public AllTextsUpper(-1) As String
    ''' <summary>選項</summary>
    ''' <remarks></remarks>
    Public SubItem(-1) As ClassGroupPartySubItem
    ''' <summary>所有文字</summary>
    ''' <remarks></remarks>
    Public SubItemAllTexts(-1) As String
    ''' <summary>所有編號</summary>
    ''' <remarks></remarks>
    Public SubItemAllIDs(-1) As Integer
    ''' <summary>第一個文字</summary>
    ''' <remarks></remarks>
    Public SubItemFirstTexts(-1) As String
    ''' <summary>第一個編號</summary>
    ''' <remarks></remarks>
    Public SubItemFirstIds(-1) As Integer

    ''' <summary>
    ''' Orders groups by ID for Array.Sort in AnalysisAllText; any object that is not a
    ''' ClassGroupPartyItem falls through and compares as 0.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is ClassGroupPartyItem Then
            Dim v As ClassGroupPartyItem = CType(obj, ClassGroupPartyItem)
            Return Me.ID.CompareTo(v.ID)
        End If
    End Function

End Class

''' <summary>編組資料選項</summary>
''' <remarks></remarks>
Public Class ClassGroupPartySubItem
    ''' <summary>編號</summary>
    ''' <remarks></remarks>
    Public ID As Integer = 0
    ''' <summary>文字</summary>
    ''' <remarks></remarks>
    Public Text As String = ""
    ''' <summary>全部文字</summary>
    ''' <remarks></remarks>
    Public Texts(-1) As String
    ''' <summary>全部文字-大寫</summary>
    ''' <remarks></remarks>
    Public TextsUpper(-1) As String
End Class

''' <summary>編組工具函式</summary>
''' <remarks></remarks>
Public Class ClassGroupPartyFunction
    ''' <summary>分析動作模式</summary>
    ''' <remarks></remarks>
    Private Enum AnalysisActModeType As Integer
        ''' <summary>
        ''' Set by the header lines in AnalysisTxt; while the mode is None, lines containing = are
        ''' ignored.
        ''' </summary>
        None = 0
        GroupId = 1
        PartyId = 2
    End Enum
    ''' <summary>分析動作模式</summary>
    ''' <remarks></remarks>
    Private AnalysisActMode As AnalysisActModeType = AnalysisActModeType.None
    ''' <summary>讀取項目定義</summary>
    ''' <param name="TmpPath">檔案路徑</param>
    ''' <returns>項目資料</returns>
    ''' <remarks></remarks>
    Public Function LoadDefinition(ByVal TmpPath As String) As ClassGroupPartyData
        ' A missing file yields empty data whose arrays all have length 0.
        Dim TmpRtn As New ClassGroupPartyData
        If File.Exists(TmpPath) Then
            Dim TmpText As String
            ' A byte order mark picks the encoding; without one the file is read as UTF-16
            ' little-endian, which is what Encoding.Unicode means.
            Using TmpStreamReader As New StreamReader(TmpPath, Encoding.Unicode, True)
                TmpText = TmpStreamReader.ReadToEnd.Trim
            End Using
            TmpRtn = AnalysisTxt(TmpText)
        End If
        Return TmpRtn
    End Function
    ''' <summary>分析文字
    ''' <para>GroupId:</para>
    ''' <para>*編組ID=編組名稱</para>
    ''' <para>*編組ID=編組名稱=其他同意名稱</para>
    ''' <para>PartyId:</para>
    ''' <para>*編組ID=編組名稱</para>
    ''' <para>*編組ID=編組名稱=其他同意名稱</para>
    ''' </summary>
    ''' <param name="TmpTxt">分析的文字</param>
    ''' <returns>項目資料</returns>
    ''' <remarks></remarks>
    Private Function AnalysisTxt(ByVal TmpTxt As String) As ClassGroupPartyData
        ' Parses definition text into groups and their parties. Lines are split on CRLF only,
        ' trimmed, and skipped when blank or starting with /. A GROUPID: header opens a block of
        ' group lines, and a PARTYID: header switches to that block's party lines. Every group in
        ' the block receives a copy of the same party array. Example: "1=North=N" and "2=South",
        ' followed by PARTYID: and "5=Team A", give groups 1 and 2, each holding party 5.
        Dim TmpRtn As New ClassGroupPartyData
        If TmpTxt <> "" Then
            ' Room for 256 group lines counted over all blocks of the file; a 257th throws
            ' IndexOutOfRangeException.
            ReDim TmpRtn.Item(255)
            '分隔行
            Dim TmpAllLine() As String
            ' A file with bare LF line ends forms a single line, which matches no header.
            TmpAllLine = Split(TmpTxt, vbCrLf)
            Dim TmpTxtLine As String = ""
            Dim TmpItem As ClassGroupPartyItem
            Dim TmpSubItem() As ClassGroupPartySubItem
            ' Room for 256 party lines per block; the array is replaced at each PARTYID: header.
            ReDim TmpSubItem(255)
            ' Positions in TmpRtn.Item of the groups read since the last GROUPID: header; these
            ' receive the block's parties.
            Dim TmpIdList As New List(Of Integer)
            Dim TmpAll() As String
            Dim TmpUpper As String
            Dim TmpMaxLine As Integer = TmpAllLine.Length - 1
            Dim TmpItemIndex As Integer = -1
            Dim TmpSubItemIndex As Integer = -1
            For ii1 As Integer = 0 To TmpMaxLine
                TmpTxtLine = TmpAllLine(ii1).Trim
                If TmpTxtLine <> "" Then
                    If TmpTxtLine.Substring(0, 1) <> "/" Then
                        TmpUpper = TmpTxtLine.ToUpper
                        If TmpUpper = "GROUPID:" Then
                            ' Flushes the previous block's parties before a new block starts. A
                            ' block with groups but no parties leaves those groups with an empty
                            ' SubItem array.
                            If TmpSubItemIndex > -1 AndAlso TmpIdList.Count > 0 Then
                                '存至最後的編組
                                ReDim Preserve TmpSubItem(TmpSubItemIndex)
                                For ii2 As Integer = 0 To TmpIdList.Count - 1
                                    ' Clone copies the array but not the ClassGroupPartySubItem
                                    ' objects, so the groups of one block share the same party
                                    ' instances.
                                    TmpRtn.Item(TmpIdList(ii2)).SubItem = CType(TmpSubItem.Clone, ClassGroupPartySubItem())
                                Next
                            End If
                            TmpSubItemIndex = -1
                            '重設
                            TmpIdList = New List(Of Integer)
                            AnalysisActMode = AnalysisActModeType.GroupId
                        ElseIf TmpUpper = "PARTYID:" Then
                            ' When no group line has come since the last GROUPID: header, this
                            ' header is skipped and the mode stays as it was. A second PARTYID: in
                            ' one block discards the parties read before it.
                            If TmpIdList.Count > 0 Then
                                TmpSubItemIndex = -1
                                '重設
                                AnalysisActMode = AnalysisActModeType.PartyId
                                ReDim TmpSubItem(255)
                            End If
                        ElseIf TmpTxtLine.IndexOf("=") > -1 Then
                            Select Case AnalysisActMode
                                Case AnalysisActModeType.GroupId
                                    'ID=名稱
                                    TmpItemIndex += 1
                                    TmpRtn.Item(TmpItemIndex) = New ClassGroupPartyItem
                                    TmpIdList.Add(TmpItemIndex)
                                    TmpAll = TmpTxtLine.Split("="c)
                                    ' The part before the first = must be an integer, or
                                    ' Convert.ToInt32 throws FormatException.
                                    TmpRtn.Item(TmpItemIndex).ID = Convert.ToInt32(TmpAll(0).Trim)
                                    TmpRtn.Item(TmpItemIndex).Text = TmpAll(1).Trim
                                    ' AllTexts holds the name and every alias after it, so
                                    ' "3=North=N" gives Text "North", AllTexts {"North","N"} and
                                    ' AllTextsUpper {"NORTH","N"}.
                                    ReDim TmpRtn.Item(TmpItemIndex).AllTexts(TmpAll.Length - 2)
                                    ReDim TmpRtn.Item(TmpItemIndex).AllTextsUpper(TmpAll.Length - 2)
                                    For ii2 As Integer = 1 To TmpAll.Length - 1
                                        TmpAll(ii2) = TmpAll(ii2).Trim
                                        TmpRtn.Item(TmpItemIndex).AllTexts(ii2 - 1) = TmpAll(ii2)
                                        TmpRtn.Item(TmpItemIndex).AllTextsUpper(ii2 - 1) = TmpAll(ii2).ToUpper
                                    Next
                                Case AnalysisActModeType.PartyId
                                    TmpSubItemIndex += 1
                                    TmpSubItem(TmpSubItemIndex) = New ClassGroupPartySubItem
                                    TmpAll = TmpTxtLine.Split("="c)
                                    ' Same layout as a group line: Texts keeps the name first,
                                    ' then the aliases.
                                    TmpSubItem(TmpSubItemIndex).ID = Convert.ToInt32(TmpAll(0).Trim)
                                    TmpSubItem(TmpSubItemIndex).Text = TmpAll(1).Trim
                                    ReDim TmpSubItem(TmpSubItemIndex).Texts(TmpAll.Length - 2)
                                    ReDim TmpSubItem(TmpSubItemIndex).TextsUpper(TmpAll.Length - 2)
                                    For ii2 As Integer = 1 To TmpAll.Length - 1
                                        TmpAll(ii2) = TmpAll(ii2).Trim
                                        TmpSubItem(TmpSubItemIndex).Texts(ii2 - 1) = TmpAll(ii2)
                                        TmpSubItem(TmpSubItemIndex).TextsUpper(ii2 - 1) = TmpAll(ii2).ToUpper
                                    Next
                            End Select
                        End If
                    End If
                End If
            Next
            ' Flushes the last block, because no further GROUPID: header closes it.
            If TmpSubItemIndex > -1 AndAlso TmpIdList.Count > 0 Then
                '存至最後的編組
                ReDim Preserve TmpSubItem(TmpSubItemIndex)
                For ii2 As Integer = 0 To TmpIdList.Count - 1
                    TmpRtn.Item(TmpIdList(ii2)).SubItem = CType(TmpSubItem.Clone, ClassGroupPartySubItem())
                Next
            End If
            ' With no group lines, Item keeps its 256 empty slots and AnalysisAllText is skipped,
            ' so the lookup arrays stay empty. Otherwise Item is trimmed to the lines read so that
            ' it can be sorted.
            If TmpItemIndex > -1 Then
                ReDim Preserve TmpRtn.Item(TmpItemIndex)
                '處理所有名稱
                AnalysisAllText(TmpRtn)
            End If
        Else
            TmpRtn = New ClassGroupPartyData
        End If
        Return TmpRtn
    End Function
    ''' <summary>分析所有項目</summary>
    ''' <param name="TmpRtn">項目資料</param>
    ''' <remarks></remarks>
    Private Sub AnalysisAllText(ByRef TmpRtn As ClassGroupPartyData)
        ' Sorts groups by ID and flattens names into lookup arrays: one ItemAll entry per alias of
        ' each group, one SubItemAll entry per alias of each party, and one First entry per group
        ' or party. Sorting must come first, because ItemAllIndexs stores the sorted positions
        ' that GroupStrToIdIndex uses to index Item.
        If TmpRtn.Item.Length > 0 Then
            Array.Sort(TmpRtn.Item)
            ' Temporary capacity of 65535 aliases over all groups, and below over each group's
            ' parties; more throws, and the arrays are trimmed after the loop.
            ReDim TmpRtn.ItemAllIDs(65534)
            ReDim TmpRtn.ItemAllIndexs(65534)
            ReDim TmpRtn.ItemAllTexts(65534)
            Dim TmpItemAllIndex As Integer = -1
            Dim TmpItemMaxIndex As Integer = TmpRtn.Item.Length - 1
            ReDim TmpRtn.ItemFirstIds(TmpItemMaxIndex)
            ReDim TmpRtn.ItemFirstTexts(TmpItemMaxIndex)
            Dim TmpItemAllId As Integer
            For ii1 As Integer = 0 To TmpItemMaxIndex
                TmpItemAllId = TmpRtn.Item(ii1).ID
                TmpRtn.ItemFirstIds(ii1) = TmpItemAllId
                TmpRtn.ItemFirstTexts(ii1) = TmpRtn.Item(ii1).Text
                For ii2 As Integer = 0 To TmpRtn.Item(ii1).AllTextsUpper.Length - 1
                    TmpItemAllIndex += 1
                    TmpRtn.ItemAllTexts(TmpItemAllIndex) = TmpRtn.Item(ii1).AllTextsUpper(ii2)
                    TmpRtn.ItemAllIDs(TmpItemAllIndex) = TmpItemAllId
                    TmpRtn.ItemAllIndexs(TmpItemAllIndex) = ii1
                Next
                ReDim TmpRtn.Item(ii1).SubItemAllIDs(65534)
                ReDim TmpRtn.Item(ii1).SubItemAllTexts(65534)
                Dim TmpSubItemAllIndex As Integer = -1
                Dim TmpSubItemMaxIndex As Integer = TmpRtn.Item(ii1).SubItem.Length - 1
                ReDim TmpRtn.Item(ii1).SubItemFirstIds(TmpSubItemMaxIndex)
                ReDim TmpRtn.Item(ii1).SubItemFirstTexts(TmpSubItemMaxIndex)
                Dim TmpSubItemAllId As Integer
                For ii2 As Integer = 0 To TmpSubItemMaxIndex
                    TmpSubItemAllId = TmpRtn.Item(ii1).SubItem(ii2).ID
                    TmpRtn.Item(ii1).SubItemFirstIds(ii2) = TmpSubItemAllId
                    TmpRtn.Item(ii1).SubItemFirstTexts(ii2) = TmpRtn.Item(ii1).SubItem(ii2).Text
                    For ii3 As Integer = 0 To TmpRtn.Item(ii1).SubItem(ii2).TextsUpper.Length - 1
                        TmpSubItemAllIndex += 1
                        TmpRtn.Item(ii1).SubItemAllIDs(TmpSubItemAllIndex) = TmpSubItemAllId
                        TmpRtn.Item(ii1).SubItemAllTexts(TmpSubItemAllIndex) = TmpRtn.Item(ii1).SubItem(ii2).TextsUpper(ii3)
                    Next
                Next
                ' A group without parties gets zero-length arrays, so party lookups in it return
                ' -1.
                If TmpSubItemAllIndex > -1 Then
                    ReDim Preserve TmpRtn.Item(ii1).SubItemAllIDs(TmpSubItemAllIndex)
                    ReDim Preserve TmpRtn.Item(ii1).SubItemAllTexts(TmpSubItemAllIndex)
                Else
                    ReDim TmpRtn.Item(ii1).SubItemAllIDs(-1)
                    ReDim TmpRtn.Item(ii1).SubItemAllTexts(-1)
                    ReDim TmpRtn.Item(ii1).SubItemFirstIds(-1)
                    ReDim TmpRtn.Item(ii1).SubItemFirstTexts(-1)
                End If
            Next
            If TmpItemAllIndex > -1 Then
                ReDim Preserve TmpRtn.ItemAllTexts(TmpItemAllIndex)
                ReDim Preserve TmpRtn.ItemAllIDs(TmpItemAllIndex)
                ReDim Preserve TmpRtn.ItemAllIndexs(TmpItemAllIndex)

            Else
                ReDim TmpRtn.ItemAllTexts(-1)
                ReDim TmpRtn.ItemAllIDs(-1)
                ReDim TmpRtn.ItemAllIndexs(-1)
                ReDim TmpRtn.ItemFirstIds(-1)
                ReDim TmpRtn.ItemFirstTexts(-1)
            End If
        Else
            ReDim TmpRtn.ItemAllTexts(-1)
            ReDim TmpRtn.ItemAllIDs(-1)
            ReDim TmpRtn.ItemAllIndexs(-1)
            ReDim TmpRtn.ItemFirstIds(-1)
            ReDim TmpRtn.ItemFirstTexts(-1)
        End If
    End Sub

End Class
