Imports System.IO
Imports System.Reflection

' The editor is one form on one display, so its tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The style editor's jobs, driven through FormStyleEdit's own handlers and ClassPrint, as a user
''' drives them with the mouse, the keyboard, the toolbar and the attribute list.
''' </summary>
Public Class StyleEditTest
    Implements IDisposable

    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "ObviTroTests-" & Guid.NewGuid.ToString("N"))
    Private Form As FormStyleEdit

    Public Sub New()
        Directory.CreateDirectory(Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing Then Form.Dispose()
        Directory.Delete(Dir, True)
    End Sub

#Region "Helpers"
    Private Shared Function Member(ByVal Owner As Object, ByVal Name As String) As Object
        Dim Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim P As PropertyInfo = Owner.GetType.GetProperty(Name, Flags)
        If P IsNot Nothing Then Return P.GetValue(Owner, Nothing)
        Return Owner.GetType.GetField(Name, Flags).GetValue(Owner)
    End Function

    ''' <summary>
    ''' Calls a private handler or method of the editor, as its controls do.
    ''' </summary>
    Private Function Call_(ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Try
            Return GetType(FormStyleEdit).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, Args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Private ReadOnly Property View As ClassPrint
        Get
            Return CType(Member(Form, "ViewPrint"), ClassPrint)
        End Get
    End Property

    Private ReadOnly Property Combo As ComboBox
        Get
            Return CType(Member(Form, "ComboBoxUseControl"), ComboBox)
        End Get
    End Property

    Private ReadOnly Property Picture As PictureBox
        Get
            Return CType(Member(Form, "PictureBox1"), PictureBox)
        End Get
    End Property

    Private Function ComboNames() As String
        Return String.Join(",", Combo.Items.Cast(Of Object).Select(Function(I) I.ToString))
    End Function

    Private Function ElementNames() As String
        Return String.Join(",", View.Controls.Cast(Of Object).Select(Function(C) CStr(C.Name)))
    End Function

    Private Function OpenEditor() As FormStyleEdit
        Form = New FormStyleEdit
        Form.Show()
        Application.DoEvents()
        Return Form
    End Function

    Private Sub Mouse(ByVal Handler As String, ByVal X As Integer, ByVal Y As Integer, Optional ByVal Button As MouseButtons = MouseButtons.Left)
        Call_("PictureBox1_" & Handler, Picture, New MouseEventArgs(Button, 1, X, Y, 0))
    End Sub

    ''' <summary>
    ''' Picks palette tool Index (0 is the arrow) and drags a frame on the page from (X1, Y1) to (X2, Y2).
    ''' </summary>
    Private Sub Draw(ByVal Index As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)
        Pick(Index)
        Mouse("MouseDown", X1, Y1)
        Mouse("MouseMove", X2, Y2)
        Mouse("MouseUp", X2, Y2)
    End Sub

    ''' <summary>
    ''' Picks palette tool Index (0 is the arrow) without drawing.
    ''' </summary>
    Private Sub Pick(ByVal Index As Integer)
        Dim Palette As ListView = CType(Member(Form, "ListView1"), ListView)
        Palette.SelectedItems.Clear()
        Palette.Items(Index).Selected = True
        Call_("ListView1_MouseClick", Palette, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ''' <summary>
    ''' Runs Job while every dialog it opens is closed with Result.
    ''' </summary>
    Private Sub Answering(ByVal Result As DialogResult, ByVal Job As Action)
        Dim Answer As New Timer With {.Interval = 100}
        AddHandler Answer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(F) F.Modal AndAlso F.Visible).ToList.ForEach(Sub(F) F.DialogResult = Result)
        Answer.Start()
        Try
            Job()
        Finally
            Answer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Picks row Name of the selected element's attribute list, types Text and presses Enter.
    ''' </summary>
    Private Sub TypeAttrib(ByVal Name As String, ByVal Text As String)
        Dim Attribs As ListView = CType(Member(Form, "ListViewAttrib"), ListView)
        Dim Rows As ClassAttribType() = CType(Member(Member(Form, "SelData"), "ControlAttrib"), ClassAttribType())
        Attribs.SelectedItems.Clear()
        Attribs.Items(Array.FindIndex(Rows, Function(R) R.Name = Name)).Selected = True
        Call_("SelectAttrib")
        Dim Box As TextBox = CType(Member(Form, "TextBoxAttrib"), TextBox)
        Assert.True(Box.Visible)
        Box.Text = Text
        Call_("TextBoxAttrib_KeyUp", Box, New KeyEventArgs(Keys.Enter))
    End Sub

    Private Function StyleWithEveryElement() As ClassPrint
        Dim Print As New ClassPrint
        Dim Label As New ClassPrintLabel
        Label.Name = "TitleLabel"
        Label.Location = New Point(50, 40)
        Label.Size = New Size(300, 60)
        Label.Text = "Song book {Page}"
        Label.TextColor.RGBHex = "102030"
        Label.IsShowBackColor = True
        Label.BackColor.RGBHex = "E0E0E0"
        Label.TextAlign = ClassPrintControlEnum.DataAlignType.MiddleCenter
        Print.ControlsAdd(Label)
        Dim Image As New ClassPrintImage
        Image.Name = "Image Box"
        Image.Location = New Point(400, 40)
        Print.ControlsAdd(Image)
        Dim Table As New ClassPrintSongTable
        Table.Name = "Song List"
        Table.Location = New Point(50, 200)
        Table.Size = New Size(700, 800)
        Dim Picture As String = Path.Combine(Dir, "back.bmp")
        Dim Back As New Bitmap(4, 4)
        Back.Save(Picture)
        Back.Dispose()
        Table.BackgroundImagePath = Picture
        Table.ClassifyTextType = ClassPrintControlEnum.ClassifyTextShowType.CenterNone
        Print.ControlsAdd(Table)
        Return Print
    End Function

    Private Shared Function Pixels(ByVal Image As Bitmap, ByVal Area As Rectangle) As Integer
        Dim Count As Integer = 0
        For X As Integer = Area.Left To Area.Right - 1
            For Y As Integer = Area.Top To Area.Bottom - 1
                If Image.GetPixel(X, Y).ToArgb <> Color.White.ToArgb AndAlso Image.GetPixel(X, Y).A <> 0 Then Count += 1
            Next
        Next
        Return Count
    End Function

    ''' <summary>
    ''' The share of A's dark pixels that have a dark pixel of B at most one pixel away.
    ''' </summary>
    Private Shared Function Ink(ByVal A As Bitmap, ByVal B As Bitmap) As Double
        Dim Dark = Function(Image As Bitmap, X As Integer, Y As Integer) X >= 0 AndAlso Y >= 0 AndAlso X < Image.Width AndAlso Y < Image.Height AndAlso Image.GetPixel(X, Y).A > 127 AndAlso Image.GetPixel(X, Y).GetBrightness < 0.5
        Dim Count As Integer = 0, Found As Integer = 0
        For X As Integer = 0 To A.Width - 1
            For Y As Integer = 0 To A.Height - 1
                If Dark(A, X, Y) Then
                    Count += 1
                    If Enumerable.Range(0, 9).Any(Function(N) Dark(B, X + N Mod 3 - 1, Y + N \ 3 - 1)) Then Found += 1
                End If
            Next
        Next
        Return Found / Count
    End Function
