''' <summary>
''' Copies one row of a JkDataView, storing each column's value at the given index beside that
''' column's type code, plus the column count and last index.
''' </summary>
Public Class ClassJkDataViewItem
    Public Items(-1) As Object
    Public ItemsType(-1) As TypeCode
    Public ColumnCount As Integer = 0
    Public Ubound As Integer = -1

    '構造の作成
    Public Sub New()
    End Sub

    '構造の作成
    Public Sub New(ByRef TmpJkDataView As JkDataView, ByVal TmpIndex As Integer)
        ' With no rows in the view, the arrays stay empty, ColumnCount stays 0 and Ubound stays
        ' -1.
        If TmpJkDataView.RowAllCount > 0 Then
            Dim CloneItemsU As Integer = TmpJkDataView.ColumnCount - 1
            ReDim Me.Items(CloneItemsU)
            ReDim Me.ItemsType(CloneItemsU)

            For i As Integer = 0 To CloneItemsU
                Me.Items(i) = TmpJkDataView.DataItem.SourceItem(i).Data(TmpIndex)
                Me.ItemsType(i) = TmpJkDataView.DataItem.SourceItem(i).DataType
            Next

            Me.ColumnCount = CloneItemsU + 1
            ' For 3 columns, ColumnCount is 3 and Ubound is 2.
            Me.Ubound = Me.ColumnCount - 1
        End If
    End Sub

End Class
