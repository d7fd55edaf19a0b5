' Describes one picture box on a printed page: where it sits, how big it is, which image file it
' shows and how the image lines up inside it. Setting ImagePath loads the bitmap, looking in the
' image, pic and picture folders under the application path when the given path doesn't exist.
' Most property setters raise OnChangeValue so listeners can follow edits. Print and ViewPaint
' both pass the area to ChangeAlign first and then hand an origin to PaintPrint, which fills the
' background, draws the image or a crossed placeholder, and offsets it by ImageAlign. XmlElement
' writes each property as a child element with a Value attribute, FromXmlElement feeds those
' children back one by one through ChangeAttrib, and GetAttribValObj reads properties by the same
' names.
#Region "Import"
Imports System.Drawing.Drawing2D
#End Region
Partial Public Class ClassPrintImage
#Region "Declare"
    ''' <summary>
    ''' 當資料數值改變時發生
    ''' </summary>
    ''' <remarks></remarks>
    Public Event OnChangeValue(ByVal sender As Object, ByVal AttribName As String, ByVal AttribValue As Object)
    ''' <summary>
    ''' Raised only by the Name setter, and only when the new name differs from the old one.
    ''' </summary>
    Public Event OnChangeName(ByVal sender As Object, ByVal TmpName As String)
    ''' <summary>
    ''' Same member names and numbers as ClassPrintControlEnum.AutoSizeType but a separate type, so
    ''' a value of one must be converted to be stored in the other; AutoSize and AutoSizeStr use
    ''' this one.
    ''' </summary>
    Public Enum AutoSizeType
        None = 0
        ''' <summary>
        ''' 依文字內容方式改變物件大小
        ''' </summary>
        ''' <remarks></remarks>
        TextSize = 1
        ''' <summary>
        ''' 限制改變物件大小方式
        ''' </summary>
        ''' <remarks></remarks>
        BorderSize = 2
        ''' <summary>
        ''' 依圖像大小方式改變物件大小
        ''' </summary>
        ''' <remarks></remarks>
        ImageSize = 3
    End Enum
    ''' <summary>
    ''' 欄名
    ''' </summary>
    ''' <remarks></remarks>
    Dim _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal, so switching between them
            ' neither stores the new value nor raises OnChangeName.
            If _Name <> value Then
                _Name = value
                RaiseEvent OnChangeName(Me, _Name)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Free text that is written to XML, read back through ChangeAttrib and copied by Clone, but
    ''' never used in drawing.
    ''' </summary>
    Public Tag As String
    ''' <summary>
    ''' 圖案檔案位址
    ''' </summary>
    ''' <remarks></remarks>
    Private _ImagePath As String
    Public Property ImagePath() As String
        Get
            Return _ImagePath
        End Get
        Set(ByVal value As String)
            Dim TmpStr As String
            ' Kept so the previous bitmap can be released once the new one, if any, is in place.
            Dim TmpOldImage As Bitmap = _Image
            _ImagePath = value
            ' A path that exists is loaded as given; a Bitmap built from a file keeps that file
            ' open until it is disposed.
            If IO.File.Exists(_ImagePath) = True Then
                _Image = New Bitmap(_ImagePath)
            ElseIf _ImagePath = "" Then
                ' An empty or Nothing path means no picture.
                _Image = Nothing
            Else
                ' Otherwise only the file name is kept and looked for under the application path
                ' in the image, pic and picture folders, in that order; the first hit replaces
                ' _ImagePath with the full path found. For example, a path ending in logo.png that
                ' isn't found is tried as image\logo.png first.
                With New IO.FileInfo(_ImagePath)
                    TmpStr = ModuleBase.App.AddPath(ModuleBase.App.Path & "image") & .Name
                    If IO.File.Exists(TmpStr) = True Then
                        _ImagePath = TmpStr
                        _Image = New Bitmap(_ImagePath)
                    Else
                        TmpStr = ModuleBase.App.AddPath(ModuleBase.App.Path & "pic") & .Name
                        If IO.File.Exists(TmpStr) = True Then
                            _ImagePath = TmpStr
                            _Image = New Bitmap(_ImagePath)
                        Else
                            TmpStr = ModuleBase.App.AddPath(ModuleBase.App.Path & "picture") & .Name
                            If IO.File.Exists(TmpStr) = True Then
                                _ImagePath = TmpStr
                                _Image = New Bitmap(_ImagePath)
                            Else
                                ' When no folder has the file, _ImagePath keeps the text as given,
                                ' and XmlElement saves it that way, but no image is shown.
                                _Image = Nothing
                            End If
                        End If
                    End If
                End With
            End If
            ' The old bitmap is released whenever it was replaced, including when the new path
            ' leaves no image; Clone gives each copy its own bitmap, so this doesn't affect
            ' clones.
            If TmpOldImage IsNot Nothing AndAlso TmpOldImage IsNot _Image Then TmpOldImage.Dispose()
            ChangeAutoSize()
            ' The event carries the value passed in, not the possibly resolved path now held in
            ' _ImagePath.
            RaiseEvent OnChangeValue(Me, "ImagePath", value)
        End Set
    End Property
    ''' <summary>
    ''' 圖像物件
    ''' </summary>
    ''' <remarks></remarks>
    Dim _Image As Bitmap
    ''' <summary>
    ''' 調整物件大小方式
    ''' </summary>
    ''' <remarks></remarks>
    Protected _AutoSize As AutoSizeType
    ''' <summary>
    ''' Every set reruns ChangeAutoSize, even when the value is unchanged.
    ''' </summary>
    Public Property AutoSize() As AutoSizeType
        Get
            Return _AutoSize
        End Get
        Set(ByVal Value As AutoSizeType)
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
            ' Names are matched exactly, case included, and an unknown name is silently ignored.
            ' GetNames and GetValues list members in the same order, so the index found in one
            ' picks the matching value in the other: "BorderSize" gives index 2 and then the value
            ' BorderSize.
            Dim TmpNdx As Integer = Array.IndexOf(System.Enum.GetNames(GetType(AutoSizeType)), Value)
            If TmpNdx > -1 Then
                Me.AutoSize = System.Enum.GetValues(GetType(AutoSizeType))(TmpNdx)
            End If
        End Set
    End Property
    ''' <summary>
    ''' 物件位置
    ''' </summary>
    ''' <remarks></remarks>
    Protected _Location As Point
    ''' <summary>
    ''' Location is in page coordinates; Print converts it to printer coordinates by subtracting the
    ''' hard margins.
    ''' </summary>
    Public Property Location() As Point
        Get
            Return _Location
        End Get
        Set(ByVal value As Point)
            _Location = value
            RaiseEvent OnChangeValue(Me, "Location", _Location)
        End Set
    End Property
    Public Property X() As Integer
        Get
            Return _Location.X
        End Get
        Set(ByVal value As Integer)
            ' Builds a new Point because Location returns a copy of the structure, so one of its
            ' members can't be set in place.
            Me.Location = New Point(value, _Location.Y)
            RaiseEvent OnChangeValue(Me, "Location", _Location)
        End Set
    End Property
    Public Property Y() As Integer
        Get
            Return _Location.Y
        End Get
        Set(ByVal value As Integer)
            Me.Location = New Point(_Location.X, value)
            RaiseEvent OnChangeValue(Me, "Location", _Location)
        End Set
    End Property
    ''' <summary>
    ''' 物件大小
    ''' </summary>
    ''' <remarks></remarks>
    Protected _Size As Size
    ''' <summary>
    ''' While AutoSize is ImageSize, sets are dropped and no event is raised; under BorderSize,
    ''' ChangeAutoSize runs right after the new size is stored.
    ''' </summary>
    Public Property Size() As Size
        Get
            Return _Size
        End Get
        Set(ByVal value As Size)
            If AutoSize <> AutoSizeType.ImageSize Then
                _Size = value
                If AutoSize = AutoSizeType.BorderSize Then
                    ChangeAutoSize()
                End If
                RaiseEvent OnChangeValue(Me, "Size", _Size)
            End If
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return _Size.Width
        End Get
        Set(ByVal value As Integer)
            ' Goes through Size so the ImageSize and BorderSize rules also apply when only one
            ' dimension changes.
            Me.Size = New Size(value, _Size.Height)
            RaiseEvent OnChangeValue(Me, "Size", _Size)
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return _Size.Height
        End Get
        Set(ByVal value As Integer)
            Me.Size = New Size(_Size.Width, value)
            RaiseEvent OnChangeValue(Me, "Size", _Size)
        End Set
    End Property
    ''' <summary>
    ''' 背景顏色
    ''' </summary>
    ''' <remarks></remarks>
    Public BackColor As ClassColor

    ''' <summary>
    ''' When True, PaintPrint fills the whole box with BackColor before the image is drawn.
    ''' </summary>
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
    ''' <summary>
    ''' 資料在物件裡之對齊方式
    ''' </summary>
    ''' <remarks></remarks>
    Protected _ImageAlign As ClassPrintControlEnum.DataAlignType
    ''' <summary>
    ''' Where the image sits inside the box; PaintPrint reads it each time it draws.
    ''' </summary>
    Public Property ImageAlign() As ClassPrintControlEnum.DataAlignType
        Get
            Return _ImageAlign
        End Get
        Set(ByVal Value As ClassPrintControlEnum.DataAlignType)
            _ImageAlign = Value
            RaiseEvent OnChangeValue(Me, "ImageAlign", Value)
        End Set
    End Property
    Public Property ImageAlignStr() As String
        Get
            Return _ImageAlign.ToString
        End Get
        Set(ByVal Value As String)
            Dim TmpNdx As Integer = Array.IndexOf(System.Enum.GetNames(GetType(ClassPrintControlEnum.DataAlignType)), Value)
            If TmpNdx > -1 Then
                Me.ImageAlign = System.Enum.GetValues(GetType(ClassPrintControlEnum.DataAlignType))(TmpNdx)
            End If
        End Set
    End Property

    Protected _Align As ClassPrintControlEnum.ControlAlignType
    Public Property Align() As ClassPrintControlEnum.ControlAlignType
        Get
            Return _Align
        End Get
        Set(ByVal Value As ClassPrintControlEnum.ControlAlignType)
            ' Setting this only stores the value and raises the event; Location is left as it is.
            _Align = Value
            RaiseEvent OnChangeValue(Me, "Align", Value)
        End Set
    End Property
    Public Property AlignStr() As String
        Get
            Return _Align.ToString
        End Get
        Set(ByVal Value As String)
            ' Uses the same exact-name lookup as AutoSizeStr; an unknown name leaves Align
            ' unchanged.
            Dim TmpNdx As Integer = Array.IndexOf(System.Enum.GetNames(GetType(ClassPrintControlEnum.ControlAlignType)), Value)
            If TmpNdx > -1 Then
                Me.Align = System.Enum.GetValues(GetType(ClassPrintControlEnum.ControlAlignType))(TmpNdx)
            End If
        End Set
    End Property

#End Region
#Region "Method"


    ''' <summary>
    ''' Draws on a printer page, and does nothing when the Graphics is Nothing. ChangeAlign runs
    ''' first, so Location is read only after it. The Graphics a PrintDocument supplies has its
    ''' origin at the hard margin, so the margins are subtracted: Location (100, 50) with hard
    ''' margins 20 and 15 draws at (80, 35).
    ''' </summary>
    Public Overridable Sub Print(ByRef TmpPrintGraphics As System.Drawing.Graphics, ByRef TmpPrinter As System.Drawing.Printing.PrintDocument, ByVal TmpArea As ClassPrintAreaInfo)
        If TmpPrintGraphics IsNot Nothing Then
            ChangeAlign(TmpArea)
            Dim TmpHardMarginX As Single
            Dim TmpHardMarginY As Single
            TmpHardMarginX = TmpPrinter.PrinterSettings.DefaultPageSettings.HardMarginX
            TmpHardMarginY = TmpPrinter.PrinterSettings.DefaultPageSettings.HardMarginY
            Dim TmpBeginX As Integer = Location.X - TmpHardMarginX
            Dim TmpBeginY As Integer = Location.Y - TmpHardMarginY
            PaintPrint(TmpPrintGraphics, TmpBeginX, TmpBeginY)
        End If
    End Sub
    ''' <summary>
    ''' Preview counterpart of Print. The bitmap stands for the whole page, so Location is used
    ''' without margins. The Graphics is created and released here, while the caller keeps the
    ''' bitmap.
    ''' </summary>
    Public Overridable Sub ViewPaint(ByRef TmpImage As Bitmap, ByVal TmpArea As ClassPrintAreaInfo)
        If TmpImage IsNot Nothing Then
            ChangeAlign(TmpArea)
            Using TmpPrintGraphics As Graphics = Graphics.FromImage(TmpImage)
                Dim TmpBeginX As Integer = Location.X
                Dim TmpBeginY As Integer = Location.Y
                PaintPrint(TmpPrintGraphics, TmpBeginX, TmpBeginY)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Drawing step shared by Print and ViewPaint; TmpBeginX and TmpBeginY are the box's top-left
    ''' corner in the target Graphics. A box with zero or negative width or height draws nothing,
    ''' background included.
    ''' </summary>
    Private Sub PaintPrint(ByVal TmpPrintGraphics As System.Drawing.Graphics, ByVal TmpBeginX As Integer, ByVal TmpBeginY As Integer)
        Dim TmpWidth As Integer = Size.Width
        Dim TmpHeight As Integer = Size.Height
        If TmpWidth > 0 AndAlso TmpHeight > 0 Then
            Dim TmpX As Single
            Dim TmpY As Single
            Dim TmpFillWidth As Single
            Dim TmpFillHeight As Single
            If _IsShowBackColor = True Then
                TmpX = TmpBeginX
                TmpY = TmpBeginY
                TmpFillWidth = TmpWidth
                TmpFillHeight = TmpHeight
                TmpPrintGraphics.FillRectangle(BackColor.SolidBrush, TmpX, TmpY, _
                                                        TmpFillWidth, TmpFillHeight)
            End If
            Dim TmpDrawImage As Bitmap
            Dim TmpPrintLeft As Integer
            Dim TmpPrintTop As Integer
            If Not IsNothing(_Image) Then
                TmpDrawImage = _Image
            Else
                ' With no image, a placeholder the size of the box is drawn: a black frame and a
                ' red cross from corner to corner. It is made on each call and disposed at the
                ' end.
                TmpDrawImage = New Bitmap(Me.Width, Me.Height)
                Using TmpGraphics As Graphics = Graphics.FromImage(TmpDrawImage), TmpBorderPen As New Pen(Color.Black, 4), TmpCrossPen As New Pen(Color.Red, 3)
                    ' Width - 2 and Height - 2 keep the 4-wide pen's right and bottom strokes
                    ' within the bitmap.
                    TmpGraphics.DrawRectangle(TmpBorderPen, 0, 0, Me.Width - 2, Me.Height - 2)
                    TmpGraphics.DrawLine(TmpCrossPen, 0, 0, Me.Width - 1, Me.Height - 1)
                    TmpGraphics.DrawLine(TmpCrossPen, Me.Width - 1, 0, 0, Me.Height - 1)
                End Using
            End If
            ' Offsets start at 0, so TopLeft and any value not listed below put the image at the
            ' box's top-left corner.
            TmpPrintLeft = 0
            TmpPrintTop = 0
            Select Case _ImageAlign
                Case ClassPrintControlEnum.DataAlignType.TopCenter
                    ' The / operator yields a Double that is rounded when stored to Integer: a box
                    ' 200 wide with an image 150 wide gives 25, and a box 201 wide gives 25.5,
                    ' which banker's rounding makes 26.
                    TmpPrintLeft = (TmpWidth - TmpDrawImage.Width) / 2
                    TmpPrintTop = 0
                Case ClassPrintControlEnum.DataAlignType.TopRight
                    TmpPrintLeft = TmpWidth - TmpDrawImage.Width
                    TmpPrintTop = 0
                Case ClassPrintControlEnum.DataAlignType.MiddleLeft
                    TmpPrintLeft = 0
                    TmpPrintTop = (TmpHeight - TmpDrawImage.Height) / 2
                Case ClassPrintControlEnum.DataAlignType.MiddleCenter
                    TmpPrintLeft = (TmpWidth - TmpDrawImage.Width) / 2
                    TmpPrintTop = (TmpHeight - TmpDrawImage.Height) / 2
                Case ClassPrintControlEnum.DataAlignType.MiddleRight
                    TmpPrintLeft = TmpWidth - TmpDrawImage.Width
                    TmpPrintTop = (TmpHeight - TmpDrawImage.Height) / 2
                Case ClassPrintControlEnum.DataAlignType.BottomLeft
                    TmpPrintLeft = 0
                    TmpPrintTop = TmpHeight - TmpDrawImage.Height
                Case ClassPrintControlEnum.DataAlignType.BottomCenter
                    TmpPrintLeft = (TmpWidth - TmpDrawImage.Width) / 2
                    TmpPrintTop = TmpHeight - TmpDrawImage.Height
                Case ClassPrintControlEnum.DataAlignType.BottomRight
                    TmpPrintLeft = TmpWidth - TmpDrawImage.Width
                    TmpPrintTop = TmpHeight - TmpDrawImage.Height
            End Select
            ' An image larger than the box would get a negative offset. Clamping anchors it at the
            ' left or top instead, so it runs past the right or bottom edge, and nothing here
            ' clips it.
            If TmpPrintLeft < 0 Then TmpPrintLeft = 0
            If TmpPrintTop < 0 Then TmpPrintTop = 0
            TmpX = TmpPrintLeft + TmpBeginX
            TmpY = TmpPrintTop + TmpBeginY
            TmpPrintGraphics.DrawImage(TmpDrawImage, TmpX, TmpY)
            ' Only the placeholder is disposed here; _Image stays owned by this object.
            If TmpDrawImage IsNot _Image Then TmpDrawImage.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Copies fields directly and bypasses setters, so the copy doesn't reload the file, run
    ''' ChangeAutoSize or raise OnChangeValue; only Name goes through its property. The bitmap is
    ''' cloned so each object disposes its own. A subclass that doesn't override this still gets a
    ''' plain ClassPrintImage. BackColor is cloned unconditionally, so it must be assigned first.
    ''' </summary>
    Public Overridable Function Clone() As Object
        Dim TmpClone As New ClassPrintImage
        With TmpClone
            .Name = Name
            .BackColor = BackColor.Clone
            ._IsShowBackColor = _IsShowBackColor
            ._ImagePath = _ImagePath
            ._Location.X = _Location.X
            ._Location.Y = _Location.Y
            ._Size.Width = _Size.Width
            ._Size.Height = _Size.Height
            ._AutoSize = _AutoSize
            ._Align = _Align
            ._ImageAlign = _ImageAlign
            If Not IsNothing(_Image) Then ._Image = _Image.Clone
            .Tag = Tag
        End With
        Return TmpClone
    End Function

    ''' <summary>
    ''' Builds an element named after the runtime type, with one child per property in a fixed
    ''' order, each carrying a Value and a Type attribute; FromXmlElement reads only Value. The
    ''' element belongs to a new XmlDocument of its own, so a caller must import it before adding it
    ''' to another document.
    ''' </summary>
    Public Overridable Function XmlElement() As System.Xml.XmlElement
        Dim xmlDocPrintAreaInfoAttrib As Xml.XmlAttribute
        Dim xmldoc As New Xml.XmlDocument
        Dim xmlElePrintAreaInfoNode As Xml.XmlNode = xmldoc.CreateElement(Me.GetType.Name)
        Dim xmlElePrintNode As Xml.XmlElement
        'Name
        xmlElePrintNode = xmldoc.CreateElement("Name")
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Value")
        xmlDocPrintAreaInfoAttrib.Value = Name
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Type")
        xmlDocPrintAreaInfoAttrib.Value = Name.GetType.Name
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlElePrintAreaInfoNode.AppendChild(xmlElePrintNode)
        'BackColor
        xmlElePrintNode = xmldoc.CreateElement("BackColor")
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Value")
        xmlDocPrintAreaInfoAttrib.Value = BackColor.RGBHex
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Type")
        xmlDocPrintAreaInfoAttrib.Value = BackColor.Color.GetType.Name
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlElePrintAreaInfoNode.AppendChild(xmlElePrintNode)
        'IsShowBackColor
        xmlElePrintNode = xmldoc.CreateElement("IsShowBackColor")
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Value")
        ' The Boolean converts to "True" or "False", which Convert.ToBoolean in ChangeAttrib reads
        ' back.
        xmlDocPrintAreaInfoAttrib.Value = _IsShowBackColor
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Type")
        xmlDocPrintAreaInfoAttrib.Value = _IsShowBackColor.GetType.Name
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlElePrintAreaInfoNode.AppendChild(xmlElePrintNode)
        'ImagePath
        xmlElePrintNode = xmldoc.CreateElement("ImagePath")
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Value")
        ' This is the resolved path when the ImagePath setter found the file in one of the
        ' fallback folders.
        xmlDocPrintAreaInfoAttrib.Value = _ImagePath
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Type")
        xmlDocPrintAreaInfoAttrib.Value = "PATH"
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlElePrintAreaInfoNode.AppendChild(xmlElePrintNode)
        'Location
        xmlElePrintNode = xmldoc.CreateElement("Location")
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Value")
        ' Stored as "x,y", for example "120,40"; ChangeAttrib splits it at the comma.
        xmlDocPrintAreaInfoAttrib.Value = _Location.X & "," & _Location.Y
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Type")
        xmlDocPrintAreaInfoAttrib.Value = Name.GetType.Name
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlElePrintAreaInfoNode.AppendChild(xmlElePrintNode)
        'Size
        xmlElePrintNode = xmldoc.CreateElement("Size")
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Value")
        xmlDocPrintAreaInfoAttrib.Value = _Size.Width & "," & _Size.Height
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Type")
        xmlDocPrintAreaInfoAttrib.Value = Name.GetType.Name
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlElePrintAreaInfoNode.AppendChild(xmlElePrintNode)
        'AutoSize
        xmlElePrintNode = xmldoc.CreateElement("AutoSize")
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Value")
        xmlDocPrintAreaInfoAttrib.Value = _AutoSize.ToString
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Type")
        xmlDocPrintAreaInfoAttrib.Value = _AutoSize.GetType.Name
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlElePrintAreaInfoNode.AppendChild(xmlElePrintNode)
        'Align
        xmlElePrintNode = xmldoc.CreateElement("Align")
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Value")
        xmlDocPrintAreaInfoAttrib.Value = _Align.ToString
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Type")
        xmlDocPrintAreaInfoAttrib.Value = _Align.GetType.Name
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlElePrintAreaInfoNode.AppendChild(xmlElePrintNode)
        'ImageAlign
        xmlElePrintNode = xmldoc.CreateElement("ImageAlign")
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Value")
        xmlDocPrintAreaInfoAttrib.Value = _ImageAlign.ToString
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Type")
        xmlDocPrintAreaInfoAttrib.Value = _ImageAlign.GetType.Name
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlElePrintAreaInfoNode.AppendChild(xmlElePrintNode)
        'Tag
        xmlElePrintNode = xmldoc.CreateElement("Tag")
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Value")
        xmlDocPrintAreaInfoAttrib.Value = Tag
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlDocPrintAreaInfoAttrib = xmldoc.CreateAttribute("Type")
        xmlDocPrintAreaInfoAttrib.Value = Tag.GetType.Name
        xmlElePrintNode.Attributes.Append(xmlDocPrintAreaInfoAttrib)
        xmlElePrintAreaInfoNode.AppendChild(xmlElePrintNode)
        Return xmlElePrintAreaInfoNode
    End Function
    ''' <summary>
    ''' Does nothing unless the element name equals this type's name, ignoring case. For each child,
    ''' the first attribute named Value (trimmed, case ignored) is taken, or "" if there is none,
    ''' and passed to ChangeAttrib with the child's name. Children are applied in document order, so
    ''' in the order XmlElement writes, Size is set while AutoSize still holds its earlier value,
    ''' and the AutoSize child that follows runs ChangeAutoSize again.
    ''' </summary>
    Public Overridable Sub FromXmlElement(ByRef TmpXmlElement As Xml.XmlElement)
        If TmpXmlElement.Name.ToUpper = Me.GetType.Name.ToUpper Then
            Dim TmpAttribName As String = ""
            Dim TmpValue As String = ""
            For TmpChildNodeNdx As Integer = 0 To TmpXmlElement.ChildNodes.Count - 1
                TmpValue = ""
                For TmpAttribNdx As Integer = 0 To TmpXmlElement.ChildNodes(TmpChildNodeNdx).Attributes.Count - 1
                    TmpAttribName = TmpXmlElement.ChildNodes(TmpChildNodeNdx).Attributes(TmpAttribNdx).Name
                    If TmpAttribName.Trim.ToUpper = "VALUE" Then
                        TmpValue = TmpXmlElement.ChildNodes(TmpChildNodeNdx).Attributes(TmpAttribNdx).Value
                        Exit For
                    End If
                Next
                ChangeAttrib(TmpXmlElement.ChildNodes(TmpChildNodeNdx).Name, TmpValue)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sets one property by name, ignoring case, through the public setters so their events and
    ''' sizing steps run. Empty Name or BackColor values are skipped. Location and Size need at
    ''' least two comma-separated numbers, so "10,20" gives Point(10, 20), and a single number is
    ''' ignored. An unknown name changes nothing but still returns True.
    ''' </summary>
    Public Overridable Function ChangeAttrib(ByVal TmpAttribName As String, ByVal TmpValue As String) As Boolean
        Dim TmpChange As Boolean = False
        Try
            Select Case TmpAttribName.ToUpper
                Case "Name".ToUpper
                    If TmpValue <> "" Then Name = TmpValue
                Case "BackColor".ToUpper
                    If TmpValue <> "" Then BackColor.RGBHex = TmpValue
                Case "IsShowBackColor".ToUpper
                    IsShowBackColor = Convert.ToBoolean(TmpValue)
                Case "ImagePath".ToUpper
                    ImagePath = TmpValue
                Case "Location".ToUpper
                    Dim TmpLocationValues() As Integer = ModuleBase.MyStr.IndexStrToArrayInteger(TmpValue, ",")
                    If TmpLocationValues.Length > 1 Then
                        Location = New Point(TmpLocationValues(0), TmpLocationValues(1))
                    End If
                Case "Size".ToUpper
                    Dim TmpSizeValues() As Integer = ModuleBase.MyStr.IndexStrToArrayInteger(TmpValue, ",")
                    If TmpSizeValues.Length > 1 Then
                        Size = New Size(TmpSizeValues(0), TmpSizeValues(1))
                    End If
                Case "AutoSize".ToUpper
                    AutoSizeStr = TmpValue
                Case "Align".ToUpper
                    AlignStr = TmpValue
                Case "ImageAlign".ToUpper
                    ImageAlignStr = TmpValue
                Case "Tag".ToUpper
                    Tag = TmpValue
            End Select
            TmpChange = True
        Catch ex As Exception
            ' Any exception, such as Convert.ToBoolean given text other than True or False (empty
            ' text included), shows a message box and leaves the result False.
            MessageBox.Show("Change Attrib:" & TmpAttribName & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return TmpChange
    End Function
    ''' <summary>
    ''' Reads properties back by the names ChangeAttrib accepts and returns the field values as
    ''' objects. BackColor gives its Color rather than the ClassColor, and an unknown name gives
    ''' Nothing.
    ''' </summary>
    Public Overridable Function GetAttribValObj(ByVal TmpAttribName As String) As Object
        Dim TmpValue As Object = Nothing
        Select Case TmpAttribName.ToUpper
            Case "Name".ToUpper
                TmpValue = Name
            Case "BackColor".ToUpper
                TmpValue = BackColor.Color
            Case "IsShowBackColor".ToUpper
                TmpValue = _IsShowBackColor
            Case "ImagePath".ToUpper
                TmpValue = _ImagePath
            Case "Location".ToUpper
                TmpValue = _Location
            Case "Size".ToUpper
                TmpValue = _Size
            Case "AutoSize".ToUpper
                TmpValue = _AutoSize
            Case "Align".ToUpper
                TmpValue = _Align
            Case "ImageAlign".ToUpper
                TmpValue = _ImageAlign
            Case "Tag".ToUpper
                TmpValue = Tag
        End Select
        Return TmpValue
    End Function
#End Region
End Class
