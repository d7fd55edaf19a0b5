' Holds grouped text items and loads localized strings for a Windows Forms UI. ClassNdxGroup keeps
' an array of ClassGroupItem groups, each holding ClassGroupItemBase entries that sort by Id, and
' flattens their non-empty texts into one array. ClassLanguage is used in order: setting Dir scans
' a folder for language file pairs, and setting SetLang to one of the display names found loads
' that language's key=value messages. After that, Column, ColumnS and the default Item look up
' messages, while ChangeControlLang relabels a form's controls from the companion control file.
' The parallel Name and Value arrays are the shared lookup table, rebuilt on each language load.
Imports JkDataView

Public Class ClassNdxGroup
    ''' <summary>
    ''' Slots past the last assigned group are Nothing after a resize, which is why GetAllStr checks
    ''' each slot before reading it.
    ''' </summary>
    Public Group() As ClassGroupItem = {}
    Private _GroupCount As Integer = 0
    ''' <summary>
    ''' The setter resizes Group to exactly value slots, keeping old entries unless IsPreserve is
    ''' False; any value below 1 empties the array, yet the value itself is still stored, so the
    ''' count can be zero or below.
    ''' </summary>
    Public Property GroupCount(Optional ByVal IsPreserve As Boolean = True) As Integer
        Get
            Return Me._GroupCount
        End Get
        Set(ByVal value As Integer)
            If value < 1 Then
                ReDim Group(-1)
            Else
                If IsPreserve Then
                    ReDim Preserve Group(value - 1)
                Else
                    ReDim Group(value - 1)
                End If
            End If
            Me._GroupCount = value
        End Set
    End Property
    ''' <summary>
    ''' Resizes Group to TmpUbound plus one slots and then goes through the GroupCount setter, which
    ''' redims again to the same size with Preserve, so the result of the first step is kept; a
    ''' TmpUbound of -1 leaves an empty array and a count of 0.
    ''' </summary>
    Public Sub GroupUbound(ByVal TmpUbound As Integer, Optional ByVal IsPreserve As Boolean = True)
        If IsPreserve Then
            ReDim Preserve Group(TmpUbound)
        Else
            ReDim Group(TmpUbound)
        End If
        Me.GroupCount() = TmpUbound + 1
    End Sub
    ''' <summary>
    ''' Collects the non-empty Text of the items in group order, then item order, from the group at
    ''' index TmpGroup, or from all groups when TmpGroup is -1; any other value, such as -2 or an
    ''' index at or past GroupCount, returns an empty array. Each group's own Count decides how many
    ''' of its items are read.
    ''' </summary>
    Public Function GetAllStr(Optional ByVal TmpGroup As Integer = -1) As String()
        Dim TmpCol As Integer
        Dim ReturnList(-1) As String
        Dim Col_From As Integer = -1
        Dim Col_To As Integer = -1
        Dim LastI As Integer
        If TmpGroup > -1 AndAlso TmpGroup < Me._GroupCount Then
            Col_From = TmpGroup
            Col_To = TmpGroup
        ElseIf TmpGroup = -1 Then
            Col_From = 0
            Col_To = Me._GroupCount - 1
        End If
        If Col_From >= 0 Then
            ' The buffer starts with room for 255 times GroupCount plus one texts for the whole
            ' call and grows when more non-empty texts are found.
            ReDim ReturnList(255 * Me._GroupCount)
            LastI = -1
            For GI As Integer = Col_From To Col_To
                If Not IsNothing(Group(GI)) Then
                    If Group(GI).Count > 0 Then
                        TmpCol = Group(GI).Count - 1
                        For II As Integer = 0 To TmpCol
                            If Group(GI).Item(II).Text <> "" Then
                                LastI += 1
                                ' The buffer doubles when full: with GroupCount 1 it holds indexes
                                ' 0 to 255, so the 257th text (LastI 256) grows it to 0 to 512.
                                If LastI > UBound(ReturnList) Then ReDim Preserve ReturnList(LastI * 2)
                                ReturnList(LastI) = Group(GI).Item(II).Text
                            End If
                        Next II
                    End If
                End If
            Next GI
            ' Trims the buffer to exactly the texts found, or to an empty array when none were
            ' found.
            If LastI > -1 Then
                ReDim Preserve ReturnList(LastI)
            Else
                ReDim ReturnList(-1)
            End If
        End If
        Return ReturnList
    End Function
