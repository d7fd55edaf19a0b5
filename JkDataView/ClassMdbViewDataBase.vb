''' <summary>
''' Holds one column of values as an object array, with a type code (string by default) and a sort
''' order (none by default). Clone copies the array shallowly, so copies share the element objects.
''' </summary>
Public Class ClassMdbViewDataBase

    Public Data() As Object = New Object() {}
    Public DataType As TypeCode = TypeCode.String
    Public DataSortOrder As SortOrder = SortOrder.None

    Public Sub New()
        ReDim Data(-1)
    End Sub

    Public Sub New(ByVal TmpUbound As Integer)
        ReDim Data(TmpUbound)
    End Sub

    Public Function Clone() As ClassMdbViewDataBase
        Dim Tmp As New ClassMdbViewDataBase
        Tmp.Data = CType(Me.Data.Clone, Object())
        Tmp.DataType = Me.DataType
        Tmp.DataSortOrder = Me.DataSortOrder
        Return Tmp
    End Function

End Class
