''' <summary>
''' Keeps one item for each of eight song media formats, each tied to a power-of-two flag, and
''' converts between flag masks, extension strings, display names and song files on disk. New builds
''' the items and InitialValue clears their IsHave, Count, TagInt and Tag state. TypeIdToClassType,
''' TypeStrToClassType and the first GetFilePathStr overload mark the items, and IsHaveToTypeId,
''' IsHaveToIdStr, MaximumCount, CountOver and MaximumCountTypeID read that state back.
''' TypeIdToClassType never resets Count, so callers need InitialValue between separate tallies. The
''' string builders list formats from the highest flag (SVC) down to the lowest (CD).
''' </summary>
Public Class ClassElriliaSongFileType
    ''' <summary>
    ''' Each field holds the item for one format. All eight are created in New and are never Nothing
    ''' afterwards, because both Item setters refuse a Nothing value.
    ''' </summary>
    Public CD As ClassElriliaSongTypeItem
    Public CDG As ClassElriliaSongTypeItem
    Public DVD As ClassElriliaSongTypeItem
    Public MPG As ClassElriliaSongTypeItem
    Public MP3 As ClassElriliaSongTypeItem
    Public MIDI As ClassElriliaSongTypeItem
    Public MP4 As ClassElriliaSongTypeItem
    Public SVC As ClassElriliaSongTypeItem

    ''' <summary>
    ''' The values are distinct single bits, so several formats combine into one mask with Or and
    ''' split apart with And. For example, CDG Or MP3 gives 2 + 16 = 18.
    ''' </summary>
    Public Enum EnumSongTypeID
        CD = 1
        CDG = 2
        DVD = 4
        MPG = 8
        MP3 = 16
        MIDI = 32
        MP4 = 64
        SVC = 128
    End Enum

#Region "Class"
    ''' <summary>
    ''' The clone gets fresh items from New, so it shares no item object with this instance. Only
    ''' Count and IsHave are copied. TagInt and Tag stay at the InitialValue defaults of -1 and "".
    ''' </summary>
    Public Function Clone() As ClassElriliaSongFileType
        Dim TmpReturn As New ClassElriliaSongFileType
        TmpReturn.CD.Count = Me.CD.Count
        TmpReturn.CD.IsHave = Me.CD.IsHave
        TmpReturn.CDG.Count = Me.CDG.Count
        TmpReturn.CDG.IsHave = Me.CDG.IsHave
        TmpReturn.DVD.Count = Me.DVD.Count
        TmpReturn.DVD.IsHave = Me.DVD.IsHave
        TmpReturn.MPG.Count = Me.MPG.Count
        TmpReturn.MPG.IsHave = Me.MPG.IsHave
        TmpReturn.MP3.Count = Me.MP3.Count
        TmpReturn.MP3.IsHave = Me.MP3.IsHave
        TmpReturn.MIDI.Count = Me.MIDI.Count
        TmpReturn.MIDI.IsHave = Me.MIDI.IsHave
        TmpReturn.MP4.Count = Me.MP4.Count
        TmpReturn.MP4.IsHave = Me.MP4.IsHave
        TmpReturn.SVC.Count = Me.SVC.Count
        TmpReturn.SVC.IsHave = Me.SVC.IsHave
        Return TmpReturn
    End Function

    ''' <summary>
    ''' The MIDI item is named "UBT" rather than "MIDI", so every name-based string shows UBT for
    ''' it. MP4 is given one more extension argument than the others.
    ''' </summary>
    Public Sub New()
        '宣告class
        'Name(EXT)
        Me.CD = New ClassElriliaSongTypeItem(EnumSongTypeID.CD, "CD", "CDX")
        ' InitialValue must run after all eight assignments, because it dereferences every field.
        Me.CDG = New ClassElriliaSongTypeItem(EnumSongTypeID.CDG, "CDG", "CGX")
        Me.DVD = New ClassElriliaSongTypeItem(EnumSongTypeID.DVD, "DVD", "DVX")
        Me.MPG = New ClassElriliaSongTypeItem(EnumSongTypeID.MPG, "MPG", "MGX")
        Me.MP3 = New ClassElriliaSongTypeItem(EnumSongTypeID.MP3, "MP3", "M3X")
        Me.MIDI = New ClassElriliaSongTypeItem(EnumSongTypeID.MIDI, "UBT", "UBX")
        Me.MP4 = New ClassElriliaSongTypeItem(EnumSongTypeID.MP4, "MP4", "AVI", "M4X")
        Me.SVC = New ClassElriliaSongTypeItem(EnumSongTypeID.SVC, "SVC", "SVX")
        '初始化
        InitialValue()
    End Sub

    ''' <summary>
    ''' Indexing by flag returns Nothing for any value that is not exactly one of the eight flags.
    ''' For example, a combined mask like 3 matches no Case.
    ''' </summary>
    Default Public Property Item(ByVal TmpID As EnumSongTypeID) As ClassElriliaSongTypeItem
        Get
            ' Hands back the live item and not a copy, so changes made through it show up in every
            ' method of this class.
            Return Me.IdToClassItem(TmpID)
        End Get
        Set(value As ClassElriliaSongTypeItem)
            ' An unknown flag or a Nothing value makes the set do nothing, with no error raised.
            Dim TmpClass As ClassElriliaSongTypeItem = Me.IdToClassItem(TmpID)
            If TmpClass IsNot Nothing AndAlso value IsNot Nothing Then
                SetClassItem(TmpID, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indexing by string accepts a name or an extension in any case, with or without a leading
    ''' dot. Blank text yields Nothing, and text no case lists yields an item with ID 0 rather than
    ''' Nothing.
    ''' </summary>
    Default Public Property Item(ByVal TmpIdStr As String) As ClassElriliaSongTypeItem
        Get
            Return Me.StrToTypeID(TmpIdStr.Trim.ToUpper)
        End Get
        Set(value As ClassElriliaSongTypeItem)
            Dim TmpClass As ClassElriliaSongTypeItem = Me.StrToTypeID(TmpIdStr.Trim.ToUpper)
            If TmpClass IsNot Nothing AndAlso value IsNot Nothing Then
                ' The slot is chosen by the ID of the item found, so "MGX" replaces the MPG field.
                ' An unrecognised string finds the ID-0 item, which SetClassItem ignores. The mask
                ' methods test the new item's own ID, so a replacement must carry the same flag to
                ' keep those methods correct.
                SetClassItem(CType(TmpClass.ID, EnumSongTypeID), value)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Maps a single flag to its field by exact match only. Any other value, including 0 or a
    ''' combined mask, returns Nothing.
    ''' </summary>
    Public Function IdToClassItem(ByVal TmpId As EnumSongTypeID) As ClassElriliaSongTypeItem
        Select Case TmpId
            Case EnumSongTypeID.CD
                Return CD
            Case EnumSongTypeID.CDG
                Return CDG
            Case EnumSongTypeID.DVD
                Return DVD
            Case EnumSongTypeID.MPG
                Return MPG
            Case EnumSongTypeID.MP3
                Return MP3
            Case EnumSongTypeID.MIDI
                Return MIDI
            Case EnumSongTypeID.MP4
                Return MP4
            Case EnumSongTypeID.SVC
                Return SVC
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' A value outside the eight flags matches no Case and leaves every field unchanged.
    ''' </summary>
    Private Sub SetClassItem(ByVal TmpId As EnumSongTypeID, ByVal TmpValue As ClassElriliaSongTypeItem)
        Select Case TmpId
            Case EnumSongTypeID.CD
                CD = TmpValue
            Case EnumSongTypeID.CDG
                CDG = TmpValue
            Case EnumSongTypeID.DVD
                DVD = TmpValue
            Case EnumSongTypeID.MPG
                MPG = TmpValue
            Case EnumSongTypeID.MP3
                MP3 = TmpValue
            Case EnumSongTypeID.MIDI
                MIDI = TmpValue
            Case EnumSongTypeID.MP4
                MP4 = TmpValue
            Case EnumSongTypeID.SVC
                SVC = TmpValue
        End Select
    End Sub


    ''' <summary>
    ''' Resets every item to IsHave False, Count 0, TagInt -1 and Tag "". This is the only method
    ''' that clears Count.
    ''' </summary>
    Public Sub InitialValue()
        CD.IsHave = False
        CD.Count = 0
        CD.TagInt = -1
        CD.Tag = ""
        CDG.IsHave = False
        CDG.Count = 0
        CDG.TagInt = -1
        CDG.Tag = ""
        DVD.IsHave = False
        DVD.Count = 0
        DVD.TagInt = -1
        DVD.Tag = ""
        MPG.IsHave = False
        MPG.Count = 0
        MPG.TagInt = -1
        MPG.Tag = ""
        MP3.IsHave = False
        MP3.Count = 0
        MP3.TagInt = -1
        MP3.Tag = ""
        MIDI.IsHave = False
        MIDI.Count = 0
        MIDI.TagInt = -1
        MIDI.Tag = ""
        MP4.IsHave = False
        MP4.Count = 0
        MP4.TagInt = -1
        MP4.Tag = ""
        SVC.IsHave = False
        SVC.Count = 0
        SVC.TagInt = -1
        SVC.Tag = ""
    End Sub

#End Region

#Region "Set Type HaveValue"

    ''' <summary>
    ''' Each set bit of the mask marks its item as present and adds one to its Count. Because only
    ''' AllFalse runs first, counts keep growing across calls. For example, calling twice with 5 (CD
    ''' Or DVD) leaves CD.Count and DVD.Count at 2, and CountOver then returns 5.
    ''' </summary>
    Public Sub TypeIdToClassType(ByVal TmpTypeId As Integer, Optional ByVal EraseIsHave As Boolean = True)
        If EraseIsHave Then
            Call AllFalse()
        End If
        ' A bit is tested against the item's ID rather than the enum value, so a replaced item
        ' with a different ID changes which bit it answers to.
        If (TmpTypeId And SVC.ID) = SVC.ID Then '128
            SVC.IsHave = True
            SVC.Count += 1
        End If
        If (TmpTypeId And MP4.ID) = MP4.ID Then '64
            MP4.IsHave = True
            MP4.Count += 1
        End If
        If (TmpTypeId And MIDI.ID) = MIDI.ID Then '32
            MIDI.IsHave = True
            MIDI.Count += 1
        End If
        If (TmpTypeId And MP3.ID) = MP3.ID Then '16
            MP3.IsHave = True
            MP3.Count += 1
        End If
        If (TmpTypeId And MPG.ID) = MPG.ID Then '8
            MPG.IsHave = True
            MPG.Count += 1
        End If
        If (TmpTypeId And DVD.ID) = DVD.ID Then '4
            DVD.IsHave = True
            DVD.Count += 1
        End If
        If (TmpTypeId And CDG.ID) = CDG.ID Then '2
            CDG.IsHave = True
            CDG.Count += 1
        End If
        If (TmpTypeId And CD.ID) = CD.ID Then '1
            CD.IsHave = True
            CD.Count += 1
        End If
    End Sub
    ''' <summary>
    ''' Hands the raw extension unchanged to all eight items' CheckIsExtension. Unlike StrToTypeID,
    ''' it does no trimming, case change or dot handling here. An empty string is ignored.
    ''' </summary>
    Public Sub TypeStrToClassType(ByVal TmpExtension As String)
        If TmpExtension = "" Then
            Exit Sub
        End If
        Call CD.CheckIsExtension(TmpExtension)
        Call CDG.CheckIsExtension(TmpExtension)
        Call DVD.CheckIsExtension(TmpExtension)
        Call MPG.CheckIsExtension(TmpExtension)
        Call MP3.CheckIsExtension(TmpExtension)
        Call MIDI.CheckIsExtension(TmpExtension)
        Call MP4.CheckIsExtension(TmpExtension)
        Call SVC.CheckIsExtension(TmpExtension)
    End Sub
    ''' <summary>
    ''' Clears only IsHave and leaves Count untouched.
    ''' </summary>
    Private Sub AllFalse()
        CD.IsHave = False
        CDG.IsHave = False
        DVD.IsHave = False
        MPG.IsHave = False
        MP3.IsHave = False
        MIDI.IsHave = False
        MP4.IsHave = False
        SVC.IsHave = False
    End Sub

#End Region

#Region "Had Value => Have File Extension String"

    ''' <summary>
    ''' Adds up the IDs of the items marked present. When the IDs are the distinct single bits from
    ''' New, the sum equals a bitwise Or and is at most 255, which CByte accepts. For example, CD
    ''' and MP3 present give 1 + 16 = 17.
    ''' </summary>
    Public Function IsHaveToTypeId() As Byte
        Dim TmpReturn As Integer = 0
        If CD.IsHave Then
            TmpReturn += CD.ID
        End If
        If CDG.IsHave Then
            TmpReturn += CDG.ID
        End If
        If DVD.IsHave Then
            TmpReturn += DVD.ID
        End If
        If MPG.IsHave Then
            TmpReturn += MPG.ID
        End If
        If MP3.IsHave Then
            TmpReturn += MP3.ID
        End If
        If MIDI.IsHave Then
            TmpReturn += MIDI.ID
        End If
        If MP4.IsHave Then
            TmpReturn += MP4.ID
        End If
        If SVC.IsHave Then
            TmpReturn += SVC.ID
        End If
        Return CByte(TmpReturn)
    End Function

    ''' <summary>
    ''' Lists the names of the present items, comma-separated, from SVC down to CD. For example, MP3
    ''' and CD present give "MP3,CD". The final TrimEnd removes the trailing comma left when CD, the
    ''' only entry added without one, is absent. No items present gives "".
    ''' </summary>
    Public Function IsHaveToIdStr() As String
        Dim TmpReturn As String = ""
        If SVC.IsHave Then
            ' The first entry assigns instead of appending, which is the same thing here because
            ' the string is still empty.
            TmpReturn = SVC.Name & ","
        End If
        If MP4.IsHave Then
            TmpReturn += MP4.Name & ","
        End If
        If MIDI.IsHave Then
            TmpReturn += MIDI.Name & ","
        End If
        If MP3.IsHave Then
            TmpReturn += MP3.Name & ","
        End If
        If MPG.IsHave Then
            TmpReturn += MPG.Name & ","
        End If
        If DVD.IsHave Then
            TmpReturn += DVD.Name & ","
        End If
        If CDG.IsHave Then
            TmpReturn += CDG.Name & ","
        End If
        If CD.IsHave Then
            TmpReturn += CD.Name
        End If
        TmpReturn = TmpReturn.TrimEnd(CChar(","))
        Return TmpReturn
    End Function

    ''' <summary>
    ''' Returns the largest Count among the eight items, or 0 when every count is 0 or below.
    ''' </summary>
    Public Function MaximumCount() As Integer
        Dim TmpReturn As Integer = 0
        If CD.Count > TmpReturn Then
            TmpReturn = CD.Count
        End If
        If CDG.Count > TmpReturn Then
            TmpReturn = CDG.Count
        End If
        If DVD.Count > TmpReturn Then
            TmpReturn = DVD.Count
        End If
        If MPG.Count > TmpReturn Then
            TmpReturn = MPG.Count
        End If
        If MP3.Count > TmpReturn Then
            TmpReturn = MP3.Count
        End If
        If MIDI.Count > TmpReturn Then
            TmpReturn = MIDI.Count
        End If
        If MP4.Count > TmpReturn Then
            TmpReturn = MP4.Count
        End If
        If SVC.Count > TmpReturn Then
            TmpReturn = SVC.Count
        End If
        Return TmpReturn
    End Function

    ''' <summary>
    ''' Builds a mask of the formats counted more than once. For example, counts of CD 2, DVD 1 and
    ''' MP3 3 give 1 Or 16 = 17.
    ''' </summary>
    Public Function CountOver() As Integer
        Dim TmpReturn As Integer = 0
        If CD.Count > 1 Then TmpReturn = TmpReturn Or CD.ID
        If CDG.Count > 1 Then TmpReturn = TmpReturn Or CDG.ID
        If DVD.Count > 1 Then TmpReturn = TmpReturn Or DVD.ID
        If MPG.Count > 1 Then TmpReturn = TmpReturn Or MPG.ID
        If MP3.Count > 1 Then TmpReturn = TmpReturn Or MP3.ID
        If MIDI.Count > 1 Then TmpReturn = TmpReturn Or MIDI.ID
        If MP4.Count > 1 Then TmpReturn = TmpReturn Or MP4.ID
        If SVC.Count > 1 Then TmpReturn = TmpReturn Or SVC.ID
        Return TmpReturn
    End Function

    ''' <summary>
    ''' Returns the ID of the item with the highest Count. The comparison is strictly greater, so a
    ''' tie goes to the earliest item in CD-to-SVC order. For example, CD 2 and MP3 2 return CD's
    ''' ID. All counts at 0 return 0.
    ''' </summary>
    Public Function MaximumCountTypeID() As Integer
        Dim TmpReturn As Integer = 0
        Dim TmpCount As Integer = 0
        If CD.Count > TmpCount Then
            TmpCount = CD.Count
            TmpReturn = CD.ID
        End If
        If CDG.Count > TmpCount Then
            TmpCount = CDG.Count
            TmpReturn = CDG.ID
        End If
        If DVD.Count > TmpCount Then
            TmpCount = DVD.Count
            TmpReturn = DVD.ID
        End If
        If MPG.Count > TmpCount Then
            TmpCount = MPG.Count
            TmpReturn = MPG.ID
        End If
        If MP3.Count > TmpCount Then
            TmpCount = MP3.Count
            TmpReturn = MP3.ID
        End If
        If MIDI.Count > TmpCount Then
            TmpCount = MIDI.Count
            TmpReturn = MIDI.ID
        End If
        If MP4.Count > TmpCount Then
            TmpCount = MP4.Count
            TmpReturn = MP4.ID
        End If
        If SVC.Count > TmpCount Then
            TmpCount = SVC.Count
            TmpReturn = SVC.ID
        End If
        Return TmpReturn
    End Function

    ''' <summary>
    ''' A result of 0 from MaximumCountTypeID matches no bit, so this returns "".
    ''' </summary>
    Public Function MaximumCountTypeIDStr() As String
        Dim TmpID As Integer = MaximumCountTypeID()
        Return TypeIdToStr(TmpID)
    End Function

#End Region

#Region "Type Extension => Have File Extension String"

    ''' <summary>
    ''' Normalises the text to an upper-case extension with a leading dot, so "mpeg", ".Mpeg" and
    ''' "MPEG" all reach the ".MPEG" case. Each format also accepts its name and its alternate
    ''' extensions, such as ".VCD" for MPG and ".AVI" for MP4.
    ''' </summary>
    Public Function StrToTypeID(ByVal TmpExtension As String) As PrileZa.ClassElriliaSongTypeItem
        Dim TmpReturn As PrileZa.ClassElriliaSongTypeItem = Nothing
        TmpExtension = TmpExtension.Trim.ToUpper
        If TmpExtension = "" Then
            Return TmpReturn
        End If
        ' The text is non-empty at this point, so Substring(0, 1) is safe.
        If TmpExtension.Substring(0, 1) <> "." Then
            TmpExtension = "." & TmpExtension
        End If
        Select Case TmpExtension
            Case ".CD", ".CDX"
                Return CD
            Case ".CDG", ".CGX"
                Return CDG
            Case ".DVD", ".DVX"
                Return DVD
            Case ".MPG", ".MGX", ".VCD", ".MPEG"
                Return MPG
            Case ".MP3", ".M3X"
                Return MP3
            Case ".UBT", ".UBX", ".MIDI"
                Return MIDI
            Case ".MP4", ".M4X", ".AVI"
                Return MP4
            Case ".SVC", ".SVX"
                Return SVC
            Case Else
                ' An unrecognised extension returns a new ID-0 item that is not stored in any
                ' field, so the result is never Nothing here. Callers must check its ID rather
                ' than compare it with Nothing.
                Return New PrileZa.ClassElriliaSongTypeItem(0)
        End Select
    End Function

    ''' <summary>
    ''' Joins each selected item's FileExtensionStr, from SVC down to CD, adding a comma only
    ''' between non-empty parts. The flag is passed straight through to each item. A mask of 0 gives
    ''' "".
    ''' </summary>
    Public Function TypeIdToFileExtension(ByVal TmpTypeId As Integer, Optional ByVal TmpIsHaveDrop As Boolean = True) As String
        Dim TmpReturn As String = ""
        If (TmpTypeId And SVC.ID) = SVC.ID Then '128
            TmpReturn = SVC.FileExtensionStr(TmpIsHaveDrop)
        End If
        If (TmpTypeId And MP4.ID) = MP4.ID Then '64
            If TmpReturn <> "" Then
                TmpReturn = TmpReturn & ","
            End If
            TmpReturn = TmpReturn & MP4.FileExtensionStr(TmpIsHaveDrop)
        End If
        If (TmpTypeId And MIDI.ID) = MIDI.ID Then '32
            If TmpReturn <> "" Then
                TmpReturn = TmpReturn & ","
            End If
            TmpReturn = TmpReturn + MIDI.FileExtensionStr(TmpIsHaveDrop)
        End If
        If (TmpTypeId And MP3.ID) = MP3.ID Then '16
            If TmpReturn <> "" Then
                TmpReturn = TmpReturn & ","
            End If
            TmpReturn = TmpReturn & MP3.FileExtensionStr(TmpIsHaveDrop)
        End If
        If (TmpTypeId And MPG.ID) = MPG.ID Then '8
            If TmpReturn <> "" Then
                TmpReturn = TmpReturn & ","
            End If
            TmpReturn = TmpReturn & MPG.FileExtensionStr(TmpIsHaveDrop)
        End If
        If (TmpTypeId And DVD.ID) = DVD.ID Then '4
            If TmpReturn <> "" Then
                TmpReturn = TmpReturn & ","
            End If
            TmpReturn = TmpReturn & DVD.FileExtensionStr(TmpIsHaveDrop)
        End If
        If (TmpTypeId And CDG.ID) = CDG.ID Then '2
            If TmpReturn <> "" Then
                TmpReturn = TmpReturn & ","
            End If
            TmpReturn = TmpReturn & CDG.FileExtensionStr(TmpIsHaveDrop)
        End If
        If (TmpTypeId And CD.ID) = CD.ID Then '1
            If TmpReturn <> "" Then
                TmpReturn = TmpReturn & ","
            End If
            TmpReturn = TmpReturn & CD.FileExtensionStr(TmpIsHaveDrop)
        End If
        Return TmpReturn
    End Function

    ''' <summary>
    ''' Same SVC-to-CD order as IsHaveToIdStr, but the formats come from the mask argument and not
    ''' from IsHave. For example, a mask of 17 gives "MP3,CD", or ".MP3,.CD" when the optional flag
    ''' is True.
    ''' </summary>
    Public Function TypeIdToStr(ByVal TmpTypeId As Integer, Optional ByVal TmpIsHaveDrop As Boolean = False) As String
        Dim TmpReturn As String = ""
        Dim TmpDrop As String = ""
        If TmpIsHaveDrop Then
            TmpDrop = "."
        End If
        If (TmpTypeId And SVC.ID) = SVC.ID Then '128
            TmpReturn = TmpReturn & TmpDrop & SVC.Name & ","
        End If
        If (TmpTypeId And MP4.ID) = MP4.ID Then '64
            TmpReturn = TmpReturn & TmpDrop & MP4.Name & ","
        End If
        If (TmpTypeId And MIDI.ID) = MIDI.ID Then '32
            TmpReturn = TmpReturn & TmpDrop & MIDI.Name & ","
        End If
        If (TmpTypeId And MP3.ID) = MP3.ID Then '16
            TmpReturn = TmpReturn & TmpDrop & MP3.Name & ","
        End If
        If (TmpTypeId And MPG.ID) = MPG.ID Then '8
            TmpReturn = TmpReturn & TmpDrop & MPG.Name & ","
        End If
        If (TmpTypeId And DVD.ID) = DVD.ID Then '4
            TmpReturn = TmpReturn & TmpDrop & DVD.Name & ","
        End If
        If (TmpTypeId And CDG.ID) = CDG.ID Then '2
            TmpReturn = TmpReturn & TmpDrop & CDG.Name & ","
        End If
        If (TmpTypeId And CD.ID) = CD.ID Then '1
            TmpReturn = TmpReturn & TmpDrop & CD.Name & ","
        End If
        ' Every entry ends in a comma, so one TrimEnd removes the last one.
        TmpReturn = TmpReturn.TrimEnd(CChar(","))
        Return TmpReturn
    End Function

#End Region

#Region "Get All File"
    ''' <summary>
    ''' Finds a song's files for each format selected in the check mask, which defaults to all eight
    ''' bits. Each item's CheckHaveFile is called first on the padded path and, if that returns "",
    ''' on the unpadded fallback path. Every non-empty result is appended with a trailing CrLf,
    ''' which is left in place.
    ''' </summary>
    Public Function GetFilePathStr(ByVal TmpRootPath As String, ByVal TmpSongNumber As String, ByVal TmpIsAppendDisc As Boolean, Optional ByVal TmpIsCheckNoF As Boolean = False, Optional ByVal TmpCheckTypeId As Byte = &HFF) As String
        Dim TmpReturn As String = ""
        Dim TmpSongUnDrop As String = TmpSongNumber.Trim
        Dim TmpSongDrop As String = TmpSongNumber.Trim

        ' This overload trims the root before checking it, but the other overload does not.
        TmpRootPath = TmpRootPath.Trim

        '將本物件的Have設定為"沒有"
        Call InitialValue()

        If IO.Directory.Exists(TmpRootPath) AndAlso TmpSongUnDrop <> "" Then
            '把前面都補F
            If TmpSongUnDrop.Length < 6 Then
                ' Left-pads short numbers with "F" to six characters, for example "123" becomes
                ' "FFF123". Longer numbers are kept as they are, so the Substring calls below
                ' always have at least four characters to read.
                TmpSongUnDrop = StrDup(6 - TmpSongUnDrop.Length, "F") & TmpSongUnDrop
            End If

            ' The root exists at this point, so AddPath never reaches its blank-path message box
            ' here.
            TmpRootPath = AddPath(TmpRootPath)

            Dim TmpFileNoDrop As String = ""
            Dim TmpFilePath As String = ""
            If Not TmpIsAppendDisc Then
                'Path(Sub2+Sub2)+TmpFileNoDrop
                TmpFilePath = AddPath(AddPath(TmpRootPath & TmpSongUnDrop.Substring(0, 2)) & TmpSongUnDrop.Substring(2, 2)) & TmpSongUnDrop
            Else
                'Path + TmpFileNoDrop
                TmpFilePath = TmpRootPath & TmpSongUnDrop
                ' The unpadded fallback is set only in append-disc mode, so the TmpIsCheckNoF
                ' retry below can happen only when TmpIsAppendDisc is True. For example, it gives
                ' "C:\Songs\123" next to the padded "C:\Songs\FFF123".
                TmpFileNoDrop = TmpRootPath & TmpSongDrop
            End If

            Dim TmpListFileStr As String = ""

            ' The same pattern repeats for each format below: test its bit, try the padded path,
            ' then the fallback.
            If (TmpCheckTypeId And CD.ID) = CD.ID Then
                TmpListFileStr = CD.CheckHaveFile(TmpFilePath)
                If TmpListFileStr <> "" Then
                    TmpReturn += TmpListFileStr & vbCrLf
                ElseIf TmpIsCheckNoF AndAlso TmpFileNoDrop <> "" Then
                    TmpListFileStr = CD.CheckHaveFile(TmpFileNoDrop)
                    If TmpListFileStr <> "" Then
                        TmpReturn += TmpListFileStr & vbCrLf
                    End If
                End If
            End If
            If (TmpCheckTypeId And CDG.ID) = CDG.ID Then
                TmpListFileStr = CDG.CheckHaveFile(TmpFilePath)
                If TmpListFileStr <> "" Then
                    TmpReturn += TmpListFileStr & vbCrLf
                ElseIf TmpIsCheckNoF AndAlso TmpFileNoDrop <> "" Then
                    TmpListFileStr = CDG.CheckHaveFile(TmpFileNoDrop)
                    If TmpListFileStr <> "" Then
                        TmpReturn += TmpListFileStr & vbCrLf
                    End If
                End If
            End If
            If (TmpCheckTypeId And DVD.ID) = DVD.ID Then
                TmpListFileStr = DVD.CheckHaveFile(TmpFilePath)
                If TmpListFileStr <> "" Then
                    TmpReturn += TmpListFileStr & vbCrLf
                ElseIf TmpIsCheckNoF AndAlso TmpFileNoDrop <> "" Then
                    TmpListFileStr = DVD.CheckHaveFile(TmpFileNoDrop)
                    If TmpListFileStr <> "" Then
                        TmpReturn += TmpListFileStr & vbCrLf
                    End If
                End If
            End If
            If (TmpCheckTypeId And MPG.ID) = MPG.ID Then
                TmpListFileStr = MPG.CheckHaveFile(TmpFilePath)
                If TmpListFileStr <> "" Then
                    TmpReturn += TmpListFileStr & vbCrLf
                ElseIf TmpIsCheckNoF AndAlso TmpFileNoDrop <> "" Then
                    TmpListFileStr = MPG.CheckHaveFile(TmpFileNoDrop)
                    If TmpListFileStr <> "" Then
                        TmpReturn += TmpListFileStr & vbCrLf
                    End If
                End If
            End If
            If (TmpCheckTypeId And MP3.ID) = MP3.ID Then
                TmpListFileStr = MP3.CheckHaveFile(TmpFilePath)
                If TmpListFileStr <> "" Then
                    TmpReturn += TmpListFileStr & vbCrLf
                ElseIf TmpIsCheckNoF AndAlso TmpFileNoDrop <> "" Then
                    TmpListFileStr = MP3.CheckHaveFile(TmpFileNoDrop)
                    If TmpListFileStr <> "" Then
                        TmpReturn += TmpListFileStr & vbCrLf
                    End If
                End If
            End If
            If (TmpCheckTypeId And MIDI.ID) = MIDI.ID Then
                TmpListFileStr = MIDI.CheckHaveFile(TmpFilePath)
                If TmpListFileStr <> "" Then
                    TmpReturn += TmpListFileStr & vbCrLf
                ElseIf TmpIsCheckNoF AndAlso TmpFileNoDrop <> "" Then
                    TmpListFileStr = MIDI.CheckHaveFile(TmpFileNoDrop)
                    If TmpListFileStr <> "" Then
                        TmpReturn += TmpListFileStr & vbCrLf
                    End If
                End If
            End If
            If (TmpCheckTypeId And MP4.ID) = MP4.ID Then
                TmpListFileStr = MP4.CheckHaveFile(TmpFilePath)
                If TmpListFileStr <> "" Then
                    TmpReturn += TmpListFileStr & vbCrLf
                ElseIf TmpIsCheckNoF AndAlso TmpFileNoDrop <> "" Then
                    TmpListFileStr = MP4.CheckHaveFile(TmpFileNoDrop)
                    If TmpListFileStr <> "" Then
                        TmpReturn += TmpListFileStr & vbCrLf
                    End If
                End If
            End If
            ' SVC is checked last, so its results appear at the end of the returned text.
            If (TmpCheckTypeId And SVC.ID) = SVC.ID Then
                TmpListFileStr = SVC.CheckHaveFile(TmpFilePath)
                If TmpListFileStr <> "" Then
                    TmpReturn += TmpListFileStr & vbCrLf
                ElseIf TmpIsCheckNoF AndAlso TmpFileNoDrop <> "" Then
                    TmpListFileStr = SVC.CheckHaveFile(TmpFileNoDrop)
                    If TmpListFileStr <> "" Then
                        TmpReturn += TmpListFileStr & vbCrLf
                    End If
                End If
                TmpListFileStr = TmpListFileStr.Trim
            End If
        End If
        Return TmpReturn
    End Function

    ''' <summary>
    ''' Unlike the first overload, this one leaves item state untouched and tests IO.File.Exists
    ''' directly on number-plus-extension paths. A mask of 0 or -1 returns "". The root is not
    ''' trimmed before the existence check.
    ''' </summary>
    Public Function GetFilePathStr(ByVal TmpRootPath As String, ByVal TmpSongNumber As String, ByVal TmpTypeId As Integer, Optional ByVal TmpIsAppendDisc As Boolean = False) As String
        Dim TmpReturn As String = ""
        Dim TmpSongUnDrop As String = TmpSongNumber.Trim

        If IO.Directory.Exists(TmpRootPath) AndAlso TmpSongUnDrop <> "" AndAlso TmpTypeId <> 0 AndAlso TmpTypeId <> -1 Then
            '把前面都補F
            If TmpSongUnDrop.Length < 6 Then
                TmpSongUnDrop = StrDup(6 - TmpSongUnDrop.Length, "F") & TmpSongUnDrop
            End If

            TmpRootPath = AddPath(TmpRootPath)

            Dim TmpFileNoDrop As String = ""
            If Not TmpIsAppendDisc Then
                'Path(Sub2+Sub2)+TmpFileNoDrop
                TmpFileNoDrop = AddPath(AddPath(TmpRootPath & TmpSongUnDrop.Substring(0, 2)) & TmpSongUnDrop.Substring(2, 2)) & TmpSongUnDrop
            Else
                'Path + TmpFileNoDrop
                TmpFileNoDrop = TmpRootPath & TmpSongUnDrop
            End If

            Dim TmpFilePath As String = ""
            ' With the flag set to False, the extensions are requested without a leading dot,
            ' because one is added when each path is built below.
            Dim TmpTypeStr As String = TypeIdToFileExtension(TmpTypeId, False)
            ' Each comma-separated piece is treated as one extension and tried in the order
            ' TypeIdToFileExtension produced it.
            Dim TmpList() As String = TmpTypeStr.Split(CChar(","))
            For Each TmpStr As String In TmpList
                TmpTypeStr = TmpStr
                TmpFilePath = TmpFileNoDrop & "." & TmpTypeStr
                If IO.File.Exists(TmpFilePath) Then
                    TmpReturn += TmpFilePath & vbCrLf
                End If
            Next
            ' Trim removes the final CrLf, so one match gives a bare path and no match gives "".
            TmpReturn = TmpReturn.Trim

        End If
        Return TmpReturn
    End Function

#End Region

#Region "AddPath"

    ''' <summary>
    ''' Ensures the path ends in a separator. "C:\Songs" becomes "C:\Songs\", and "music/songs"
    ''' becomes "music/songs/", because any forward slash already in the path decides the separator
    ''' style. A path that already ends in either separator comes back unchanged.
    ''' </summary>
    Public Function AddPath(ByVal TmpStr As String) As String
        Dim TmpReturn As String = ""
        If TmpStr.Trim = "" Then
            ' A blank or whitespace-only path shows a modal message box and returns "". Code that
            ' builds on the result then works relative to the current directory.
            MsgBox("Path Error :" & vbCrLf & "Path = """ & TmpStr & """.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Microsoft.VisualBasic.MsgBoxStyle), "Path Error")
            Return TmpReturn
        End If
        TmpReturn = TmpStr
        If Right(TmpStr, 1) <> "\" AndAlso Right(TmpStr, 1) <> "/" Then
            If TmpStr.IndexOf("/") >= 0 Then
                TmpReturn = TmpStr & "/"
            Else
                TmpReturn = TmpStr & "\"
            End If
        End If
        Return TmpReturn
    End Function

#End Region


End Class
