' Drives the preview side of a print-style editor form. ViewPrint holds the shared state: printer,
' file path, zoom, song data and the rendered page. Properties and handlers write settings into
' ViewPrint, then ShowView re-renders it and copies the image into PictureBox1, and ChangeLeftTop
' centres or scrolls that picture inside PanelView. Load must call DefControl before it fills the
' palette from ControlList and before any file is loaded. Zoom edits go through ChangeViewZoom,
' which re-renders, re-places the picture and refreshes the selection. Closing compares a fresh
' save with the file on disk to decide whether to prompt.
Option Explicit On
Imports System.IO
Partial Public Class FormStyleEdit
    Inherits System.Windows.Forms.Form

    Public Property SetPrinterName() As String
        Get
            ' An empty cached name is filled from ViewPrint only once, so later reads return the
            ' cache even if ViewPrint.PrintName changes afterwards.
            If _PrinterName = "" Then _PrinterName = ViewPrint.PrintName
            Return _PrinterName
        End Get
        Set(value As String)
            Dim TmpValue As String
            Dim Ndx As Integer
            Dim PtName() As String
            ' The upper-cased value is matched with an exact, case-sensitive Array.IndexOf, so a
            ' match needs the entries of this list to be upper case as well.
            PtName = ViewPrint.ReGetAllPrintName(True)

            TmpValue = value.ToUpper
            Ndx = Array.IndexOf(PtName, TmpValue)
            ' An unknown printer is ignored without notice: ViewPrint, the cache and the preview
            ' all stay as they were.
            If Ndx < 0 Then Return
            ' The caller's original casing is stored, not the upper-cased copy used for the
            ' lookup.
            ViewPrint.PrintName = value
            _PrinterName = value
            ' Re-renders so the preview reflects the newly chosen printer.
            ShowView()
        End Set
    End Property

    ''' <summary>
    ''' IsOpenFile only matters when setting; the getter ignores it and returns ViewPrint's path.
    ''' </summary>
    Public Property FilePath(Optional ByVal IsOpenFile As Boolean = False) As String
        Get
            Return ViewPrint.FilePath
        End Get
        Set(value As String)
            ViewPrint.FilePath = value
            Me.Text = App.Text & " " & App.Version & "   " & ViewPrint.FilePath
            ' Loads from the path just stored, so the title and the loaded file always agree.
            If IsOpenFile Then LoadFile(ViewPrint.FilePath)
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when the file exists and its trimmed text equals the trimmed text of a
    ''' fresh SaveXml of the current design. An empty path or a missing file gives False, so a
    ''' design that was never saved counts as unsaved.
    ''' </summary>
    Private Function CheckHaveSave() As Boolean
        Dim FilePath As String
        Dim CheckOpenData As String
        Dim CheckData As String
        Dim File As FileInfo

        FilePath = Me.FilePath()
        CheckHaveSave = False
        If FilePath <> "" Then
            File = New FileInfo(FilePath)
            If File.Exists Then
                CheckOpenData = My.Computer.FileSystem.ReadAllText(FilePath, System.Text.Encoding.Unicode)
                CheckOpenData = CheckOpenData.Trim

                ' The scratch file lives in App.Path and is overwritten on each call.
                CheckData = App.Path & "Save.Tmp"
                ViewPrint.SaveXml(CheckData)

                ' Both texts are read as Unicode and trimmed, so only leading and trailing
                ' whitespace differences are ignored. Any other difference counts as unsaved.
                CheckData = My.Computer.FileSystem.ReadAllText(CheckData, System.Text.Encoding.Unicode)
                CheckData = CheckData.Trim

                If CheckOpenData = CheckData Then
                    CheckHaveSave = True
                End If
                ' Removes the scratch file so it does not linger between checks.
                If System.IO.File.Exists(App.Path & "Save.Tmp") Then
                    System.IO.File.Delete(App.Path & "Save.Tmp")
                End If
            End If
        End If
    End Function

    Private Sub FormStyleEdit_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim iResult As DialogResult

        ' The state is always stored, but the size only in the Normal state, so a maximized or
        ' minimized size never replaces the restore size.
        App.Ini("StyleEditWindowState") = Me.WindowState
        If Me.WindowState = FormWindowState.Normal Then
            App.Ini("StyleEditWindowWidth") = Me.Width
            App.Ini("StyleEditWindowHeight") = Me.Height
        End If
        ' The settings are written before the prompt, so even a cancelled close keeps the window
        ' geometry.
        App.Ini.SaveFile()
        If CheckHaveSave() = False Then
            ' Yes saves and then closes, No closes without saving, and Cancel keeps the form open.
            iResult = MessageBox.Show(App.Lang("The design after the editor has not been stored yet, store first, leave?"), App.Lang("The design after the editor has not been stored yet, store first, leave?"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            If iResult = DialogResult.Yes Then
                ' With no path or a missing folder, Save As is shown. If no file exists at the
                ' path afterwards, for example because the dialog was cancelled, closing is
                ' cancelled so the design is not lost.
                If FilePath() = "" OrElse New FileInfo(FilePath()).Directory.Exists = False Then
                    SaveAs()
                    If System.IO.File.Exists(FilePath()) = False Then e.Cancel = True
                Else
                    ' Otherwise this reuses the Save menu handler rather than duplicating its
                    ' logic.
                    SaveToolStripMenuItem.PerformClick()
                End If
            Else
                If iResult = DialogResult.Cancel Then e.Cancel = True
            End If
        End If
    End Sub

    Private Sub FormStyleEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim imgList As ImageList
        Dim itm As ListViewItem
        Dim Ndx As Integer
        Dim UseNdx As Integer
        Dim ImageNdx As Integer

        PanelView.Dock = DockStyle.Fill
        ToolStripComboBoxViewZoom.Text = "70 %"
        ListView1.Dock = DockStyle.Fill

        TextBoxAttribTooltip.Dock = DockStyle.Fill

        ' The attribute panel and its list both fill Panel2, less 5 pixels at the bottom.
        PanelAttribList.Top = 0
        PanelAttribList.Left = 0
        PanelAttribList.Width = Panel2.Width
        PanelAttribList.Height = Panel2.Height - 5

        ListViewAttrib.Top = 0
        ListViewAttrib.Left = 0
        ListViewAttrib.Width = Panel2.Width
        ListViewAttrib.Height = Panel2.Height - 5

        ' The printer is pushed into ViewPrint before anything is rendered.
        ViewPrint.PrintName = _PrinterName
        ViewPrint.IsOnlyOnePage = True

        imgList = New ImageList
        ' A 1-pixel-wide image list as tall as TextBoxAttrib sets each row height of
        ' ListViewAttrib to that textbox height.
        imgList.ImageSize = New System.Drawing.Size(1, TextBoxAttrib.Height)
        ListViewAttrib.SmallImageList = imgList

        ' Must run before the palette loop, which reads ControlList, and before any file load,
        ' which renders against the sample song data.
        DefControl()

        ' With an empty ControlList this is -1 and the loop is skipped, leaving only the Arrow
        ' entry.
        UseNdx = ControlList.Count - 1

        ' ListView 顯示
        ListView1.Columns(0).Name = "Control"
        itm = New ListViewItem
        ' The Arrow selection tool is always item 0 with image 0, and later code preselects it by
        ' that index.
        itm = ListView1.Items.Add("Arrow", App.Lang("Arrow"), 0)
        itm.ToolTipText = App.Lang("Arrow tooltip")

        For Ndx = 0 To UseNdx
            ' The image is chosen by substrings of the upper-cased name, and later tests override
            ' earlier ones. "TitleLabel" gets 1, "Song List" gets 2 and "Image Box" gets 3. A name
            ' with none of these gets no image.
            ImageNdx = 0
            If ControlList(Ndx).name.ToString.ToUpper.IndexOf("LABEL") > -1 Then ImageNdx = 1
            If ControlList(Ndx).name.ToString.ToUpper.IndexOf("LIST") > -1 Then ImageNdx = 2
            If ControlList(Ndx).name.ToString.ToUpper.IndexOf("IMAGE") > -1 Then ImageNdx = 3
            If ImageNdx > 0 Then
                itm = ListView1.Items.Add(ControlList(Ndx).name, App.Lang(ControlList(Ndx).name), ImageNdx)
                ' Tooltips come from the language table under the key name & " Tooltip".
                itm.ToolTipText = App.Lang(ControlList(Ndx).name & " Tooltip")
            Else
                itm = ListView1.Items.Add(ControlList(Ndx).name, App.Lang(ControlList(Ndx).name))
                itm.ToolTipText = App.Lang(ControlList(Ndx).name & " Tooltip")
            End If
        Next

        ' Translates this form's control texts and tooltips into the current language.
        App.Lang.ChangeControlLang(Me, ToolTip1)

        FormReSize()

        ' Preselects the Arrow tool so the editor starts in selection mode.
        ListView1.Items(0).Selected = True

        ' ListViewAttrib
        ListViewAttrib.Columns.Add(App.Lang("Attrib"), 160, HorizontalAlignment.Left)
        ListViewAttrib.Columns.Add(App.Lang("Value"), 120, HorizontalAlignment.Left)
        PanelAttrib.Width = 320

        ' A path assigned before the form loaded, for example through FilePath, triggers a load
        ' here.
        If FilePath() <> "" Then LoadFile("")


        Dim GetData As String
        GetData = App.Ini("StyleEditWindowWidth")
        Dim Width As Integer = Me.Width
        ' A missing or non-numeric setting keeps the designer size.
        If IsNumeric(GetData) Then Width = Convert.ToInt32(GetData)
        GetData = App.Ini("StyleEditWindowHeight")
        Dim Height As Integer = Me.Height
        If IsNumeric(GetData) Then Height = Convert.ToInt32(GetData)
        ' A stored size is used only if it fits the primary screen, with 30 pixels of height kept
        ' free.
        If Width <= Screen.PrimaryScreen.Bounds.Width() Then Me.Width = Width
        If Height <= Screen.PrimaryScreen.Bounds.Height() - 30 Then Me.Height = Height
        ' Centres the form. For example, a 1920-pixel screen and a 1000-pixel form give Left =
        ' 460.
        Dim iLeft As Integer = CInt((Screen.PrimaryScreen.Bounds.Width() - Me.Width) / 2)
        Dim iTop As Integer = CInt((Screen.PrimaryScreen.Bounds.Height() - Me.Height - 30) / 2)
        Me.Top = iTop
        Me.Left = iLeft
        ' The state is applied last, so the size and position above become the restore bounds
        ' before any maximize.
        GetData = App.Ini("StyleEditWindowState")
        If IsNumeric(GetData) Then
            Me.WindowState = CType(Convert.ToInt32(GetData), FormWindowState)
        End If
    End Sub

    ''' <summary>
    ''' Fills ControlList with the palette templates (six labels, an image box and a song table) and
    ''' builds 48 sample song rows for the preview.
    ''' </summary>
    Private Sub DefControl()
        Dim Ndx As Integer
        Dim NewControl As ClassPrintLabel
        Dim NewImageControl As ClassPrintImage
        Dim Lang As String
        Dim NewSongTable As ClassPrintSongTable
        Dim SongLyric As String
        Dim TestLang As String
        Dim TestNdx As String
        Dim SongName As String
        Dim NdxNum As Integer
        Dim LineNdx As Integer
        Dim NewName As String
        Dim Singer As String
        Dim Suit As String

        ' Each label's text holds placeholders such as {Lang}, and BorderSize auto-sizing fits the
        ' box to its text.
        NewControl = New ClassPrintLabel
        NewControl = New ClassPrintLabel
        NewControl.name = "TitleLabel"
        NewControl.text = "Title"
        NewControl.TextAlign = ClassPrintControlEnum.DataAlignType.MiddleLeft
        NewControl.AutoSize = ClassPrintControlEnum.AutoSizeType.BorderSize

        ControlList.Add(NewControl)
        NewControl = New ClassPrintLabel
        NewControl.name = "Lang + Ndx Label"
        NewControl.text = "{Lang}{Ndx}"
        NewControl.TextAlign = ClassPrintControlEnum.DataAlignType.MiddleRight
        NewControl.AutoSize = ClassPrintControlEnum.AutoSizeType.BorderSize

        ControlList.Add(NewControl)
        NewControl = New ClassPrintLabel
        NewControl.name = "Lang Label"
        NewControl.text = "{Lang} Song"
        NewControl.TextAlign = ClassPrintControlEnum.DataAlignType.MiddleRight
        NewControl.AutoSize = ClassPrintControlEnum.AutoSizeType.BorderSize

        ControlList.Add(NewControl)
        NewControl = New ClassPrintLabel
        NewControl.name = "Ndx Label"
        NewControl.text = "{Ndx}"
        NewControl.TextAlign = ClassPrintControlEnum.DataAlignType.MiddleLeft
        NewControl.AutoSize = ClassPrintControlEnum.AutoSizeType.BorderSize

        ControlList.Add(NewControl)
        NewControl = New ClassPrintLabel
        NewControl.name = "Date Label"
        NewControl.text = "{Date}"
        NewControl.TextAlign = ClassPrintControlEnum.DataAlignType.MiddleLeft
        NewControl.AutoSize = ClassPrintControlEnum.AutoSizeType.BorderSize

        ControlList.Add(NewControl)
        NewControl = New ClassPrintLabel
        NewControl.name = "Page + All Page Label"
        NewControl.text = "{Page} / {All Page}"
        NewControl.TextAlign = ClassPrintControlEnum.DataAlignType.MiddleCenter
        NewControl.AutoSize = ClassPrintControlEnum.AutoSizeType.BorderSize

        ControlList.Add(NewControl)

        NewImageControl = New ClassPrintImage
        NewImageControl.name = "Image Box"
        NewImageControl.AutoSize = ClassPrintImage.AutoSizeType.ImageSize

        ControlList.Add(NewImageControl)

        NewSongTable = New ClassPrintSongTable
        NewSongTable.Align = ClassPrintControlEnum.ControlAlignType.Center
        NewSongTable.cols = 2
        NewSongTable.Rows = 20
        NewSongTable.name = "Song List"
        NewSongTable.IsAllShowUnderline = True
        NewSongTable.IsChangeInitialSize = False
        NewSongTable.IsShowBackColor = False
        NewSongTable.IsShowPinyin = ClassPrintSongTable.ShowPinyinType.None
        NewSongTable.IsShowSinger = True
        NewSongTable.Underline = 2
        NewSongTable.ClassifyBackColor.color = Color.Silver
        NewSongTable.ClassifyForeColor.color = Color.Black

        ControlList.Add(NewSongTable)

        ' Sets up 15 columns (indexes 0 to 14). Count must be set before the loop because each
        ' column's item array is sized Count - 1.
        ViewPrint.SongData.Column = New ClassSongDataType(14) {}
        ViewPrint.SongData.ColumnCount = 15
        ViewPrint.SongData.Count = 48
        TestLang = ""
        For Ndx = 0 To 14
            ViewPrint.SongData.Column(Ndx) = New ClassSongDataType
            ViewPrint.SongData.Column(Ndx).Item = New Object(ViewPrint.SongData.Count - 1) {}
        Next
        Suit = App.Lang("Suit")
        SongName = App.Lang("SongName")
        Lang = App.Lang("TestLang")
        SongLyric = App.Lang("SongLyric")
        TestNdx = App.Lang("TestNdx")
        ' StrDup repeats only the first character of its string argument, so the lyric becomes the
        ' text followed by 20 copies of its first character. The singer gets 8 copies.
        SongLyric &= StrDup(20, SongLyric)
        Singer = App.Lang("Singer")
        Singer &= StrDup(8, Singer)
        NewName = ""
        NdxNum = 0
        LineNdx = 0
        ' Rows are grouped by NdxNum. At each group start NdxNum rises, capped at 10, and the
        ' group lasts Int(NdxNum / 2) + 1 rows. For example, row 0 is group 1 (one row), rows 1–2
        ' are group 2, rows 3–4 are group 3, rows 5–7 are group 4, and rows 29–47 are all group
        ' 10.
        For Ndx = 0 To ViewPrint.SongData.Count - 1
            If Ndx = LineNdx Then
                NdxNum += 1
                If NdxNum > 9 Then NdxNum = 10
                LineNdx = CInt(Ndx + Int(NdxNum / 2) + 1)
            End If
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.LangColumnIndex).Item(Ndx) = Lang
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.LyricColumnIndex).Item(Ndx) = SongLyric
            ' All rows in a group share the same index text, for example TestNdx & "_3" for rows 3
            ' and 4.
            NewName = TestNdx & "_" & NdxNum
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.NdxColumnIndex).Item(Ndx) = NewName
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.NumberColumnIndex).Item(Ndx) = "023456"
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.PinyinColumnIndex).Item(Ndx) = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.SingerColumnIndex).Item(Ndx) = Singer
            ' From group 10 on, names grow with the row: CInt(Ndx / 3) extra first characters are
            ' added, so row 30 gets 10. Earlier groups get names exactly NdxNum characters long.
            If NdxNum > 9 Then
                NewName = SongName & StrDup(CInt(Ndx / 3), SongName)
            ElseIf NdxNum > SongName.Length Then
                ' A short SongName is padded with copies of its first character. For example, a
                ' 4-character name in group 6 gets 2 more characters.
                NewName = SongName & StrDup(NdxNum - SongName.Length, SongName)
            Else
                ' The ElseIf guarantees NdxNum does not exceed the length here, so Substring stays
                ' in range.
                NewName = SongName.Substring(0, NdxNum)
            End If
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.SongNameColumnIndex).Item(Ndx) = NewName
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.SongTypeColumnIndex).Item(Ndx) = "DVD,MPG,AVI,MP3,MIDI,CD,CDG"
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.SuitColumnIndex).Item(Ndx) = Suit
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.TwPinyinColumnIndex).Item(Ndx) = "ㄅㄆㄇㄈㄉㄊㄋㄌㄍㄎㄏㄐㄑㄒㄓㄔㄕㄖㄗㄘㄙ一ㄨㄩ"
            ' Every sample row is tagged as a data row rather than a heading.
            ViewPrint.SongData.Column(ViewPrint.SongData.ColumnIndex.DataTypeColumnIndex).Item(Ndx) = ClassPrintSongTableDataEnum.Data
        Next
        ' The songs PrileZa's print job wrote to Print.mdb take the place of the sample rows; an
        ' empty table keeps the samples.
        Dim TmpSampleData As ClassSongData = ViewPrint.SongData
        ViewPrint.SongData = New ClassSongData With {.SetSqlSource = BaseVar.MdbPath, .SetSqlTable = BaseVar.SongTableName, .SetSqlSort = BaseVar.Sortstr}
        ViewPrint.LoadSongData()
        If ViewPrint.SongData.Count <= 0 Then ViewPrint.SongData = TmpSampleData
        ViewPrint.SetPagingAttrib(False, 0, 1, True)
    End Sub

    Private Sub ChangeLeftTop()
        Dim TmpNum As Integer
        Dim TmpValue As Integer

        ' A 30-pixel margin is included. If the panel is wider, the picture is centred: a panel of
        ' 800 and a picture of 600 give (800 - 630) / 2 = 85, plus 5, so Left = 90.
        If PanelView.Width > PictureBox1.Width + 30 Then
            TmpNum = PanelView.Width - (PictureBox1.Width + 30)
            TmpValue = CInt(TmpNum / 2)
            PictureBox1.Left = TmpValue + 5
            HScrollBar1.Visible = False
        Else
            PictureBox1.Left = 5
            HScrollBar1.Visible = True
            HScrollBar1.Minimum = 0
            ' Each scroll step moves ScrollOffset pixels. For example, a picture of 1000, a panel
            ' of 800 and an offset of 10 give a maximum of 230 / 10 + 1 = 24.
            HScrollBar1.Maximum = CInt((PictureBox1.Width + 30 - PanelView.Width) / ScrollOffset + 1)
        End If

        ' Follows the same rule vertically.
        If PanelView.Height > PictureBox1.Height + 30 Then
            TmpNum = PanelView.Height - (PictureBox1.Height + 30)
            TmpValue = CInt(TmpNum / 2)
            PictureBox1.Top = TmpValue + 5
            VScrollBar1.Visible = False
        Else
            PictureBox1.Top = 5
            VScrollBar1.Visible = True
            VScrollBar1.Minimum = 0
            VScrollBar1.Maximum = CInt((PictureBox1.Height + 30 - PanelView.Height) / ScrollOffset + 1)
        End If
    End Sub
