' Imports the rows selected in this form's grid into the main song library. For each row,
' ButtonRunAddSong_Click reads the row's fields and builds a six-character id and a Songs folder
' from its number. It asks CheckSong for a status bitmask, then copies, converts or encodes every
' listed source file into that folder. Finally it either merges the new paths into an existing
' library entry or creates a new one. The Run* helpers return 0 on success, and most of them end
' in RunChangeEnc when encoding is on. Progress goes to AddSong.log, failed rows go to
' Input.err.txt, and the library is saved once after the loop.
Imports System.IO


Partial Public Class Form3AddSong
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True after a run that created or merged at least one library entry; nothing shown
    ''' here sets it back to False.
    ''' </summary>
    Private HaveAdd As Boolean
    ''' <summary>
    ''' Built fresh on each run from the selected drive plus UdbFilePath. It gets one Add for each
    ''' newly created entry and is saved once after the loop.
    ''' </summary>
    Private NewSongData As ClassNewSong
    ''' <summary>
    ''' Runs parallel to the items of ComboBoxOldCodeName: the selected item's index picks the old
    ''' code that RunChangeEnc uses to decode files whose extension is already an encoded one.
    ''' </summary>
    Public OldCodeValue() As Integer

    ''' <summary>
    ''' Output is encoded only when this is checked and the library's UdbBase.IsEnc is also set.
    ''' </summary>
    Friend WithEvents CheckBoxIsEnc As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Asks for already-encoded source files to be decoded with the chosen old code and re-encoded
    ''' with the library code instead of copied as they are. It is ignored when no valid old code is
    ''' selected.
    ''' </summary>
    Friend WithEvents CheckBoxChangeEnc As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxOldCodeName As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Used only when CheckSong returns exactly 64: the clashing library entry is deleted and a new
    ''' one is created in its place.
    ''' </summary>
    Friend WithEvents CheckBoxIsDelOldSong As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Used only when CheckSong returns exactly 128: the clashing file type is removed from the
    ''' matching entry, and the new files are merged into that same entry.
    ''' </summary>
    Friend WithEvents CheckBoxIsReplaceSongFile As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Processes the selection row by row. A row's flag starts as CheckSong's bitmask and becomes
    ''' 99999 when a copy or conversion fails. Only rows whose flag ends at 0 change the library.
    ''' </summary>
    Private Sub ButtonRunAddSong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRunAddSong.Click
        ' InputChange and FormEnabled are cleared for the whole batch and restored at the end of
        ' the handler, including when nothing is selected.
        InputChange = False

        Dim IsChangeEnc As Boolean

        Dim NewIndex As Integer
        Dim NewId As String


        ProgressBarAct.Value = 0
        ActInfo.Text = ""
        ProgressBarAct.Visible = True

        FormEnabled = False

        ' Turns off automatic redrawing of the main view while many items are added. The closing
        ' steps turn it back on and redraw once.
        My.Forms.Form1Main.JkDataView1.IsAutoReShowItem = False

        ' Read once before the loop. With no selection, the whole import block is skipped and only
        ' the UI is restored.
        Dim TmpSelectedCount As Integer = JkDataView1.SelectedCount
        Dim TmpMsgStr As String = ""
        Dim TmpCode As Integer
        Dim i, j, TmpTotal, k As Integer
        Dim TmpStr As String
        Dim TmpMp3File As FileInfo
        Dim l As Integer
        Dim TmpIdStr As String   '--歌本編號
        Dim TmpString As String
        Dim TmpNo As Integer
        Dim TmpSourceRawIndex As Integer
        Dim TmpFoundIndex As Integer, TmpFoundFlag As Integer
        Dim TmpSingerName As String
        Dim TmpGender As Integer
        Dim TmpLang, TmpNdx As Byte
        Dim TmpSongName, TmpFP, TmpMusicType As String
        Dim TmpKP, TmpPY As Integer
        Dim TmpGroupsId As Integer
        Dim TmpSongPath As String
        Dim TmpFileList As String
        Dim TmpAviMsg As String
        Dim TmpLogic As Integer

        Dim TmpIsEncExtStr As Boolean, TmpAddString As String
        Dim TmpTypeId As Integer

        If TmpSelectedCount >= 1 Then
            Dim str2 As String
            Dim TmpLog As String

            TmpLog = "AddSong Log " & Date.Now.ToString
            ' Starts a new AddSong.log (append is False) with a header. Every later write in the
            ' run appends to it, all in Unicode.
            My.Computer.FileSystem.WriteAllText(ModuleBase.App.Path & "AddSong.log", TmpLog & vbCrLf, False, System.Text.Encoding.Unicode)
            My.Forms.Form1Main.JkDataView1.ShowAllItem()
            TmpIsEncExtStr = False
            IsChangeEnc = CheckBoxChangeEnc.Checked
            TmpCode = 0
            ' The index is bounds-checked against OldCodeValue. With no valid choice, re-encoding
            ' is turned off and TmpCode stays 0.
            If ComboBoxOldCodeName.SelectedIndex > -1 AndAlso ComboBoxOldCodeName.SelectedIndex < OldCodeValue.Length Then
                TmpCode = OldCodeValue(ComboBoxOldCodeName.SelectedIndex)
            Else
                IsChangeEnc = False
            End If

            If CheckBoxIsEnc.Checked AndAlso ModuleBase.UdbBase.IsEnc Then
                TmpIsEncExtStr = True
            Else
                TmpIsEncExtStr = False
            End If

            str2 = My.Forms.Form1Main.SelectHD
            NewSongData = New ClassNewSong(str2 & UdbBase.UdbFilePath)
            NewSongData.LoadNewSongData()
            Dim newClassUdbSongFileType As New ClassElriliaSongFileType
            Dim is_have_add As Boolean = False
            Dim MsgStr As New Text.StringBuilder
            Dim TmpJp As String = ""
            Dim TmpFoundIdx As Integer = -1
            Dim TmpFoundNum As Integer = 0

            ' TmpTotal is the last zero-based index, so the bar's Maximum equals the value set on
            ' the last row. The label shows the row number counted from 1, e.g. "3 / 10".
            TmpTotal = TmpSelectedCount - 1

            ProgressBarAct.Minimum = 0
            ProgressBarAct.Maximum = TmpTotal
            ProgressBarAct.Value = 0
            ActInfo.Text = "0 / " + (TmpTotal + 1).ToString
            ' DoEvents repaints the progress controls. The form is disabled meanwhile, so clicks
            ' cannot start a second run.
            My.Application.DoEvents()
            For k = 0 To TmpTotal
                ProgressBarAct.Value = k
                ActInfo.Text = (k + 1).ToString + " / " & (TmpTotal + 1).ToString
                My.Application.DoEvents()
                My.Computer.FileSystem.WriteAllText(ModuleBase.App.Path & "AddSong.log", "正要處理 第 " & k.ToString & " 筆資料。 --> ", True, System.Text.Encoding.Unicode)


                TmpMsgStr = ""
                TmpFoundFlag = 0
                ' Clears the file-type object for each row, so the type ids written later reflect
                ' only this row's files plus the types it is seeded with.
                newClassUdbSongFileType.InitialValue()

                TmpString = ""
                ' SelectIndices gives a position in this grid's view. That position is passed to
                ' CheckSong, while its mapped source id i is used for every column read and for
                ' the Note written back.
                TmpSourceRawIndex = JkDataView1.SelectIndices(k)
                i = JkDataView1.IndexToSourceItemId(TmpSourceRawIndex)
                TmpStr = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.FilePath, True, "")
                ' The FilePath cell can hold several paths separated by CRLF. Each one is handled
                ' as a separate source file, and j is the last index.
                Dim TmpSplitStr() As String = Split(TmpStr, vbCrLf)
                j = TmpSplitStr.Length - 1
                ' TmpStr now holds the song number. It is used below for the id, the log, the new
                ' entry's Number column, NewSongData and the error list.
                TmpStr = CType(JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Number, True, ""), String)

                TmpGender = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Gender, True, -1)
                TmpLang = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Lang, True, 0)
                TmpNdx = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Ndx, True, 0)
                TmpSongName = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Name, True, "")
                TmpFP = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.PinYin, True, "")
                TmpKP = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Singer1Index, True, -1)
                TmpPY = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Singer2Index, True, -1)
                TmpSingerName = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Singer, True, "")
                TmpTypeId = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.FileTypeId, False, Nothing)
                TmpMusicType = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.FileTypeIdStr, True, "")
                TmpNo = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Groups, True, 0)
                TmpGroupsId = JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Party, True, 0)


                My.Computer.FileSystem.WriteAllText(ModuleBase.App.Path & "AddSong.log", "編號：" & TmpStr & " 。 --> ", True, System.Text.Encoding.Unicode)
                With newClassUdbSongFileType
                    ' Seeds the type object with the row's own FileTypeId before any conversion
                    ' sets further types.
                    .TypeIdToClassType(TmpTypeId, True)
                    ' Pads the number on the left with "F" to six characters, e.g. "1234" becomes
                    ' "FF1234". A longer number is left as it is; CheckSong rejects it.
                    TmpIdStr = StrDup(Math.Max(0, 6 - TmpStr.Length), "F") + TmpStr
                End With
                ' The folder comes from the first two and next two characters of the padded id,
                ' e.g. id "FF1234" on drive D:\ gives D:\Songs\FF\12\. Padding makes the id at
                ' least six characters long, so both Substring calls have enough characters.
                TmpSongPath = str2 + "Songs\" + TmpIdStr.Substring(0, 2) + "\" + TmpIdStr.Substring(2, 2) + "\"
                ' Reset before each CheckSong call. They are read afterwards as the matching
                ' library entry's index and count, so a value left over from the previous row
                ' cannot leak in.
                TmpFoundIdx = -1
                TmpFoundNum = 0
                ' Bit meanings as decoded below: 1 no number, 2 no gender, 4 no language or index,
                ' 8 no name, 16 no source file, 32 destination folder missing and not created, 64
                ' number already present, 128 file already present.
                TmpFoundFlag = CheckSong(TmpSourceRawIndex, TmpFoundIdx, TmpFoundNum)
                ' Replacement needs the flag to be exactly 128, so any other bit set with it
                ' blocks the import. TmpFoundIdx is kept, so the new files are merged into that
                ' entry further down.
                If TmpFoundFlag = 128 AndAlso CheckBoxIsReplaceSongFile.Checked Then
                    TmpMsgStr &= ModuleBase.App.Lang("SongNameFileHaveAndPase") + ","
                    My.Forms.Form1Main.DeleteSongTypeInAll(TmpFoundIdx, TmpFoundNum, False, False)
                    TmpFoundFlag = 0
                ElseIf TmpFoundFlag = 64 AndAlso CheckBoxIsDelOldSong.Checked Then
                    TmpMsgStr &= ModuleBase.App.Lang("SongHaveAndDelete") + ","
                    ' After the whole entry is deleted, TmpFoundIdx goes back to -1 so the row is
                    ' added as a new entry rather than merged.
                    My.Forms.Form1Main.DeleteSongInAll(TmpFoundIdx, False, False)
                    TmpFoundIdx = -1
                    TmpFoundFlag = 0
                End If

                My.Computer.FileSystem.WriteAllText(ModuleBase.App.Path & "AddSong.log", "資料分析完成，準備複製或轉檔 。 --> ", True, System.Text.Encoding.Unicode)
                If TmpFoundFlag = 0 Then
                    ' Empty lines left after trimming are skipped, so a trailing CRLF in the cell
                    ' adds no file.
                    For l = 0 To j
                        TmpSplitStr(l) = TmpSplitStr(l).Trim
                        If TmpSplitStr(l) = "" Then
                            Rem '--表示沒有資料。
                        Else
                            Dim TmpFileType As String = ""
                            TmpMp3File = New FileInfo(TmpSplitStr(l))

                            Try
                                ' For a missing path, a second path made by ChangeJapanChar30toF0
                                ' is tried. When it exists, it replaces the path in TmpSplitStr
                                ' and in the FileInfo.
                                If Not TmpMp3File.Exists Then
                                    TmpJp = MyStr.ChangeJapanChar30toF0(TmpSplitStr(l))
                                    If File.Exists(TmpJp) Then
                                        TmpSplitStr(l) = TmpJp
                                        TmpMp3File = New FileInfo(TmpSplitStr(l))
                                    Else
                                        ' A missing source only adds a message; it does not set
                                        ' the flag. The row can still succeed with its remaining
                                        ' files.
                                        TmpMsgStr = TmpMsgStr & TmpMp3File.Name & " " & ModuleBase.App.Lang("DontHaveSrcFile") & ","
                                    End If
                                End If

                                TmpFileType = TmpMp3File.Extension.ToUpper
                            Catch Ex As Exception
                                TmpMsgStr &= Ex.Message
                            End Try

                            ' Only files that exist get a destination and are added to TmpString.
                            If TmpMp3File.Exists Then


                                My.Computer.FileSystem.WriteAllText(ModuleBase.App.Path & "AddSong.log", "檔案：" & TmpSplitStr(l) & " --> ", True, System.Text.Encoding.Unicode)
                                If TmpFileType.Substring(0, 1) <> "." Then
                                    TmpFileType = "." & TmpFileType
                                End If
                                ' A .KOK file takes its type string from the row's FileTypeIdStr
                                ' column and is then handled like a file of that type.
                                If TmpFileType = ".KOK" Then
                                    TmpFileType = TmpMusicType
                                End If

                                ' This branch is for extensions that are not already an encoded
                                ' one. The default destination is the id plus the encoded or plain
                                ' form of the extension, chosen by TmpIsEncExtStr. The DAT and BIN
                                ' cases below replace that destination with their own.
                                If Not ModuleBase.UdbBase.Enc.ExtensionIS(TmpFileType) Then
                                    If TmpIsEncExtStr Then
                                        TmpAddString = TmpSongPath & TmpIdStr & ModuleBase.UdbBase.Enc.ExtensionChangeToEnc(TmpFileType)
                                    Else
                                        TmpAddString = TmpSongPath & TmpIdStr & ModuleBase.UdbBase.Enc.ExtensionChangeToNoEnc(TmpFileType)
                                    End If
                                    If TmpFileType.Substring(0, 1) <> "." Then
                                        TmpFileType = "." & TmpFileType
                                    End If


                                    ' DAT becomes MPEG, and BIN becomes MP3G or CDG depending on
                                    ' the licence. MP3 and AVI go through their helpers, and the
                                    ' listed video and karaoke types are encoded or copied as they
                                    ' are.
                                    Select Case TmpFileType
                                        Case ".DAT"
                                            ' FileExtension takes index 1 for the encoded
                                            ' extension and 0 for the plain one.
                                            TmpAddString = TmpSongPath & TmpIdStr & "." & newClassUdbSongFileType.MPG.FileExtension(If(TmpIsEncExtStr, 1, 0))
                                            TmpLogic = RunGetMpeg(TmpSplitStr(l), TmpAddString, "", TmpIsEncExtStr)
                                            If TmpLogic <> 0 Then
                                                TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("DatToMpgErrorNum") & TmpLogic.ToString & ","
                                                ' 99999 is non-zero, so the row is sent to the error
                                                ' Note below. Its bits are never decoded, because
                                                ' that decoding only runs for a flag that was
                                                ' already non-zero before file handling.
                                                TmpFoundFlag = 99999
                                            Else
                                                ' Records the MPG type on the type object, so the
                                                ' type id written to the library includes the
                                                ' converted format.
                                                newClassUdbSongFileType.TypeIdToClassType(newClassUdbSongFileType.MPG.ID, False)
                                            End If
                                        Case ".BIN"
                                            ' The licence's MP3G flag decides between an MP3G
                                            ' result and a CDG-in-BIN result, and the extension
                                            ' and the recorded type follow that choice.
                                            If ModuleBase.App.License.IsSupperMp3G Then
                                                TmpAddString = TmpSongPath & TmpIdStr & "." & newClassUdbSongFileType.MP3.FileExtension(If(TmpIsEncExtStr, 1, 0))
                                                TmpLogic = RunBin2MP3G(TmpSplitStr(l), TmpAddString, TmpIsEncExtStr)
                                                If TmpLogic <> 0 Then
                                                    TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("BinToMp3gErrorNum") & TmpLogic.ToString & ","
                                                    TmpFoundFlag = 99999
                                                Else
                                                    newClassUdbSongFileType.TypeIdToClassType(newClassUdbSongFileType.MP3.ID, False)
                                                End If
                                            Else
                                                TmpAddString = TmpSongPath & TmpIdStr & "." & newClassUdbSongFileType.CDG.FileExtension(If(TmpIsEncExtStr, 1, 0))
                                                TmpLogic = RunBin2DiscCDG(TmpSplitStr(l), TmpAddString, TmpIsEncExtStr)
                                                If TmpLogic <> 0 Then
                                                    TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("BinToCdgErrorNum") & TmpLogic.ToString & ","
                                                    TmpFoundFlag = 99999
                                                Else
                                                    newClassUdbSongFileType.TypeIdToClassType(newClassUdbSongFileType.CDG.ID, False)
                                                End If
                                            End If

                                        Case ".MP3"
                                            TmpLogic = RunAddMp3File(TmpSplitStr(l), TmpAddString, TmpIsEncExtStr)
                                            If TmpLogic <> 0 Then
                                                TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("AddMp3FileErrorNum") & TmpLogic.ToString & ","
                                                TmpFoundFlag = 99999
                                            End If
                                        Case ".AVI"
                                            TmpAviMsg = ""
                                            ' On failure, TmpAviMsg holds the name of
                                            ' ClassAviTools' return code, which is used as the
                                            ' language key for the message.
                                            TmpLogic = RunAvi2MP4(TmpSplitStr(l), TmpAddString, TmpAviMsg, TmpIsEncExtStr)
                                            If TmpLogic <> 0 Then
                                                TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang(TmpAviMsg) & TmpLogic.ToString & ","
                                                TmpFoundFlag = 99999
                                            End If
                                        Case ".MPG", ".MPEG", ".DVD", ".VCD", ".CDG", ".MP4", ".MIDI", ".UBT"
                                            '----------TmpIsEncExtStr = True，加密--------------------
                                            '-----------TmpIsEncExtStr = False，未加密，變更編碼
                                            If TmpIsEncExtStr Then
                                                '--執行加密動作
                                                TmpLogic = RunGetEnc(TmpSplitStr(l), TmpAddString, 0)
                                                If TmpLogic <> 0 Then
                                                    TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("RunEncErrorNum") & TmpLogic.ToString & ","
                                                    TmpFoundFlag = 99999
                                                End If
                                            Else
                                                '--複製檔案
                                                Try
                                                    ' The copy overwrites an existing destination.
                                                    ' SetAttributes clears attributes such as read-only
                                                    ' copied from the source.
                                                    File.Copy(TmpSplitStr(l), TmpAddString, True)
                                                    File.SetAttributes(TmpAddString, FileAttributes.Normal)
                                                Catch Ex As Exception
                                                    TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("CopyFileError") & ","
                                                    TmpFoundFlag = 99999
                                                End Try
                                            End If

                                    End Select

                                Else
                                    '----------------------------------------------
                                    '--當副檔名為 this.EncSourceExt 時
                                    '----------------------------------------------

                                    TmpAddString = TmpSongPath & TmpIdStr & ModuleBase.UdbBase.Enc.ExtensionChangeToEnc(TmpFileType)
                                    ' An encoded source keeps the encoded extension. It is either
                                    ' decoded with TmpCode and re-encoded with the library code,
                                    ' or copied byte for byte, still encoded, even when
                                    ' CheckBoxIsEnc is off.
                                    If IsChangeEnc Then
                                        TmpLogic = RunChangeEnc(TmpSplitStr(l), TmpCode, TmpAddString, 0)
                                        If TmpLogic <> 0 Then
                                            TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("RunChangeEncErrorNum") & TmpLogic.ToString & ","
                                            TmpFoundFlag = 99999
                                        End If
                                    Else
                                        '--複製檔案
                                        Try
                                            File.Copy(TmpSplitStr(l), TmpAddString, True)
                                            File.SetAttributes(TmpAddString, FileAttributes.Normal)
                                        Catch Ex As Exception
                                            TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("CopyFileError") & ","
                                            TmpFoundFlag = 99999
                                        End Try
                                    End If

                                End If

                                ' The destination is recorded even when its conversion failed.
                                ' That does no harm, because TmpString is used only when the flag
                                ' stays 0.
                                TmpString &= TmpAddString & vbCrLf
                            End If
                            My.Computer.FileSystem.WriteAllText(ModuleBase.App.Path & "AddSong.log", "轉檔或複製結束 --> ", True, System.Text.Encoding.Unicode)
                        End If
                    Next
                Else
                    ' Each set bit adds its own message, so one row can report several problems at
                    ' once.
                    If CBool(TmpFoundFlag And 1) Then
                        TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("NoInputNumber") & ","
                    End If
                    If CBool(TmpFoundFlag And 2) Then
                        TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("NoSelectGender") & ","
                    End If
                    If CBool(TmpFoundFlag And 4) Then
                        TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("NoSelectLang") & ModuleBase.App.Lang("NoSelectNdx") & ","
                    End If
                    If CBool(TmpFoundFlag And 8) Then
                        TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("NoInputSongName") & ","
                    End If
                    If CBool(TmpFoundFlag And 16) Then
                        TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("DontHaveSrcFile") & ","
                        ' Bit 16 also marks the source row's FileHave column with "x".
                        JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.FileHave, False, Nothing) = "x"
                    End If
                    If CBool(TmpFoundFlag And 32) Then
                        TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("DontHaveDstDirAndDontCreate") & ","
                    End If
                    If CBool(TmpFoundFlag And 128) Then
                        TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("InFileIsHave") & ","
                    End If
                    If CBool(TmpFoundFlag And 64) Then
                        TmpMsgStr = TmpMsgStr & ModuleBase.App.Lang("InputNumberIsHave") & ","
                    End If
                End If
                If TmpFoundFlag = 0 Then
                    My.Computer.FileSystem.WriteAllText(ModuleBase.App.Path & "AddSong.log", "加入歌曲資料 --> " & vbCrLf, True, System.Text.Encoding.Unicode)
                    ' Trim removes the trailing CRLF left by the last appended path.
                    TmpString = TmpString.Trim
                    TmpFoundIndex = TmpFoundIdx
                    ' A valid TmpFoundIdx means a file type was replaced in an existing entry. The
                    ' new files join that entry instead of creating another one.
                    If TmpFoundIndex >= 0 Then
                        TmpTypeId = Form1Main.JkDataView1.SourceItem(TmpFoundIndex, ClassColumnIndex.ColumnIndexType.FileTypeId, False, Nothing)
                        ' Loads the entry's stored type id into the type object, which already
                        ' holds this row's types, before the combined id and its string are
                        ' written back.
                        newClassUdbSongFileType.TypeIdToClassType(TmpTypeId, False)
                        Form1Main.JkDataView1.SourceItem(TmpFoundIndex, ClassColumnIndex.ColumnIndexType.FileTypeId, False, Nothing) = newClassUdbSongFileType.IsHaveToTypeId()
                        Form1Main.JkDataView1.SourceItem(TmpFoundIndex, ClassColumnIndex.ColumnIndexType.FileTypeIdStr, False, Nothing) = newClassUdbSongFileType.IsHaveToIdStr()

                        TmpFileList = Form1Main.JkDataView1.SourceItem(TmpFoundIndex, ClassColumnIndex.ColumnIndexType.FilePath, False, Nothing)
                        ' Appends the new paths on a new line. The second Trim drops the leading
                        ' CRLF when the entry had no paths before.
                        TmpFileList = TmpFileList.Trim & vbCrLf & TmpString
                        TmpFileList = TmpFileList.Trim
                        Form1Main.JkDataView1.SourceItem(TmpFoundIndex, ClassColumnIndex.ColumnIndexType.FilePath, False, Nothing) = TmpFileList
                        is_have_add = True
                    Else
                        '--新增歌曲
                        NewIndex = Form1Main.JkDataView1.ItemAdd(1)
                        ' The new-entry tag is the two-digit year followed by the two-digit month.
                        ' The same value goes to the NewDate column and to NewSongData.
                        NewId = Format(Date.Now, "yyMM")
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.NewDate, False, Nothing) = NewId
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.Gender, False, Nothing) = TmpGender
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing) = TmpLang
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.Ndx, False, Nothing) = TmpNdx
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.LangStr, False, Nothing) = ModuleBase.LangNdx.AllDataLangId2Str(CType(TmpLang, Integer))

                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.NdxStr, False, Nothing) = ModuleBase.LangNdx.AllDataNdxId2Str(CType(TmpLang, Integer), CType(TmpNdx, Integer))
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.Groups, False, Nothing) = TmpNo
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.Party, False, Nothing) = TmpGroupsId
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.GroupsStr, False, Nothing) = ModuleBase.UdbBase.GroupsParty.AllDataLangId2Str(TmpNo)
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.PartyStr, False, Nothing) = ModuleBase.UdbBase.GroupsParty.AllDataNdxId2Str(TmpNo, TmpGroupsId)
                        ' Stores the number as typed, without the "F" padding used for the folder
                        ' and file names.
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.Number, False, Nothing) = TmpStr

                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.DirPath, False, Nothing) = TmpSongPath


                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.FilePath, False, Nothing) = TmpString


                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.Singer, False, Nothing) = TmpSingerName
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.Singer1Index, False, Nothing) = TmpKP
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.Singer2Index, False, Nothing) = TmpPY

                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.Name, False, Nothing) = TmpSongName
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.PinYin, False, Nothing) = TmpFP
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.FileTypeId, False, Nothing) = newClassUdbSongFileType.IsHaveToTypeId()
                        Form1Main.JkDataView1.Item(NewIndex, ClassColumnIndex.ColumnIndexType.FileTypeIdStr, False, Nothing) = newClassUdbSongFileType.IsHaveToIdStr

                        ' Only newly created entries are recorded here.
                        NewSongData.Add(TmpStr, NewId)
                        is_have_add = True

                    End If
                    ' A successful row can still carry non-fatal messages, such as a missing
                    ' source file or a replaced entry, after the success word.
                    JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Note, False, Nothing) = ModuleBase.App.Lang("Achieve") + "  " + TmpMsgStr
                Else
                    JkDataView1.SourceItem(i, ClassColumnIndex.ColumnIndexType.Note, False, Nothing) = ModuleBase.App.Lang("Error") + "  " + TmpMsgStr
                    ' Each failed row adds one line: number, messages and song name. These lines
                    ' make up Input.err.txt.
                    MsgStr.AppendLine(TmpStr & " --> " & TmpMsgStr & "   " & TmpSongName)
                End If

                My.Computer.FileSystem.WriteAllText(ModuleBase.App.Path & "AddSong.log", "" + vbTab + vbTab + vbTab + "處理 第 " & k.ToString & " 筆資料結束。" & vbCrLf, True, System.Text.Encoding.Unicode)
            Next


            If is_have_add Then
                HaveAdd = True

                ' The library and the new-song dates are written once, after the loop, and only if
                ' at least one entry was created or had files merged into it.
                My.Forms.Form1Main.SaveUdb(ClassUdbBase.EnumOutPutSortType.None)

                ' Runs right after SaveUdb, so the new-song dates are written only when the
                ' library was saved.
                NewSongData.SaveNewSongDate("")

                My.Forms.Form1Main.JkDataView1.ReShowView(False)
            End If


            If MsgStr.Length > 0 Then
                ' Overwritten only when some row failed. A run with no errors leaves any earlier
                ' file as it was.
                My.Computer.FileSystem.WriteAllText(My.Forms.Form1Main.SelectHD + "Input.err.txt", MsgStr.ToString, False, System.Text.Encoding.Unicode)
            End If
            ' File.Delete does nothing when the file is absent, so this also works when no add
            ' list was written.
            File.Delete(ModuleBase.App.Relation + "AddListTable.txt")



        End If


        ' Restores automatic redrawing on the main view, then redraws this form's grid with the
        ' updated Note column.
        My.Forms.Form1Main.JkDataView1.IsAutoReShowItem = True '--重新顯示畫面開始。
        JkDataView1.ReShowView(False)

        ProgressBarAct.Value = 0
        ActInfo.Text = ""

        ProgressBarAct.Visible = False
        FormEnabled = True
        InputChange = True


    End Sub

    ''' <summary>
    ''' Converts an AVI to MP4 through ClassAviTools. When encoding, it writes to a fixed temp MP4
    ''' and then encodes that into TmpDistance; otherwise it writes to TmpDistance directly. It
    ''' returns the tool's return code, or RunGetEnc's result, and puts the code's name in MsgStr.
    ''' </summary>
    Private Function RunAvi2MP4(ByVal TmpSource As String, ByVal TmpDistance As String, ByRef MsgStr As String, ByVal TmpIsEnc As Boolean) As Integer
        Dim Result As Integer = 0
        Dim TmpDistanceFile As String = TmpDistance

        If TmpIsEnc Then TmpDistanceFile = ModuleBase.App.AddPath(My.Computer.FileSystem.SpecialDirectories.Temp) & "TempAvi2Mp4.MP4"

        Dim MyAviTools As New ClassAviTools
        MyAviTools.IsEnc = TmpIsEnc
        MyAviTools.EncCode = ModuleBase.UdbBase.EncCode
        MyAviTools.IsShowProgressForm = True
        MyAviTools.Parent = Me
        MyAviTools.PathTempDir = ModuleBase.App.Path + "Temp\"
        MyAviTools.VoiceIs1 = False
        MyAviTools.PathFullAvi = TmpSource
        MyAviTools.PathFullMP4 = TmpDistanceFile
        MyAviTools.Avi2Mp4("", "", False)
        MsgStr = ""
        ' A non-None return code skips encoding. The code becomes the result and its name the
        ' message key.
        If MyAviTools.ReturnCode <> ClassAviTools.EnumReturnCodeType.None Then
            Result = MyAviTools.ReturnCode
            MsgStr = MyAviTools.ReturnCode.ToString
        ElseIf TmpIsEnc Then
            ' Waits briefly and pumps messages before the temp MP4 is read for encoding.
            Threading.Thread.Sleep(300)
            My.Application.DoEvents()
            Result = RunGetEnc(TmpDistanceFile, TmpDistance, 0)
        End If

        MyAviTools.Dispose()

        Return Result
    End Function

    ''' <summary>
    ''' Splits a CD+G BIN into a temp WAV and CDG, then joins them back into a BIN. The BIN is
    ''' written to TmpDistance, or to a temp file that RunGetEnc encodes into TmpDistance. The
    ''' result is non-zero only when that encoding fails.
    ''' </summary>
    Private Function RunBin2DiscCDG(ByVal TmpSource As String, ByVal TmpDistance As String, ByVal TmpIsEnc As Boolean) As Integer
        Dim Result As Integer = 0

        Dim TmpWorkPath As String = ModuleBase.App.AddPath(My.Computer.FileSystem.SpecialDirectories.Temp)
        Dim TmpWaveFile As String = TmpWorkPath & "Bin2CDG.wav"
        Dim TmpCDGFile As String = TmpWorkPath & "Bin2CDG.cdg"
        Dim TmpCDGDistanceFile As String
        Dim cdgtool As New ClassCdgBase
        cdgtool.Bin2WaveCdgFileAddWaveTitle(TmpSource, TmpWaveFile, TmpCDGFile, False)

        If Not TmpIsEnc Then
            cdgtool.WaveCdgFile2BinFile(TmpDistance, TmpWaveFile, TmpCDGFile, True)
        Else
            TmpCDGDistanceFile = TmpWorkPath & "Bin2CDGEnc.cdg"
            cdgtool.WaveCdgFile2BinFile(TmpCDGDistanceFile, TmpWaveFile, TmpCDGFile, True)

            Result = RunGetEnc(TmpCDGDistanceFile, TmpDistance, 0)

            ' The unencoded temp BIN is removed once its encoded copy exists. The WAV and CDG
            ' parts are removed in both cases.
            File.Delete(TmpCDGDistanceFile)
        End If

        File.Delete(TmpWaveFile)
        File.Delete(TmpCDGFile)

        Return Result
    End Function

    ''' <summary>
    ''' Converts a VCD .DAT into an MPEG at TmpDistance, encoded when TmpIsEnc. Returns Dat2Mpeg's end
    ''' code, 0 on success.
    ''' </summary>
    Private Function RunGetMpeg(ByVal TmpSource As String, ByVal TmpDistance As String, ByVal TmpErrStr As String, ByVal TmpIsEnc As Boolean) As Integer
        ' EndCode is read after GetMpeg has finished, and that value is what the caller tests
        ' against 0.
        Dim TmpDat2Mpeg As New Dat2Mpeg(TmpSource, TmpDistance, True)
        TmpDat2Mpeg.IsEnc = TmpIsEnc
        TmpDat2Mpeg.EncCode = ModuleBase.UdbBase.EncCode
        TmpDat2Mpeg.GetMpeg()
        Return TmpDat2Mpeg.EndCode
    End Function

    ''' <summary>
    ''' Turns a CD+G .BIN into an MP3G at TmpDistance: the audio to MP3 (ClassAudio2MP3), the subcode to
    ''' a CDG, and both into one file (ClassEvmetorMp3GBase), encoded when TmpIsEnc. Returns 0 on
    ''' success, -1 when a step leaves no output.
    ''' </summary>
    Private Function RunBin2MP3G(ByVal TmpSource As String, ByVal TmpDistance As String, ByVal TmpIsEnc As Boolean) As Integer
        Dim Result As Integer = 0
        Dim TmpWorkPath As String = ModuleBase.App.AddPath(My.Computer.FileSystem.SpecialDirectories.Temp)
        Dim TmpWaveFile As String = TmpWorkPath & "Bin2MP3G.wav"
        Dim TmpCDGFile As String = TmpWorkPath & "Bin2MP3G.cdg"
        Dim TmpMp3File As String = TmpWorkPath & "Bin2MP3G.mp3"
        ' Without encoding, the MP3G is written straight to TmpDistance, so the existence check
        ' below tests the final file itself.
        Dim TmpMp3GFile As String = If(TmpIsEnc, TmpWorkPath & "Bin2MP3G.mp3g", TmpDistance)
        Dim cdgtool As New ClassCdgBase
        cdgtool.Bin2WaveCdgFileAddWaveTitle(TmpSource, TmpWaveFile, TmpCDGFile, True)
        If File.Exists(TmpWaveFile) Then
            ' Rewrites the CDG extracted from the disc in place in file form before it is combined
            ' with the MP3.
            File.WriteAllBytes(TmpCDGFile, cdgtool.DiscCdg2FileCdg(File.ReadAllBytes(TmpCDGFile)))
            Dim TmpAudio As New ClassAudio2MP3
            TmpAudio.ToMp3(TmpWaveFile, TmpMp3File)
            Dim TmpMp3G As New ClassEvmetorMp3GBase
            TmpMp3G.Mp3Cdg2EvmetorMp3GFile(TmpMp3GFile, TmpMp3File, TmpCDGFile)
        End If
        ' A missing WAV skips every conversion step, and then no MP3G exists and the result is -1.
        If Not File.Exists(TmpMp3GFile) Then
            Result = -1
        ElseIf TmpIsEnc Then
            Result = RunGetEnc(TmpMp3GFile, TmpDistance, 0)
            File.Delete(TmpMp3GFile)
        End If
        ' Removes only the temp parts that exist. When encoding, the temp MP3G has already been
        ' deleted above.
        For Each TmpFile As String In New String() {TmpWaveFile, TmpCDGFile, TmpMp3File}
            If File.Exists(TmpFile) Then File.Delete(TmpFile)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Adds an MP3 at TmpDistance, encoded when TmpIsEnc. With IsMP3G checked and the licence's MP3G flag
    ''' set, an MP3 that has a .CDG of the same name beside it goes in as one MP3G file. Returns 0 on success.
    ''' </summary>
    Private Function RunAddMp3File(ByVal TmpSource As String, ByVal TmpDistance As String, ByVal TmpIsEnc As Boolean) As Integer
        Dim Result As Integer = 0
        Dim TmpFileData() As String = SplitFileName(TmpSource)
        ' Parts 0 and 1 from SplitFileName, joined with ".CDG", form the path of the CDG file that
        ' must sit beside the MP3.
        Dim TmpCdgFile As String = TmpFileData(0) & TmpFileData(1) & ".CDG"
        Dim TmpMp3File As String = TmpSource
        ' All three conditions are needed. Otherwise the MP3 itself is encoded or copied.
        If ModuleBase.App.License.IsSupperMp3G AndAlso CheckBoxIsMP3G.Checked AndAlso File.Exists(TmpCdgFile) Then
            TmpMp3File = ModuleBase.App.AddPath(My.Computer.FileSystem.SpecialDirectories.Temp) & "AddMp3File.mp3g"
            Dim TmpMp3G As New ClassEvmetorMp3GBase
            TmpMp3G.Mp3Cdg2EvmetorMp3GFile(TmpMp3File, TmpSource, TmpCdgFile)
        End If
        If TmpIsEnc Then
            Result = RunGetEnc(TmpMp3File, TmpDistance, 0)
        Else
            Try
                File.Copy(TmpMp3File, TmpDistance, True)
                File.SetAttributes(TmpDistance, FileAttributes.Normal)
            Catch ex As Exception
                Result = -1
            End Try
        End If
        ' Deletes the temp MP3G only when one was made. The caller's source file is never deleted.
        If TmpMp3File <> TmpSource AndAlso File.Exists(TmpMp3File) Then File.Delete(TmpMp3File)
        Return Result
    End Function

    ''' <summary>
    ''' Encodes a plain file into TmpDistance with TmpCode (0: the library's UdbBase.EncCode). Returns 0 on
    ''' success, -1 when the file can't be read or written.
    ''' </summary>
    Private Function RunGetEnc(ByVal TmpSource As String, ByVal TmpDistance As String, ByVal TmpCode As Integer) As Integer
        ' An old code of 0 skips the decode pass, so the file is only encoded, with TmpCode or,
        ' when it is 0, UdbBase.EncCode.
        Return RunChangeEnc(TmpSource, 0, TmpDistance, TmpCode)
    End Function

    ''' <summary>
    ''' Decodes a file encoded with TmpOldCode (0: a plain file) and encodes it into TmpDistance with
    ''' TmpNewCode (0: the library's UdbBase.EncCode). Returns 0 on success, -1 on a file error.
    ''' </summary>
    Private Function RunChangeEnc(ByVal TmpSource As String, ByVal TmpOldCode As Integer, ByVal TmpDistance As String, ByVal TmpNewCode As Integer) As Integer
        Try
            Dim TmpEnc As New ClassEvmeTorEnc
            TmpEnc.Sou = File.ReadAllBytes(TmpSource)
            ' With a non-zero old code, the first pass decodes the file and its output becomes the
            ' input of the encode pass.
            If TmpOldCode <> 0 Then
                TmpEnc.Code = TmpOldCode
                TmpEnc.Run()
                TmpEnc.Sou = TmpEnc.Dst
            End If
            TmpEnc.Code = If(TmpNewCode = 0, ModuleBase.UdbBase.EncCode, TmpNewCode)
            TmpEnc.Run()
            File.WriteAllBytes(TmpDistance, TmpEnc.Dst)
        Catch ex As Exception
            Return -1
        End Try
        Return 0
    End Function

End Class
