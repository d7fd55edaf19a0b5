''' <summary>
''' Holds one song menu: its name, an output flag, a file path, and a tree of menu items. Setting
''' IsChange raises OnIsChange every time, even when the value does not change. Each item nests
''' further items in SubItems and stores its Condition in upper case.
''' </summary>
Public Class ClassSongMenu
    Public Item As New ClassSongMenuItemType
    Public Name As String = ""
    Public Output As Boolean = False
    Public File As String = ""

    Public Event OnIsChange(ByVal Sender As Object, ByVal Value As Boolean)
    Public Property IsChange() As Boolean
        Get
            Return _IsChange
        End Get
        Set(ByVal value As Boolean)
            _IsChange = value
            RaiseEvent OnIsChange(Me, value)
        End Set
    End Property
    Private _IsChange As Boolean = False
End Class

Public Class ClassSongMenuItemType
    Public Text As String = ""
    Public Column As String = ""
    Public Property Condition() As String
        Get
            Return _Condition
        End Get
        Set(ByVal value As String)
            _Condition = UCase(value)
        End Set
    End Property
    Private _Condition As String = ""

    Public DataIsMenu As Boolean = False
    Public DataIsMenuColumn As String = ""
    Public DataIsMenuSortType As String = ""

    Public SongSortType As String = ""

    Public IndexStr As String = ""


    Public SubItems As New List(Of ClassSongMenuItemType)

    Public Sub New()
        Text = ""
        ' Column is a String, so this assignment stores the text -1.
        Column = -1
        Condition = ""
    End Sub
End Class