#Region "捲軸事件"
    ''' <summary>
    ''' Sends focus back to the picture so keyboard input stays with the editing surface.
    ''' </summary>
    Private Sub VScrollBar1_GotFocus(sender As Object, e As EventArgs) Handles VScrollBar1.GotFocus
        PictureBox1.Focus()
    End Sub

    Private Sub VScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles VScrollBar1.Scroll

    End Sub

    Private Sub HScrollBar1_GotFocus(sender As Object, e As EventArgs) Handles HScrollBar1.GotFocus
        PictureBox1.Focus()
    End Sub

    Private Sub HScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollBar1.Scroll
    End Sub

    Private Sub VScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles VScrollBar1.ValueChanged
        If VScrollBar1.Visible = True Then
            ' Offsets from the 5-pixel margin by Value × ScrollOffset. The Visible check keeps a
            ' hidden bar from undoing the centring set in ChangeLeftTop.
            PictureBox1.Top = 5 - (VScrollBar1.Value * ScrollOffset)
        End If
    End Sub

    Private Sub HScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles HScrollBar1.ValueChanged
        If HScrollBar1.Visible = True Then
            PictureBox1.Left = 5 - (HScrollBar1.Value * ScrollOffset)
        End If
    End Sub
#End Region
    Private Sub ToolStripComboBoxViewZoom_Click(sender As Object, e As EventArgs) Handles ToolStripComboBoxViewZoom.Click

    End Sub

    Private Sub ToolStripComboBoxViewZoom_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ToolStripComboBoxViewZoom.KeyPress

    End Sub

    Private Sub ToolStripComboBoxViewZoom_KeyUp(sender As Object, e As KeyEventArgs) Handles ToolStripComboBoxViewZoom.KeyUp
        ' Typed zoom values are applied only when Enter is pressed.
        If e.KeyCode = Keys.Enter Then
            ChangeViewZoom()
        End If
    End Sub

    Private Sub ToolStripComboBoxViewZoom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBoxViewZoom.SelectedIndexChanged
        ChangeViewZoom()
    End Sub

    ''' <summary>
    ''' Reads text such as "70 %". The trailing % is removed and 70 becomes a ViewZoom of 0.7.
    ''' Values over 200 are clamped to 200, and zero, negative or non-numeric text is ignored.
    ''' </summary>
    Private Sub ChangeViewZoom()
        Dim GetData As String
        Dim NewZoom As Integer
        Dim TmpZoom As Double

        GetData = ToolStripComboBoxViewZoom.Text.Trim
        If GetData <> "" AndAlso GetData.Substring(GetData.Length - 1, 1) = "%" Then
            GetData = GetData.Substring(0, GetData.Length - 1)
        End If
        If IsNumeric(GetData) Then
            NewZoom = CInt(GetData)
            If NewZoom > 200 Then
                NewZoom = 200
                ToolStripComboBoxViewZoom.Text = "200 %"
            End If
            If NewZoom > 0 Then
                TmpZoom = NewZoom / 100
                ViewPrint.ViewZoom = TmpZoom
                ShowView()
                ChangeLeftTop()
                ' Selection handles are recomputed for the new scale before the repaint.
                If SelData.SelectType = ClassSelectType.SelectTypeEnum.UseControl Then
                    CheckSelUseControl()
                End If

                RePaintPicture()
            End If
        End If
        ' Focus returns to the picture even when the input was rejected.
        PictureBox1.Focus()
    End Sub

    Private Sub ToolStripComboBoxViewZoom_TextChanged(sender As Object, e As EventArgs) Handles ToolStripComboBoxViewZoom.TextChanged

    End Sub

    Private Sub ShowView()
        ' Page info is refreshed before rendering so the image matches the current printer and
        ' zoom.
        ViewPrint.GetPageInfo()

        ViewPrint.ViewRefresh(False)

        ' BackImage and the displayed image are separate copies, so drawing on the picture box
        ' image leaves BackImage unchanged for later repaints.
        BackImage = CType(ViewPrint.ViewImage.Clone(), Bitmap)
        ' The picture box is sized to the rendered page; ChangeLeftTop uses this size to centre or
        ' scroll.
        PictureBox1.Width = BackImage.Width
        PictureBox1.Height = BackImage.Height
        PictureBox1.Image = CType(BackImage.Clone(), Image)
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub
End Class