#End Region

    <Fact>
    Public Sub StyleSavesAndLoadsBackEqual()
        Dim File1 As String = Path.Combine(Dir, "a.style.xml")
        Dim File2 As String = Path.Combine(Dir, "b.style.xml")
        StyleWithEveryElement().SaveXml(File1)

        Dim Loaded As New ClassPrint
        Loaded.LoadXml(File1)
        Loaded.SaveXml(File2)

        Assert.Equal(New String() {"ClassPrintLabel", "ClassPrintImage", "ClassPrintSongTable"}, Loaded.Controls.Cast(Of Object).Select(Function(C) C.GetType.Name).ToArray)
        Assert.Equal(File.ReadAllText(File1), File.ReadAllText(File2))
        Assert.Equal("Song book {Page}", CType(Loaded.Controls(0), ClassPrintLabel).Text)
        Assert.Equal(New Point(400, 40), CType(Loaded.Controls(1), ClassPrintImage).Location)
        Assert.Equal(Path.Combine(Dir, "back.bmp"), CType(Loaded.Controls(2), ClassPrintSongTable).BackgroundImagePath)
    End Sub

    <Fact>
    Public Sub EachElementPaintsOnThePage()
        Dim Print As ClassPrint = StyleWithEveryElement()
        Print.GetPageInfo()
        Print.ViewZoom = 1
        Print.ViewRefresh()
        Dim Page As Bitmap = Print.ViewImage
        Assert.True(Pixels(Page, New Rectangle(50, 40, 300, 60)) > 1000, "label")
        Assert.True(Pixels(Page, New Rectangle(400, 40, 100, 100)) > 100, "image box")
        Assert.True(Pixels(Page, New Rectangle(50, 200, 700, 800)) > 100, "song list")
    End Sub

    <Fact>
    Public Sub DrawnElementsMoveResizeCopyPasteAndChangeOrder()
        OpenEditor()
        Dim Zoom As Double = View.ViewZoom
        Draw(1, 20, 20, 119, 59)
        Assert.Equal("TitleLabel", ComboNames())
        Dim Label As ClassPrintLabel = CType(View.Controls(0), ClassPrintLabel)
        Assert.Equal(New Point(CInt(20 / Zoom), CInt(20 / Zoom)), Label.Location)
        Assert.Equal(New Size(CInt(100 / Zoom), CInt(40 / Zoom)), Label.Size)

        ' Move: grab the selected element inside its frame and drag it 30 right, 10 down.
        Mouse("MouseDown", 60, 40)
        Mouse("MouseMove", 90, 50)
        Mouse("MouseUp", 90, 50)
        Assert.Equal(New Point(CInt(50 / Zoom), CInt(30 / Zoom)), Label.Location)

        ' Resize: drag the bottom-right handle 20 further right.
        Dim Right As Integer = CInt(Label.X * Zoom + Label.Width * Zoom - 1)
        Dim Bottom As Integer = CInt(Label.Y * Zoom + Label.Height * Zoom - 1)
        Mouse("MouseDown", Right, Bottom)
        Mouse("MouseMove", Right + 20, Bottom)
        Mouse("MouseUp", Right + 20, Bottom)
        Assert.Equal(CInt(120 / Zoom), Label.Width)

        ' The arrow keys move the selected element by one unit.
        Dim X As Integer = Label.X
        Call_("PictureBox1_PreviewKeyDown", Picture, New PreviewKeyDownEventArgs(Keys.Right))
        Assert.Equal(X + 1, Label.X)

        ' Copy and paste give a second element under a new name; Up swaps it with the first.
        Call_("ToolStripButtonCopy_Click", Form, EventArgs.Empty)
        Call_("ToolStripButtonPaste_Click", Form, EventArgs.Empty)
        Assert.Equal("TitleLabel,TitleLabel1", ComboNames())
        Assert.Equal(ComboNames(), ElementNames())
        Combo.SelectedIndex = 0
        Call_("ToolStripButtonUp_Click", Form, EventArgs.Empty)
        Assert.Equal("TitleLabel1,TitleLabel", ComboNames())
        Assert.Equal(ComboNames(), ElementNames())
        Assert.Equal(1, Combo.SelectedIndex)
        Call_("ToolStripButtonDown_Click", Form, EventArgs.Empty)
        Assert.Equal("TitleLabel,TitleLabel1", ElementNames())
        ' Both elements that changed places still tell the list when they are renamed.
        TypeAttrib("Name", "Moved")
        Combo.SelectedIndex = 1
        TypeAttrib("Name", "Moved1")
        Assert.Equal("Moved,Moved1", ComboNames())
        Assert.Equal(ComboNames(), ElementNames())

        ' Delete removes the selected element from the page and the list.
        Call_("PictureBox1_PreviewKeyDown", Picture, New PreviewKeyDownEventArgs(Keys.Delete))
        Assert.Equal("Moved", ComboNames())
        Assert.Equal(ComboNames(), ElementNames())
    End Sub

    <Fact>
    Public Sub ZoomButtonsScaleThePage()
        OpenEditor()
        Dim Width As Integer = Picture.Width
        Call_("ToolStripButtonZoomAdd_Click", Form, EventArgs.Empty)
        Assert.True(Picture.Width > Width)
        Call_("ToolStripButtonDec_Click", Form, EventArgs.Empty)
        Assert.Equal(Width, Picture.Width)
    End Sub

    <Fact>
    Public Sub AttributeTextTypedWithEnterChangesTheElement()
        OpenEditor()
        Draw(1, 20, 20, 119, 59)
        TypeAttrib("Text", "Index")
        Assert.Equal("Index", CType(View.Controls(0), ClassPrintLabel).Text)
    End Sub

    <Fact>
    Public Sub ClickWithADrawingToolAddsNoElement()
        OpenEditor()
        Draw(1, 20, 20, 119, 59)
        ' A click with the label tool, without a drag, draws no frame and adds nothing.
        Pick(1)
        Mouse("MouseDown", 200, 100)
        Mouse("MouseUp", 200, 100)
        Assert.Equal("TitleLabel", ComboNames())
    End Sub

    <Fact>
    Public Sub RefusedSecondSongListKeepsTheSelectedElement()
        OpenEditor()
        Dim Palette As ListView = CType(Member(Form, "ListView1"), ListView)
        Draw(Palette.Items.Count - 1, 10, 80, 300, 400)
        ' The label tool, then the song list tool, which a page with a song list refuses.
        Pick(1)
        Answering(DialogResult.OK, Sub() Pick(Palette.Items.Count - 1))
        Assert.Equal(0, Combo.SelectedIndex)
        Assert.True(Palette.Items(0).Selected)
    End Sub

    <Fact>
    Public Sub CancelledColourDialogLeavesTheNextEditToTheChosenElement()
        OpenEditor()
        Draw(1, 20, 20, 119, 59)
        Draw(1, 20, 80, 119, 119)
        Dim Attribs As ListView = CType(Member(Form, "ListViewAttrib"), ListView)
        Dim Rows As ClassAttribType() = CType(Member(Member(Form, "SelData"), "ControlAttrib"), ClassAttribType())
        Attribs.Items(Array.FindIndex(Rows, Function(R) R.Name = "TextColor")).Selected = True
        Call_("SelectAttrib")
        Answering(DialogResult.Cancel, Sub() Call_("ButtonAttribColor_Click", Form, EventArgs.Empty))
        ' The first label, chosen in the list after the cancel, takes the next edit.
        Combo.SelectedIndex = 0
        TypeAttrib("Text", "Index")
        Assert.Equal("Index", CType(View.Controls(0), ClassPrintLabel).Text)
    End Sub

    <Fact>
    Public Sub SongListHeadingBandTooNarrowForItsTextStillPaints()
        OpenEditor()
        Dim Palette As ListView = CType(Member(Form, "ListView1"), ListView)
        Draw(Palette.Items.Count - 1, 10, 80, 300, 400)
        ' The inset leaves the heading band of the sample songs no height: the page still paints.
        TypeAttrib("ClassifyBackHeight", "10")
        Assert.Equal(10, CType(View.Controls(0), ClassPrintSongTable).ClassifyBackHeight)
    End Sub

    <Fact>
    Public Sub OpenedStyleCountsAsSavedUntilItChanges()
        Dim File1 As String = Path.Combine(Dir, "open.style.xml")
        StyleWithEveryElement().SaveXml(File1)
        OpenEditor()
        ' With no file yet the editor reports unsaved work, and asks before closing.
        Assert.False(CBool(Call_("CheckHaveSave")))
        ' File > Open: the chosen file becomes the style's path and is loaded.
        View.FilePath = File1
        Call_("LoadFile", File1)
        Assert.Equal("TitleLabel,Image Box,Song List", ComboNames())
        Assert.True(CBool(Call_("CheckHaveSave")))
        CType(View.Controls(0), ClassPrintLabel).Text = "changed"
        Assert.False(CBool(Call_("CheckHaveSave")))
    End Sub

    <Fact>
    Public Sub LabelTextFitsItsBoxOrSizesIt()
        Dim Label As New ClassPrintLabel
        Label.AutoSize = ClassPrintControlEnum.AutoSizeType.BorderSize
        Label.Size = New Size(300, 60)
        Label.Text = "Title"
        Dim Measure As Graphics = Graphics.FromImage(New Bitmap(1, 1))
        Dim Fitted As SizeF = Measure.MeasureString(Label.Text, Label.TextFont.Font)
        Dim OneLarger As SizeF = Measure.MeasureString(Label.Text, New Font(Label.TextFont.Font.FontFamily, Label.TextFont.Size + 1, Label.TextFont.Style, Label.TextFont.Unit))
        Assert.True(Fitted.Width <= 300 AndAlso Fitted.Height <= 60)
        Assert.True(OneLarger.Width > 300 OrElse OneLarger.Height > 60)

        Label.AutoSize = ClassPrintControlEnum.AutoSizeType.TextSize
        Label.Size = New Size(10, 10)
        Assert.Equal(New Size(CInt(Math.Ceiling(Fitted.Width)), CInt(Math.Ceiling(Fitted.Height))), Label.Size)
    End Sub

    <Fact>
    Public Sub AlignPlacesTheElementInThePrintableArea()
        Dim Print As New ClassPrint
        Dim Area As RectangleF = Print.PrintDocument1.DefaultPageSettings.PrintableArea
        ' A printer that reports no printable area (Mono's PDF printer) gives the whole page.
        If Area.Width = 0 Then Area.Size = New SizeF(Print.PrintDocument1.DefaultPageSettings.PaperSize.Width, Print.PrintDocument1.DefaultPageSettings.PaperSize.Height)
        Dim Label As New ClassPrintLabel
        Label.Name = "Page Label"
        Label.Text = "1 / 1"
        Label.Location = New Point(10, 500)
        Label.Size = New Size(200, 40)
        Label.Align = ClassPrintControlEnum.ControlAlignType.Center
        Print.ControlsAdd(Label)
        Dim Image As New ClassPrintImage
        Image.Location = New Point(10, 10)
        Image.Align = ClassPrintControlEnum.ControlAlignType.BottomRight
        Print.ControlsAdd(Image)
        Print.ViewRefresh()
        ' Center moves only across the page; BottomRight puts the box in the corner.
        Assert.Equal(New Point(CInt(Area.Left + (Area.Width - 200) / 2), 500), CType(Print.Controls(0), ClassPrintLabel).Location)
        Assert.Equal(New Point(CInt(Area.Left + Area.Width - 100), CInt(Area.Top + Area.Height - 100)), CType(Print.Controls(1), ClassPrintImage).Location)
    End Sub

    <Fact>
    Public Sub TestPrintWritesThePreviewToAPdfPage()
        Dim Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim Before As Integer = If(Directory.Exists(Folder), Directory.GetFiles(Folder, "*.pdf").Length, 0)
        ' The editor prints its page with its own sample songs.
        OpenEditor()
        Draw(1, 20, 20, 119, 59)
        Dim Palette As ListView = CType(Member(Form, "ListView1"), ListView)
        Draw(Palette.Items.Count - 1, 10, 80, 300, 400)
        Call_("ToolStripButtonPrint_Click", Form, EventArgs.Empty)
        Dim Waited As Integer = 0
        While Waited < 60000 AndAlso (Not Directory.Exists(Folder) OrElse Directory.GetFiles(Folder, "*.pdf").Length = Before)
            Threading.Thread.Sleep(500)
            Waited += 500
        End While
        ' The PDF printer (CUPS with cups-pdf) writes each job to ~/PDF.
        Assert.True(Directory.Exists(Folder) AndAlso Directory.GetFiles(Folder, "*.pdf").Length > Before, "no PDF in " & Folder)
        Dim Newest As String = New DirectoryInfo(Folder).GetFiles("*.pdf").OrderBy(Function(F) F.LastWriteTimeUtc).Last.FullName
        Threading.Thread.Sleep(1000)
        Dim Content As String = File.ReadAllText(Newest, System.Text.Encoding.ASCII)
        Assert.StartsWith("%PDF", Content)
        Assert.Contains("/Type /Page", Content.Replace("/Type/Page", "/Type /Page"))
        ' Its first page, read at the preview's 100 dots an inch (by the PDF printer's Ghostscript),
        ' shows the preview's texts at their size and place.
        Dim Png As String = Path.Combine(Dir, "page.png")
        Process.Start(New ProcessStartInfo("gs", "-q -dSAFER -dBATCH -dNOPAUSE -sDEVICE=png16m -r100 -dLastPage=1 -sOutputFile=""" & Png & """ """ & Newest & """") With {.UseShellExecute = False}).WaitForExit()
        View.ViewZoom = 1
        View.ViewRefresh()
        Dim Preview As Bitmap = View.ViewImage
        Dim Printed As New Bitmap(Png)
        Dim PreviewInPrint As Double = Ink(Preview, Printed), PrintInPreview As Double = Ink(Printed, Preview)
        Printed.Dispose()
        Assert.True(PreviewInPrint > 0.9 AndAlso PrintInPreview > 0.9, PreviewInPrint & " of the preview printed, " & PrintInPreview & " of the print in the preview")
    End Sub
End Class
