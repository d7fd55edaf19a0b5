' Holds the data behind a view: ClassMdbViewDataBase keeps one array of values with a type code
' and sort order, and ClassMdbViewDataColumnBase keeps column details in five parallel arrays
' whose length must equal Count. Add, the Count setter and DeleteAll resize all five arrays
' together, and NameToIndex looks names up through the upper-cased copies. Each Clone copies the
' arrays shallowly, so the element objects are shared.
Imports System.Windows.Forms

Public Class ClassMdbViewDataBase

    Public Data() As Object = {}
    Public DataType As TypeCode = TypeCode.String
    Public DataSortOrder As SortOrder = SortOrder.None

    Public Sub New()

        Data = {}

    End Sub

    Public Sub New(ByVal TmpUbound As Integer)

        ' TmpUbound is the upper bound, so 3 gives four Nothing slots.
        ReDim Data(TmpUbound)

    End Sub

    Public Function Clone() As ClassMdbViewDataBase

        Clone = New ClassMdbViewDataBase
        Clone.Data = Data.Clone
        Clone.DataType = DataType
        Clone.DataSortOrder = DataSortOrder

    End Function

End Class

Public Class ClassMdbViewDataColumnBase

    Public Name() As String
    Public [Text]() As String
    Public NameUpper() As String
    Public Width() As Integer
    Public IsHide() As Boolean
    Private _Count As Integer
    Public Property Count() As Integer
        Get
            Return _Count
        End Get
        Set(ByVal value As Integer)
            ' Growing from 2 to 5 keeps indices 0 and 1 and fills 2 to 4 with blanks and width -1.
            ' Shrinking truncates, and the loop then does nothing. A value of 0 or less leaves the
            ' arrays untouched.
            Dim TmpCount As Integer = _Count
            _Count = value
            If Count > 0 Then
                Dim i As Integer

                ReDim Preserve Me.Name(_Count - 1)
                ReDim Preserve Me.Text(_Count - 1)
                ReDim Preserve Me.NameUpper(_Count - 1)
                ReDim Preserve Me.Width(_Count - 1)
                ReDim Preserve Me.IsHide(_Count - 1)

                ' Filling begins at the previous count, so existing columns keep their data.
                If TmpCount < 0 Then TmpCount = 0

                For i = TmpCount To _Count - 1
                    Me.Name(i) = ""
                    Me.Text(i) = ""
                    Me.NameUpper(i) = ""
                    Me.Width(i) = -1
                    Me.IsHide(i) = False
                Next

            End If

        End Set
    End Property

    Public Sub New()

        ' すべてをクリア
        Name = {}
        Text = {}
        NameUpper = {}
        Width = {}
        IsHide = {}
        _Count = 0

    End Sub

    Public Function Clone() As ClassMdbViewDataColumnBase

        Clone = New ClassMdbViewDataColumnBase
        Clone.Name = Me.Name.Clone
        Clone.Text = Me.Text.Clone
        Clone.NameUpper = Me.NameUpper.Clone
        Clone.Width = Me.Width.Clone
        Clone._Count = _Count
        Clone.IsHide = Me.IsHide.Clone
    End Function

    ' 列を追加
    Public Sub Add(ByVal TmpName As String, Optional ByVal TmpText As String = "", Optional ByVal TmpWidth As Integer = -1)

        TmpName = TmpName.Trim

        TmpText = TmpText.Trim
        If TmpText = "" Then TmpText = TmpName

        ' The current Count is the new index, and _Count is raised only after all five writes, so
        ' every array gets the same slot.
        ReDim Preserve Name(Count)
        Name(Count) = TmpName

        ReDim Preserve [Text](Count)
        [Text](Count) = TmpText

        ReDim Preserve NameUpper(Count)
        NameUpper(Count) = TmpName.ToUpper

        ReDim Preserve Width(Count)
        Width(Count) = TmpWidth

        ReDim Preserve IsHide(Count)
        IsHide(Count) = False

        _Count = _Count + 1

    End Sub

    ' すべて削除    
    Public Sub DeleteAll()

        ' An upper bound of -1 gives empty arrays before Count is reset.
        ReDim Name(-1)
        ReDim [Text](-1)
        ReDim NameUpper(-1)
        ReDim Width(-1)
        ReDim IsHide(-1)
        Count = 0

    End Sub

    ' 列名から番号を取得
    Public Function NameToIndex(ByVal TmpName As String) As Integer

        ' デフォルト
        NameToIndex = -1

        If Count > 0 Then
            ' The search is case-insensitive, and the first duplicate wins. After Add("id"),
            ' NameToIndex("ID") gives 0, and a missing name gives -1.
            NameToIndex = Array.IndexOf(Me.NameUpper, TmpName.ToUpper)
        End If

    End Function

End Class
