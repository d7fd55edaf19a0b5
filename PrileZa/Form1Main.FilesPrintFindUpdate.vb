' Manages the main form's song list: it moves a song's files when its number changes, prints or
' exports the selected songs, searches the list, and starts the updater. Printing fills a Song
' table in an Access file from JkDataView1's selection, then runs an external print tool and waits
' for it to close. The text export writes the selection as quoted comma-separated lines. While
' either job runs, ProgressBarAct and ActInfo show progress and DoEvents keeps the window
' painting. FalseEdit and TrueEdit bracket printing so the menus and panels stay disabled until it
' ends. The find commands share FindStr, FindIndex and FindMode, so each Find Next resumes after
' the last hit.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports PrileZa.ModuleBase
Imports PrileZa.DataNumber
Imports System.Text
Imports System.Math

Imports Microsoft.International.Converters.TraditionalChineseToSimplifiedConverter

Partial Public Class Form1Main
    Inherits System.Windows.Forms.Form

#Region "IsShowSongListRun 得到是否在Form1ShowList 新增歌曲的暫停代碼"

#End Region

    ''' <summary>
    ''' Moves the files of a song from its old number to its new one and stores the new folder and
    ''' file list in view row TmpIndex. Each number is left-padded with "F" to six characters. The
    ''' first two characters and the next two name the subfolders under SelectHD &amp; "Songs\". For
    ''' example, "123" becomes "FFF123" in Songs\FF\F1\, and "45678" becomes "F45678" in
    ''' Songs\F4\56\.
    ''' </summary>
    Private Sub ChangeFile(ByVal TmpIndex As Integer, ByVal TmpOldNumber As String, ByVal TmpChangeNumber As String)

        '旧资料的新路径
        Dim NewPath As String
        Dim OldPath As String

        Dim TmpLength As Integer

        Dim FromPath As String
        Dim ToPath As String

        Dim LoopI As Integer

        ' The padded width used for both numbers and for the two two-character folder levels.
        TmpLength = 6

        FromPath = SelectHD
        OldPath = StrDup(TmpLength - TmpOldNumber.Length, "F") & TmpOldNumber
        NewPath = StrDup(TmpLength - TmpChangeNumber.Length, "F") & TmpChangeNumber

        '如果不相同，則執行移動旧資料的动作  

        FromPath = SelectHD & "Songs\" & OldPath.Substring(0, 2) & "\" & OldPath.Substring(2, 2) & "\"
        ToPath = SelectHD & "Songs\" & NewPath.Substring(0, 2) & "\" & NewPath.Substring(2, 2) & "\"

        ' The comparison uses the padded forms, so numbers that pad to the same text cause no move
        ' and no column update.
        If OldPath <> NewPath Then

            ' DirPath is written before any file is touched, so it names the new folder even when
            ' a later delete or move fails.
            JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.DirPath, False, Nothing) = ToPath

            '先删除目标资料夹的档案
            ' ==============================
            Dim dirTo As New IO.DirectoryInfo(ToPath)
            Dim fileTo() As IO.FileInfo = New IO.FileInfo() {}

            If dirTo.Exists Then

                ' Only files in the target folder itself whose base name is the new number are
                ' matched, with any extension. They are removed first because FileInfo.MoveTo
                ' raises an error when the destination file already exists.
                fileTo = dirTo.GetFiles(NewPath & ".*", IO.SearchOption.TopDirectoryOnly)

            End If

            If fileTo.Length > 0 Then

                Dim LoopMax As Integer

                LoopMax = fileTo.Length - 1

                Try

                    For LoopI = LoopMax To 0 Step -1
                        ' Attributes are reset to Normal before Delete, because a read-only file
                        ' cannot be deleted.
                        fileTo(LoopI).Attributes = FileAttributes.Normal
                        fileTo(LoopI).Delete()
                    Next
                Catch ex As Exception
                    ' LoopI still holds the index of the file that failed. Because the Try wraps
                    ' the whole loop, the first failure stops the deleting and any remaining files
                    ' are left in place.
                    MessageBox.Show("Delete " & fileTo(LoopI).FullName & " Error." & vbCrLf & ex.Message, _
                                    "Delete File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                End Try

            End If

            Dim dirFrom As New IO.DirectoryInfo(FromPath)
            Dim fileFrom() As IO.FileInfo

            If dirFrom.Exists Then

                ' Source files are matched the same way: top folder only, the old padded number as
                ' the base name, any extension.
                fileFrom = dirFrom.GetFiles(OldPath & ".*", IO.SearchOption.TopDirectoryOnly)
            Else
                fileFrom = New IO.FileInfo() {}
            End If



            If fileFrom.Length > 0 Then

                ' The target folder is created only when there is at least one file to move. A
                ' failure here is reported, and the moves below are still attempted.
                If dirTo.Exists = False Then
                    Try

                        dirTo.Create()

                    Catch ex As Exception
                        MessageBox.Show("Create Dir " & dirTo.FullName & " Error." & vbCrLf & ex.Message, _
                                "Create Dir Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

                Dim ToFileName As String

                ToFileName = ""
                Dim LoopMax As Integer

                LoopMax = fileFrom.Length - 1

                Try

                    For LoopI = LoopMax To 0 Step -1

                        ' Each file keeps its extension and takes the new base name. For example,
                        ' Songs\FF\F1\FFF123.mpg goes to Songs\F4\56\F45678.mpg.
                        ToFileName = ToPath & NewPath & fileFrom(LoopI).Extension

                        fileFrom(LoopI).MoveTo(ToFileName)

                    Next

                Catch ex As Exception
                    ' ToFileName holds the destination of the move that failed. As with the
                    ' deletes, the first error ends the loop and the files not yet moved stay in
                    ' the old folder.
                    MessageBox.Show("Move " & fileFrom(LoopI).FullName & " To" & vbCrLf & ToFileName & " Error." & vbCrLf & ex.Message, _
                                    "Move File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                ' Column 22 lists the song's files; MoveTo has given each moved file its new name.
                JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.FilePath, False, Nothing) = String.Join(vbCrLf, fileFrom.Select(Function(TmpFile) TmpFile.FullName))


            End If

        End If


    End Sub

#Region "FalseEdit() 当有耗时的工作时，对部分控制项目进行禁止操作"

    ''' <summary>
    ''' Disables the main menu and four panels for a long-running job. Every call needs a matching
    ''' TrueEdit, or these controls stay disabled.
    ''' </summary>
    Private Sub FalseEdit()

        Me.Form1Menu.Enabled = False
        Me.PanelSearch.Enabled = False
        Me.PanelShowList.Enabled = False
        Me.PanelShowMediaPlay.Enabled = False
        Me.Panel2.Enabled = False

    End Sub

#End Region

#Region "TrueEdit() 在耗时的工作正常完结时，恢复之前被禁止的操作控制项目"

    ''' <summary>
    ''' Re-enables exactly the controls FalseEdit disabled, so the two lists must be changed
    ''' together.
    ''' </summary>
    Private Sub TrueEdit()

        Me.Form1Menu.Enabled = True
        Me.PanelSearch.Enabled = True
        Me.PanelShowList.Enabled = True
        Me.PanelShowMediaPlay.Enabled = True
        Me.Panel2.Enabled = True

    End Sub

#End Region

    ''' <summary>
    ''' These four print commands differ only in the flags they pass. The CN items convert text to
    ''' simplified Chinese, and the Group items order by groups and party instead of language and
    ''' index.
    ''' </summary>
    Private Sub MenuItemPrintSongPaperLang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPrintSongPaperLang.Click
        BeginPrint()
    End Sub

    Private Sub MenuItemPrintSongPaperLangCN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPrintSongPaperLangCN.Click
        BeginPrint(True)
    End Sub

    Private Sub MenuItemPrintSongPaperGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPrintSongPaperGroup.Click
        BeginPrint(IsGroupsParty:=True)
    End Sub

    Private Sub MenuItemPrintSongPaperGroupCN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPrintSongPaperGroupCN.Click
        BeginPrint(True, True)
    End Sub

    ''' <summary>
    ''' With no rows selected, every row is selected first so the whole list is printed. That full
    ''' selection remains after printing.
    ''' </summary>
    Private Sub BeginPrint(Optional ByVal IsToChs As Boolean = False, _
                           Optional ByVal IsGroupsParty As Boolean = False)

        Dim RowSelectCount As Integer

        RowSelectCount = JkDataView1.SelectedCount

        ' Both branches end in the same PrintSongPaper call; the else branch only widens the
        ' selection first.
        If RowSelectCount > 0 Then
            PrintSongPaper(IsToChs, IsGroupsParty)
        Else

            JkDataView1.SelectedAll()

            PrintSongPaper(IsToChs, IsGroupsParty)

        End If

    End Sub

    ''' <summary>
    ''' Builds the Song table in the Access file at BaseVar.PrintSongMdbPath, one row per selected
    ''' song in selection order, then starts the print tool and waits for it. IsGroupsParty fills
    ''' the language and index columns from the groups and party fields. IsToChs converts four text
    ''' fields to simplified Chinese.
    ''' </summary>
    Private Sub PrintSongPaper(Optional ByVal IsToChs As Boolean = False, _
                               Optional ByVal IsGroupsParty As Boolean = False)


        Dim SubResult As Integer

        Dim SelectRowsCount As Integer
        Dim SelectIndex As Integer

        Dim tmpString As String

        ' This is the last selection index, not the count. It is -1 when nothing is selected, and
        ' it serves as the loop end and the progress maximum.
        SelectRowsCount = JkDataView1.SelectedCount - 1
        ' The flag is cleared for the whole job and set back at the end, on every path, together
        ' with TrueEdit.
        IsShowSongListRun = False

        ' Controls are disabled even when nothing is selected; TrueEdit further down runs in both
        ' cases.
        FalseEdit()

        If SelectRowsCount >= 0 Then


            ' ============================
            '  Show Progressbar
            ' ============================


            Dim ClassPrintMdbColumnValue1 As ClassPrintMdbColumnValue
            Dim SourceIndex As Integer


            ' One value object is reused for every row. Each field set in the loop is reassigned
            ' on every pass, so nothing from the previous song carries into the next insert.
            ClassPrintMdbColumnValue1 = New ClassPrintMdbColumnValue

            Dim nowPinyinFirst As String = ""
            SelectIndex = 0

            Dim LoopI As Integer

            Dim TmpLangSort As Integer
            Dim TmpPinYin As String

            tmpString = App.Lang("Converges... Please later...")

            Dim ClassPinYin1 As ClassPinYin
            ClassPinYin1 = New ClassPinYin

            Dim MyConnection As System.Data.OleDb.OleDbConnection
            Dim MyCommand As System.Data.OleDb.OleDbCommand
            Dim MyReader As System.Data.OleDb.OleDbDataReader

            Dim tmpCommand As String

            MyConnection = New OleDbConnection
            MyCommand = New OleDbCommand

            Try
                ' The Jet 4.0 OLE DB provider opens the .mdb file named by PrintSongMdbPath.
                MyConnection.ConnectionString = " Provider = Microsoft.Jet.OLEDB.4.0 ; Data Source = " & BaseVar.PrintSongMdbPath

                MyConnection.Open()

                MyCommand.Connection = MyConnection
                ' Every earlier row is removed, so the table holds only this print run.
                MyCommand.CommandText = "delete from Song"

                ' ExecuteReader runs the statement and its reader is closed at once. This frees
                ' the connection so the same command can be reused for the next statement.
                MyReader = MyCommand.ExecuteReader(CommandBehavior.Default)

                MyReader.Close()

                ' Resetting the ID counter to seed 1 and step 1 makes the IDs restart at 1 in each
                ' run.
                MyCommand.CommandText = "ALTER TABLE Song ALTER COLUMN `ID` COUNTER (1,1)"

                MyReader = MyCommand.ExecuteReader(CommandBehavior.Default)

                MyReader.Close()

                Me.ProgressBarAct.Minimum = 0
                Me.ProgressBarAct.Maximum = SelectRowsCount
                Me.ProgressBarAct.Value = 0
                Me.ProgressBarAct.Visible = True
                Me.ActInfo.Text = tmpString & "  0 / " & SelectRowsCount.ToString

                TmpLangSort = 0

                For LoopI = 0 To SelectRowsCount

                    ' SelectIndices holds view positions. IndexToSourceItemId maps each one to its
                    ' source row, which SourceItem then reads.
                    SourceIndex = JkDataView1.IndexToSourceItemId(JkDataView1.SelectIndices(LoopI))
                    TmpLangSort = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.Lang)

                    If IsGroupsParty = False Then

                        ClassPrintMdbColumnValue1.LangSort = TmpLangSort
                        ClassPrintMdbColumnValue1.Lang = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.LangStr)
                        ClassPrintMdbColumnValue1.NdxSort = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.Ndx)
                        ClassPrintMdbColumnValue1.Ndx = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.NdxStr)

                    Else

                        ClassPrintMdbColumnValue1.LangSort = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.Groups)
                        ClassPrintMdbColumnValue1.Lang = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.GroupsStr)
                        ClassPrintMdbColumnValue1.NdxSort = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.Party)
                        ClassPrintMdbColumnValue1.Ndx = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.PartyStr)

                    End If

                    ClassPrintMdbColumnValue1.Number = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.Number)
                    ClassPrintMdbColumnValue1.Singer = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.Singer)
                    ClassPrintMdbColumnValue1.SongName = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.Name)
                    ClassPrintMdbColumnValue1.FileType = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.FileTypeIdStr)
                    ' The pinyin text is set from the name before any simplified conversion, so
                    ' the pinyin fields come from the name as stored.
                    ClassPinYin1.Text = ClassPrintMdbColumnValue1.SongName

                    ' TmpLangSort chooses how the four pinyin fields are filled. For 5,
                    ' ClassPinYin fills all four. For 6, the Tw pair is left empty. Any other
                    ' value takes both Tw fields from the row's PinYin column, with "" when it has
                    ' none. Only the full and quick values from ClassPinYin are used for every
                    ' case.
                    Select Case TmpLangSort
                        Case 5
                            ClassPrintMdbColumnValue1.Pinyin = ClassPinYin1.GetPinyinFull("")
                            ClassPrintMdbColumnValue1.PinyinQuick = ClassPinYin1.GetPinyinQuick("")
                            ClassPrintMdbColumnValue1.PinyinTw = ClassPinYin1.GetPinyinJpFull("")
                            ClassPrintMdbColumnValue1.PinyinTwQuick = ClassPinYin1.GetPinyinJpQuick("")
                        Case 6
                            ClassPrintMdbColumnValue1.Pinyin = ClassPinYin1.GetPinyinFull("")
                            ClassPrintMdbColumnValue1.PinyinQuick = ClassPinYin1.GetPinyinQuick("")
                            ClassPrintMdbColumnValue1.PinyinTw = ""
                            ClassPrintMdbColumnValue1.PinyinTwQuick = ""
                        Case Else
                            ClassPrintMdbColumnValue1.Pinyin = ClassPinYin1.GetPinyinFull("")
                            ClassPrintMdbColumnValue1.PinyinQuick = ClassPinYin1.GetPinyinQuick("")
                            ClassPrintMdbColumnValue1.PinyinTw = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.PinYin, True, "")
                            ClassPrintMdbColumnValue1.PinyinTwQuick = JkDataView1.SourceItem(SourceIndex, ClassColumnIndex.ColumnIndexType.PinYin, True, "")
                    End Select

                    ' The index letter is the first character of the pinyin, for example "n" from
                    ' "ni hao". Empty pinyin gives an empty index rather than a Substring error.
                    If ClassPrintMdbColumnValue1.Pinyin <> "" Then
                        ClassPrintMdbColumnValue1.PinyinNdx = ClassPrintMdbColumnValue1.Pinyin.Substring(0, 1)
                    Else
                        ClassPrintMdbColumnValue1.PinyinNdx = ""
                    End If

                    If ClassPrintMdbColumnValue1.PinyinTw <> "" Then
                        ClassPrintMdbColumnValue1.PinyinTwNdx = ClassPrintMdbColumnValue1.PinyinTw.Substring(0, 1)
                    Else
                        ClassPrintMdbColumnValue1.PinyinTwNdx = ""
                    End If

                    ' Only Lang, Ndx, SongName and Singer are converted, and empty values are
                    ' skipped. Number, FileType and the pinyin fields keep their original text.
                    If IsToChs Then

                        If ClassPrintMdbColumnValue1.Lang <> "" Then
                            ClassPrintMdbColumnValue1.Lang = _
                            ChineseConverter.Convert(ClassPrintMdbColumnValue1.Lang, _
                                                     Microsoft.International.Converters. _
                                                     TraditionalChineseToSimplifiedConverter. _
                                                     ChineseConversionDirection. _
                                                     TraditionalToSimplified)
                        End If
                        If ClassPrintMdbColumnValue1.Ndx <> "" Then
                            ClassPrintMdbColumnValue1.Ndx = _
                            ChineseConverter.Convert(ClassPrintMdbColumnValue1.Ndx, _
                                                     Microsoft.International.Converters. _
                                                     TraditionalChineseToSimplifiedConverter. _
                                                     ChineseConversionDirection. _
                                                     TraditionalToSimplified)
                        End If
                        If ClassPrintMdbColumnValue1.SongName <> "" Then
                            ClassPrintMdbColumnValue1.SongName = _
                            ChineseConverter.Convert(ClassPrintMdbColumnValue1.SongName, _
                                                     Microsoft.International.Converters. _
                                                     TraditionalChineseToSimplifiedConverter. _
                                                     ChineseConversionDirection. _
                                                     TraditionalToSimplified)

                        End If
                        If ClassPrintMdbColumnValue1.Singer <> "" Then
                            ClassPrintMdbColumnValue1.Singer = _
                            ChineseConverter.Convert(ClassPrintMdbColumnValue1.Singer, _
                                                     Microsoft.International.Converters. _
                                                     TraditionalChineseToSimplifiedConverter. _
                                                     ChineseConversionDirection. _
                                                     TraditionalToSimplified)

                        End If

                    End If

                    ' The insert text is built from the filled value object, and MyCommand is also
                    ' passed to the builder.
                    MyCommand.CommandText = BaseVar.GetPrintSqlInserStr(ClassPrintMdbColumnValue1, MyCommand)

                    MyReader = MyCommand.ExecuteReader(CommandBehavior.Default)
                    MyReader.Close()


                    ' Progress is refreshed only after more than 99 rows since the last refresh.
                    ' For example, SelectIndex starts at 0, so the first update is at LoopI 100,
                    ' the next at 200, and so on. This keeps the repaints and DoEvents calls few
                    ' on long lists.
                    If ((LoopI - SelectIndex) > 99) Then

                        SelectIndex = LoopI
                        Me.ProgressBarAct.Value = LoopI
                        Me.ActInfo.Text = tmpString & "  " & LoopI.ToString & " / " & SelectRowsCount.ToString
                        My.Application.DoEvents()

                    End If

                Next

                Dim tmpStr As String = ""
                ' The connection is closed after the last insert, before the print tool is
                ' started.
                MyConnection.Close()

                ' The bar is set to its maximum, because the throttled updates can stop up to 99
                ' rows short of the end.
                Me.ProgressBarAct.Value = Me.ProgressBarAct.Maximum
                Me.ActInfo.Text = tmpString & "  " & SelectRowsCount.ToString & " / " & SelectRowsCount.ToString

                My.Application.DoEvents()
                My.Application.DoEvents()

                ' The tool's path is quoted because its file name contains a space. /lang passes
                ' the current interface language.
                tmpStr = """" & App.AddPath(App.Path & "PrintTools") & "EVMETOR Print.exe"" /lang=" & App.Lang.SetLang & " /nokey"

                ' With Wait set to True, Shell blocks this method until the print tool exits.
                SubResult = Shell(tmpStr, AppWinStyle.NormalFocus, True)

            Catch ex As Exception
                ' Any error in opening, the SQL statements or launching the tool lands here. The
                ' connection is closed and the message shown.
                MyConnection.Close()
                MessageBox.Show(ex.Message, "Error", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)


            End Try


            ' This message is set after an error as well as after a normal run.
            ActInfo.Text = App.Lang("The output completes")

        End If

        ' Runs on every path, including an empty selection and a caught error, so the controls are
        ' always restored.
        TrueEdit()
        IsShowSongListRun = True

    End Sub

    Private Sub MenuItemOutPutTxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemOutPutTxt.Click

        ' The form is disabled for the whole export, including while the save dialog is open.
        FormEnabled = False

        OutPutTxtFile(JkDataView1)

        FormEnabled = True

    End Sub

    ''' <summary>
    ''' Writes the selected rows as a CSV-like text file: a header line, then one line per song,
    ''' with every field wrapped in double quotes. Unlike printing, nothing happens when no row is
    ''' selected.
    ''' </summary>
    Public Sub OutPutTxtFile(ByRef TmpJkDataView As JkDataView.JkDataView)

        Dim SelectRowsCount As Integer

        Dim SelectIndex As Integer

        Dim TxtDocument As System.IO.StreamWriter

        Dim TmpFullFileName As String

        Dim TmpGender As String
        Dim TmpNumber As String
        Dim TmpLangStr As String
        Dim TmpNdxStr As String
        Dim TmpSongName As String
        Dim TmpNote As String
        Dim TmpSinger As String
        Dim TmpHot As String
        Dim TmpNewDate As String
        Dim TmpFileTypeStr As String
        Dim TmpDirPath As String
        Dim TmpText As StringBuilder



        SelectRowsCount = TmpJkDataView.SelectedCount

        If SelectRowsCount > 0 Then

            SaveFileDialog1.AddExtension = True
            SaveFileDialog1.CheckFileExists = False
            SaveFileDialog1.CheckPathExists = True
            SaveFileDialog1.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
            SaveFileDialog1.OverwritePrompt = True
            SaveFileDialog1.ValidateNames = True
            ' The default name under SelectHD applies only while the dialog has no file name.
            ' Later exports offer the last name the user chose.
            If SaveFileDialog1.FileName.Trim = "" Then

                SaveFileDialog1.FileName = SelectHD & "OutPut.TXT"

            End If

            If SaveFileDialog1.ShowDialog = DialogResult.OK Then

                TmpFullFileName = SaveFileDialog1.FileName

                TmpText = New StringBuilder("")

                ' ============================
                '  Show Progressbar
                ' ============================

                SelectRowsCount = SelectRowsCount - 1
                Dim SourceIndex As Integer

                ActInfo.Text = App.Lang("acting")

                Me.ProgressBarAct.Minimum = 0
                Me.ProgressBarAct.Value = 0
                Me.ProgressBarAct.Maximum = SelectRowsCount
                Me.ProgressBarAct.Visible = True

                ' The header names and the per-row field order below must stay in the same order.
                TmpText.Append("""編號"",""歌名"",""語別"",""字部"",""調別"",""歌手"",""排行"",""新增日期"",""檔案類型"",""檔案路徑""" & vbCrLf)


                For SelectIndex = 0 To SelectRowsCount

                    ' The bar and DoEvents run on every row, so the window stays responsive during
                    ' the export.
                    Me.ProgressBarAct.Value = SelectIndex
                    My.Application.DoEvents()
                    SourceIndex = TmpJkDataView.SelectIndices(SelectIndex)

                    TmpNumber = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Number)

                    TmpNote = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Note)

                    TmpGender = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Gender)

                    TmpLangStr = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.LangStr)

                    TmpNdxStr = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.NdxStr)

                    TmpSongName = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Name)

                    TmpSinger = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Singer)

                    TmpHot = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Hot, True, 0)

                    TmpNewDate = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.NewDate)

                    TmpFileTypeStr = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.FileTypeIdStr)

                    TmpDirPath = TmpJkDataView.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.DirPath)

                    ' Each line looks like "001","Song","Lang",...,"Path". The fields are joined
                    ' with "," and the line ends with CRLF.
                    TmpText.Append("""" & _
                                        TmpNumber & """,""" & _
                                        TmpSongName & """,""" & _
                                        TmpLangStr & """,""" & _
                                        TmpNdxStr & """,""" & _
                                        TmpGender & """,""" & _
                                        TmpSinger & """,""" & _
                                        TmpHot & """,""" & _
                                        TmpNewDate & """,""" & _
                                        TmpFileTypeStr & """,""" & _
                                        TmpDirPath & """" & vbCrLf)

                Next

                Me.ProgressBarAct.Visible = False
                ActInfo.Text = ""

                ' The whole text is built in memory and written in one go. Append False overwrites
                ' the file, and Encoding.Unicode writes UTF-16 little-endian with a byte-order
                ' mark.
                TxtDocument = New System.IO.StreamWriter(TmpFullFileName, False, System.Text.Encoding.Unicode)
                TxtDocument.Write(TmpText.ToString)
                TxtDocument.Close()

                MessageBox.Show(Me.MenuItemOutPutTxt.Text & " " & App.Lang("ActOk") & vbCrLf & TmpFullFileName, _
                                App.Lang("ActOk"), MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        End If

    End Sub

    '=============================================
    '表單內部用標記


    Private Sub Form1MenuFindText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1MenuFindText.Click

        ' Nothing happens on an empty list.
        If JkDataView1.RowCount > 0 Then

            Dim tmpStr As String
            tmpStr = ""


            ' The box is pre-filled with the last search text. Cancel or an empty entry returns
            ' "", which leaves the find state unchanged.
            tmpStr = InputBox(App.Lang("InputStrings"), _
                              Me.Form1MenuFind.Text, FindStr)

            If tmpStr <> "" AndAlso JkDataView1.RowCount > 0 Then

                FindStr = tmpStr

                ' -1 makes the next search start at row 0.
                FindIndex = -1

                FindMode = FindModeType.FindText

                Me.Form1MenuFindText.Checked = True
                Me.Form1MenuFindDontHaveChar.Checked = False

                FindNext()

            End If

        End If

    End Sub

    ''' <summary>
    ''' This mode needs no input. It always restarts from the top of the list.
    ''' </summary>
    Private Sub Form1MenuFindDontHaveChar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1MenuFindDontHaveChar.Click

        If JkDataView1.RowCount > 0 Then

            FindIndex = -1

            FindMode = FindModeType.FindDontHaveChar

            Me.Form1MenuFindText.Checked = False
            Me.Form1MenuFindDontHaveChar.Checked = True

            FindNext()

        End If

    End Sub

    ''' <summary>
    ''' Continues in whichever mode was last chosen, starting after FindIndex.
    ''' </summary>
    Private Sub Form1MenuFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1MenuFindNext.Click
        FindNext()
    End Sub

    Private Sub FindNext()

        If JkDataView1.RowCount > 0 Then

            ' If no mode has been chosen yet, neither branch runs and nothing happens.
            Select Case FindMode

                Case FindModeType.FindText

                    FindTextNext()

                Case FindModeType.FindDontHaveChar

                    FindDontHaveCharNext()

            End Select


        End If

    End Sub

    ''' <summary>
    ''' Scans rows after FindIndex for a song name or singer where Da168Tools.CheckEnabledChar
    ''' returns text. The first such row is selected, scrolled to the top and reported, and becomes
    ''' the new FindIndex. If no row matches, the method may start over from the top, as described
    ''' below.
    ''' </summary>
    Private Sub FindDontHaveCharNext()

        Dim SourceIndex As Integer = 0
        Dim SelectIndex As Integer = 0

        Dim tmpSongNumber As String
        Dim tmpSongName As String
        Dim tmpSinger As String

        Dim tmpFindInfo As String = ""
        Dim tmpStr As String = ""

        ' The selection is cleared first, so after a hit only that row is selected. After a miss,
        ' nothing is selected.
        JkDataView1.SelectedClear()
        Dim LoopMax As Integer
        Dim LoopI As Integer

        LoopMax = JkDataView1.RowCount - 1

        For LoopI = FindIndex + 1 To LoopMax
            SourceIndex = LoopI

            tmpSongNumber = JkDataView1.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Number)
            tmpSongName = JkDataView1.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Name)
            tmpSinger = JkDataView1.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Singer)

            ' A non-empty result is treated as a finding, and the returned text is quoted in the
            ' status message.
            tmpStr = Da168Tools.CheckEnabledChar(tmpSongName)

            If tmpStr <> "" Then

                tmpFindInfo = tmpFindInfo & _
                              App.Lang("SongName") & _
                              ": " & _
                              tmpStr & _
                              "，"

            End If

            ' "&" is removed from the singer before the check, so that character alone never
            ' produces a finding.
            tmpStr = Da168Tools.CheckEnabledChar(tmpSinger.Replace("&", ""))

            If tmpStr <> "" Then

                tmpFindInfo = tmpFindInfo & _
                              App.Lang("Singer") & _
                              ": " & _
                              tmpStr & _
                              "，"

            End If

            ' tmpFindInfo is filled only on the row that is reported, because the loop exits at
            ' the first non-empty value.
            If tmpFindInfo <> "" Then

                FindIndex = SourceIndex

                JkDataView1.Selected(SourceIndex)

                JkDataView1.TopIndex = SourceIndex

                Me.ActInfo.Text() = String.Format(App.Lang("FindTextHave"), tmpSongNumber, tmpFindInfo)

                Exit For

            End If

        Next

        ' A miss after a search that started at the top (FindIndex -1) just reports that nothing
        ' was found. A miss after an earlier hit offers to start over. On Yes, the method runs
        ' once more from row 0. If that pass also misses, FindIndex is -1, so the recursion ends
        ' with the plain message.
        If (tmpFindInfo = "") Then
            If (FindIndex = -1) Then
                MessageBox.Show(App.Lang("FindDontHave"), App.Lang("FindEnd"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If MessageBox.Show(App.Lang("FindDontHave") & App.Lang("FindIsBegin"), App.Lang("FindEnd"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    FindIndex = -1
                    FindDontHaveCharNext()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same resume-and-wrap scheme as FindDontHaveCharNext. Here a row matches when FindStr occurs
    ''' in its name or singer, using String.IndexOf, which is case-sensitive and culture-sensitive.
    ''' </summary>
    Private Sub FindTextNext()

        Dim SourceIndex As Integer = 0
        Dim SelectIndex As Integer = 0

        Dim tmpSongNumber As String
        Dim tmpSongName As String
        Dim tmpSinger As String

        Dim tmpFindInfo As String = ""

        JkDataView1.SelectedClear()
        Dim LoopMax As Integer
        Dim LoopI As Integer

        LoopMax = JkDataView1.RowCount - 1

        For LoopI = FindIndex + 1 To LoopMax
            SourceIndex = LoopI

            tmpSongName = JkDataView1.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Name)
            tmpSinger = JkDataView1.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Singer)


            ' Each field that contains the text adds its label. When both match, the report lists
            ' the name label, then the singer label.
            If tmpSongName.IndexOf(FindStr) >= 0 Then
                tmpFindInfo = tmpFindInfo & _
                              App.Lang("SongName") & "，"
            End If

            If tmpSinger.IndexOf(FindStr) >= 0 Then
                tmpFindInfo = tmpFindInfo & _
                              App.Lang("Singer") & "，"
            End If

            If tmpFindInfo <> "" Then

                FindIndex = SourceIndex

                JkDataView1.Selected(SourceIndex)

                JkDataView1.TopIndex = SourceIndex

                ' The number is read only for the matching row, for the status message.
                tmpSongNumber = JkDataView1.Item(SourceIndex, ClassColumnIndex.ColumnIndexType.Number)


                Me.ActInfo.Text() = String.Format(App.Lang("FindTextHave"), tmpSongNumber, tmpFindInfo)

                Exit For

            End If

        Next

        If (tmpFindInfo = "") Then
            If (FindIndex = -1) Then
                MessageBox.Show(App.Lang("FindDontHave"), App.Lang("FindEnd"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If MessageBox.Show(App.Lang("FindDontHave") & App.Lang("FindIsBegin"), App.Lang("FindEnd"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    FindIndex = -1
                    FindTextNext()
                End If
            End If

        End If

    End Sub

#Region "MenuItemUpData_Click(), 执行自动更新  "

    Private Sub MenuItemUpData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemUpData.Click

        ' The updater's path is App.Path joined with UpDateExe.
        If System.IO.File.Exists(App.Path & UpDateExe) Then

            Dim JkOk As Integer
            ' Shell starts the updater without waiting. End then stops this program at once,
            ' without running the form's closing events.
            JkOk = Shell(App.Path & UpDateExe, AppWinStyle.NormalFocus)
            End

        Else
            Dim Resulti As DialogResult

            ' The message shows the full path that was looked for.
            Resulti = MessageBox.Show(App.Lang("DontHaveExecFile") & vbCrLf & _
                                      App.Path & UpDateExe, _
                                      App.Lang("DontRunUpdate"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If

    End Sub

#End Region

#Region "GoAutoUpDate() 檢查自動升級，如有升級重新啟動執行此程式版本"

    Private Sub GoAutoUpDate()

        ' The whole check is done in RunAutoUpDate.
        RunAutoUpDate()

    End Sub

    ''' <summary>
    ''' update3.upd (UpUpDate) in the program folder names the newest version as "Version = ...".
    ''' When that is not the running App.Version, the user is asked with HaveUpDateStr and, on Yes,
    ''' the updater runs as from the Update menu. A missing file or the running version does
    ''' nothing. It runs on the CheckAutoUpdate thread, so the question and the update are handed
    ''' to the window's thread.
    ''' </summary>
    Private Sub RunAutoUpDate()
        If System.IO.File.Exists(App.Path & UpUpDate) Then
            Dim TmpUpDate As New ClassIni(App.Path & UpUpDate)
            ' An empty Version entry is handled like a match, so no question is asked.
            If TmpUpDate("Version") <> "" AndAlso TmpUpDate("Version") <> App.Version Then
                ' Invoke blocks the calling thread until the user has answered and any update has
                ' started.
                Me.Invoke(New MethodInvoker(Sub()
                                                If MessageBox.Show(HaveUpDateStr, App.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                                    MenuItemUpData_Click(Nothing, Nothing)
                                                End If
                                            End Sub))
            End If
        End If
    End Sub

#End Region

#Region "ToolStripMenuItemMakeAppendData 製作灌歌資料"

    ''' <summary>
    ''' Opens the make-song-data window with every file of the selected songs (column 22 holds each
    ''' song's files, one full path a line), the song count, the file count and their total size.
    ''' With no file among the selected songs the window is not opened.
    ''' </summary>
    Private Sub ToolStripMenuItemMakeAppendData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMakeAppendData.Click
        Dim SelectIndex As Integer
        Dim TmpFiles As New List(Of String)
        Dim TmpTotalSize As Long = 0

        For SelectIndex = 0 To JkDataView1.SelectedCount - 1
            ' The column text is split on CRLF and each line is trimmed, so blank lines and
            ' padding are skipped.
            For Each TmpFile As String In Split(CStr(JkDataView1.Item(JkDataView1.SelectIndices(SelectIndex), ClassColumnIndex.ColumnIndexType.FilePath, True, "")), vbCrLf)
                TmpFile = TmpFile.Trim
                If TmpFile <> "" Then
                    TmpFiles.Add(TmpFile)
                    ' The total is a Long, so sizes above the Integer range still add up.
                    TmpTotalSize += New IO.FileInfo(TmpFile).Length
                End If
            Next
        Next

        If TmpFiles.Count > 0 Then
            BaseVar.FmMakeSongDisc.SrcSongPath = TmpFiles.ToArray
            ' The song count includes selected songs with no files, while the file count covers
            ' only the listed files. For example, three songs, one with no files and two with two
            ' files each, show 3 songs and 4 files.
            BaseVar.FmMakeSongDisc.TextBoxSongCount.Text = JkDataView1.SelectedCount.ToString
            BaseVar.FmMakeSongDisc.TextBoxFileCount.Text = TmpFiles.Count.ToString
            BaseVar.FmMakeSongDisc.TextBoxTotalSize.Text = MyStr.SizeToStr(TmpTotalSize)
            ' The window opens modally, so this handler returns only after it is closed.
            BaseVar.FmMakeSongDisc.ShowDialog()
        End If
    End Sub

#End Region

End Class
