''' <summary>
''' Turns the settings held by a ClassPrintSongTable into XML elements appended under a parent node
''' supplied by the caller. Each Sub covers one group of settings (basic, Classify, Number, Initial,
''' Singer, Pinyin, FileType and Tag) and writes one element per setting. Each element carries a
''' Value attribute holding the text form of the setting and a Type attribute that is usually the
''' runtime type name taken from GetType. The methods keep no state of their own and use the passed
''' XmlDocument only to create nodes, so that document must be the one that owns the parent node.
''' The groups do not depend on each other, but children appear in the order the Subs are called,
''' and calling a Sub twice appends its elements twice.
''' </summary>
Public Class ClassAddXmlData

    ''' <summary>
    ''' Writes the general table settings under TmpRtn in a fixed order, from Name through
    ''' TopBottomLine. Every block follows the same four steps: create an element named for the
    ''' setting, add a Value attribute with its text, add a Type attribute, and append the element.
    ''' The parameters are passed ByRef but never reassigned, so the caller's references are
    ''' unchanged on return. Only TmpRtn's child list grows, by one element per block.
    ''' </summary>
    Sub SongTableBasic(ByRef TmpDocXml As Xml.XmlDocument, ByRef TmpRtn As Xml.XmlNode, ByRef TmpData As ClassPrintSongTable)
        ' Reused for every setting. Each block assigns a new element before setting anything on
        ' it, so no attribute carries over from the previous setting.
        Dim TmpXmlNode As Xml.XmlElement
        ' Also reused. Each attribute is appended as soon as its Value is set, and the variable is
        ' then pointed at a newly created attribute, so the Value and Type of one element are
        ' separate objects.
        Dim TmpXmlAttribute As Xml.XmlAttribute

        ' CreateElement makes a detached node owned by TmpDocXml, and it is not in the tree until
        ' AppendChild at the end of the block. TmpRtn must belong to this same document, because
        ' XmlNode.AppendChild rejects a node that another document created.
        TmpXmlNode = TmpDocXml.CreateElement("Name")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        ' GetType is called on the stored value itself, so Type records its runtime type through
        ' the short Name property, for example "String" or "Int32", without a namespace.
        TmpXmlAttribute.Value = TmpData.Name.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        ' Appending happens last, so an exception anywhere earlier in a block leaves no half-built
        ' element in the tree. Elements from the blocks before it remain appended.
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("BackColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Colors are stored as the wrapper's RGBHex text, while Type names the runtime type of the
        ' wrapper's Color member. Value and Type therefore describe two different members of the
        ' same object, and the hex text is the only color data written.
        TmpXmlAttribute.Value = TmpData.BackColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.BackColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("IsShowBackColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' This is assigned without ToString, so the text comes from Visual Basic's implicit
        ' conversion to String. For a Boolean that gives "True" or "False", the same text that
        ' ToString would produce.
        TmpXmlAttribute.Value = TmpData.IsShowBackColor
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.IsShowBackColor.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("BackgroundImageFilePath")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' The element is named BackgroundImageFilePath although the member it reads is
        ' BackgroundImagePath. A lookup of this setting must use the element name written here.
        TmpXmlAttribute.Value = TmpData.BackgroundImagePath
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        ' Type is a fixed marker here instead of a runtime type name. It is the only Type in this
        ' method not taken from GetType, so the path is tagged "PATH" rather than by its .NET type
        ' name.
        TmpXmlAttribute.Value = "PATH"
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("Location")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' X and Y are joined by a comma into a single attribute. For example, a Location with X =
        ' 12 and Y = 40 is written as "12,40". The & operator converts each coordinate with the
        ' current culture, so fractional coordinates under a decimal-comma culture would put more
        ' than one comma in the text.
        TmpXmlAttribute.Value = TmpData.Location.X & "," & TmpData.Location.Y
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        ' Type is taken from Name rather than from Location, so this element carries the same Type
        ' text as the Name element and does not describe the X,Y pair.
        TmpXmlAttribute.Value = TmpData.Name.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("Size")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Uses the same comma layout as Location, with width first: a Size of 300 by 120 becomes
        ' "300,120".
        TmpXmlAttribute.Value = TmpData.Size.Width & "," & TmpData.Size.Height
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        ' As with Location, Type repeats the runtime type name of Name.
        TmpXmlAttribute.Value = TmpData.Name.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("AutoSize")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' ToString is explicit here, unlike IsShowBackColor above. For a Boolean, both forms give
        ' "True" or "False".
        TmpXmlAttribute.Value = TmpData.AutoSize.ToString
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.AutoSize.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("Align")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' If Align is an enumeration, ToString writes the member name rather than its number,
        ' which keeps the Value readable. A value that matches no named member is written as its
        ' number instead.
        TmpXmlAttribute.Value = TmpData.Align.ToString
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.Align.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("TextAlign")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.TextAlign.ToString
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.TextAlign.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("LineHeight")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Numeric settings such as LineHeight are converted implicitly with the current culture. A
        ' fractional value like 1.5 may therefore be written as "1,5" on a system whose decimal
        ' separator is a comma.
        TmpXmlAttribute.Value = TmpData.LineHeight
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.LineHeight.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("TextFont")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' A font is kept as the wrapper's FontStr text. As with colors, Type comes from the
        ' wrapped Font member, and the text is the only font data written.
        TmpXmlAttribute.Value = TmpData.TextFont.FontStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.TextFont.Font.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("TextColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' TextColor and ForeColor are separate settings that use the same hex-text layout. Each
        ' gets its own element, so a change to one never shows in the other.
        TmpXmlAttribute.Value = TmpData.TextColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.TextColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("ForeColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.ForeColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.ForeColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("Border")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Border and every setting after it rely on implicit conversion, with Type taken from the
        ' value itself. If one of these members is a reference type holding Nothing, GetType
        ' throws and the remaining elements of this method are not written.
        TmpXmlAttribute.Value = TmpData.Border
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.Border.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("Cols")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Cols and Rows are written as two separate elements, unlike Location and Size, which pack
        ' two numbers into one Value.
        TmpXmlAttribute.Value = TmpData.Cols
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.Cols.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("Rows")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.Rows
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.Rows.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("IsAllShowUnderline")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' IsAllShowUnderline and Underline are written independently of each other. Nothing here
        ' links them, so every combination of the two is kept as given.
        TmpXmlAttribute.Value = TmpData.IsAllShowUnderline
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.IsAllShowUnderline.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("Underline")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.Underline
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.Underline.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("Spacing")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Spacing is written as plain converted text, with no range check. A zero or negative
        ' spacing is stored exactly as the member holds it.
        TmpXmlAttribute.Value = TmpData.Spacing
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.Spacing.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("TopBottomLine")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' This is the last setting written by this method. The Sub returns nothing, and its whole
        ' effect is the new children of TmpRtn.
        TmpXmlAttribute.Value = TmpData.TopBottomLine
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.TopBottomLine.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

    End Sub

    ''' <summary>
    ''' Writes the settings whose names begin with Classify, using the same Value/Type pattern as
    ''' SongTableBasic. It reads nothing that SongTableBasic writes, so the caller can put these
    ''' elements under the same node or under a different one.
    ''' </summary>
    Sub SongTableClassify(ByRef TmpDocXml As Xml.XmlDocument, ByRef TmpRtn As Xml.XmlNode, ByRef TmpData As ClassPrintSongTable)
        Dim TmpXmlNode As Xml.XmlElement
        Dim TmpXmlAttribute As Xml.XmlAttribute

        TmpXmlNode = TmpDocXml.CreateElement("ClassifyBackColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' The color is written as its RGBHex text. The Color member is used only to obtain the
        ' Type name.
        TmpXmlAttribute.Value = TmpData.ClassifyBackColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.ClassifyBackColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("ClassifyFont")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Uses the same font layout as TextFont: FontStr text in Value, and the runtime type of
        ' the Font member in Type.
        TmpXmlAttribute.Value = TmpData.ClassifyFont.FontStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.ClassifyFont.Font.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        ' The element is named ClassifyForeColo, while its value comes from ClassifyForeColor. XML
        ' names must match exactly, so a lookup of this setting has to use the spelling written
        ' here.
        TmpXmlNode = TmpDocXml.CreateElement("ClassifyForeColo")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.ClassifyForeColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.ClassifyForeColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("ClassifyTextType")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' ToString is explicit, so if ClassifyTextType is an enumeration its member name is
        ' written rather than its number.
        TmpXmlAttribute.Value = TmpData.ClassifyTextType.ToString
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.ClassifyTextType.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("ClassifyBackWidth")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Width and height are written as two separate numeric elements, each converted
        ' implicitly. A value of 0 is written as "0" like any other, with no special case.
        TmpXmlAttribute.Value = TmpData.ClassifyBackWidth
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.ClassifyBackWidth.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("ClassifyBackHeight")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.ClassifyBackHeight
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.ClassifyBackHeight.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("ClassifyBackIs3D")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' This is written by implicit conversion. For a Boolean, the Value is "True" or "False"
        ' and the Type is "Boolean".
        TmpXmlAttribute.Value = TmpData.ClassifyBackIs3D
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.ClassifyBackIs3D.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

    End Sub

    ''' <summary>
    ''' Writes the settings whose names begin with Number: a length, a font, a color, two offsets
    ''' and a spacing. The offsets go into two elements, NumberOffsetX and NumberOffsetY, rather
    ''' than into one comma pair like Location.
    ''' </summary>
    Sub SongTableNumber(ByRef TmpDocXml As Xml.XmlDocument, ByRef TmpRtn As Xml.XmlNode, ByRef TmpData As ClassPrintSongTable)
        Dim TmpXmlNode As Xml.XmlElement
        Dim TmpXmlAttribute As Xml.XmlAttribute

        TmpXmlNode = TmpDocXml.CreateElement("NumberLen")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' NumberLen is written as plain text without a range check, so a zero or negative length
        ' is stored exactly as given.
        TmpXmlAttribute.Value = TmpData.NumberLen
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.NumberLen.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("NumberFont")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.NumberFont.FontStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.NumberFont.Font.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("NumberColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Follows the class-wide color layout: RGBHex text in Value, and the Color member's
        ' runtime type in Type.
        TmpXmlAttribute.Value = TmpData.NumberColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.NumberColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("NumberOffsetX")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Offsets may be negative, and implicit conversion keeps the sign: an offset of -3 becomes
        ' "-3".
        TmpXmlAttribute.Value = TmpData.NumberOffsetX
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.NumberOffsetX.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("NumberOffsetY")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.NumberOffsetY
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.NumberOffsetY.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("NumberSpacingName")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' This is converted implicitly like the other numbers. Its Type reflects whatever runtime
        ' type the member holds when the call is made.
        TmpXmlAttribute.Value = TmpData.NumberSpacingName
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.NumberSpacingName.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

    End Sub

    ''' <summary>
    ''' Writes the settings whose names begin with Initial: a flag, a font and a color. Nothing here
    ''' tests IsChangeInitialSize, so the font and color are written whether the flag is on or off.
    ''' </summary>
    Sub SongTableInitial(ByRef TmpDocXml As Xml.XmlDocument, ByRef TmpRtn As Xml.XmlNode, ByRef TmpData As ClassPrintSongTable)
        Dim TmpXmlNode As Xml.XmlElement
        Dim TmpXmlAttribute As Xml.XmlAttribute

        TmpXmlNode = TmpDocXml.CreateElement("IsChangeInitialSize")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.IsChangeInitialSize
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.IsChangeInitialSize.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("InitialFont")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' The font is written as FontStr text, with Type taken from the Font member, the same as
        ' every other font in this class.
        TmpXmlAttribute.Value = TmpData.InitialFont.FontStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.InitialFont.Font.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("InitialColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.InitialColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.InitialColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

    End Sub

    ''' <summary>
    ''' Writes the settings whose names begin with Singer. The flag is not tested, so turning
    ''' IsShowSinger off does not drop the font, color, offset, width or alignment elements.
    ''' </summary>
    Sub SongTableSinger(ByRef TmpDocXml As Xml.XmlDocument, ByRef TmpRtn As Xml.XmlNode, ByRef TmpData As ClassPrintSongTable)
        Dim TmpXmlNode As Xml.XmlElement
        Dim TmpXmlAttribute As Xml.XmlAttribute

        TmpXmlNode = TmpDocXml.CreateElement("IsShowSinger")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' The flag is converted implicitly, while IsShowPinyin in the next method uses ToString.
        ' For a Boolean, both produce the same text.
        TmpXmlAttribute.Value = TmpData.IsShowSinger
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.IsShowSinger.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("SingerFont")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.SingerFont.FontStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.SingerFont.Font.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("SingerColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.SingerColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.SingerColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("SingerOffsetX")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.SingerOffsetX
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.SingerOffsetX.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("SingerOffsetY")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.SingerOffsetY
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.SingerOffsetY.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("SingerWidth")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' SingerWidth is written as a single number, and this group has no matching height
        ' element.
        TmpXmlAttribute.Value = TmpData.SingerWidth
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.SingerWidth.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("SingerAlignHorizontal")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' ToString is explicit, as for Align, so if this member is an enumeration its name is
        ' written rather than its number.
        TmpXmlAttribute.Value = TmpData.SingerAlignHorizontal.ToString
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.SingerAlignHorizontal.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

    End Sub

    ''' <summary>
    ''' Writes the settings whose names begin with Pinyin, in the same order as the Singer group:
    ''' flag, font, color, X offset, Y offset and width. Unlike the Singer group, it writes no
    ''' alignment element.
    ''' </summary>
    Sub SongTablePinyin(ByRef TmpDocXml As Xml.XmlDocument, ByRef TmpRtn As Xml.XmlNode, ByRef TmpData As ClassPrintSongTable)
        Dim TmpXmlNode As Xml.XmlElement
        Dim TmpXmlAttribute As Xml.XmlAttribute

        TmpXmlNode = TmpDocXml.CreateElement("IsShowPinyin")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' The flag is written whatever its value, and the elements after it do not depend on it.
        TmpXmlAttribute.Value = TmpData.IsShowPinyin.ToString
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.IsShowPinyin.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("PinyinFont")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' The font is written as FontStr text, with Type taken from the wrapped Font member.
        TmpXmlAttribute.Value = TmpData.PinyinFont.FontStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.PinyinFont.Font.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("PinyinColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.PinyinColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.PinyinColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("PinyinOffsetX")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Both offsets are converted implicitly and keep their sign. They are written as two
        ' elements rather than as one comma pair.
        TmpXmlAttribute.Value = TmpData.PinyinOffsetX
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.PinyinOffsetX.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("PinyinOffsetY")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.PinyinOffsetY
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.PinyinOffsetY.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("PinyinWidth")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.PinyinWidth
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.PinyinWidth.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

    End Sub


    ''' <summary>
    ''' Writes the settings whose names begin with FileType or Filetype: a flag, a font, two
    ''' offsets, a width, a show type and a separator. It then writes a text element and a color
    ''' element for each of Cd, Cdg, Dvd, Mpg, Mp3, Midi, Avi and Svc. There is no color for the
    ''' group as a whole; colors exist only per kind.
    ''' </summary>
    Sub SongTableFiletype(ByRef TmpDocXml As Xml.XmlDocument, ByRef TmpRtn As Xml.XmlNode, ByRef TmpData As ClassPrintSongTable)
        Dim TmpXmlNode As Xml.XmlElement
        Dim TmpXmlAttribute As Xml.XmlAttribute

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeIsShow")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' ToString is explicit here. As in the other groups, the flag does not stop any of the
        ' elements that follow from being written.
        TmpXmlAttribute.Value = TmpData.FileTypeIsShow.ToString
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeIsShow.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        ' FileTypeFont is the only font in this group. The per-kind entries carry only text and a
        ' color.
        TmpXmlNode = TmpDocXml.CreateElement("FileTypeFont")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeFont.FontStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeFont.Font.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        ' The element names switch from FileType to Filetype for the two offsets and the width.
        ' XML names are case-sensitive, so a lookup for FileTypeOffsetX would not find this
        ' element.
        TmpXmlNode = TmpDocXml.CreateElement("FiletypeOffsetX")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FiletypeOffsetX
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FiletypeOffsetX.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FiletypeOffsetY")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FiletypeOffsetY
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FiletypeOffsetY.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FiletypeWidth")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FiletypeWidth
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FiletypeWidth.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeShowType")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' ToString is explicit, so if FileTypeShowType is an enumeration its member name is
        ' written.
        TmpXmlAttribute.Value = TmpData.FileTypeShowType.ToString
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeShowType.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeSeparator")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' The separator is written as given. If it is Nothing, the GetType call for its Type
        ' throws, and none of the per-kind elements below are written.
        TmpXmlAttribute.Value = TmpData.FileTypeSeparator
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeSeparator.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeCdStr")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' From here each kind gets two elements, its Str and then its Color, so the eight kinds
        ' produce sixteen elements in a fixed pairing. Each Str element's Type comes from that
        ' string's own GetType, so a label holding Nothing stops the method at that kind.
        TmpXmlAttribute.Value = TmpData.FileTypeCdStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeCdStr.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeCdColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Per-kind colors use RGBHex for Value and the Color member's runtime type for Type, like
        ' every other color in this class.
        TmpXmlAttribute.Value = TmpData.FileTypeCdColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeCdColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeCdgStr")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeCdgStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeCdgStr.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeCdgColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeCdgColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeCdgColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeDvdStr")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeDvdStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeDvdStr.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeDvdColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeDvdColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeDvdColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        ' Each kind's two elements are appended together, so the output for one kind sits next to
        ' its text, in the same order as the properties listed here.
        TmpXmlNode = TmpDocXml.CreateElement("FileTypeMpgStr")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeMpgStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeMpgStr.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeMpgColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeMpgColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeMpgColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeMp3Str")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeMp3Str
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeMp3Str.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeMp3Color")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeMp3Color.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeMp3Color.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeMidiStr")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeMidiStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeMidiStr.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeMidiColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeMidiColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeMidiColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeAviStr")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeAviStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeAviStr.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeAviColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeAviColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeAviColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        ' This is the last kind. The method ends after its color, with every FileType element
        ' appended to TmpRtn in the order written above.
        TmpXmlNode = TmpDocXml.CreateElement("FileTypeSvcStr")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeSvcStr
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeSvcStr.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

        TmpXmlNode = TmpDocXml.CreateElement("FileTypeSvcColor")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        TmpXmlAttribute.Value = TmpData.FileTypeSvcColor.RGBHex
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        TmpXmlAttribute.Value = TmpData.FileTypeSvcColor.Color.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

    End Sub

    ''' <summary>
    ''' Writes the remaining setting, Tag, under TmpRtn, using the same Value/Type pattern as the
    ''' other groups.
    ''' </summary>
    Sub SongTableOther(ByRef TmpDocXml As Xml.XmlDocument, ByRef TmpRtn As Xml.XmlNode, ByRef TmpData As ClassPrintSongTable)
        Dim TmpXmlNode As Xml.XmlElement
        Dim TmpXmlAttribute As Xml.XmlAttribute

        TmpXmlNode = TmpDocXml.CreateElement("Tag")
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Value")
        ' Tag is assigned without an explicit conversion. If it holds something other than a
        ' String, Visual Basic's implicit conversion supplies the text, and a value with no such
        ' conversion makes this assignment throw before anything is appended.
        TmpXmlAttribute.Value = TmpData.Tag
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpXmlAttribute = TmpDocXml.CreateAttribute("Type")
        ' Type records whatever runtime type Tag holds at the moment of the call. A Tag of Nothing
        ' makes GetType throw, so no Tag element is appended in that case.
        TmpXmlAttribute.Value = TmpData.Tag.GetType.Name
        TmpXmlNode.Attributes.Append(TmpXmlAttribute)
        TmpRtn.AppendChild(TmpXmlNode)

    End Sub

End Class
