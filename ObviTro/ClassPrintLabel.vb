' Holds the settings of a printable text label (text, font, colors, optional background fill and
' image, position, size, alignment, line spacing) and draws it onto a printer Graphics or onto a
' preview Bitmap. Setters store a value and raise OnChangeValue or OnChangeName so listeners can
' follow edits. Text, AutoSize, LineHeight, BackgroundImagePath, and Size in BorderSize mode also
' call ChangeAutoSize after storing. Print and ViewPaint both call ChangeAlign with the area
' first, then pass a start point to PaintPrint, which does all the drawing. XmlElement writes each
' setting as a child element with Value and Type attributes; FromXmlElement feeds each child name
' and Value back through ChangeAttrib, and GetAttribValObj reads values by the same names.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Xml

Partial Public Class ClassPrintLabel
    ''' <summary>
    ''' The attribute names passed here ("Text", "AutoSize", "Location", "Size", "LineHeight" and so
    ''' on) are the same keys ChangeAttrib and GetAttribValObj accept, so a listener can route a
    ''' change straight back by name.
    ''' </summary>
    Public Event OnChangeValue(ByVal sender As Object, ByVal AttribName As String, ByVal AttribValue As Object)
    Public Event OnChangeName(ByVal sender As Object, ByVal TmpName As String)

    Private _Name As String

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            ' In Visual Basic, comparing strings with <> treats Nothing and "" as equal, so
            ' changing between them raises no event.
            If _Name <> Value Then
                _Name = Value
                RaiseEvent OnChangeName(Me, _Name)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Tag is a free-form string that Clone copies and XmlElement saves. XmlElement calls
    ''' Tag.GetType, and does the same for Name and Text, so these must not be Nothing when
    ''' serializing.
    ''' </summary>
    Public Tag As String

#Region "Attribs ************************************************************************************************************"
    Protected _Text As String
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal Value As String)
            ' The field is updated before ChangeAutoSize runs and before listeners are told, so
            ' both work with the new text.
            _Text = Value
            ChangeAutoSize()

            RaiseEvent OnChangeValue(Me, "Text", Value)
        End Set
    End Property

    Protected _AutoSize As ClassPrintControlEnum.AutoSizeType
    Public Property AutoSize() As ClassPrintControlEnum.AutoSizeType
        Get
            Return _AutoSize
        End Get
        Set(ByVal Value As ClassPrintControlEnum.AutoSizeType)
            _AutoSize = Value
            ChangeAutoSize()

            RaiseEvent OnChangeValue(Me, "AutoSize", Value)
        End Set
    End Property
    Public Property AutoSizeStr() As String
        Get
            Return _AutoSize.ToString
        End Get
        Set(ByVal Value As String)
            ' GetNames and GetValues list enum members in the same order, so the index of the
            ' matched name picks the matching value. The match is exact and case-sensitive. An
            ' unknown name is ignored: the current mode stays and no event is raised.
            Dim TmpIndex As Integer = Array.IndexOf([Enum].GetNames(GetType(ClassPrintControlEnum.AutoSizeType)), Value)
            If TmpIndex > -1 Then
                Me.AutoSize = [Enum].GetValues(GetType(ClassPrintControlEnum.AutoSizeType))(TmpIndex)
            End If
        End Set
    End Property

    Protected _Location As System.Drawing.Point

    Public Property Location() As System.Drawing.Point
        Get
            Return _Location
        End Get
        Set(ByVal Value As System.Drawing.Point)
            _Location = Value

            RaiseEvent OnChangeValue(Me, "Location", Value)
        End Set
    End Property
    Public Property X() As Integer
        Get
            Return _Location.X
        End Get
        Set(ByVal Value As Integer)
            ' The Location setter already raises OnChangeValue, so a listener receives two
            ' "Location" notifications with the same point for each X or Y change.
            Me.Location = New System.Drawing.Point(Value, _Location.Y)
            RaiseEvent OnChangeValue(Me, "Location", _Location)
        End Set
    End Property
    Public Property Y() As Integer
        Get
            Return _Location.Y
        End Get
        Set(ByVal Value As Integer)
            Me.Location = New System.Drawing.Point(_Location.X, Value)
            RaiseEvent OnChangeValue(Me, "Location", _Location)
        End Set
    End Property

    Protected _Size As System.Drawing.Size
    Public Property Size() As System.Drawing.Size
        Get
            Return _Size
        End Get
        Set(ByVal Value As System.Drawing.Size)
            ' In TextSize mode an assigned size is dropped entirely: nothing is stored and no
            ' event is raised from here. In BorderSize mode ChangeAutoSize runs after the new size
            ' is stored.
            If AutoSize <> ClassPrintControlEnum.AutoSizeType.TextSize Then
                _Size = Value
                If AutoSize = ClassPrintControlEnum.AutoSizeType.BorderSize Then
                    ChangeAutoSize()
                End If

                RaiseEvent OnChangeValue(Me, "Size", Value)
            End If
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return _Size.Width
        End Get
        Set(ByVal Value As Integer)
            ' Because the Size setter may ignore the value in TextSize mode, the event raised
            ' after it can report the unchanged _Size.
            Me.Size = New System.Drawing.Size(Value, _Size.Height)
            RaiseEvent OnChangeValue(Me, "Size", _Size)
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return _Size.Height
        End Get
        Set(ByVal Value As Integer)
            Me.Size = New System.Drawing.Size(_Size.Width, Value)
            RaiseEvent OnChangeValue(Me, "Size", _Size)
        End Set
    End Property

    Protected DefFontUnit As System.Drawing.GraphicsUnit
    Protected DefFontStyle As System.Drawing.FontStyle

    Protected _LineHeight As Integer
    ''' <summary>
    ''' LineHeight is the vertical step added between rows when multi-line text is drawn. A value of
    ''' 0 makes PaintPrint draw the whole text in one DrawString call.
    ''' </summary>
    Public Property LineHeight() As Integer
        Get
            Return _LineHeight
        End Get
        Set(ByVal Value As Integer)
            _LineHeight = Value
            ChangeAutoSize()

            RaiseEvent OnChangeValue(Me, "LineHeight", Value)
        End Set
    End Property

    ''' <summary>
    ''' PaintPrint reads TextFont, TextColor and BackColor without checking for Nothing, so all
    ''' three must be assigned before a label is painted.
    ''' </summary>
    Public TextFont As ClassFont
    Public TextColor As ClassColor

    Public BackColor As ClassColor
    Protected _IsShowBackColor As Boolean
    Public Property IsShowBackColor() As Boolean
        Get
            Return _IsShowBackColor
        End Get
        Set(ByVal Value As Boolean)
            _IsShowBackColor = Value
            RaiseEvent OnChangeValue(Me, "IsShowBackColor", Value)
        End Set
    End Property
    Public BackgroundImage As Bitmap
    Protected _BackgroundImagePath As String
    Public Property BackgroundImagePath() As String
        Get
            Return _BackgroundImagePath
        End Get
        Set(ByVal Value As String)
            ' The previous bitmap is disposed before any replacement is loaded. If the file is
            ' missing, the image is cleared but _BackgroundImagePath keeps its old value, even
            ' though the event reports the new one. If the file exists but fails to load, the new
            ' path is kept and the image stays Nothing.
            If Me.BackgroundImage IsNot Nothing Then Me.BackgroundImage.Dispose()
            If System.IO.File.Exists(Value) = True Then
                _BackgroundImagePath = Value
                Try
                    Me.BackgroundImage = New Bitmap(Value)
                Catch ex As Exception
                    Me.BackgroundImage = Nothing
                End Try
            Else
                Me.BackgroundImage = Nothing
            End If
            ChangeAutoSize()

            RaiseEvent OnChangeValue(Me, "BackgroundImagePath", Value)
        End Set
    End Property

    Protected _TextAlign As ClassPrintControlEnum.DataAlignType
    Public Property TextAlign() As ClassPrintControlEnum.DataAlignType
        Get
            Return _TextAlign
        End Get
        Set(ByVal Value As ClassPrintControlEnum.DataAlignType)
            _TextAlign = Value
            RaiseEvent OnChangeValue(Me, "TextAlign", Value)
        End Set
    End Property
    Property TextAlignStr() As String
        Get
            Return _TextAlign.ToString
        End Get
        Set(ByVal Value As String)
            Dim TmpIndex As Integer = Array.IndexOf([Enum].GetNames(GetType(ClassPrintControlEnum.DataAlignType)), Value)
            If TmpIndex > -1 Then
                Me.TextAlign = [Enum].GetValues(GetType(ClassPrintControlEnum.DataAlignType))(TmpIndex)
            End If
        End Set
    End Property

    Protected _Align As ClassPrintControlEnum.ControlAlignType
    Public Property Align() As ClassPrintControlEnum.ControlAlignType
        Get
            Return _Align
        End Get
        Set(ByVal Value As ClassPrintControlEnum.ControlAlignType)
            _Align = Value
            RaiseEvent OnChangeValue(Me, "Align", Value)
        End Set
    End Property
    Property AlignStr() As String
        Get
            Return _Align.ToString
        End Get
        Set(ByVal Value As String)
            Dim TmpIndex As Integer = Array.IndexOf([Enum].GetNames(GetType(ClassPrintControlEnum.ControlAlignType)), Value)
            If TmpIndex > -1 Then
                Me.Align = [Enum].GetValues(GetType(ClassPrintControlEnum.ControlAlignType))(TmpIndex)
            End If
        End Set
    End Property