End Class
Public Class ClassGroupItem
    ''' <summary>
    ''' Count, not the array length, decides how many entries the methods here read, so code that
    ''' fills Item directly must keep Count in step; ItemUbound updates both.
    ''' </summary>
    Public Item() As ClassGroupItemBase = {}
    Public Count As Integer = 0
    Public Sub ItemUbound(ByVal TmpUbound As Integer, Optional ByVal IsPreserve As Boolean = True)
        If IsPreserve Then
            ReDim Preserve Item(TmpUbound)
        Else
            ReDim Item(TmpUbound)
        End If
        Me.Count = TmpUbound + 1
    End Sub
    ''' <summary>
    ''' Sorts the whole array by Id through ClassGroupItemBase.CompareTo, including any slots past
    ''' Count; Array.Sort is not stable, so items with equal Id may swap places.
    ''' </summary>
    Public Sub ItemSort()
        Array.Sort(Item)
    End Sub
    ''' <summary>
    ''' Returns the Text of the first Count items in their current order, empty texts included,
    ''' unlike ClassNdxGroup.GetAllStr, which drops them; GetAllID yields the Ids in the same order,
    ''' so the two arrays line up by index.
    ''' </summary>
    Public Function GetAllStr() As String()
        Dim TmpCol As Integer
        Dim ReturnList(-1) As String
        If Me.Count > 0 Then
            TmpCol = Me.Count - 1
            ReDim ReturnList(TmpCol)
            For II As Integer = 0 To TmpCol
                ReturnList(II) = Me.Item(II).Text
            Next II
        End If
        Return ReturnList
    End Function
    Public Function GetAllID() As Integer()
        Dim TmpCol As Integer
        Dim ReturnList(-1) As Integer
        If Me.Count > 0 Then
            TmpCol = Me.Count - 1
            ReDim ReturnList(TmpCol)
            For II As Integer = 0 To TmpCol
                ReturnList(II) = Me.Item(II).Id
            Next II
        End If
        Return ReturnList
    End Function
End Class
Public Class ClassGroupItemBase
    Implements IComparable
    Public Id As Integer = 0
    Public Text As String = ""
    Public TextUpper As String = ""
    Public GroupId As Integer = 0
    ''' <summary>
    ''' Orders items by Id alone; passing an object of another type makes DirectCast throw an
    ''' InvalidCastException.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim tmpObj As ClassGroupItemBase = DirectCast(obj, ClassGroupItemBase)
        Return Me.Id.CompareTo(tmpObj.Id)
    End Function
