''' <summary>
''' The program's settings file (App.Ini): the NAME = value file of ClassIni, plus setKey.
''' </summary>
Public Class ClassBaseIni
    Inherits ClassIni

    Public Sub setKey(ByVal TmpName As String, ByVal TmpValue As Object)
        Me(TmpName) = TmpValue.ToString
    End Sub
End Class
