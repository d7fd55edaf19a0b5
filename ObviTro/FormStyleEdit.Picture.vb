' Turns mouse input on the PictureBox preview into edits of the print layout held by ViewPrint:
' placing new elements drawn as a rectangle, and moving or resizing the selected one. MouseDown
' picks the action, stores it in Mouse.ActType and records anchor points. MouseMove updates
' Mouse.BeginPoint and EndPoint and repaints. The Paint handler draws the outline and also
' normalizes the stored rectangle, and MouseUp writes the result back in unzoomed layout units
' before resetting ActType to None. SelData holds the mode and chosen tool set from ListView1
' clicks; ComboBoxUseControl indexes are used directly as ViewPrint.Controls indexes, so both
' lists must keep the same order.
Imports System.Drawing.Drawing2D
Partial Public Class FormStyleEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In selection mode the press hit-tests the layout elements from the highest index down, so a
    ''' later element wins over an earlier one where they overlap; in drawing mode it starts a new
    ''' rectangle instead.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button = MouseButtons.Left Then
            Select Case SelData.SelectType
                Case ClassSelectType.SelectTypeEnum.None, ClassSelectType.SelectTypeEnum.UseControl
                    Dim Max, TmpIndex, i As Integer
                    Dim IsSelControl As Boolean
                    Dim ToppestControl As Object

                    ' Max comes from the combo count but is used to index ViewPrint.Controls, so
                    ' both must have the same length and order.
                    Max = ComboBoxUseControl.Items.Count - 1
                    If Max > -1 Then
                        TmpIndex = ComboBoxUseControl.SelectedIndex
                        IsSelControl = False
                        ToppestControl = Nothing
                        For i = Max To 0 Step -1
                            ToppestControl = ViewPrint.Controls(i)
                            Dim x1, y1, x2, y2 As Integer
                            ' Layout positions are in unzoomed units; multiplying by ViewZoom
                            ' gives picture box pixels, and x2/y2 are the inclusive last pixel.
                            ' Example: X 10, width 40, zoom 2 gives x1 20 and x2 99.
                            x1 = ToppestControl.Location.X * ViewPrint.ViewZoom
                            y1 = ToppestControl.Location.Y * ViewPrint.ViewZoom
                            x2 = x1 + ToppestControl.Size.Width * ViewPrint.ViewZoom - 1
                            y2 = y1 + ToppestControl.Size.Height * ViewPrint.ViewZoom - 1

                            ' The 2-pixel margin matches the corner handles drawn in Paint, which
                            ' reach 2 pixels past the outline, so a press on a handle still counts
                            ' as a hit.
                            If e.X >= x1 - 2 AndAlso e.X <= x2 + 2 AndAlso e.Y >= y1 - 2 AndAlso e.Y <= y2 + 2 Then
                                IsSelControl = True
                                ' Setting SelectedIndex raises
                                ' ComboBoxUseControl_SelectedIndexChanged. Copy is disabled only
                                ' when the hit element's type name, compared upper-cased, is that
                                ' of ClassPrintSongTable.
                                If i <> ComboBoxUseControl.SelectedIndex Then
                                    ComboBoxUseControl.SelectedIndex = i
                                    If ToppestControl.GetType.Name.ToUpper <> New ClassPrintSongTable().GetType.Name.ToUpper Then
                                        ToolStripButtonCopy.Enabled = True
                                    Else
                                        ToolStripButtonCopy.Enabled = False
                                    End If
                                End If
                                Exit For
                            End If
                        Next i

                        ' A press on empty area clears the selection, disables copy and leaves
                        ' nothing picked.
                        If IsSelControl = False Then
                            ToolStripButtonCopy.Enabled = False
                            ComboBoxUseControl.SelectedIndex = -1
                            Mouse.ActType = ClassMouse.ActTypeEnum.None

                            SelData.SelectType = ClassSelectType.SelectTypeEnum.None
                            RePaintPicture()
                        Else
                            Dim TmpActType As ClassMouse.ActTypeEnum
                            ' Resize starts only when the press lands on a handle of the element
                            ' that was already selected before this press; a press that picks a
                            ' different element always starts a move.
                            TmpActType = Mouse.IsReSize(e.X, e.Y)

                            If TmpIndex = ComboBoxUseControl.SelectedIndex AndAlso TmpActType <> ClassMouse.ActTypeEnum.None Then
                                Mouse.ActType = TmpActType
                            Else
                                Mouse.ActType = ClassMouse.ActTypeEnum.MoveControl
                                Cursor = Cursors.SizeAll

                                ' DecPoint is the press offset from Mouse.Location, so MouseMove
                                ' can set BeginPoint to cursor minus DecPoint and keep the outline
                                ' under the same grip point; ControlPoint stores the element's
                                ' pixel position for the Ctrl axis lock.
                                Mouse.DecPoint.X = e.X - Mouse.Location.X
                                Mouse.DecPoint.Y = e.Y - Mouse.Location.Y
                                Mouse.ControlPoint.X = ToppestControl.Location.X * ViewPrint.ViewZoom
                                Mouse.ControlPoint.Y = ToppestControl.Location.Y * ViewPrint.ViewZoom
                            End If
                            ' DownPoint is the reference for the deltas MouseMove computes for
                            ' resizing and for the axis lock.
                            Mouse.DownPoint.X = e.X
                            Mouse.DownPoint.Y = e.Y
                        End If
                    End If
                ' Drawing mode: the rectangle starts at the press with zero size; MouseMove fills
                ' EndPoint and Paint derives Mouse.Location and Size from the two points.
                Case ClassSelectType.SelectTypeEnum.Control
                    Mouse.ActType = ClassMouse.ActTypeEnum.PaintControl
                    Mouse.BeginPoint.X = e.X
                    Mouse.BeginPoint.Y = e.Y
                    Mouse.Size.Width = 0
                    Mouse.Size.Height = 0
            End Select
        End If
    End Sub

    ''' <summary>
    ''' With the left button held, recomputes the pending rectangle for the current action and
    ''' repaints; with no button held, only changes the cursor to show what a press would do.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = MouseButtons.Left Then
            Select Case Mouse.ActType
                Case ClassMouse.ActTypeEnum.None
                ' Paint reorders BeginPoint and EndPoint, so dragging up or left from the start
                ' point works too.
                Case ClassMouse.ActTypeEnum.PaintControl
                    Mouse.EndPoint.X = e.X
                    Mouse.EndPoint.Y = e.Y
                    RePaintPicture()
                Case ClassMouse.ActTypeEnum.MoveControl
                    ' Holding Ctrl locks the move to the axis with the larger distance from
                    ' DownPoint, and the other coordinate stays at ControlPoint. Example:
                    ' DownPoint (110,60), cursor (150,62): tx 40, ty 2, so only X follows. When tx
                    ' equals ty neither branch runs and BeginPoint keeps its last value.
                    If My.Computer.Keyboard.CtrlKeyDown Then
                        Dim tx, ty As Integer
                        tx = IIf(e.X > Mouse.DownPoint.X, e.X - Mouse.DownPoint.X, Mouse.DownPoint.X - e.X)
                        ty = IIf(e.Y > Mouse.DownPoint.Y, e.Y - Mouse.DownPoint.Y, Mouse.DownPoint.Y - e.Y)
                        If tx > ty Then
                            Mouse.BeginPoint.X = e.X - Mouse.DecPoint.X
                            Mouse.BeginPoint.Y = Mouse.ControlPoint.Y
                        ElseIf ty > tx Then
                            Mouse.BeginPoint.X = Mouse.ControlPoint.X
                            Mouse.BeginPoint.Y = e.Y - Mouse.DecPoint.Y
                        End If
                    Else
                        Mouse.BeginPoint.X = e.X - Mouse.DecPoint.X
                        Mouse.BeginPoint.Y = e.Y - Mouse.DecPoint.Y
                    End If

                    RePaintPicture()
                ' Each resize case rebuilds BeginPoint and EndPoint from Location and
                ' RightLocation plus the total delta since DownPoint instead of adding to the
                ' previous value, so move events never accumulate; the edges not being dragged
                ' stay fixed.
                Case ClassMouse.ActTypeEnum.ReSizeTopLeft
                    'top+left
                    Mouse.BeginPoint.X = Mouse.Location.X + (e.X - Mouse.DownPoint.X)
                    Mouse.BeginPoint.Y = Mouse.Location.Y + (e.Y - Mouse.DownPoint.Y)
                    Mouse.EndPoint.X = Mouse.RightLocation.X
                    Mouse.EndPoint.Y = Mouse.RightLocation.Y

                    RePaintPicture()
                Case ClassMouse.ActTypeEnum.ReSizeTopCenter
                    'top+center
                    Mouse.BeginPoint.X = Mouse.Location.X
                    Mouse.BeginPoint.Y = Mouse.Location.Y + (e.Y - Mouse.DownPoint.Y)
                    Mouse.EndPoint.X = Mouse.RightLocation.X
                    Mouse.EndPoint.Y = Mouse.RightLocation.Y

                    RePaintPicture()
                Case ClassMouse.ActTypeEnum.ReSizeBottomCenter
                    'bottom+center
                    Mouse.BeginPoint.X = Mouse.Location.X
                    Mouse.BeginPoint.Y = Mouse.Location.Y
                    Mouse.EndPoint.X = Mouse.RightLocation.X
                    Mouse.EndPoint.Y = Mouse.RightLocation.Y + (e.Y - Mouse.DownPoint.Y)

                    RePaintPicture()
                Case ClassMouse.ActTypeEnum.ReSizeLeft
                    ' left
                    Mouse.BeginPoint.X = Mouse.Location.X + (e.X - Mouse.DownPoint.X)
                    Mouse.BeginPoint.Y = Mouse.Location.Y
                    Mouse.EndPoint.X = Mouse.RightLocation.X
                    Mouse.EndPoint.Y = Mouse.RightLocation.Y

                    RePaintPicture()
                Case ClassMouse.ActTypeEnum.ReSizeRight
                    ' right
                    Mouse.BeginPoint.X = Mouse.Location.X
                    Mouse.BeginPoint.Y = Mouse.Location.Y
                    Mouse.EndPoint.X = Mouse.RightLocation.X + (e.X - Mouse.DownPoint.X)
                    Mouse.EndPoint.Y = Mouse.RightLocation.Y

                    RePaintPicture()
                ' Here the moving left edge is carried in EndPoint.X and the fixed right edge in
                ' BeginPoint.X; Paint puts the smaller value first, so the order of the pair does
                ' not matter.
                Case ClassMouse.ActTypeEnum.ReSizeBottomLeft
                    ' bottom+left
                    Mouse.BeginPoint.X = Mouse.RightLocation.X
                    Mouse.BeginPoint.Y = Mouse.Location.Y
                    Mouse.EndPoint.X = Mouse.Location.X + (e.X - Mouse.DownPoint.X)
                    Mouse.EndPoint.Y = Mouse.RightLocation.Y + (e.Y - Mouse.DownPoint.Y)

                    RePaintPicture()
                ' Same crossed order as bottom-left: the moving right edge is in BeginPoint.X and
                ' the fixed left edge in EndPoint.X.
                Case ClassMouse.ActTypeEnum.ReSizeTopRight
                    ' top+right
                    Mouse.BeginPoint.X = Mouse.RightLocation.X + (e.X - Mouse.DownPoint.X)
                    Mouse.BeginPoint.Y = Mouse.Location.Y + (e.Y - Mouse.DownPoint.Y)
                    Mouse.EndPoint.X = Mouse.Location.X
                    Mouse.EndPoint.Y = Mouse.RightLocation.Y

                    RePaintPicture()
                Case ClassMouse.ActTypeEnum.ReSizeBottomRight
                    ' bottom+right
                    Mouse.BeginPoint.X = Mouse.Location.X
                    Mouse.BeginPoint.Y = Mouse.Location.Y
                    Mouse.EndPoint.X = Mouse.RightLocation.X + (e.X - Mouse.DownPoint.X)
                    Mouse.EndPoint.Y = Mouse.RightLocation.Y + (e.Y - Mouse.DownPoint.Y)

                    RePaintPicture()
            End Select
        ElseIf e.Button = MouseButtons.None Then
            ' Hover feedback only; nothing in the layout changes without a button held.
            Select Case Mouse.ActType
                Case ClassMouse.ActTypeEnum.None
                    ' Handle cursors appear only in selection mode with no drag running; IsReSize
                    ' reports which handle, if any, lies under the pointer.
                    If SelData.SelectType = ClassSelectType.SelectTypeEnum.UseControl Then
                        Dim TmpActType As ClassMouse.ActTypeEnum
                        TmpActType = Mouse.IsReSize(e.X, e.Y)

                        Select Case TmpActType
                            Case ClassMouse.ActTypeEnum.ReSizeTopCenter, ClassMouse.ActTypeEnum.ReSizeBottomCenter
                                Cursor = Cursors.SizeNS
                            Case ClassMouse.ActTypeEnum.ReSizeLeft, ClassMouse.ActTypeEnum.ReSizeRight
                                Cursor = Cursors.SizeWE
                            Case ClassMouse.ActTypeEnum.ReSizeTopLeft, ClassMouse.ActTypeEnum.ReSizeBottomRight
                                Cursor = Cursors.SizeNWSE
                            Case ClassMouse.ActTypeEnum.ReSizeTopRight, ClassMouse.ActTypeEnum.ReSizeBottomLeft
                                Cursor = Cursors.SizeNESW
                            Case Else
                                ' Inside the selected element but off every handle, the move
                                ' cursor is shown.
                                If Mouse.IsLocationRectangle(e.X, e.Y) Then
                                    Cursor = Cursors.SizeAll
                                Else
                                    Cursor = Cursors.[Default]
                                End If
                        End Select
                    End If
            End Select
        End If

    End Sub
    ''' <summary>
    ''' The cursor on entry matches the mode: a crosshair while a drawing tool is picked, default
    ''' otherwise; MouseLeave restores the default.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        Select Case SelData.SelectType
            Case ClassSelectType.SelectTypeEnum.None
                Cursor = Cursors.Default
            Case ClassSelectType.SelectTypeEnum.Control
                Cursor = Cursors.Cross
            Case ClassSelectType.SelectTypeEnum.UseControl
                Cursor = Cursors.Default
        End Select
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Commits the action begun in MouseDown. ActType is reset to None after whatever button was
    ''' released, so the next press starts from a clean state.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        If e.Button = MouseButtons.Left Then
            Select Case Mouse.ActType
                Case ClassMouse.ActTypeEnum.None
                    RePaintPicture()
                Case ClassMouse.ActTypeEnum.PaintControl
                    ' Mouse.Size is filled only by the Paint handler while drawing, so a press and
                    ' release with no repaint in between keeps the zero size set in MouseDown and
                    ' creates nothing.
                    If Mouse.Size.Width > 0 AndAlso Mouse.Size.Height > 0 Then
                        '新物件
                        Dim PrintSongTable As New ClassPrintSongTable()
                        Dim PrintLabel As New ClassPrintLabel()
                        Dim PrintImage As New ClassPrintImage()
                        Dim ControlClass As String
                        ' SelData.Index is the ListView item index and item 0 is the selection
                        ' tool, so tool n takes its template from ControlList(n - 1); the
                        ' template's Clone, not the template itself, is added to the layout.
                        ControlClass = ControlList(SelData.Index - 1).GetType.Name.ToString


                        If ControlClass = PrintLabel.GetType.Name.ToString Then
                            Dim NewPrintLabel As New ClassPrintLabel

                            PrintLabel = CType(ControlList(SelData.Index - 1), ClassPrintLabel)
                            NewPrintLabel = CType(PrintLabel.Clone, ClassPrintLabel)

                            Dim ControlName As String
                            ControlName = NewPrintLabel.Name
                            ' The name goes through MyStr.AddNumeric until no combo entry matches
                            ' it; the song table branch does not do this.
                            While ComboBoxUseControl.Items.IndexOf(ControlName) >= 0
                                ControlName = MyStr.AddNumeric(ControlName, True)
                            End While

                            NewPrintLabel.Name = ControlName
                            ' Mouse.Location and Size are in picture box pixels; dividing by
                            ' ViewZoom gives layout units, and the quotient is rounded when
                            ' narrowed to Integer. Example: zoom 2, width 81 gives 40.5, rounded
                            ' to the even 40.
                            NewPrintLabel.Location = New Point(Mouse.Location.X / ViewPrint.ViewZoom, Mouse.Location.Y / ViewPrint.ViewZoom)
                            NewPrintLabel.Size = New Size(Mouse.Size.Width / ViewPrint.ViewZoom, Mouse.Size.Height / ViewPrint.ViewZoom)
                            ViewPrint.ControlsAdd(NewPrintLabel)
                            ComboBoxUseControl.Items.Add(NewPrintLabel.Name)
                        ElseIf ControlClass = PrintSongTable.GetType.Name.ToString Then
                            Dim NewPrintSongTable As New ClassPrintSongTable

                            PrintSongTable = CType(ControlList(SelData.Index - 1), ClassPrintSongTable)
                            NewPrintSongTable = CType(PrintSongTable.Clone, ClassPrintSongTable)

                            NewPrintSongTable.Location = New Point(Mouse.Location.X / ViewPrint.ViewZoom, Mouse.Location.Y / ViewPrint.ViewZoom)
                            NewPrintSongTable.Size = New Size(Mouse.Size.Width / ViewPrint.ViewZoom, Mouse.Size.Height / ViewPrint.ViewZoom)
                            ViewPrint.ControlsAdd(NewPrintSongTable)
                            ComboBoxUseControl.Items.Add(NewPrintSongTable.Name)
                        ElseIf ControlClass = PrintImage.GetType.Name.ToString Then
                            Dim NewPrintImage As New ClassPrintImage

                            PrintImage = CType(ControlList(SelData.Index - 1), ClassPrintImage)
                            NewPrintImage = CType(PrintImage.Clone, ClassPrintImage)

                            Dim ControlName As String
                            ControlName = NewPrintImage.Name
                            While ComboBoxUseControl.Items.IndexOf(ControlName) >= 0
                                ControlName = MyStr.AddNumeric(ControlName, True)
                            End While

                            NewPrintImage.Name = ControlName
                            NewPrintImage.Location = New Point(Mouse.Location.X / ViewPrint.ViewZoom, Mouse.Location.Y / ViewPrint.ViewZoom)
                            NewPrintImage.Size = New Size(Mouse.Size.Width / ViewPrint.ViewZoom, Mouse.Size.Height / ViewPrint.ViewZoom)
                            ViewPrint.ControlsAdd(NewPrintImage)
                            ComboBoxUseControl.Items.Add(NewPrintImage.Name)
                        End If

                        ' After the view is rebuilt, the selection tool is marked in the list and
                        ' the combo moves to its last entry, the one just appended, which raises
                        ' SelectedIndexChanged.
                        ShowView()
                        ListView1.SelectedItems.Clear()
                        ListView1.Items(0).Selected = True
                        ComboBoxUseControl.SelectedIndex = ComboBoxUseControl.Items.Count - 1
                    End If
                Case ClassMouse.ActTypeEnum.MoveControl
                    Dim TmpIndex As Integer
                    Dim ToppestControl As Object
                    TmpIndex = ComboBoxUseControl.SelectedIndex
                    ' The element is held as Object, so X and Y are bound late at run time; only
                    ' its position changes and its size is kept.
                    ToppestControl = ViewPrint.Controls(TmpIndex)
                    With ToppestControl
                        .X = Mouse.BeginPoint.X / ViewPrint.ViewZoom
                        .Y = Mouse.BeginPoint.Y / ViewPrint.ViewZoom

                    End With
                    ShowView()
                    CheckSelUseControl()
                    ShowAttrib()
                Case ClassMouse.ActTypeEnum.ReSizeTopLeft, ClassMouse.ActTypeEnum.ReSizeTopCenter, ClassMouse.ActTypeEnum.ReSizeTopRight, ClassMouse.ActTypeEnum.ReSizeLeft, ClassMouse.ActTypeEnum.ReSizeRight, ClassMouse.ActTypeEnum.ReSizeBottomLeft, ClassMouse.ActTypeEnum.ReSizeBottomCenter, ClassMouse.ActTypeEnum.ReSizeBottomRight
                    Dim TmpIndex As Integer
                    Dim ToppestControl As Object

                    TmpIndex = ComboBoxUseControl.SelectedIndex
                    ToppestControl = ViewPrint.Controls(TmpIndex)

                    With ToppestControl
                        ' The last Paint left BeginPoint as top-left and EndPoint as inclusive
                        ' bottom-right, hence the +1. Example: Begin (20,30), End (119,79), zoom 2
                        ' gives X 10, Y 15, Width 50, Height 25.
                        .X = Mouse.BeginPoint.X / ViewPrint.ViewZoom
                        .Y = Mouse.BeginPoint.Y / ViewPrint.ViewZoom
                        .Width = (Mouse.EndPoint.X - Mouse.BeginPoint.X + 1) / ViewPrint.ViewZoom
                        .Height = (Mouse.EndPoint.Y - Mouse.BeginPoint.Y + 1) / ViewPrint.ViewZoom
                    End With

                    ShowView()
                    CheckSelUseControl()
                    ShowAttrib()
            End Select

        End If

        ' Focus returns to the picture box so it receives keyboard input after the edit.
        Mouse.ActType = ClassMouse.ActTypeEnum.None
        PictureBox1.Focus()
    End Sub
    ''' <summary>
    ''' Keeps the combo text in step when ViewPrint reports a rename, using the element's index in
    ''' ViewPrint.Controls as the combo index; a sender not found there is ignored.
    ''' </summary>
    Private Sub Change_ControlName(ByVal Sender As Object, ByVal TmpNewName As String) Handles ViewPrint.OnChangeArrayListControlName
        Dim Index As Integer
        Index = ViewPrint.Controls.IndexOf(Sender)

        If Index > -1 Then
            ComboBoxUseControl.Items(Index) = TmpNewName
        End If
    End Sub
    ''' <summary>
    ''' Refresh invalidates and repaints at once, so Paint has run, and updated the Mouse fields it
    ''' writes, before this returns.
    ''' </summary>
    Private Sub RePaintPicture()
        PictureBox1.Refresh()
    End Sub
    ''' <summary>
    ''' Draws only while something is picked (SelData.Index above -1). Besides drawing, it writes
    ''' back into Mouse: the drawn rectangle while placing and the normalized corners while
    ''' resizing, which MouseUp then reads.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If SelData.Index > -1 Then
            Dim pen As New Pen(Color.Black, 2.0!)
            pen.DashStyle = DashStyle.Dot
            Dim Brush As New SolidBrush(Color.Black)

            Select Case Mouse.ActType
                Case ClassMouse.ActTypeEnum.PaintControl
                    Dim x, y, w, h As Integer
                    ' Orders the two points so x,y is the top-left, with width and height counting
                    ' both end pixels. Example: Begin (50,40), End (10,20) gives x 10, w 41, y 20,
                    ' h 21; equal points give a size of 1.
                    If Mouse.EndPoint.X > Mouse.BeginPoint.X Then
                        x = Mouse.BeginPoint.X
                        w = Mouse.EndPoint.X - x + 1
                    Else
                        x = Mouse.EndPoint.X
                        w = Mouse.BeginPoint.X - x + 1
                    End If

                    If Mouse.EndPoint.Y > Mouse.BeginPoint.Y Then
                        y = Mouse.BeginPoint.Y
                        h = Mouse.EndPoint.Y - y + 1
                    Else
                        y = Mouse.EndPoint.Y
                        h = Mouse.BeginPoint.Y - y + 1
                    End If

                    Mouse.Location.X = x
                    Mouse.Location.Y = y
                    Mouse.Size.Width = w
                    Mouse.Size.Height = h


                    e.Graphics.DrawRectangle(pen, x, y, w, h)
                Case ClassMouse.ActTypeEnum.MoveControl, ClassMouse.ActTypeEnum.None
                    ' Draws the selected element's outline from Location and Size with four 5x5
                    ' handles centered on its corner pixels, then a second outline of the same
                    ' size at BeginPoint, which follows the cursor during a move.
                    If SelData.SelectType = ClassSelectType.SelectTypeEnum.UseControl Then
                        Dim x, y, w, h As Integer
                        x = Mouse.Location.X
                        y = Mouse.Location.Y
                        w = Mouse.Size.Width
                        h = Mouse.Size.Height

                        e.Graphics.DrawRectangle(pen, x, y, w, h)

                        e.Graphics.FillRectangle(Brush, x - 2, y - 2, 5, 5) 'left-top
                        e.Graphics.FillRectangle(Brush, x + w - 3, y - 2, 5, 5) 'right-top
                        e.Graphics.FillRectangle(Brush, x + w - 3, y + h - 3, 5, 5) 'right-down
                        e.Graphics.FillRectangle(Brush, x - 2, y + h - 3, 5, 5) 'left-down

                        x = Mouse.BeginPoint.X
                        y = Mouse.BeginPoint.Y
                        e.Graphics.DrawRectangle(pen, x, y, w, h)
                    End If
                Case ClassMouse.ActTypeEnum.ReSizeTopLeft, ClassMouse.ActTypeEnum.ReSizeTopCenter, ClassMouse.ActTypeEnum.ReSizeTopRight, ClassMouse.ActTypeEnum.ReSizeLeft, ClassMouse.ActTypeEnum.ReSizeRight, ClassMouse.ActTypeEnum.ReSizeBottomLeft, ClassMouse.ActTypeEnum.ReSizeBottomCenter, ClassMouse.ActTypeEnum.ReSizeBottomRight
                    Dim x, y, w, h As Integer
                    If Mouse.EndPoint.X > Mouse.BeginPoint.X Then
                        x = Mouse.BeginPoint.X
                        w = Mouse.EndPoint.X - x + 1
                    Else
                        x = Mouse.EndPoint.X
                        w = Mouse.BeginPoint.X - x + 1
                    End If

                    If Mouse.EndPoint.Y > Mouse.BeginPoint.Y Then
                        y = Mouse.BeginPoint.Y
                        h = Mouse.EndPoint.Y - y + 1
                    Else
                        y = Mouse.EndPoint.Y
                        h = Mouse.BeginPoint.Y - y + 1
                    End If

                    ' Storing the normalized corners makes EndPoint the inclusive bottom-right
                    ' that MouseUp uses for Width and Height.
                    Mouse.BeginPoint.X = x
                    Mouse.BeginPoint.Y = y
                    Mouse.EndPoint.X = x + w - 1
                    Mouse.EndPoint.Y = y + h - 1

                    e.Graphics.DrawRectangle(pen, x, y, w, h)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Wraps SelData.Index, the picked ListView item index; -1 means nothing is picked, which turns
    ''' drawing off in Paint.
    ''' </summary>
    Private Property SelectIndex() As Integer
        Get
            Return SelData.Index
        End Get
        Set(ByVal Value As Integer)

            SelData.Index = Value

        End Set
    End Property

    Private Sub ListView1_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
    End Sub

    ''' <summary>
    ''' Item 0 returns to selection mode, keeping the element the combo shows; any other item picks
    ''' a drawing tool whose list index MouseUp later uses to find its template.
    ''' </summary>
    Private Sub ListView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseClick
        If ListView1.SelectedIndices.Count > 0 Then
            If ListView1.SelectedIndices(0) = 0 Then
                If ComboBoxUseControl.SelectedIndex > -1 Then
                    SelData.SelectType = ClassSelectType.SelectTypeEnum.UseControl
                    SelectIndex = ComboBoxUseControl.SelectedIndex
                Else
                    SelData.SelectType = ClassSelectType.SelectTypeEnum.None
                    SelectIndex = -1
                End If
                Cursor = Cursors.Default
            Else
                Dim Flag As Boolean
                Flag = True
                Dim SelIndex As Integer
                SelIndex = ListView1.SelectedIndices(0)
                ' Only the last list item is limited to one per layout: if any existing element
                ' has the same type name as that tool's template, an error message is shown and
                ' the tool is refused.
                If ListView1.SelectedIndices(0) = ListView1.Items.Count - 1 AndAlso ViewPrint.Controls.Count > 0 Then
                    Dim ClassName As String
                    ClassName = ControlList(SelIndex - 1).GetType.Name
                    Dim Max As Integer
                    Max = ViewPrint.Controls.Count - 1
                    Dim i As Integer
                    Dim ToppestControl As Object

                    For i = 0 To Max
                        ToppestControl = ViewPrint.Controls(i)

                        If ClassName = ToppestControl.GetType.Name Then
                            Flag = False
                            System.Windows.Forms.MessageBox.Show(App.Lang("Each page layout can only put a song tabulation thing."), App.Lang("Each page layout can only put a song tabulation thing."), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit For
                        End If
                    Next
                End If

                If Flag Then
                    SelData.SelectType = ClassSelectType.SelectTypeEnum.Control
                    SelectIndex = ListView1.SelectedIndices(0)
                Else
                    ' Choosing the tool is undone: the select tool is chosen again and SelData
                    ' follows the element the combo currently shows, if any.
                    ListView1.Items(ListView1.Items.Count - 1).Selected = False
                    ListView1.Items(0).Selected = True
                    If ComboBoxUseControl.SelectedIndex > -1 Then
                        SelData.SelectType = ClassSelectType.SelectTypeEnum.UseControl
                        SelectIndex = ComboBoxUseControl.SelectedIndex
                    Else
                        SelData.SelectType = ClassSelectType.SelectTypeEnum.None
                        SelectIndex = -1
                    End If
                    Cursor = Cursors.Default
                    ComboBoxUseControl.SelectedIndex = SelectIndex
                    CheckSelUseControl()
                End If
            End If
        End If
        ' Any click on the list cancels a pending mouse action.
        Mouse.ActType = ClassMouse.ActTypeEnum.None
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
    End Sub

    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        FormReSize()
    End Sub

    ''' <summary>
    ''' Handles PanelView's Resize, not Panel3's, and repositions through ChangeLeftTop.
    ''' </summary>
    Private Sub Panel4_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelView.Resize
        ChangeLeftTop()
    End Sub

    Private Sub Panel3_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.Resize
    End Sub
    ''' <summary>
    ''' Fits the first list column to Panel3's width less 16 pixels with a floor of 30: a 40-pixel
    ''' panel gives 24, raised to 30. It runs from Panel3's Paint handler.
    ''' </summary>
    Private Sub FormReSize()
        Dim misii As Integer
        misii = Panel3.Width - 16
        If misii < 30 Then misii = 30
        If ListView1.Columns.Count > 0 Then
            ListView1.Columns(0).Width = misii
        End If
    End Sub
    ''' <summary>
    ''' When IsAttribChange is False, index changes, including those made in MouseDown, do not call
    ''' CheckSelUseControl.
    ''' </summary>
    Private Sub ComboBoxUseControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxUseControl.SelectedIndexChanged
        If IsAttribChange = True Then
            CheckSelUseControl()
        End If
    End Sub

End Class
