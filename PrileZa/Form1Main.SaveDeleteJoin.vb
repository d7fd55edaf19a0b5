' Converts, writes, deletes and merges the entries of a song library kept as UDB files in the UDB
' folder of the selected drive, and keeps the singer fields of the edit panel in step with the
' singer list. A format conversion first moves the current files to backup names, then switches
' UdbBase.UdbFormat, calls SaveUdb to write the other layout, and calls LoadUdb afterwards.
' Deleting and joining change rows of JkDataView1 and the files named in their FilePath column,
' and they finish with a single SaveUdb. The singer text boxes and combo boxes share the
' IsEditTextBox flag, which is cleared while code fills the fields so that their change handlers
' ignore those changes.
Option Explicit On
Imports System.Security.Principal
Imports ChineseConverter
Imports JkDataView
Imports PrileZa.ModuleBase
Imports PrileZa.ModuleBase.UdbBase

Partial Public Class Form1Main
    Inherits Form

    ''' <summary>
    ''' Converts an eight-menu library (SongS1 or AppEndS1) to the four-menu SongS0 layout. The S1
    ''' song and singer files are moved to their S1 backup names, stale S0 backups are removed, and
    ''' the library is then written as S0 and loaded again; for any other format nothing happens.
    ''' </summary>
    Private Sub Form1MenuTransform4Menu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Form1MenuTransform4Menu.Click
        Dim strSingerFileName, strSingerBakFileName, strSongFileName, strSongBakFileName, strMesg As String
        If UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.SongS1 OrElse
           UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.AppEndS1 Then
            strSongFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSongFileNameS1
            strSongBakFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSongFileNameS1Bak
            '=====================================================================================
            strSingerFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSingerFileName
            strSingerBakFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSingerFileNameS1Bak
            ' The old backup is deleted before the move because IO.File.Move fails when the target
            ' name already exists, so repeating the conversion would otherwise throw.
            If IO.File.Exists(strSongBakFileName) Then IO.File.Delete(strSongBakFileName)
            If IO.File.Exists(strSongFileName) Then IO.File.Move(strSongFileName, strSongBakFileName)
            If IO.File.Exists(strSingerBakFileName) Then IO.File.Delete(strSingerBakFileName)
            If IO.File.Exists(strSingerFileName) Then IO.File.Move(strSingerFileName, strSingerBakFileName)

            strSongFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSongFileNameS0
            strSongBakFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSongFileNameS0Bak
            strSingerBakFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSingerFileNameS0Bak
            ' Only the S0 backups are cleared here; the S0 files themselves are left, because
            ' SaveUdb overwrites them with IO.File.WriteAllBytes.
            If IO.File.Exists(strSongBakFileName) Then IO.File.Delete(strSongBakFileName)
            If IO.File.Exists(strSingerBakFileName) Then IO.File.Delete(strSingerBakFileName)
            ' The format must change before SaveUdb, which picks both the file names and the
            ' record layout from UdbFormat; an append library comes out as a plain SongS0 one.
            UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.SongS0
            SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
            strMesg = App.Lang("The transformation completes")
            MessageBox.Show(strMesg & vbCrLf & "8 Menu To 4 Menu", strMesg, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' LoadUdb runs only after the new files are on disk.
            LoadUdb()
        End If
    End Sub

    ''' <summary>
    ''' The mirror of Form1MenuTransform4Menu_Click: a four-menu library is written as an eight-menu
    ''' one, with the four-menu files kept as backups.
    ''' </summary>
    Private Sub Form1MenuTransform8Menu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Form1MenuTransform8Menu.Click
        ' The folder path is built once and reused for every backup step below.
        Dim TmpPath As String = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath)
        If UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.SongS0 OrElse
           UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.AppendS0 Then
            If IO.File.Exists(TmpPath & UdbBase.UdbSongFileNameS0Bak) Then IO.File.Delete(TmpPath & UdbBase.UdbSongFileNameS0Bak)
            If IO.File.Exists(TmpPath & UdbBase.UdbSongFileNameS0) Then IO.File.Move(TmpPath & UdbBase.UdbSongFileNameS0, TmpPath & UdbBase.UdbSongFileNameS0Bak)
            If IO.File.Exists(TmpPath & UdbBase.UdbSingerFileNameS0Bak) Then IO.File.Delete(TmpPath & UdbBase.UdbSingerFileNameS0Bak)
            ' Both layouts share UdbSingerFileName, so the singer file is backed up under the S0
            ' singer backup name before SaveUdb rewrites it.
            If IO.File.Exists(TmpPath & UdbBase.UdbSingerFileName) Then IO.File.Move(TmpPath & UdbBase.UdbSingerFileName, TmpPath & UdbBase.UdbSingerFileNameS0Bak)
            ' Leftover S1 backups from an earlier conversion are deleted; unlike the S0 backups,
            ' nothing refills them in this conversion.
            If IO.File.Exists(TmpPath & UdbBase.UdbSongFileNameS1Bak) Then IO.File.Delete(TmpPath & UdbBase.UdbSongFileNameS1Bak)
            If IO.File.Exists(TmpPath & UdbBase.UdbSingerFileNameS1Bak) Then IO.File.Delete(TmpPath & UdbBase.UdbSingerFileNameS1Bak)
            UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.SongS1
            SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
            MessageBox.Show(App.Lang("The transformation completes") & vbCrLf & "4 Menu To 8 Menu", App.Lang("The transformation completes"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            LoadUdb()
        End If
    End Sub

    ''' <summary>
    ''' Writes the list and the singers back to the UDB folder of the selected drive in the library's
    ''' format (UdbBase.UdbFormat): SINGER.UDB with SONGDATA.UDB (4-menu, S0) or SONGV1.UDB (8-menu,
    ''' S1); an append library keeps its song block and then its singer block in APPENDSD.UDB or
    ''' APPENDV1.UDB, with the singer block's offset in bytes 4-7. TmpSortType orders the records.
    ''' </summary>
    Public Sub SaveUdb(ByVal TmpSortType As ClassUdbBase.EnumOutPutSortType)
        ' With no drive selected there is no target folder, so nothing is written.
        If SelectHD = "" Then Exit Sub
        Dim TmpPath As String = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath)
        Dim TmpIsS1 As Boolean = (UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.SongS1 OrElse UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.AppEndS1)
        ' A library whose format is None is never written, although the flag above is already
        ' computed.
        If UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.None Then Exit Sub
        ' CreateDirectory does nothing when the folder exists, so the first save to a fresh drive
        ' also works.
        IO.Directory.CreateDirectory(TmpPath)
        ' The singers go first: writing them sets the addresses the song records point at.
        Dim TmpSingerBytes() As Byte = UdbBase.SingerData.ToUdbBytes(JkDataView1, TmpSortType, TmpIsS1)
        Dim TmpSongBytes() As Byte
        ' The S1 and S0 song encoders produce different record layouts from the same view rows;
        ' the singer bytes above were also built for the S1 or S0 case.
        If TmpIsS1 Then
            TmpSongBytes = UdbBase.JkDataViewToS1Bytes(JkDataView1, TmpSortType)
        Else
            TmpSongBytes = UdbBase.JkDataViewToS0Bytes(JkDataView1, TmpSortType)
        End If
        Select Case UdbBase.UdbFormat
            Case ClassUdbSongType.UdbFormatType.SongS0, ClassUdbSongType.UdbFormatType.SongS1
                IO.File.WriteAllBytes(TmpPath & If(TmpIsS1, UdbBase.UdbSongFileNameS1, UdbBase.UdbSongFileNameS0), TmpSongBytes)
                IO.File.WriteAllBytes(TmpPath & UdbBase.UdbSingerFileName, TmpSingerBytes)
            ' Case Else takes every format other than SongS0, SongS1 and None, that is, the append
            ' layouts. Example: 1000 song bytes and 300 singer bytes give a 1300-byte file whose
            ' singer block starts at byte 1000.
            Case Else
                IO.File.WriteAllBytes(TmpPath & If(TmpIsS1, UdbBase.UdbAppendFileNameS1, UdbBase.UdbAppendFileNameS0), TmpSongBytes.Concat(TmpSingerBytes).ToArray)
        End Select
    End Sub

    ''' <summary>
    ''' Deletes the song at source row TmpSourceIndex with all its files (column 22). TmpIsSave writes
    ''' the library afterwards and TmpIsReShow refreshes the list; a caller that goes on changing the
    ''' list passes False for both and saves once at the end.
    ''' </summary>
    Public Sub DeleteSongInAll(ByVal TmpSourceIndex As Integer, ByVal TmpIsSave As Boolean, ByVal TmpIsReShow As Boolean)
        ' The FilePath column holds paths separated by vbCrLf; each is trimmed, and blank or
        ' missing paths are skipped, so a row whose files are already gone is still removed.
        For Each TmpFile As String In Split(CStr(JkDataView1.SourceItem(TmpSourceIndex, ClassColumnIndex.ColumnIndexType.FilePath, True, "")), vbCrLf)
            If TmpFile.Trim <> "" AndAlso IO.File.Exists(TmpFile.Trim) Then IO.File.Delete(TmpFile.Trim)
        Next
        ' The row goes only after its files, because the paths are read from that row.
        JkDataView1.RemoveAtInAll(TmpSourceIndex, TmpIsReShow)
        If TmpIsSave Then SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
    End Sub

    ''' <summary>
    ''' Deletes only the files of the song at source row TmpSourceIndex whose type bit is in
    ''' TmpTypeId, and takes those types out of the song's type columns (12, 13) and file list (22);
    ''' the song stays. TmpIsSave and TmpIsReShow as in DeleteSongInAll.
    ''' </summary>
    Public Sub DeleteSongTypeInAll(ByVal TmpSourceIndex As Integer, ByVal TmpTypeId As Integer, ByVal TmpIsSave As Boolean, ByVal TmpIsReShow As Boolean)
        ' Files that survive are collected here to rebuild the row's file list afterwards.
        Dim TmpKeepFiles As New List(Of String)
        For Each TmpFile As String In Split(CStr(JkDataView1.SourceItem(TmpSourceIndex, ClassColumnIndex.ColumnIndexType.FilePath, True, "")), vbCrLf)
            TmpFile = TmpFile.Trim
            If TmpFile <> "" Then
                ' A file's type comes from its extension. Example: with TmpTypeId = 6, a file of
                ' type 4 gives 4 And 6 = 4 and is deleted, and a file of type 1 gives 0 and is
                ' kept.
                If (UdbBase.SongFileType.StrToTypeID(IO.Path.GetExtension(TmpFile)).ID And TmpTypeId) <> 0 Then
                    If IO.File.Exists(TmpFile) Then IO.File.Delete(TmpFile)
                Else
                    TmpKeepFiles.Add(TmpFile)
                End If
            End If
        Next
        Dim TmpFileType As New ClassElriliaSongFileType
        ' Val reads the stored number, and the chosen bits are cleared from it. Example: stored 7
        ' with TmpTypeId 6 gives 7 And Not 6 = 1.
        TmpFileType.TypeIdToClassType(CInt(Val(JkDataView1.SourceItem(TmpSourceIndex, ClassColumnIndex.ColumnIndexType.FileTypeId, True, 0))) And Not TmpTypeId)
        ' The number and its text form are both taken from TmpFileType, so the two columns always
        ' match.
        JkDataView1.SourceItem(TmpSourceIndex, ClassColumnIndex.ColumnIndexType.FileTypeId) = TmpFileType.IsHaveToTypeId
        JkDataView1.SourceItem(TmpSourceIndex, ClassColumnIndex.ColumnIndexType.FileTypeIdStr) = TmpFileType.IsHaveToIdStr
        JkDataView1.SourceItem(TmpSourceIndex, ClassColumnIndex.ColumnIndexType.FilePath) = String.Join(vbCrLf, TmpKeepFiles)
        ' The view is shown again only when asked; batch callers pass False and refresh once.
        If TmpIsReShow Then JkDataView1.ReShowView()
        If TmpIsSave Then SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
    End Sub

    ''' <summary>
    ''' Deletes the selected songs with their files, then writes the library.
    ''' </summary>
    Private Sub Form1ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1ButtonDelete.Click
        If JkDataView1.SelectedCount > 0 Then
            ' Source rows are removed from the highest down, so the others keep their index.
            Dim TmpSourceIds() As Integer = Array.ConvertAll(JkDataView1.SelectIndices, Function(TmpIndex) JkDataView1.IndexToSourceItemId(TmpIndex))
            ' Array.Sort puts the ids in ascending order, and the loop walks them backwards from
            ' the largest.
            Array.Sort(TmpSourceIds)
            For TmpI As Integer = TmpSourceIds.Length - 1 To 0 Step -1
                ' TmpI = 0 is the last pass, so the view is refreshed once. Example: ids {7,2,5}
                ' sort to {2,5,7}; rows 7 and 5 go without refresh, and row 2 goes with it.
                DeleteSongInAll(TmpSourceIds(TmpI), False, TmpI = 0)
            Next
            ' The library is written once for the whole batch instead of once per song.
            SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
            CheckEditEnable()
        End If
    End Sub

    ''' <summary>
    ''' Joins the selected songs into the one chosen in JoinSongFm: the others' files of types it
    ''' does not have move to its number, the rest of their files and their rows go, and the
    ''' library is written.
    ''' </summary>
    Private Sub ButtonSongJoin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSongJoin.Click
        ' Source ids keep the selection order, and the list box lines are added in that same
        ' order, so the SelectedIndex read at the join maps straight back to an id.
        Dim TmpSourceIds() As Integer = Array.ConvertAll(JkDataView1.SelectIndices, Function(TmpIndex) JkDataView1.IndexToSourceItemId(TmpIndex))
        JoinSongFm.ListBoxJoinSong.Items.Clear()
        For Each TmpId As Integer In TmpSourceIds
            JoinSongFm.ListBoxJoinSong.Items.Add(JkDataView1.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Number, True, "") & "  " & JkDataView1.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Name, True, "") & "  " & JkDataView1.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Singer, True, "") & "  " & JkDataView1.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.FileTypeIdStr, True, ""))
        Next
        JoinSongFm.ListBoxJoinSong.SelectedIndex = 0
        ' With fewer than two songs, or when the dialog is not confirmed with OK, nothing is
        ' changed.
        If TmpSourceIds.Length < 2 OrElse JoinSongFm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Dim TmpTarget As Integer = TmpSourceIds(JoinSongFm.ListBoxJoinSong.SelectedIndex)
        Dim TmpNumber As String = JkDataView1.SourceItem(TmpTarget, ClassColumnIndex.ColumnIndexType.Number, True, "").ToString.Trim
        ' TmpTypeId starts as the target's own types and grows as files are moved in.
        Dim TmpTypeId As Integer = CInt(Val(JkDataView1.SourceItem(TmpTarget, ClassColumnIndex.ColumnIndexType.FileTypeId, True, 0)))
        ' Only the target's non-blank paths are carried into the new file list.
        Dim TmpFiles As New List(Of String)(Split(CStr(JkDataView1.SourceItem(TmpTarget, ClassColumnIndex.ColumnIndexType.FilePath, True, "")), vbCrLf).Where(Function(TmpFile) TmpFile.Trim <> ""))
        Dim TmpTo As String = UdbBase.NumberToPath(TmpNumber, SelectHD)
        For Each TmpId As Integer In TmpSourceIds.Where(Function(TmpSource) TmpSource <> TmpTarget)
            For Each TmpFile As String In Split(CStr(JkDataView1.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.FilePath, True, "")), vbCrLf)
                TmpFile = TmpFile.Trim
                Dim TmpItem As ClassElriliaSongTypeItem = UdbBase.SongFileType.StrToTypeID(IO.Path.GetExtension(TmpFile))
                ' A file moves only if it exists, has a known type and its type is one the target
                ' still lacks. Because TmpTypeId is widened below, a second file of the same type
                ' from a later song is not moved; it is deleted with its song. Example: target 1,
                ' a type-2 file moves (TmpTypeId 3), and another type-2 file fails 3 And 2 <> 0.
                If TmpFile <> "" AndAlso IO.File.Exists(TmpFile) AndAlso TmpItem.ID > 0 AndAlso (TmpTypeId And TmpItem.ID) = 0 Then
                    IO.Directory.CreateDirectory(TmpTo)
                    ' The new name is the number padded on the left with "F" to six characters,
                    ' plus the file's extension. Example: number "123" and ".mp4" give
                    ' "FFF123.mp4" in TmpTo.
                    TmpFiles.Add(TmpTo & StrDup(6 - TmpNumber.Length, "F") & TmpNumber & IO.Path.GetExtension(TmpFile))
                    ' The file moves to the path just added, so the list and the disk agree.
                    IO.File.Move(TmpFile, TmpFiles(TmpFiles.Count - 1))
                    TmpTypeId = TmpTypeId Or TmpItem.ID
                End If
            Next
        Next
        Dim TmpFileType As New ClassElriliaSongFileType
        TmpFileType.TypeIdToClassType(TmpTypeId)
        ' The target row is updated before the other rows are deleted; DirPath now points at the
        ' folder the moved files went to.
        JkDataView1.SourceItem(TmpTarget, ClassColumnIndex.ColumnIndexType.FileTypeId) = TmpFileType.IsHaveToTypeId
        JkDataView1.SourceItem(TmpTarget, ClassColumnIndex.ColumnIndexType.FileTypeIdStr) = TmpFileType.IsHaveToIdStr
        JkDataView1.SourceItem(TmpTarget, ClassColumnIndex.ColumnIndexType.DirPath) = TmpTo
        JkDataView1.SourceItem(TmpTarget, ClassColumnIndex.ColumnIndexType.FilePath) = String.Join(vbCrLf, TmpFiles)
        ' The other ids are removed from the largest down so the ids still to be removed keep
        ' their position; only the last, smallest one refreshes the view.
        Dim TmpOthers() As Integer = TmpSourceIds.Where(Function(TmpSource) TmpSource <> TmpTarget).OrderByDescending(Function(TmpSource) TmpSource).ToArray
        For Each TmpId As Integer In TmpOthers
            DeleteSongInAll(TmpId, False, TmpId = TmpOthers(TmpOthers.Length - 1))
        Next
        ' One write covers the updated target and all the removed rows.
        SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
        CheckEditEnable()
    End Sub

    ''' <summary>
    ''' Writes the library with its songs and singers in pinyin order (then by name).
    ''' </summary>
    Private Sub ButtonSortUdb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSortUdb.Click, Fomr1MenuItemSortUdb.Click
        ' Only the written file order changes; this handler does nothing else to the list.
        SaveUdb(ClassUdbBase.EnumOutPutSortType.PinYin)
    End Sub

    ''' <summary>
    ''' The singer boxes of the edit panel: the box that gets focus owns the singer pick list; a
    ''' known name, or a singer picked from the list, fills that singer's fields, and another name
    ''' starts a new singer with its pinyin and filters the list; gender and country make the
    ''' singer's attribute value.
    ''' </summary>
    Private Sub TextBoxSinger_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSinger1.GotFocus, TextBoxSinger2.GotFocus
        ' This records which box the pick list fills; InputSelectList_ChangeSelected reads it to
        ' decide whether singer 1 or singer 2 gets the pick.
        InputSelectList.TextControl = sender
    End Sub

    Private Sub TextBoxSinger_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSinger1.LostFocus, TextBoxSinger2.LostFocus
        ' The list is hidden only if focus did not move into the list itself, so a click on the
        ' list can still pick a singer.
        If InputSelectList.MyList.Focused = False Then InputSelectList.MyList.Visible = False
    End Sub

    Private Sub TextBoxSinger_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSinger1.TextChanged, TextBoxSinger2.TextChanged
        ' While IsEditTextBox is False, text set by code (ShowSinger, field resets) is ignored
        ' here.
        If IsEditTextBox Then
            Dim TmpIsSinger1 As Boolean = sender Is TextBoxSinger1
            Dim TmpName As String = CType(sender, TextBox).Text.Trim
            ' An empty name skips the lookup; IndexOf's result is read as an index when it is
            ' above -1 and as not found otherwise.
            Dim TmpId As Integer = If(TmpName = "", -1, UdbBase.SingerData.IndexOf(TmpName))
            If TmpId > -1 Then
                ShowSinger(TmpId, TmpIsSinger1)
            Else
                ' The flag is cleared so that resetting the combo boxes does not let
                ' ComboBoxSinger_SelectedIndexChanged overwrite the attribute set to 0 here.
                IsEditTextBox = False
                If TmpIsSinger1 Then
                    ComboBoxSinger1Gender.SelectedIndex = 0 : ComboBoxSinger1Country.SelectedIndex = 0
                    TextBoxSinger1Attr.Text = 0 : TextBoxSinger1ID.Text = ""
                    ' BaseVar.PinyinIsCn picks which of the two MyPinYin quick methods builds the
                    ' pinyin.
                    TextBoxSinger1PinYin.Text = If(BaseVar.PinyinIsCn, MyPinYin.GetPinyinQuick(TmpName), MyPinYin.GetPinyinTwQuick(TmpName))
                Else
                    ComboBoxSinger2Gender.SelectedIndex = 0 : ComboBoxSinger2Country.SelectedIndex = 0
                    TextBoxSinger2Attr.Text = 0 : TextBoxSinger2ID.Text = ""
                    TextBoxSinger2PinYin.Text = If(BaseVar.PinyinIsCn, MyPinYin.GetPinyinQuick(TmpName), MyPinYin.GetPinyinTwQuick(TmpName))
                End If
                IsEditTextBox = True
                ' The list is filtered by the typed name after the flag is set again.
                InputSelectList.FilterText = TmpName
            End If
        End If
    End Sub

    Private Sub InputSelectList_ChangeSelected() Handles InputSelectList.ChangeSelected
        If InputSelectList.TextControl Is TextBoxSinger1 OrElse InputSelectList.TextControl Is TextBoxSinger2 Then
            ' TagInt of the chosen item is passed as the singer index; ShowSinger ignores values
            ' outside SingerData.
            ShowSinger(InputSelectList.SelectShowItem.TagInt, InputSelectList.TextControl Is TextBoxSinger1)
        End If
    End Sub

    ''' <summary>
    ''' Fills singer 1's or singer 2's fields from UdbBase.SingerData; ids out of range do nothing.
    ''' </summary>
    Private Sub ShowSinger(ByVal TmpId As Integer, ByVal TmpIsSinger1 As Boolean)
        If TmpId > -1 AndAlso TmpId < UdbBase.SingerData.Count Then
            ' Setting TextBoxSinger1.Text or TextBoxSinger2.Text fires TextBoxSinger_TextChanged;
            ' with the flag off that handler does nothing, so it cannot start a new lookup while
            ' the fields are being filled.
            IsEditTextBox = False
            Dim TmpAttr As UInt16 = UdbBase.SingerData.Attr(TmpId).AttrValue
            If TmpIsSinger1 Then
                TextBoxSinger1.Text = UdbBase.SingerData.Name(TmpId) : TextBoxSinger1Attr.Text = TmpAttr
                TextBoxSinger1PinYin.Text = UdbBase.SingerData.PinYinTw(TmpId) : TextBoxSinger1ID.Text = TmpId
                ' The combo indexes are taken from the stored attribute value, and their change
                ' events are ignored while the flag is off.
                ComboBoxSinger1Gender.SelectedIndex = UdbBase.SingerData.AttrBase.GetGenderIndex(TmpAttr)
                ComboBoxSinger1Country.SelectedIndex = UdbBase.SingerData.AttrBase.GetCountryIndex(TmpAttr)
            Else
                TextBoxSinger2.Text = UdbBase.SingerData.Name(TmpId) : TextBoxSinger2Attr.Text = TmpAttr
                TextBoxSinger2PinYin.Text = UdbBase.SingerData.PinYinTw(TmpId) : TextBoxSinger2ID.Text = TmpId
                ComboBoxSinger2Gender.SelectedIndex = UdbBase.SingerData.AttrBase.GetGenderIndex(TmpAttr)
                ComboBoxSinger2Country.SelectedIndex = UdbBase.SingerData.AttrBase.GetCountryIndex(TmpAttr)
            End If
            IsEditTextBox = True
        End If
    End Sub

    Private Sub ComboBoxSinger_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSinger1Gender.SelectedIndexChanged, ComboBoxSinger1Country.SelectedIndexChanged, ComboBoxSinger2Gender.SelectedIndexChanged, ComboBoxSinger2Country.SelectedIndexChanged
        If IsEditTextBox Then
            With UdbBase.SingerData.AttrBase
                ' Both singers' attribute values are rebuilt from their gender and country indexes
                ' whichever combo changed; the one whose combos did not move gets the value it
                ' already had.
                TextBoxSinger1Attr.Text = .GetAttrValue(.GetGenderID(ComboBoxSinger1Gender.SelectedIndex), .GetCountryID(ComboBoxSinger1Country.SelectedIndex))
                TextBoxSinger2Attr.Text = .GetAttrValue(.GetGenderID(ComboBoxSinger2Gender.SelectedIndex), .GetCountryID(ComboBoxSinger2Country.SelectedIndex))
            End With
        End If
    End Sub

    ''' <summary>
    ''' FindNo is the zero value, so a variable of this type that was never set means FindNo.
    ''' </summary>
    Public Enum FindModeType As Integer
        FindNo = 0
        FindText = 1
        FindDontHaveChar = 2
    End Enum

End Class
