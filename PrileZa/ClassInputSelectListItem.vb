Imports System.Globalization


Public Class ClassInputSelectListItem

    ''' <summary>
    ''' Holds the items in slots 0 to Count-1; Add and AddRange grow it with ReDim Preserve and use
    ''' Count as the next free slot.
    ''' </summary>
    Private _Item() As ClassInputSelectListItemBase = {}
    ''' <summary>
    ''' Number of filled slots, used by Add and AddRange as the write index and raised by them.
    ''' </summary>
    Public Count As Integer = 0

    Private SortBase As New ClassSortType
    ''' <summary>
    ''' Comparer that Sort hands to Array.Sort; SortValue and SortStr replace its CompareInfo, so
    ''' the sort order follows the last setting made.
    ''' </summary>
    Private OtherSort As New ClassInputSelectListItemSortBase

    Private _SortType As ClassSortType.TypeEnum = ClassSortType.TypeEnum.TW_Stroke

    ''' <summary>
    ''' Indexes the backing array directly without checking against Count, so an index beyond the
    ''' array length throws IndexOutOfRangeException.
    ''' </summary>
    Default Public Property Item(ByVal TmpIndex As Integer) As ClassInputSelectListItemBase
        Get
            Return _Item(TmpIndex)
        End Get
        Set(ByVal Value As ClassInputSelectListItemBase)
            _Item(TmpIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Text is trimmed first and blank text is dropped silently. Sorting runs after every call by
    ''' default, so when adding many items pass TmpIsSort False and call Sort once at the end.
    ''' </summary>
    Public Sub Add(ByVal TmpText As String, Optional ByVal TmpTagText As String = "", Optional ByVal TmpTagInt As Integer = 0, Optional ByVal TmpTextUpper As String = "", Optional ByVal TmpIsSort As Boolean = True)
        TmpText = TmpText.Trim
        If TmpText <> "" Then
            ReDim Preserve _Item(Count)
            _Item(Count) = New ClassInputSelectListItemBase
            _Item(Count).Text = TmpText
            _Item(Count).TagInt = TmpTagInt
            _Item(Count).TagText = TmpTagText
            ' Example: Add("abc") stores TextUpper "ABC", while Add("abc", , , "X") keeps "X".
            If TmpTextUpper <> "" Then
                _Item(Count).TextUpper = TmpTextUpper
            Else
                _Item(Count).TextUpper = TmpText.ToUpper
            End If

            Count += 1
            If TmpIsSort = True Then
                Sort()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The optional arrays are matched to TmpText by index, and any that are shorter leave later
    ''' items at their defaults. Nothing entries are skipped, but a whitespace-only entry is still
    ''' added with empty Text. The trimmed strings are also written back into the caller's array.
    ''' </summary>
    Public Sub AddRange(ByVal TmpText() As String, Optional ByVal TmpTextUpper() As String = Nothing, Optional ByVal TmpTagText() As String = Nothing, Optional ByVal TmpTagInt() As Integer = Nothing, Optional ByVal TmpIsSort As Boolean = True)
        If TmpText.Length > 0 Then
            Dim TmpLen As Integer = TmpText.Length - 1
            ' Pre-grows to the largest possible size, one slot per input; unused slots are cut off
            ' afterwards.
            ReDim Preserve _Item(Count + TmpLen)
            Dim TmpIndex As Integer = 0
            ' TmpI marks the last written slot and starts one before the first free slot. Example:
            ' Count 3 with inputs {"a", Nothing, "b"} grows the array to 6, TmpI ends at 4, then
            ' Count becomes 5 and the array shrinks to 5.
            Dim TmpI As Integer = Count - 1
            For TmpIndex = 0 To TmpLen
                If IsNothing(TmpText(TmpIndex)) = False Then
                    TmpText(TmpIndex) = TmpText(TmpIndex).Trim
                    TmpI += 1
                    _Item(TmpI) = New ClassInputSelectListItemBase
                    _Item(TmpI).Text = TmpText(TmpIndex)
                    If IsNothing(TmpTextUpper) = False AndAlso TmpIndex < TmpTextUpper.Length Then
                        _Item(TmpI).TextUpper = TmpTextUpper(TmpIndex)
                    End If
                    ' Falls back to upper-casing the trimmed text when no upper form was given or
                    ' the given one is empty.
                    If _Item(TmpI).TextUpper = "" Then
                        _Item(TmpI).TextUpper = TmpText(TmpIndex).ToUpper
                    End If

                    If IsNothing(TmpTagText) = False AndAlso TmpIndex < TmpTagText.Length Then
                        _Item(TmpI).TagText = TmpTagText(TmpIndex)
                    End If

                    If IsNothing(TmpTagInt) = False AndAlso TmpIndex < TmpTagInt.Length Then
                        _Item(TmpI).TagInt = TmpTagInt(TmpIndex)
                    End If
                End If
            Next

            If TmpI >= Count Then
                Count = TmpI + 1
                ReDim Preserve _Item(Count - 1)
                If TmpIsSort = True Then
                    Sort()
                End If
            Else
                ' Nothing was added to an empty list, so the pre-grown array of empty slots is
                ' replaced by an empty array.
                If TmpI < 0 Then
                    _Item = {}
                End If
            End If
        End If
    End Sub

    Public Sub RemoveAll()
        _Item = {}
        Count = 0
    End Sub


    ''' <summary>
    ''' Orders the whole array by Text alone through OtherSort's CompareInfo; TextUpper and the tags
    ''' play no part in the order.
    ''' </summary>
    Public Sub Sort()
        System.Array.Sort(_Item, OtherSort)
    End Sub

    Public ReadOnly Property SortTypeNames As String()
        Get
            Return SortBase.TypeNames
        End Get
    End Property

    Public ReadOnly Property SortTypeValues As Integer()
        Get
            Return SortBase.TypeValues
        End Get
    End Property

    ''' <summary>
    ''' The setter rebuilds the comparer but does not reorder existing items, so call Sort
    ''' afterwards for the change to show.
    ''' </summary>
    Public Property SortValue() As ClassSortType.TypeEnum
        Set(ByVal TmpValue As ClassSortType.TypeEnum)
            _SortType = TmpValue
            OtherSort.myComp = JkDataView.ClassSortType.GetCompareInfo(CInt(_SortType))
        End Set
        Get
            Return _SortType
        End Get
    End Property

    Public Property SortStr() As String
        Set(ByVal TmpValueText As String)
            ' The name is trimmed and upper-cased before lookup in SortTypeNames; a name that is
            ' not found leaves the sort setting unchanged.
            Dim TmpIndex As Integer = System.Array.IndexOf(SortTypeNames, TmpValueText.Trim.ToUpper)
            If TmpIndex >= 0 Then
                _SortType = CType(SortTypeValues(TmpIndex), ClassSortType.TypeEnum)
                OtherSort.myComp = JkDataView.ClassSortType.GetCompareInfo(CInt(_SortType))
            End If
        End Set
        Get
            Dim TmpIndex As Integer
            Dim TmpValueText As String = ""

            ' Reverse lookup of the current value in the value table; returns "" when the value is
            ' not listed.
            TmpIndex = System.Array.IndexOf(SortTypeValues, CInt(_SortType))
            If TmpIndex < 0 Then
                TmpValueText = ""
            Else
                TmpValueText = SortTypeNames(TmpIndex)
            End If
            Return TmpValueText
        End Get
    End Property
End Class


Public Class ClassInputSelectListItemBase
    Implements System.IComparable

    Public Text As String = ""
    Public TextUpper As String = ""
    Public TagText As String = ""
    Public TagInt As Integer = 0

    ''' <summary>
    ''' Compares Text with String.CompareTo, which uses the current culture; any object that is not
    ''' a ClassInputSelectListItemBase makes the cast throw.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim TmpTmp As ClassInputSelectListItemBase = CType(obj, ClassInputSelectListItemBase)
        Return Text.CompareTo(TmpTmp.Text)
    End Function
End Class

Public Class ClassInputSelectListItemSortBase
    Implements System.Collections.IComparer

    ''' <summary>
    ''' Starts from the CompareInfo for culture identifier 1028 until SortValue or SortStr replaces
    ''' it.
    ''' </summary>
    Public myComp As CompareInfo = CompareInfo.GetCompareInfo(1028)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim TmpTmpX As ClassInputSelectListItemBase = CType(x, ClassInputSelectListItemBase)
        Dim TmpTmpY As ClassInputSelectListItemBase = CType(y, ClassInputSelectListItemBase)
        Return myComp.Compare(TmpTmpX.Text, TmpTmpY.Text)
    End Function
End Class