#End Region

#Region "Overrided ************************************************************************************************************"

#Region "Print ************************************************************************************************************"
    ''' <summary>
    ''' With a printer Graphics, coordinates start at the hard-margin corner, so the margins are
    ''' subtracted to keep Location measured from the paper edge. For example, Location.X 100 with
    ''' HardMarginX 16.5 gives 83.5, which rounds to 84 on assignment to Integer. ChangeAlign runs
    ''' before Location is read, so any change it makes applies to this print.
    ''' </summary>
    Public Overridable Sub Print(ByRef TmpPrintGraphics As Graphics, ByRef TmpPrinter As System.Drawing.Printing.PrintDocument, ByVal TmpArea As ClassPrintAreaInfo)
        If TmpPrintGraphics IsNot Nothing Then
            ChangeAlign(TmpArea)
            Dim TmpHardMarginX As Single = TmpPrinter.PrinterSettings.DefaultPageSettings.HardMarginX
            Dim TmpHardMarginY As Single = TmpPrinter.PrinterSettings.DefaultPageSettings.HardMarginY
            Dim TmpBeginX As Integer = Me.Location.X - TmpHardMarginX
            Dim TmpBeginY As Integer = Me.Location.Y - TmpHardMarginY
            Me.PaintPrint(TmpPrintGraphics, TmpBeginX, TmpBeginY)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' A preview bitmap has no hard margins, so Location is used unchanged. The Graphics is
    ''' disposed by the Using block, while the bitmap stays owned by the caller.
    ''' </summary>
    Public Overridable Sub ViewPaint(ByRef TmpImage As Bitmap, ByVal TmpArea As ClassPrintAreaInfo)
        If TmpImage IsNot Nothing Then
            Using TmpPrintGraphics As Graphics = Graphics.FromImage(TmpImage)
                ChangeAlign(TmpArea)
                Dim TmpBeginX As Integer = Me.Location.X
                Dim TmpBeginY As Integer = Me.Location.Y
                Me.PaintPrint(TmpPrintGraphics, TmpBeginX, TmpBeginY)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Draws an optional background rectangle, then the text aligned inside the Size box whose
    ''' top-left corner is (TmpBeginX, TmpBeginY). In AutoSize None the text is first cut down until
    ''' it fits. Text with CRLF breaks can be drawn row by row using LineHeight.
    ''' </summary>
    Public Overridable Sub PaintPrint(ByVal TmpPrintGraphics As Graphics, ByVal TmpBeginX As Integer, ByVal TmpBeginY As Integer)
        Dim TmpFont As System.Drawing.Font 'Font
        Dim TmpFontSize As Integer

        ' This font copy is created up front so the final Dispose at the end has an object on
        ' every path, including when nothing is drawn.
        Dim TmpTextFont As New ClassFont(TextFont.FontName, TextFont.Size, TextFont.Style, TextFont.Unit)

        Dim x As Single
        Dim y As Single
        Dim w As Single
        Dim h As Single

        Dim TmpBounds As System.Drawing.SizeF

        Dim TmpWidth As Integer = Me.Size.Width
        Dim TmpHeight As Integer = Me.Size.Height

        Dim TmpText As String = _Text

        ' Nothing is drawn, not even the background, when either dimension is zero or the text is
        ' empty; a Nothing text also compares equal to "" here.
        If TmpWidth > 0 AndAlso TmpHeight > 0 AndAlso TmpText <> "" Then
            If _IsShowBackColor = True Then
                x = TmpBeginX
                y = TmpBeginY
                w = TmpWidth
                h = TmpHeight
                TmpPrintGraphics.FillRectangle(Me.BackColor.SolidBrush, x, y, w, h)
            End If

            ' The cloned font is used only to measure the text. Drawing uses TmpTextFont, which is
            ' rebuilt from the name, size, style and unit.
            TmpFont = CType(TextFont.Font.Clone(), Drawing.Font)
            TmpFontSize = TmpFont.Size
            TmpBounds = TmpPrintGraphics.MeasureString(TmpText, TmpFont)

            If _AutoSize = ClassPrintControlEnum.AutoSizeType.None Then
                ' Only in None mode, characters are removed from the end one at a time until the
                ' measured box fits. For example, in a 50-wide box, "ABCDEF" measuring 60 loses
                ' "F" and is measured again. If even one character does not fit, the text becomes
                ' "" and only the background, if enabled, is drawn.
                While TmpBounds.Height > TmpHeight OrElse TmpBounds.Width > TmpWidth

                    If TmpText.Length < 2 Then
                        TmpText = ""
                        Exit While
                    End If
                    TmpText = TmpText.Substring(0, TmpText.Length - 1)
                    TmpBounds = TmpPrintGraphics.MeasureString(TmpText, TmpFont)
                End While
            End If
            If TmpText <> "" Then
                Dim TmpDataLocationX As Integer = 0
                Dim TmpDataLocationY As Integer = 0
                ' Offsets are measured inside the box. For example, a 200x40 box with text
                ' measuring 80x15 under MiddleCenter gives X = 60 and Y = 12.5, which rounds to 12
                ' on assignment to Integer. Any value not listed keeps both offsets at 0, i.e.
                ' top-left.
                Select Case _TextAlign
                    Case ClassPrintControlEnum.DataAlignType.TopCenter
                        TmpDataLocationX = (TmpWidth - TmpBounds.Width) / 2
                        TmpDataLocationY = 0
                    Case ClassPrintControlEnum.DataAlignType.TopRight
                        TmpDataLocationX = (TmpWidth - TmpBounds.Width)
                        TmpDataLocationY = 0
                    Case ClassPrintControlEnum.DataAlignType.MiddleLeft
                        TmpDataLocationX = 0
                        TmpDataLocationY = (TmpHeight - TmpBounds.Height) / 2
                    Case ClassPrintControlEnum.DataAlignType.MiddleCenter
                        TmpDataLocationX = (TmpWidth - TmpBounds.Width) / 2
                        TmpDataLocationY = (TmpHeight - TmpBounds.Height) / 2
                    Case ClassPrintControlEnum.DataAlignType.MiddleRight
                        TmpDataLocationX = (TmpWidth - TmpBounds.Width)
                        TmpDataLocationY = (TmpHeight - TmpBounds.Height) / 2
                    Case ClassPrintControlEnum.DataAlignType.BottomLeft
                        TmpDataLocationX = 0
                        TmpDataLocationY = (TmpHeight - TmpBounds.Height)
                    Case ClassPrintControlEnum.DataAlignType.BottomCenter
                        TmpDataLocationX = (TmpWidth - TmpBounds.Width) / 2
                        TmpDataLocationY = (TmpHeight - TmpBounds.Height)
                    Case ClassPrintControlEnum.DataAlignType.BottomRight
                        TmpDataLocationX = (TmpWidth - TmpBounds.Width)
                        TmpDataLocationY = (TmpHeight - TmpBounds.Height)
                End Select
                ' Text larger than the box (possible when no truncation ran) would give negative
                ' offsets, so it is pinned to the box's left and top edges.
                If TmpDataLocationX < 0 Then TmpDataLocationX = 0
                If TmpDataLocationY < 0 Then TmpDataLocationY = 0

                ' The CRLF test uses the original _Text, not the possibly shortened TmpText. With
                ' LineHeight 0, DrawString lays out any line breaks using the font's own spacing.
                If _LineHeight = 0 OrElse _Text.IndexOf(ControlChars.CrLf) < 0 Then
                    TmpTextFont.Font.Dispose()
                    TmpTextFont = New ClassFont(TextFont.FontName, TextFont.Size, TextFont.Style, TextFont.Unit)
                    x = TmpDataLocationX + TmpBeginX
                    y = TmpDataLocationY + TmpBeginY
                    TmpPrintGraphics.DrawString(TmpText, TmpTextFont.Font, Me.TextColor.SolidBrush, x, y)
                Else
                    Dim mm As Integer
                    ' Trailing whitespace, including trailing line breaks, is trimmed so they add
                    ' no empty rows. Every row uses the same X, and Y advances by LineHeight from
                    ' the aligned start. For example, with begin Y 10, offset 0 and LineHeight 20,
                    ' rows go at 10, 30 and 50. The vertical offset came from the measured height
                    ' of the whole text, not from the row count.
                    Dim MuiHeng() As String = Split(TmpText.TrimEnd(), ControlChars.CrLf)
                    TmpTextFont.Font.Dispose()
                    TmpTextFont = New ClassFont(TextFont.FontName, TextFont.Size, TextFont.Style, TextFont.Unit)
                    x = TmpDataLocationX + TmpBeginX
                    For mm = 0 To MuiHeng.Length - 1
                        y = TmpDataLocationY + TmpBeginY
                        TmpPrintGraphics.DrawString(MuiHeng(mm), TmpTextFont.Font, Me.TextColor.SolidBrush, x, y)
                        TmpDataLocationY += _LineHeight
                    Next
                End If
            End If
            ' TmpFont exists only inside this branch, so it is disposed here; TmpTextFont is
            ' disposed below on every path.
            TmpFont.Dispose()
        End If
        TmpTextFont.Font.Dispose()
    End Sub

#End Region

#Region "Get Set *************************************************************************************************************"

    ''' <summary>
    ''' Name, BackColor, IsShowBackColor and BackgroundImagePath go through setters, so the new
    ''' instance raises its own events and reloads the image from disk. Geometry, modes, text and
    ''' line height are written to fields directly, which skips ChangeAutoSize and the TextSize rule
    ''' in the Size setter, so the copy keeps the exact same box.
    ''' </summary>
    Public Overridable Function Clone() As Object
        Dim TmpClassPrintLabel As New ClassPrintLabel
        TmpClassPrintLabel.Name = Name
        TmpClassPrintLabel.BackColor = Me.BackColor.Clone
        TmpClassPrintLabel.IsShowBackColor = Me.IsShowBackColor
        TmpClassPrintLabel.BackgroundImagePath = Me.BackgroundImagePath

        ' This works because _Location and _Size are fields. Assigning to .X of a structure
        ' returned by a property would only change a temporary copy.
        TmpClassPrintLabel._Location.X = Me._Location.X
        TmpClassPrintLabel._Location.Y = Me._Location.Y
        TmpClassPrintLabel._Size.Width = Me._Size.Width
        TmpClassPrintLabel._Size.Height = Me._Size.Height

        TmpClassPrintLabel._AutoSize = Me._AutoSize
        TmpClassPrintLabel._Align = Me._Align

        TmpClassPrintLabel._Text = Me._Text

        TmpClassPrintLabel._TextAlign = Me._TextAlign
        TmpClassPrintLabel._LineHeight = Me._LineHeight

        ' The path setter above may already have loaded a bitmap. It is disposed and replaced with
        ' a copy of this instance's in-memory image, which also covers an image assigned directly
        ' to the public field without a path.
        If IsNothing(Me.BackgroundImage) = False Then
            If TmpClassPrintLabel.BackgroundImage IsNot Nothing Then TmpClassPrintLabel.BackgroundImage.Dispose()
            TmpClassPrintLabel.BackgroundImage = CType(Me.BackgroundImage.Clone(), Bitmap)
        End If
        TmpClassPrintLabel.TextFont = Me.TextFont.Clone()
        TmpClassPrintLabel.TextColor = Me.TextColor.Clone()

        TmpClassPrintLabel.Tag = Me.Tag
        Return TmpClassPrintLabel
    End Function

    ''' <summary>
    ''' Builds the element in a private XmlDocument, so a caller must import it (for example with
    ''' ImportNode) before appending it to another document. The root tag is the runtime type name,
    ''' which FromXmlElement checks, so derived classes produce and accept their own tag. Child
    ''' names are the ChangeAttrib keys, and only each Value attribute is read back; Type is
    ''' descriptive only.
    ''' </summary>
    Public Overridable Function XmlElement() As XmlElement
        Dim TmpXmlDocument As New Xml.XmlDocument
        Dim TmpNode As XmlNode
        Dim TmpXmlElement As XmlElement
        Dim TmpXmlAttribute As Xml.XmlAttribute
        TmpNode = TmpXmlDocument.CreateElement(Me.GetType.Name)

        'Name
        TmpXmlElement = TmpXmlDocument.CreateElement("Name")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        TmpXmlAttribute.Value = Me.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me.Name.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)
        'BackColor
        TmpXmlElement = TmpXmlDocument.CreateElement("BackColor")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        TmpXmlAttribute.Value = Me.BackColor.RGBHex
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me.BackColor.Color.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)
        'IsShowBackColor
        TmpXmlElement = TmpXmlDocument.CreateElement("IsShowBackColor")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        ' A Boolean converts to "True" or "False", which Convert.ToBoolean in ChangeAttrib reads
        ' back.
        TmpXmlAttribute.Value = Me._IsShowBackColor
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me._IsShowBackColor.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)

        'BackgroundImage
        TmpXmlElement = TmpXmlDocument.CreateElement("BackgroundImageFilePath")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        TmpXmlAttribute.Value = Me.BackgroundImagePath
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = "PATH"
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)

        'Location
        TmpXmlElement = TmpXmlDocument.CreateElement("Location")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        ' Stored as "X,Y", for example "120,45", which ChangeAttrib splits on the comma.
        TmpXmlAttribute.Value = Me._Location.X & "," & Me._Location.Y
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me.Name.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)

        'Size
        TmpXmlElement = TmpXmlDocument.CreateElement("Size")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        ' Stored as "Width,Height". On load it passes through the Size setter, so it is dropped if
        ' the label is in TextSize mode at that point.
        TmpXmlAttribute.Value = Me._Size.Width & "," & Me._Size.Height
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me.Name.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)

        'AutoSize
        TmpXmlElement = TmpXmlDocument.CreateElement("AutoSize")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        TmpXmlAttribute.Value = Me._AutoSize.ToString
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me._AutoSize.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)

        'Align
        TmpXmlElement = TmpXmlDocument.CreateElement("Align")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        TmpXmlAttribute.Value = Me._Align.ToString
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me._Align.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)
        'TextAlign
        TmpXmlElement = TmpXmlDocument.CreateElement("TextAlign")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        TmpXmlAttribute.Value = Me._TextAlign.ToString
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me._TextAlign.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)

        'LineHeight
        TmpXmlElement = TmpXmlDocument.CreateElement("LineHeight")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        TmpXmlAttribute.Value = Me._LineHeight
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me._LineHeight.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)

        'Text
        TmpXmlElement = TmpXmlDocument.CreateElement("Text")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        TmpXmlAttribute.Value = Me._Text
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me._Text.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)

        'TextFont
        TmpXmlElement = TmpXmlDocument.CreateElement("TextFont")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        ' FontStr is the string form that the TextFont.FontStr setter parses in ChangeAttrib.
        TmpXmlAttribute.Value = Me.TextFont.FontStr
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me.TextFont.Font.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)
        'TextColor
        TmpXmlElement = TmpXmlDocument.CreateElement("TextColor")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        TmpXmlAttribute.Value = Me.TextColor.RGBHex
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me.TextColor.Color.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)

        'Tag
        TmpXmlElement = TmpXmlDocument.CreateElement("Tag")
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Value")
        TmpXmlAttribute.Value = Me.Tag
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpXmlDocument.CreateAttribute("Type")
        TmpXmlAttribute.Value = Me.Tag.GetType.Name
        TmpXmlElement.Attributes.Append(TmpXmlAttribute)
        TmpNode.AppendChild(TmpXmlElement)

        Return TmpNode
    End Function

    ''' <summary>
    ''' Children are applied in document order, so order matters. Elements written by XmlElement
    ''' restore Size before AutoSize, which means Size is checked against the label's current
    ''' AutoSize mode rather than the saved one. An element with a different tag name is ignored
    ''' without notice.
    ''' </summary>
    Public Overridable Sub FromXmlElement(ByRef TmpXmlElement As XmlElement)
        If TmpXmlElement.Name.ToUpper = Me.GetType.Name.ToUpper Then
            Dim TmpAttribName As String = ""
            Dim TmpAttribValue As String = ""
            Dim TmpLength0 As Integer
            Dim TmpLength1 As Integer
            Dim i As Integer
            Dim i1 As Integer
            TmpLength0 = TmpXmlElement.ChildNodes.Count - 1
            If TmpLength0 >= 0 Then
                For i = 0 To TmpLength0
                    ' The first attribute named Value (trimmed, case-insensitive) is used. A child
                    ' without one passes "", which some keys ignore and others, such as
                    ' IsShowBackColor or LineHeight, fail to convert.
                    TmpLength1 = TmpXmlElement.ChildNodes(i).Attributes.Count - 1
                    TmpAttribValue = ""
                    For i1 = 0 To TmpLength1
                        TmpAttribName = TmpXmlElement.ChildNodes(i).Attributes.Item(i1).Name
                        If TmpAttribName.Trim.ToUpper = "VALUE" Then
                            TmpAttribValue = TmpXmlElement.ChildNodes(i).Attributes.Item(i1).Value
                            Exit For
                        End If
                    Next
                    ' The Boolean result is not checked, so one bad attribute is reported by
                    ' ChangeAttrib's message box and loading continues with the next child.
                    ChangeAttrib(TmpXmlElement.ChildNodes(i).Name, TmpAttribValue)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets one setting from its string form by name, matching the name case-insensitively through
    ''' ToUpper on both sides. Unknown names match no case and still return True. Conversion errors,
    ''' such as Convert.ToInt32("abc") for LineHeight, are caught, shown in a message box, and
    ''' return False.
    ''' </summary>
    Public Overridable Function ChangeAttrib(ByVal TmpAttribName As String, ByVal TmpValue As String) As Boolean
        Dim vTmpValue As Boolean = False
        Try
            Dim TmpArray() As Integer
            Select Case TmpAttribName.ToUpper
                Case "Name".ToUpper
                    ' An empty Name or BackColor is skipped. TextColor, Text, Tag and the image
                    ' path accept "" as given.
                    If TmpValue <> "" Then Me.Name = TmpValue
                Case "BackColor".ToUpper
                    If TmpValue <> "" Then Me.BackColor.RGBHex = TmpValue
                Case "IsShowBackColor".ToUpper
                    Me.IsShowBackColor = Convert.ToBoolean(TmpValue)
                Case "BackgroundImageFilePath".ToUpper
                    Me.BackgroundImagePath = TmpValue
                Case "Location".ToUpper
                    TmpArray = ModuleBase.MyStr.IndexStrToArrayInteger(TmpValue, ",")
                    ' Values with fewer than two numbers leave the location unchanged.
                    If TmpArray.Length > 1 Then Me.Location = New System.Drawing.Point(TmpArray(0), TmpArray(1))
                Case "Size".ToUpper
                    TmpArray = ModuleBase.MyStr.IndexStrToArrayInteger(TmpValue, ",")
                    If TmpArray.Length > 1 Then Me.Size = New System.Drawing.Size(TmpArray(0), TmpArray(1))
                Case "AutoSize".ToUpper
                    ' The string properties ignore names that are not enum members, so a bad value
                    ' changes nothing and still counts as success.
                    Me.AutoSizeStr = TmpValue
                Case "Align".ToUpper
                    Me.AlignStr = TmpValue
                Case "TextAlign".ToUpper
                    Me.TextAlignStr = TmpValue
                Case "LineHeight".ToUpper
                    Me.LineHeight = Convert.ToInt32(TmpValue)
                Case "Text".ToUpper
                    Me.Text = TmpValue
                Case "TextFont".ToUpper
                    Me.TextFont.FontStr = TmpValue
                Case "TextColor".ToUpper
                    Me.TextColor.RGBHex = TmpValue
                Case "Tag".ToUpper
                    Me.Tag = TmpValue
            End Select
            vTmpValue = True
        Catch ex As Exception
            Windows.Forms.MessageBox.Show("Change Attrib:" & TmpAttribName & ControlChars.NewLine & ControlChars.NewLine & ex.Message, "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
        Return vTmpValue
    End Function
    ''' <summary>
    ''' Reads a setting by the same keys as ChangeAttrib, but returns typed objects (Color, Point,
    ''' Size, Font, enum values, Integer, Boolean) rather than strings. Unknown names return
    ''' Nothing.
    ''' </summary>
    Public Overridable Function GetAttribValObj(ByVal TmpAttribName As String) As Object
        Dim vTmpValue As Object = Nothing
        Select Case TmpAttribName.ToUpper
            Case "Name".ToUpper
                vTmpValue = Me.Name
            Case "BackColor".ToUpper
                vTmpValue = Me.BackColor.Color
            Case "IsShowBackColor".ToUpper
                vTmpValue = Me._IsShowBackColor
            Case "BackgroundImageFilePath".ToUpper
                vTmpValue = Me.BackgroundImagePath
            Case "Location".ToUpper
                vTmpValue = Me._Location
            Case "Size".ToUpper
                vTmpValue = Me._Size

            Case "AutoSize".ToUpper
                vTmpValue = Me._AutoSize
            Case "Align".ToUpper
                vTmpValue = Me._Align
            Case "TextAlign".ToUpper
                vTmpValue = Me._TextAlign
            Case "LineHeight".ToUpper
                vTmpValue = Me._LineHeight
            Case "Text".ToUpper
                vTmpValue = Me._Text
            Case "TextFont".ToUpper
                vTmpValue = Me.TextFont.Font
            Case "TextColor".ToUpper
                vTmpValue = Me.TextColor.Color
            Case "Tag".ToUpper
                vTmpValue = Me.Tag
        End Select
        Return vTmpValue
    End Function
#End Region
End Class