End Class
''' <summary>
''' Holds the language list found under Dir, the chosen language's messages as parallel Name and
''' Value arrays, and the paths of its message and control files. The constructor and each reload
''' put a single empty entry in these arrays, so a fresh or emptied object still has arrays to
''' search.
''' </summary>
Public Class ClassLanguage
    Private _SetLang As String = ""
    Private _SetMessFile As String = ""
    Private _SetControlFile As String = ""
    Private _Dir As String = ""
    Public MessFile() As String
    Public MessFileText() As String
    Public ControlFile() As String
    Private _FileCount As Integer = 0
    Private Name() As String
    Private Value() As String
    ''' <summary>
    ''' Inserted between the parts that Column joins; an empty string concatenates them directly.
    ''' </summary>
    Public JoinChar As String = ""
    Public Sub New()
        ReDim MessFile(0)
        ReDim MessFileText(0)
        ReDim ControlFile(0)
        MessFile(0) = ""
        MessFileText(0) = ""
        ControlFile(0) = ""
        ReDim Name(0)
        ReDim Value(0)
        Name(0) = ""
        Value(0) = ""
    End Sub
    Public ReadOnly Property SetMessfile() As String
        Get
            Return Me._SetMessFile
        End Get
    End Property
    Public ReadOnly Property SetControlFile() As String
        Get
            Return Me._SetControlFile
        End Get
    End Property
    ''' <summary>
    ''' Accepts only a display name listed in MessFileText, that is, one found by the last Dir scan;
    ''' an empty or unknown name is ignored, and the previous language and messages stay. Dir must
    ''' therefore be set first. A match selects the message and control files at the same index and
    ''' reloads the messages.
    ''' </summary>
    Public Property SetLang() As String
        Get
            Return Me._SetLang
        End Get
        Set(ByVal Value As String)
            Dim OK1 As Integer = Array.IndexOf(Me.MessFileText, Value)
            If Value <> "" AndAlso OK1 >= 0 Then
                Me._SetLang = Value
                Me._SetMessFile = Me.MessFile(OK1)
                Me._SetControlFile = Me.ControlFile(OK1)
                Call LoadLang()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting the folder rescans it at once, and the scan may append a path separator, so reading
    ''' Dir back can return a longer string than was set.
    ''' </summary>
    Public Property Dir() As String
        Get
            Return Me._Dir
        End Get
        Set(ByVal Value As String)
            Me._Dir = Value
            Call GetLangName()
        End Set
    End Property
    Public ReadOnly Property FileCount() As Integer
        Get
            Return Me._FileCount
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds the language list from files named like lang.message.txt that have a
    ''' lang.control.txt beside them. The lists are cleared first, so a missing or empty folder
    ''' leaves only the empty placeholder entry and a FileCount of 0.
    ''' </summary>
    Private Sub GetLangName()
        ReDim MessFile(0)
        ReDim MessFileText(0)
        ReDim ControlFile(0)
        MessFile(0) = ""
        MessFileText(0) = ""
        ControlFile(0) = ""
        Me._FileCount = 0
        Dim li1 As Integer
        Dim SR1 As System.IO.StreamReader
        Dim L1 As String
        Dim s1 As String
        If Me._Dir <> "" AndAlso IO.Directory.Exists(Me._Dir) Then
            Dim S2 As String = Right(Me._Dir, 1)
            ' The separator added matches the kind the path already uses: a slash if it contains
            ' one, otherwise a backslash.
            If S2 <> "\" AndAlso S2 <> "/" Then
                If Me._Dir.IndexOf("/") >= 0 Then
                    Me._Dir += "/"
                Else
                    Me._Dir += "\"
                End If
            End If
            Dim ret1() As String = IO.Directory.GetFiles(Me._Dir, "*.message.txt", IO.SearchOption.TopDirectoryOnly)
            li1 = ret1.Length - 1
            ReDim Preserve Me.MessFile(li1)
            ReDim Preserve Me.MessFileText(li1)
            ReDim Preserve Me.ControlFile(li1)
            Dim NewC As Integer = 0
            For II As Integer = 0 To li1
                s1 = ret1(II)
                L1 = ""
                ' Cuts the 12 characters of .message.txt off the end, so lang.message.txt gives
                ' lang.control.txt.
                Dim LangControl As String = s1.Substring(0, s1.Length - 12) + ".control.txt"
                If IO.File.Exists(LangControl) Then
                    SR1 = New System.IO.StreamReader(s1, System.Text.Encoding.Unicode, True)
                    ' The display name is the last slash-separated part of the file's first line,
                    ' so a first line of // English gives English; an empty first line, or one
                    ' ending in a slash, drops the file. The line is read as UTF-16 unless a byte
                    ' order mark says otherwise.
                    Dim tmpF As String = (SR1.ReadLine() & "").Trim()
                    SR1.Close()
                    If tmpF <> "" Then
                        Dim tmpFS() As String = tmpF.Split("/"c)
                        L1 = tmpFS(UBound(tmpFS)).Trim()
                    End If
                    ' NewC packs the accepted pairs at the front, so the three arrays stay aligned
                    ' by index.
                    If s1 <> "" AndAlso L1 <> "" Then
                        Me.MessFile(NewC) = s1
                        Me.MessFileText(NewC) = L1
                        Me.ControlFile(NewC) = LangControl
                        NewC += 1
                    End If
                End If
            Next II
            ' When no file qualifies, the arrays keep the length set from the scan and FileCount
            ' stays 0.
            If NewC > 0 Then
                Me._FileCount = NewC
                li1 = NewC - 1
                ReDim Preserve Me.MessFile(li1)
                ReDim Preserve Me.MessFileText(li1)
                ReDim Preserve Me.ControlFile(li1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up each non-blank key case-insensitively and joins the results with JoinChar. In a
    ''' found message, every two-character sequence \n becomes a line break; a missing key is
    ''' returned in upper case. So with JoinChar set to a space and only OK defined as Fine,
    ''' Column("ok", "cancel") gives Fine CANCEL.
    ''' </summary>
    Public ReadOnly Property Column(ByVal ParamArray TmpNameS() As String) As String
        Get
            Dim ReturnText As String = ""
            If TmpNameS.Length > 0 Then
                Dim TmpUBound As Integer = TmpNameS.Length - 1
                Dim TmpColName As String
                Dim TmpKey As Integer
                For II As Integer = 0 To TmpUBound
                    TmpColName = TmpNameS(II).Trim()
                    If TmpColName <> "" Then
                        ' JoinChar goes in only after non-empty text, so a key whose message is
                        ' empty adds no separator of its own.
                        If ReturnText <> "" Then
                            ReturnText += Me.JoinChar
                        End If
                        TmpColName = TmpColName.ToUpper()
                        TmpKey = Array.IndexOf(Me.Name, TmpColName)
                        If TmpKey >= 0 Then
                            ReturnText += Me.Value(TmpKey).Replace("\n", vbCrLf)
                        Else
                            ReturnText += TmpColName
                        End If
                    End If
                Next II
            End If
            Return ReturnText
        End Get
    End Property
    ''' <summary>
    ''' The default lookup, App.Lang("key") or App.Lang("key1", "key2"): the messages as Column joins
    ''' them.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal TmpName As String, ByVal ParamArray TmpNameS() As String) As String
        Get
            ' Puts TmpName in front of the extra keys, so all of them go through Column in the
            ' order given.
            Return Column(New String() {TmpName}.Concat(TmpNameS).ToArray)
        End Get
    End Property
    ''' <summary>
    ''' Translates each key separately and returns an array of the same length, with an empty string
    ''' for a Nothing or blank key; unlike Column, a missing key comes back trimmed but in its
    ''' original case.
    ''' </summary>
    Public ReadOnly Property ColumnS(ByVal TmpNameS() As String) As String()
        Get
            Dim TmpColName As String
            Dim TmpKey As Integer
            Dim ReturnText(-1) As String
            If TmpNameS.Length > 0 Then
                TmpColName = ""
                Dim TmpUBound As Integer = TmpNameS.Length - 1
                ReDim ReturnText(TmpUBound)
                For II As Integer = 0 To TmpUBound
                    If IsNothing(TmpNameS(II)) OrElse IsDBNull(TmpNameS(II)) Then
                        TmpColName = ""
                    Else
                        TmpColName = TmpNameS(II).Trim()
                    End If
                    If TmpColName <> "" Then
                        TmpKey = Array.IndexOf(Me.Name, TmpColName.ToUpper())
                        If TmpKey >= 0 Then
                            ReturnText(II) = Me.Value(TmpKey).Replace("\n", vbCrLf)
                        Else
                            ReturnText(II) = TmpColName
                        End If
                    Else
                        ReturnText(II) = ""
                    End If
                Next II
            End If
            Return ReturnText
        End Get
    End Property
    ''' <summary>
    ''' Replaces the message table from the selected message file. Lines are split only on CR LF
    ''' pairs. Blank lines, lines starting with a slash (so the display-name line) and lines
    ''' starting with = are skipped. The text before the first = becomes the upper-cased key and the
    ''' trimmed rest becomes the value, so Ok = Fine maps OK to Fine; a line with no = gives a key
    ''' with an empty value.
    ''' </summary>
    Private Sub LoadLang()
        ' Resets the table to the single empty placeholder first, so a missing or empty file
        ' leaves no messages from the previous language.
        ReDim Me.Name(0)
        ReDim Me.Value(0)
        Name(0) = ""
        Value(0) = ""
        If Me._SetMessFile <> "" Then
            If IO.File.Exists(Me._SetMessFile) Then
                Dim SR1 As System.IO.StreamReader = New System.IO.StreamReader(Me._SetMessFile, System.Text.Encoding.Unicode, True)
                Dim tmpText1 As String = SR1.ReadToEnd().Trim()
                SR1.Close()
                If tmpText1 <> "" Then
                    Dim TmpLan1() As String = Split(tmpText1, vbCrLf)
                    Dim TmpUBound As Integer = UBound(TmpLan1)
                    Dim ColCount As Integer = 0
                    Dim ColName As String
                    Dim ColValue As String
                    Dim TmpS1 As Integer
                    ReDim Preserve Me.Name(TmpUBound)
                    ReDim Preserve Me.Value(TmpUBound)
                    For II As Integer = 0 To TmpUBound
                        ColName = ""
                        ColValue = ""
                        TmpLan1(II) = TmpLan1(II).Trim()
                        If TmpLan1(II) <> "" Then
                            If TmpLan1(II).Substring(0, 1) <> "/" Then
                                TmpS1 = TmpLan1(II).IndexOf("=")
                                If TmpS1 = -1 OrElse TmpS1 > 0 Then
                                    If TmpS1 = -1 Then
                                        ColName = TmpLan1(II)
                                    Else
                                        ColName = TmpLan1(II).Substring(0, TmpS1)
                                        If TmpS1 < TmpLan1(II).Length - 1 Then
                                            ColValue = TmpLan1(II).Substring(TmpS1 + 1)
                                        End If
                                    End If
                                    Me.Name(ColCount) = ColName.ToUpper().Trim()
                                    Me.Value(ColCount) = ColValue.Trim()
                                    ColCount += 1
                                End If
                            End If
                        End If
                    Next II
                    If ColCount > 0 Then
                        TmpUBound = ColCount - 1
                        ReDim Preserve Me.Name(TmpUBound)
                        ReDim Preserve Me.Value(TmpUBound)
                        ' Sorts the keys and moves each value with its key; with duplicate keys,
                        ' which value Column and ColumnS find first is not fixed, because the sort
                        ' is not stable.
                        Array.Sort(Me.Name, Me.Value)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Relabels the controls on frm, and the form itself, from the current language's control file;
    ''' nothing happens until SetLang has succeeded. Each line reads key=text or key=text=tooltip,
    ''' where == stands for a literal =. Controls whose key is absent keep their text, and a matched
    ''' entry without tooltip text sets the tooltip to empty. TmpToolTip serves ordinary controls
    ''' and, when not Nothing, also turns on tooltips for strip and menu items.
    ''' </summary>
    Public Sub ChangeControlLang(ByVal frm As Form, ByVal TmpToolTip As ToolTip)
        If Me._SetLang <> "" AndAlso IO.File.Exists(Me._SetControlFile) Then
            Dim SR1 As System.IO.StreamReader
            Dim tmpText1 As String = ""
            SR1 = New System.IO.StreamReader(Me._SetControlFile, System.Text.Encoding.Unicode)
            tmpText1 = SR1.ReadToEnd().Trim()
            SR1.Close()
            If tmpText1 <> "" Then
                Dim TmpLan1() As String = Split(tmpText1, vbCrLf)
                Dim TmpUBound As Integer = UBound(TmpLan1)
                Dim L1(TmpUBound) As String
                Dim VL1(TmpUBound) As String
                Dim VL2(TmpUBound) As String
                Dim TmpS1 As Integer = 0
                Dim ColCount As Integer = 0
                For II As Integer = 0 To TmpUBound
                    TmpLan1(II) = TmpLan1(II).Trim()
                    TmpS1 = TmpLan1(II).IndexOf("=")
                    ' The key needs at least one character before the first = and some text after
                    ' it; lines starting with a slash are skipped even when they hold an =.
                    If TmpS1 > 0 AndAlso TmpS1 < TmpLan1(II).Length - 1 Then
                        If TmpLan1(II).Substring(0, 1) <> "/" Then
                            L1(ColCount) = TmpLan1(II).Substring(0, TmpS1).Trim().ToUpper()
                            tmpText1 = TmpLan1(II).Substring(TmpS1 + 1).Trim()
                            TmpS1 = 0
                            VL1(ColCount) = ""
                            VL2(ColCount) = ""
                            ' Searches for the first = that is not part of a == pair. For example,
                            ' Save == Store=Saves the file skips the pair at index 5 and splits at
                            ' index 13, giving the text Save = Store and the tooltip Saves the
                            ' file. With no single = left, or one only at the very start or end,
                            ' the whole value becomes the text and the tooltip stays empty.
                            Do
                                TmpS1 = tmpText1.IndexOf("=", TmpS1)
                                If TmpS1 > 0 AndAlso TmpS1 < tmpText1.Length - 1 Then
                                    If tmpText1.Substring(TmpS1 + 1, 1) = "=" Then
                                        TmpS1 += 2
                                    Else
                                        VL1(ColCount) = tmpText1.Substring(0, TmpS1).Trim().Replace("==", "=")
                                        VL2(ColCount) = tmpText1.Substring(TmpS1 + 1).Trim().Replace("==", "=")
                                    End If
                                Else
                                    VL1(ColCount) = tmpText1.Replace("==", "=")
                                End If
                            Loop While VL1(ColCount) = "" AndAlso TmpS1 >= 0
                            If TmpS1 = -1 Then
                                VL1(ColCount) = tmpText1.Replace("==", "=")
                            End If
                            ColCount += 1
                        End If
                    End If
                Next II
                ' Trims the three tables to the entries read; they stay aligned by index, and the
                ' first line with a given key is the one Array.IndexOf finds.
                If ColCount > 0 Then
                    ColCount -= 1
                    ReDim Preserve L1(ColCount)
                    ReDim Preserve VL1(ColCount)
                    ReDim Preserve VL2(ColCount)
                    Dim TmpCtrlType As String
                    ' Dispatches on the exact runtime type name, so a class derived from one of
                    ' these types falls to the last branch and is matched by its own Name.
                    For Each Ctrl As Control In AllControls(frm)
                        TmpCtrlType = Ctrl.GetType().Name
                        If TmpCtrlType = "StatusStrip" Then
                            Dim TmpS As StatusStrip = DirectCast(Ctrl, StatusStrip)
                            If TmpS.Items.Count > 0 Then
                                ' Only the strip's top-level items are matched; their drop-down
                                ' children are not visited.
                                For Each CT As ToolStripItem In TmpS.Items
                                    tmpText1 = CT.Name.ToUpper()
                                    TmpS1 = Array.IndexOf(L1, tmpText1)
                                    If TmpS1 >= 0 Then
                                        CT.Text = VL1(TmpS1)
                                        If Not IsNothing(TmpToolTip) Then
                                            CT.ToolTipText = VL2(TmpS1)
                                        End If
                                    End If
                                Next CT
                            End If
                        ElseIf TmpCtrlType = "ToolStrip" Then
                            Dim TmpS As ToolStrip = DirectCast(Ctrl, ToolStrip)
                            If TmpS.Items.Count > 0 Then
                                For Each CT As ToolStripItem In TmpS.Items
                                    tmpText1 = CT.Name.ToUpper()
                                    TmpS1 = Array.IndexOf(L1, tmpText1)
                                    If TmpS1 >= 0 Then
                                        CT.Text = VL1(TmpS1)
                                        If Not IsNothing(TmpToolTip) Then
                                            CT.ToolTipText = VL2(TmpS1)
                                        End If
                                    End If
                                Next CT
                            End If
                        ElseIf TmpCtrlType = "MenuStrip" Then
                            Dim TmpS As MenuStrip = DirectCast(Ctrl, MenuStrip)
                            If TmpS.Items.Count > 0 Then
                                ' AllMenu visits menu items at every depth, so nested items are
                                ' matched by their own names.
                                For Each CT As ToolStripMenuItem In AllMenu(TmpS)
                                    tmpText1 = CT.Name.Trim().ToUpper()
                                    TmpS1 = Array.IndexOf(L1, tmpText1)
                                    If TmpS1 >= 0 Then
                                        CT.Text = VL1(TmpS1)
                                        If Not IsNothing(TmpToolTip) Then
                                            CT.ToolTipText = VL2(TmpS1)
                                        End If
                                    End If
                                Next CT
                            End If
                        ElseIf TmpCtrlType = "TabPage" Then
                            Dim TmpT As TabPage = DirectCast(Ctrl, TabPage)
                            tmpText1 = TmpT.Name.Trim().ToUpper()
                            TmpS1 = Array.IndexOf(L1, tmpText1)
                            If TmpS1 >= 0 Then
                                Ctrl.Text = VL1(TmpS1)
                                ' Tab pages get the tooltip text whether or not a ToolTip was
                                ' passed.
                                TmpT.ToolTipText = VL2(TmpS1)
                            End If
                        ElseIf TmpCtrlType = "DataGridView" Then
                            Dim GridView As DataGridView = DirectCast(Ctrl, DataGridView)
                            For Each Col As DataGridViewColumn In GridView.Columns
                                ' Grid columns use the key GridName_ColumnName, so the same column
                                ' name can have different labels in different grids.
                                tmpText1 = GridView.Name & "_" & Col.Name
                                tmpText1 = tmpText1.ToUpper()
                                TmpS1 = Array.IndexOf(L1, tmpText1)
                                If TmpS1 >= 0 Then
                                    Col.HeaderText = VL1(TmpS1)
                                    Col.ToolTipText = VL2(TmpS1)
                                End If
                            Next Col
                        ElseIf TmpCtrlType = "ListView" Then
                            Dim LView As ListView = DirectCast(Ctrl, ListView)
                            For Each Col As ColumnHeader In LView.Columns
                                ' List view columns are keyed by the column name alone, without
                                ' the list's name.
                                tmpText1 = Col.Name
                                tmpText1 = tmpText1.ToUpper()
                                TmpS1 = Array.IndexOf(L1, tmpText1)
                                If TmpS1 >= 0 Then
                                    Col.Text = VL1(TmpS1)
                                End If
                            Next Col
                        ElseIf TmpCtrlType = "JkDataView" Then
                            Dim GridView As JkDataView.JkDataView = DirectCast(Ctrl, JkDataView.JkDataView)
                            If GridView.ColumnCount > 0 Then
                                For Each ColN As String In GridView.ColumnNames
                                    ' Keyed like the grid columns above, but only the column text
                                    ' is set, with no tooltip.
                                    tmpText1 = GridView.Name & "_" & ColN
                                    tmpText1 = tmpText1.ToUpper()
                                    TmpS1 = Array.IndexOf(L1, tmpText1)
                                    If TmpS1 >= 0 Then
                                        GridView.ColumnText(ColN) = VL1(TmpS1)
                                    End If
                                Next ColN
                            End If
                        Else
                            tmpText1 = Ctrl.Name.Trim().ToUpper()
                            TmpS1 = Array.IndexOf(L1, tmpText1)
                            If TmpS1 >= 0 Then
                                Ctrl.Text = VL1(TmpS1)
                                If Not IsNothing(TmpToolTip) Then
                                    TmpToolTip.SetToolTip(Ctrl, VL2(TmpS1))
                                End If
                            End If
                        End If
                    Next Ctrl
                    ' The form itself is not in the AllControls list, so its caption is matched
                    ' separately by its own Name.
                    tmpText1 = frm.Name.Trim().ToUpper()
                    TmpS1 = Array.IndexOf(L1, tmpText1)
                    If TmpS1 >= 0 Then
                        frm.Text = VL1(TmpS1)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists every control below frm, depth first with each parent before its children; frm itself
    ''' is not included.
    ''' </summary>
    Private Function AllControls(ByVal frm As Form) As ArrayList
        Dim AllCt As New ArrayList
        AddContainerControls(frm, AllCt)
        Return AllCt
    End Function
    Private Sub AddContainerControls(ByVal ctlContainer As Control, _
                             ByVal colControls As ArrayList)
        Dim ctl As Control
        For Each ctl In ctlContainer.Controls
            colControls.Add(ctl)
            AddContainerControls(ctl, colControls)
        Next
    End Sub
    Private Function AllMenu(ByVal TmpMenu As MenuStrip) As ArrayList
        Dim AllCt As New ArrayList
        AddContainerMenu(TmpMenu.Items, AllCt)
        Return AllCt
    End Function
    ''' <summary>
    ''' Keeps only items whose type is exactly ToolStripMenuItem, along with their submenus;
    ''' separators, other item types and anything under them are skipped.
    ''' </summary>
    Private Sub AddContainerMenu(ByVal TmpMenuItem As ToolStripItemCollection, ByVal TmpMenuList As ArrayList)
        Dim CT As ToolStripItem
        Dim TmpMenu As ToolStripMenuItem
        For II As Integer = 0 To TmpMenuItem.Count - 1
            CT = TmpMenuItem.Item(II)
            If CT.GetType().Name = "ToolStripMenuItem" Then
                TmpMenu = CT
                TmpMenuList.Add(TmpMenu)
                AddContainerMenu(TmpMenu.DropDownItems, TmpMenuList)
            End If
        Next II
    End Sub
End Class
