' Handles the style editor's attribute editing, style file handling, control ordering, zoom and
' copy/paste. The selected print control is ViewPrint.Controls(SelData.Index), and its attribute
' list is SelData.ControlAttrib, indexed by SelData.AttribIndex. Each attribute edit sends the new
' string through ChangeAttrib, mirrors it into the second column of the matching ListViewAttrib
' row, and then refreshes with ShowView, ChangeMouseXy and RePaintPicture. IsAttribChange guards
' re-entry: every attribute handler here needs it True on entry, clears it while it works and sets
' it True again before leaving. ComboBoxUseControl lists control names in ViewPrint.Controls
' order, so a combo index is used directly as a control index.
Partial Public Class FormStyleEdit
    Inherits System.Windows.Forms.Form

    ' 選擇資料
    ' 滑鼠
    ' 列印類別

    Private Sub TextBoxAttrib_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAttrib.KeyUp
        ' Only Enter commits a typed value, and only when an attribute row is selected and the
        ' attribute list is loaded; other keys leave the text box as an uncommitted draft.
        If e.KeyCode = Keys.Enter AndAlso IsAttribChange AndAlso _
           SelData.AttribIndex > -1 AndAlso Not IsNothing(SelData.ControlAttrib) Then
            Dim TmpAttribIndex As Integer

            ' Clearing the flag first means a second Enter, or another attribute handler, does
            ' nothing until this edit and its refresh are finished.
            IsAttribChange = False
            ' The index is read once and used for every array, list and text box access below, so
            ' all of them refer to the same attribute row.
            TmpAttribIndex = SelData.AttribIndex
            ' ChangeAttrib returns True when the control accepts the text. Only then are the
            ' cached Value and the list row overwritten, so the cache keeps the last accepted
            ' value.
            If ViewPrint.Controls(SelData.Index).ChangeAttrib(SelData.ControlAttrib(TmpAttribIndex).Name, TextBoxAttrib.Text) = True Then
                SelData.ControlAttrib(TmpAttribIndex).Value = TextBoxAttrib.Text
                Me.ListViewAttrib.Items(TmpAttribIndex).SubItems(1).Text = SelData.ControlAttrib(TmpAttribIndex).Value
                IsAttribChange = True

                ShowView()

                ChangeMouseXy()
                RePaintPicture()
                CheckSelUseControl()

                ShowAttrib()

            Else
                ' On rejection the text box goes back to the last accepted value. The view is
                ' still refreshed, so both branches leave the screen in the same state.
                TextBoxAttrib.Text = SelData.ControlAttrib(TmpAttribIndex).Value
                IsAttribChange = True
                ShowView()

                ChangeMouseXy()
                RePaintPicture()

                CheckSelUseControl()

                ShowAttrib()
            End If
            ' Focus and select-all let the user type the next value straight over the old one.
            TextBoxAttrib.Focus()
            TextBoxAttrib.SelectAll()
        End If
    End Sub

    Private Sub ButtonAttribPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAttribPath.Click
        ' Uses the same guard as the Enter handler, so the path button only acts on a selected
        ' attribute of a loaded list.
        If IsAttribChange AndAlso _
           SelData.AttribIndex > -1 AndAlso Not IsNothing(SelData.ControlAttrib) Then
            Dim TmpAttribIndex As Integer

            IsAttribChange = False
            TmpAttribIndex = SelData.AttribIndex
            Me.OpenFileDialog1.AddExtension = False
            Me.OpenFileDialog1.AutoUpgradeEnabled = True
            Me.OpenFileDialog1.CheckFileExists = True
            Me.OpenFileDialog1.CheckPathExists = True
            Me.OpenFileDialog1.DefaultExt = "jpg"
            ' If the current value is an existing file, the dialog opens on that file and its
            ' folder. Otherwise the file name is blanked, and InitialDirectory keeps whatever the
            ' dialog last had.
            If System.IO.File.Exists(SelData.ControlAttrib(TmpAttribIndex).Value) Then
                Dim InitFile As New System.IO.FileInfo(SelData.ControlAttrib(TmpAttribIndex).Value)
                Me.OpenFileDialog1.FileName = InitFile.FullName
                Me.OpenFileDialog1.InitialDirectory = InitFile.DirectoryName
            Else
                Me.OpenFileDialog1.FileName = ""
            End If
            ' FilterIndex 1 selects the image filter, so bmp, jpg and gif files are listed first.
            Me.OpenFileDialog1.Filter = "ImageFile (*.bmp;*.jpg;*.gif)|*.bmp;*.jpg;*.gif|All File (*.*)|*.*"
            Me.OpenFileDialog1.FilterIndex = 1
            Me.OpenFileDialog1.Multiselect = False
            If (Me.OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                ' Here the cached Value is set before ChangeAttrib, and its Boolean result is not
                ' checked, so the list row shows the chosen path whatever the control returns.
                SelData.ControlAttrib(TmpAttribIndex).Value = Me.OpenFileDialog1.FileName
                ViewPrint.Controls(SelData.Index).ChangeAttrib(SelData.ControlAttrib(TmpAttribIndex).Name, SelData.ControlAttrib(TmpAttribIndex).Value)
                Me.ListViewAttrib.Items(TmpAttribIndex).SubItems(1).Text = SelData.ControlAttrib(TmpAttribIndex).Value
                IsAttribChange = True

                ShowView()
                ChangeMouseXy()
                RePaintPicture()
            End If
            ' Reached after OK and after Cancel, so the guard is always restored and a cancelled
            ' dialog leaves the attribute unchanged.
            IsAttribChange = True
        End If
    End Sub

    Private Sub ButtonAttribFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAttribFont.Click
        If IsAttribChange AndAlso _
           SelData.AttribIndex > -1 AndAlso Not IsNothing(SelData.ControlAttrib) Then
            Dim TmpAttribIndex As Integer
            Dim TmpLabel As ClassPrintLabel
            Dim TmpTable As ClassPrintSongTable


            IsAttribChange = False
            TmpAttribIndex = SelData.AttribIndex
            TmpTable = New ClassPrintSongTable
            TmpLabel = New ClassPrintLabel
            ' The control's kind is found by comparing its runtime type name with the names of
            ' freshly created ClassPrintLabel and ClassPrintSongTable instances. Only those two
            ' kinds preload their current font. Any other kind opens the dialog with the font it
            ' held last time.
            Dim TmpStr As String = ViewPrint.Controls(SelData.Index).GetType.Name.ToString
            If TmpStr = TmpLabel.GetType.Name.ToString Then
                Dim TmpPrintLabel As ClassPrintLabel
                TmpPrintLabel = ViewPrint.Controls(SelData.Index)
                Me.FontDialog1.Font = TmpPrintLabel.GetAttribValObj(SelData.ControlAttrib(TmpAttribIndex).Name)
            ElseIf TmpStr = TmpTable.GetType.Name.ToString Then
                Dim TmpPrintSongTable As ClassPrintSongTable
                TmpPrintSongTable = ViewPrint.Controls(SelData.Index)
                Me.FontDialog1.Font = TmpPrintSongTable.GetAttribValObj(SelData.ControlAttrib(TmpAttribIndex).Name)
            End If
            Me.FontDialog1.AllowScriptChange = True
            Me.FontDialog1.FontMustExist = True
            Me.FontDialog1.ShowApply = False
            Me.FontDialog1.ShowColor = False
            Me.FontDialog1.ShowEffects = True
            If (Me.FontDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                ' The chosen font is cloned and wrapped in ClassFont. Its FontStr text is what
                ' gets stored, sent to the control and shown, because attribute values are kept as
                ' strings.
                Dim NewData As New ClassFont(Me.FontDialog1.Font.Clone())
                SelData.ControlAttrib(TmpAttribIndex).Value = NewData.FontStr
                ViewPrint.Controls(SelData.Index).ChangeAttrib(SelData.ControlAttrib(TmpAttribIndex).Name, SelData.ControlAttrib(TmpAttribIndex).Value)
                Me.ListViewAttrib.Items(TmpAttribIndex).SubItems(1).Text = SelData.ControlAttrib(TmpAttribIndex).Value
                IsAttribChange = True

                ShowView()

            End If
            ' Unlike the path handler, ChangeMouseXy and RePaintPicture run even when the dialog
            ' is cancelled.
            IsAttribChange = True
            ChangeMouseXy()
            RePaintPicture()
        End If
    End Sub

    Private Sub ButtonAttribColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAttribColor.Click
        If IsAttribChange AndAlso _
           SelData.AttribIndex > -1 AndAlso Not IsNothing(SelData.ControlAttrib) Then
            Dim TmpAttribIndex As Integer
            Dim TmpLabel As ClassPrintLabel
            Dim TmpTable As ClassPrintSongTable
            Dim TmpImage As ClassPrintImage

            IsAttribChange = False
            TmpAttribIndex = SelData.AttribIndex

            TmpTable = New ClassPrintSongTable
            TmpLabel = New ClassPrintLabel
            TmpImage = New ClassPrintImage
            ' Uses the same type-name matching as the font handler, with image controls added. A
            ' control of any other kind opens the dialog on its previous colour.
            Dim TmpStr As String = ViewPrint.Controls(SelData.Index).GetType.Name.ToString
            If TmpStr = TmpLabel.GetType.Name.ToString Then
                Dim TmpPrintLabel As ClassPrintLabel
                TmpPrintLabel = ViewPrint.Controls(SelData.Index)
                Me.ColorDialog1.Color = TmpPrintLabel.GetAttribValObj(SelData.ControlAttrib(TmpAttribIndex).Name)
            ElseIf TmpStr = TmpTable.GetType.Name.ToString Then
                Dim TmpPrintSongTable As ClassPrintSongTable
                TmpPrintSongTable = ViewPrint.Controls(SelData.Index)
                Me.ColorDialog1.Color = TmpPrintSongTable.GetAttribValObj(SelData.ControlAttrib(TmpAttribIndex).Name)
            ElseIf TmpStr = TmpImage.GetType.Name.ToString Then
                Dim TmpPrintImage As ClassPrintImage
                TmpPrintImage = ViewPrint.Controls(SelData.Index)
                Me.ColorDialog1.Color = TmpPrintImage.GetAttribValObj(SelData.ControlAttrib(TmpAttribIndex).Name)
            End If
            Me.ColorDialog1.AnyColor = True
            Me.ColorDialog1.AllowFullOpen = True
            Me.ColorDialog1.SolidColorOnly = False
            Me.ColorDialog1.FullOpen = True
            If (Me.ColorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                ' The colour is stored in its ClassColor RGBHex string form, so the attribute
                ' list, the list view and ChangeAttrib all receive text.
                Dim NewData As New ClassColor(Me.ColorDialog1.Color)
                SelData.ControlAttrib(TmpAttribIndex).Value = NewData.RGBHex
                ViewPrint.Controls(SelData.Index).ChangeAttrib(SelData.ControlAttrib(TmpAttribIndex).Name, SelData.ControlAttrib(TmpAttribIndex).Value)

                Me.ListViewAttrib.Items(TmpAttribIndex).SubItems(1).Text = SelData.ControlAttrib(TmpAttribIndex).Value
                IsAttribChange = True

                ShowView()

            End If
            ' Runs whether the dialog returned OK or not, so the guard is restored and the picture
            ' is redrawn in both cases.
            IsAttribChange = True
            ChangeMouseXy()
            RePaintPicture()
        End If
    End Sub

    Private Sub TextBoxAttrib_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxAttrib.TextChanged

    End Sub


    Private Sub ChangeAttribValue(ByVal TmpAttribName As String, ByVal TmpValue As String)

    End Sub

    ''' <summary>
    ''' Clears both the visible list and the cached array, then resets the attribute index, so no
    ''' handler can index into a list that is gone.
    ''' </summary>
    Private Sub ClearAttrib()
        ListViewAttrib.Items.Clear()
        SelData.ControlAttrib = Nothing
        NoSelectAttrib()
    End Sub

    ''' <summary>
    ''' An AttribIndex of -1 is the "no attribute selected" state that every attribute handler
    ''' rejects. Hiding the inputs keeps the editors from showing a stale value.
    ''' </summary>
    Private Sub NoSelectAttrib()
        SelData.AttribIndex = -1
        NoShowAttribInput()
    End Sub

    ''' <summary>
    ''' Hides all five editors: combo box, text box, and the font, colour and path buttons.
    ''' </summary>
    Private Sub NoShowAttribInput()
        ComboBoxAttrib.Visible = False
        TextBoxAttrib.Visible = False
        ButtonAttribFont.Visible = False
        ButtonAttribColor.Visible = False
        ButtonAttribPath.Visible = False
    End Sub

    ''' <summary>
    ''' Open sets FilePath before loading, so a later Save writes back to the opened file. The
    ''' dialog starts in BaseVar.PaperStyleDir, with the current file preselected when there is one.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.Filter = "Style File (*" & BaseVar.PaperStyleExt & ")|*" & BaseVar.PaperStyleExt & "|All File (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.InitialDirectory = BaseVar.PaperStyleDir
        If Not Me.ViewPrint.FilePath = "" Then
            OpenFileDialog1.FileName = Me.ViewPrint.FilePath
        Else
            OpenFileDialog1.FileName = ""
        End If
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.Title = App.Lang("Open style")
        If (OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            Me.ViewPrint.FilePath = OpenFileDialog1.FileName
            LoadFile(Me.ViewPrint.FilePath)
        End If
    End Sub

    ''' <summary>
    ''' When a path is known, the style XML is written only if that file's directory still exists.
    ''' Otherwise nothing is saved and no message appears. With no path yet, the handler falls
    ''' through to Save As.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Dim TmpFile As String
        TmpFile = Me.ViewPrint.FilePath
        If Not TmpFile = "" Then
            Dim InitFile As New System.IO.FileInfo(TmpFile)
            If InitFile.Directory.Exists Then ViewPrint.SaveXml(TmpFile)
        Else
            SaveAs()
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveAs()
    End Sub

    ''' <summary>
    ''' Only the file name, not the directory, is prefilled; the dialog starts in the style folder.
    ''' AddExtension with DefaultExt "Style.xml" appends it when the user types no extension.
    ''' </summary>
    Private Sub SaveAs()
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.CheckPathExists = True
        SaveFileDialog1.DefaultExt = "Style.xml"
        If Not Me.ViewPrint.FilePath = "" Then
            Dim InitFile As New System.IO.FileInfo(Me.ViewPrint.FilePath)
            SaveFileDialog1.FileName = InitFile.Name
        Else
            SaveFileDialog1.FileName = ""
        End If
        SaveFileDialog1.Filter = "Style File (*" & BaseVar.PaperStyleExt & ")|*" & BaseVar.PaperStyleExt & "|All File (*.*)|*.*"
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.InitialDirectory = BaseVar.PaperStyleDir
        SaveFileDialog1.Title = App.Lang("saves new style")
        If (SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            ' FilePath is updated before writing, so later plain Saves go to the new file.
            Me.ViewPrint.FilePath = SaveFileDialog1.FileName
            ViewPrint.SaveXml(Me.ViewPrint.FilePath)
        End If
    End Sub

    ''' <summary>
    ''' Shows the same dialog as Open but never assigns FilePath. The chosen file is loaded, yet
    ''' Save keeps writing to the previously opened file.
    ''' </summary>
    Private Sub LoadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadAsToolStripMenuItem.Click
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.Filter = "Style File (*" & BaseVar.PaperStyleExt & ")|*" & BaseVar.PaperStyleExt & "|All File (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.InitialDirectory = BaseVar.PaperStyleDir
        If Not Me.ViewPrint.FilePath = "" Then
            OpenFileDialog1.FileName = Me.ViewPrint.FilePath
        Else
            OpenFileDialog1.FileName = ""
        End If
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.Title = App.Lang("Converges style")
        If (OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            LoadFile(OpenFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' An empty argument falls back to the current FilePath. The combo box is cleared before the
    ''' path checks, so a missing or empty path still leaves it empty.
    ''' </summary>
    Private Sub LoadFile(Optional ByVal TmpPath As String = "")
        Dim itest As Integer
        ComboBoxUseControl.Items.Clear()
        If TmpPath = "" Then TmpPath = Me.ViewPrint.FilePath
        If Not TmpPath = "" Then
            If System.IO.File.Exists(TmpPath) Then
                ViewPrint.LoadXml(TmpPath)
                ' Names are added in control order, which keeps the invariant that combo index i
                ' names ViewPrint.Controls(i). Copy and the up/down buttons rely on it.
                Dim TmpEndIndex As Integer = ViewPrint.Controls.Count - 1
                If TmpEndIndex >= 0 Then
                    For itest = 0 To TmpEndIndex
                        Dim TmpControls As Object
                        TmpControls = ViewPrint.Controls(itest)
                        ComboBoxUseControl.Items.Add(TmpControls.Name)
                    Next itest
                End If
                ' After loading, nothing is selected and no mouse action is pending, so stale
                ' indexes from the previous style are not reused.
                ComboBoxUseControl.SelectedIndex = -1
                ComboBoxUseControl.Text = ""
                Mouse.ActType = ClassMouse.ActTypeEnum.None
                SelData.SelectType = ClassSelectType.SelectTypeEnum.None
                ShowView()
                CheckSelUseControl()
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        If VScrollBar1.Visible Then
            Dim MouseIntValue As Integer
            ' Only the wheel's direction is used: any positive Delta moves one step up and any
            ' other value one step down. For example, Value 5 with Delta 120 gives 4, and Delta
            ' -240 gives 6.
            MouseIntValue = e.Delta
            If MouseIntValue > 0 Then MouseIntValue = 1 Else MouseIntValue = -1
            Dim TmpValue As Integer = VScrollBar1.Value - MouseIntValue
            ' The result is clamped to 0..Maximum, and the scroll bar is written only when the
            ' value actually changes.
            If TmpValue < 0 Then TmpValue = 0
            If TmpValue > VScrollBar1.Maximum Then TmpValue = VScrollBar1.Maximum
            If Not TmpValue = VScrollBar1.Value Then VScrollBar1.Value = TmpValue
        End If
    End Sub

    Private Sub Panel4_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelView.Paint

    End Sub

    Private Sub ToolStripButtonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrint.Click
        ViewPrint.Print()
    End Sub

    Private Sub ToolStripButtonUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonUp.Click
        ' Only a placed control (UseControl) with a valid index can move. The Count - 1 check
        ' ensures Index + 1 exists.
        If SelData.SelectType = ClassSelectType.SelectTypeEnum.UseControl AndAlso SelData.Index > -1 Then
            If SelData.Index < ViewPrint.Controls.Count - 1 Then
                Dim Index As Integer = SelData.Index
                ' Example: with five controls and Index 2, controls 2 and 3 swap, both combo texts
                ' are rewritten to match, and the combo selection moves to 3. SelData.Index is set
                ' to -1 first, and the selection is then reapplied through the combo box.
                If ViewPrint.ControlsSwap(Index, Index + 1) Then
                    SelData.Index = -1
                    IsAttribChange = False
                    ComboBoxUseControl.Items(Index) = ViewPrint.Controls(Index).Name
                    ComboBoxUseControl.Items(Index + 1) = ViewPrint.Controls(Index + 1).Name
                    ShowView()
                    IsAttribChange = True
                    ComboBoxUseControl.SelectedIndex = Index + 1

                End If
            End If
        End If
    End Sub

    Private Sub ToolStripButtonDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonDown.Click
        If SelData.SelectType = ClassSelectType.SelectTypeEnum.UseControl AndAlso SelData.Index > -1 Then
            ' The mirror of the up button: Index must be above 0 so that Index - 1 exists. Here
            ' the guard is set True again before ShowView runs, not after.
            If SelData.Index > 0 Then
                Dim Index As Integer = SelData.Index
                If ViewPrint.ControlsSwap(Index, Index - 1) Then
                    SelData.Index = -1
                    IsAttribChange = False
                    ComboBoxUseControl.Items(Index) = ViewPrint.Controls(Index).Name
                    ComboBoxUseControl.Items(Index - 1) = ViewPrint.Controls(Index - 1).Name
                    IsAttribChange = True
                    ShowView()
                    ComboBoxUseControl.SelectedIndex = Index - 1

                End If
            End If
        End If
    End Sub

    Private Sub ToolStripButtonZoomAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomAdd.Click
        ' Each click changes the zoom by 0.1. The add button is disabled at 2.4 or more, and the
        ' decrease button below 0.3. Both handlers recompute both buttons, so whichever was
        ' clicked, the other is re-enabled.
        ViewPrint.ViewZoom = ViewPrint.ViewZoom + 0.1
        If ViewPrint.ViewZoom >= 2.4 Then
            Me.ToolStripButtonZoomAdd.Enabled = False
        Else
            Me.ToolStripButtonZoomAdd.Enabled = True
        End If
        If ViewPrint.ViewZoom < 0.3 Then
            Me.ToolStripButtonDec.Enabled = False
        Else
            Me.ToolStripButtonDec.Enabled = True
        End If
        ' The view is redrawn at the new scale before ChangeLeftTop and CheckSelUseControl run.
        ShowView()
        ChangeLeftTop()
        CheckSelUseControl()
    End Sub

    Private Sub ToolStripButtonDec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonDec.Click
        ViewPrint.ViewZoom = ViewPrint.ViewZoom - 0.1
        If ViewPrint.ViewZoom >= 2.4 Then
            Me.ToolStripButtonZoomAdd.Enabled = False
        Else
            Me.ToolStripButtonZoomAdd.Enabled = True
        End If
        If ViewPrint.ViewZoom < 0.3 Then
            Me.ToolStripButtonDec.Enabled = False
        Else
            Me.ToolStripButtonDec.Enabled = True
        End If
        ShowView()
        ChangeLeftTop()
        CheckSelUseControl()
    End Sub

    Private Sub ToolStripButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonCopy.Click
        Dim i As Integer
        ' The combo index doubles as the control index because of the ordering kept by LoadFile
        ' and Paste.
        i = ComboBoxUseControl.SelectedIndex
        If i > -1 Then
            Dim TmpPrintControl
            TmpPrintControl = ViewPrint.Controls(i)
            ' The buffer holds a clone, so later edits to the placed control do not alter what
            ' gets pasted. TmpPrintControl is untyped, so Clone and Name are bound late, at run
            ' time.
            ControlCopyBuffer = TmpPrintControl.Clone
            Me.ToolStripButtonPaste.Enabled = True
        End If
    End Sub

    Private Sub ToolStripButtonPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPaste.Click
        If Not IsNothing(ControlCopyBuffer) Then
            Dim TmpPrintControl
            ' The buffer is cloned again on each paste, so it can be pasted any number of times
            ' without two placed controls sharing one object.
            TmpPrintControl = ControlCopyBuffer.Clone
            Dim TmpName As String
            TmpName = TmpPrintControl.Name
            ' The name is passed through MyStr.AddNumeric repeatedly until no combo item matches
            ' it, so every pasted control gets a name not yet in the list.
            While ComboBoxUseControl.Items.IndexOf(TmpName) >= 0
                TmpName = MyStr.AddNumeric(TmpName, True)
            End While
            TmpPrintControl.Name = TmpName
            ' Adding to the end of both ViewPrint.Controls and the combo box keeps their indexes
            ' aligned, and the last combo item is then the pasted control.
            ViewPrint.ControlsAdd(TmpPrintControl)
            ComboBoxUseControl.Items.Add(TmpPrintControl.Name)
            ShowView()
            ListView1.SelectedItems.Clear()
            ListView1.Items(0).Selected = True
            ComboBoxUseControl.SelectedIndex = ComboBoxUseControl.Items.Count - 1

        End If
    End Sub

    Private Sub FormStyleEdit_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

    End Sub

    Private Sub FormStyleEdit_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseHover

    End Sub

End Class


''' <summary>
''' Holds the editor's current selection. Index points into ViewPrint.Controls and AttribIndex into
''' ControlAttrib, and -1 in either means nothing is selected.
''' </summary>
Public Class ClassSelectType
    Public Enum SelectTypeEnum
        None = 0
        Control = 1
        ''' <summary>
        ''' UseControl is the only kind of selection the up/down buttons accept.
        ''' </summary>
        UseControl = 2
    End Enum
    Public SelectType As SelectTypeEnum
    Public Index As Integer
    Public AttribIndex As Integer
    Public ControlAttrib() As ClassAttribType
    Public Sub New()
        SelectType = SelectTypeEnum.None
        Index = -1
        AttribIndex = -1
        ' A Nothing ControlAttrib is the "no list loaded" state, which every attribute handler
        ' tests before indexing.
        ControlAttrib = Nothing
    End Sub
End Class

''' <summary>
''' Describes one attribute row. Name is the key passed to ChangeAttrib and GetAttribValObj, and
''' Value is the string form shown in the second list column. Every field starts as an empty string,
''' so no field reads as Nothing.
''' </summary>
Public Class ClassAttribType
    Public Name As String
    Public Text As String
    Public Value As String
    Public Type As String
    Public Tooltip As String
    Public Sub New()
        Name = ""
        Text = ""
        Value = ""
        Type = ""
        Tooltip = ""
    End Sub
End Class
