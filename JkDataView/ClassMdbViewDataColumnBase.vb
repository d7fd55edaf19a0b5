''' <summary>
''' Keeps four parallel arrays of column name, display text, uppercased name and width, all indexed
''' by column position, with _Count as the entry total. Add appends to all four at once. The Count
''' setter resizes them. NameToIndex matches names against the uppercased array.
''' </summary>
Public Class ClassMdbViewDataColumnBase

    Public Name() As String = New String() {}
    Public Text() As String = New String() {}
    Public NameUpper() As String = New String() {}
    Public Width() As Integer = New Integer() {}

    Private _Count As Integer = 0

    Public Property Count() As Integer
        Get
            Return _Count
        End Get
        Set(ByVal Value As Integer)
            ' Starts after the old last index; e.g. going from 3 to 5 resets indexes 3 to 4 to
            ' empty strings and width -1.
            Dim TmpOldUbound As Integer = _Count
            _Count = Value
            If Count > 0 Then
                Dim TmpUbound As Integer = _Count - 1
                ReDim Preserve Name(TmpUbound)
                ReDim Preserve Text(TmpUbound)
                ReDim Preserve NameUpper(TmpUbound)
                ReDim Preserve Width(TmpUbound)
                If TmpOldUbound < 0 Then TmpOldUbound = 0
                ' When the count shrinks, the loop start is past its end, so nothing runs and
                ' ReDim Preserve has already dropped the trailing entries.
                For I As Integer = TmpOldUbound To TmpUbound
                    Name(I) = ""
                    Text(I) = ""
                    NameUpper(I) = ""
                    Width(I) = -1
                Next I
            End If
        End Set
    End Property

    Public Function Clone() As ClassMdbViewDataColumnBase
        Dim X As New ClassMdbViewDataColumnBase
        X.Name = CType(Name.Clone, String())
        X.Text = CType(Text.Clone, String())
        X.NameUpper = CType(NameUpper.Clone, String())
        X.Width = CType(Width.Clone, Integer())
        ' This assigns the backing field, because going through the Count setter would blank every
        ' cloned entry.
        X._Count = _Count
        Return X
    End Function

    Public Sub Add(ByVal TmpName As String, Optional ByVal TmpText As String = "", Optional ByVal TmpWidth As Integer = -1)
        TmpName = TmpName.Trim
        TmpText = TmpText.Trim
        ' Text that is empty or only whitespace falls back to the trimmed name.
        If TmpText = "" Then TmpText = TmpName
        '--- [Name] ---
        ReDim Preserve Name(Count)
        ' Count still holds the old total here, so it is both the new upper bound and the slot
        ' filled; with 2 columns, index 2 is written.
        Name(Count) = TmpName
        '--- [Text] ---
        ReDim Preserve Text(Count)
        Text(Count) = TmpText
        '--- [NameUpper] ---
        ReDim Preserve NameUpper(Count)
        NameUpper(Count) = TmpName.ToUpper
        '--- [Width] ---
        ReDim Preserve Width(Count)
        Width(Count) = TmpWidth
        '--- [_Count] ---
        _Count += 1
        '----------------
    End Sub

    Public Sub DeleteAll()
        '--- [Name] ---
        ReDim Name(-1)
        '--- [Text] ---
        ReDim Text(-1)
        '--- [NameUpper] ---
        ReDim NameUpper(-1)
        '--- [Width] ---
        ReDim Width(-1)
        '--- [_Count] ---
        Count = 0
        '----------------
    End Sub

    Public Function NameToIndex(ByVal TmpName As String) As Integer
        Dim TmpIndex As Integer = -1
        If Count > 0 Then
            ' Matching ignores case because the argument is uppercased. With duplicate names the
            ' first index is returned, and -1 when none matches.
            TmpIndex = Array.IndexOf(NameUpper, TmpName.ToUpper)
        End If
        Return TmpIndex
    End Function

End Class
