' Stand-in for WMI (System.Management), which Mono does not implement (it throws NotImplementedException).
' Compiled as source into each project that uses WMI; its Friend types take precedence over System.Management's.
' The processor is a device that is not read here: the search finds no object, so the caller takes its own fallback.
Namespace Global.System.Management

    Friend Class SelectQuery
        Public Sub New(ByVal TmpClassName As String)
        End Sub
    End Class

    Friend Class ManagementObjectSearcher
        Public Sub New(ByVal TmpQuery As SelectQuery)
        End Sub

        ''' <summary>Runs the query: no object is found.</summary>
        Public Function [Get]() As Global.System.Collections.Generic.List(Of ManagementObject)
            Return New Global.System.Collections.Generic.List(Of ManagementObject)
        End Function
    End Class

    Friend Class ManagementObject
        Default Public ReadOnly Property Item(ByVal TmpPropertyName As String) As Object
            Get
                Return Nothing
            End Get
        End Property
    End Class

End Namespace
