''' <summary>
''' Holds printing settings whose defaults are set when the object is built: a paper-style folder
''' under the application path, the .style.xml extension, a Print.mdb database beside the
''' application, the song table name and a sort string.
''' </summary>
Public Class ClassBaseVariables
    ''' <summary>
    ''' Field initializers read App.Path as soon as this object is created.
    ''' </summary>
    Private _PaperStyleDir As String = App.AddPath(App.Path & "PaperStyle")
    Property PaperStyleDir() As String
        Get
            ' An empty folder falls back to the application directory.
            If _PaperStyleDir = "" Then
                Return My.Application.Info.DirectoryPath
            Else
                Return _PaperStyleDir
            End If
        End Get
        Set(ByVal value As String)
            _PaperStyleDir = value
        End Set
    End Property

    Public PaperStyleExt As String = ".style.xml"

    Private _MdbPath As String = App.Path & "Print.mdb"
    Public Property MdbPath() As String
        Get
            Return _MdbPath
        End Get
        Set(ByVal value As String)
            _MdbPath = value
        End Set
    End Property

    Private _SongTableName As String = "Song"
    Public Property SongTableName() As String
        Get
            Return _SongTableName
        End Get
        Set(ByVal value As String)
            _SongTableName = value
        End Set
    End Property

    Private _SortStr As String = ""
    Public Property Sortstr() As String
        Get
            Return _SortStr
        End Get
        Set(ByVal value As String)
            _SortStr = value
        End Set
    End Property
End Class
