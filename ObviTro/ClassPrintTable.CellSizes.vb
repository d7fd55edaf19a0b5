Partial Public Class ClassPrintTable
#Region "  行高列寬  "
    ''' <summary>
    ''' Turns the comma lists ColWidth and RowHeight into ColsWidth(0 To Cols - 1) and
    ''' RowsHeight(0 To Rows - 1). A list shorter than the count repeats its last value, so
    ''' RowHeight "100" gives every row 100; an empty list gives 0. Size becomes the sums.
    ''' </summary>
    Private Sub ChangeHeightWidth()
        ColsWidth = ListToSizes(_ColWidth, _Cols)
        RowsHeight = ListToSizes(_RowHeight, _Rows)
        _Size = New Size(ColsWidth.Sum(), RowsHeight.Sum())
    End Sub

    Private Function ListToSizes(ByVal TmpList As String, ByVal TmpCount As Integer) As Integer()
        Dim TmpValues() As Integer = ModuleBase.MyStr.IndexStrToArrayInteger(TmpList, ",")
        Dim TmpSizes(TmpCount - 1) As Integer
        Dim TmpLast As Integer = 0
        For i As Integer = 0 To TmpCount - 1
            If TmpValues IsNot Nothing AndAlso i < TmpValues.Length Then TmpLast = TmpValues(i)
            TmpSizes(i) = TmpLast
        Next
        Return TmpSizes
    End Function
#End Region
End Class
