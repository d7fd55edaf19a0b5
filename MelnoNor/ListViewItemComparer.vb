' Four IComparer classes give ascending and descending orderings for sorting. The two string
' comparers cast both arguments to String and compare them with a CompareInfo fetched once in
' their constructor, while the two numeric ones build a CaseInsensitiveComparer on each call.
' Descending order comes from swapping the arguments, not from negating the result.
Imports System
Imports System.Windows.Forms
Imports System.Collections
Imports System.Globalization

Public Class mySortReverserClass : Implements IComparer
    Public myComp As System.Globalization.CompareInfo

    'Create a new comparer for sorting. Use the expected
    'culture rules.
    Sub new()
        myComp = ClassSortType.GetCompareInfo(&H30404)
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Passing y before x reverses the order of mySortClass, so an x that sorts first yields a
        ' positive value.
        Return (myComp.Compare(CType(y, String), CType(x, String)))
    End Function
End Class

Public Class mySortClass : Implements IComparer
    Public myComp As System.Globalization.CompareInfo

    'Create a new comparer for sorting. Use the expected
    'culture rules.
    Sub new()
        myComp = ClassSortType.GetCompareInfo(&H30404)
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Return (myComp.Compare(CType(x, String), CType(y, String)))
    End Function
End Class

Public Class mySortReverserClassNumeric : Implements IComparer
    Public Function Compare(ByVal x As System.Object, ByVal y As System.Object) As Integer Implements System.Collections.IComparer.Compare
        ' CaseInsensitiveComparer ignores case for strings and otherwise defers to the values' own
        ' IComparable ordering.
        Dim myComp As CaseInsensitiveComparer = New CaseInsensitiveComparer
        ' Swapped arguments make this the descending twin of mySortClassNumeric.
        Return (myComp.Compare(y, x))
    End Function
End Class

Public Class mySortClassNumeric : Implements IComparer
    Public Function Compare(ByVal x As System.Object, ByVal y As System.Object) As Integer Implements System.Collections.IComparer.Compare
        Dim myComp As CaseInsensitiveComparer = New CaseInsensitiveComparer
        Return (myComp.Compare(x, y))
    End Function
End Class
