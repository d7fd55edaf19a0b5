''' <summary>
''' Column names for the song table, in enum order, so each name's array position equals its enum
''' value, from Note = 0 to Hot = 25. Reordering or inserting members moves every later index.
''' </summary>
Public Class ClassColumnIndex
    ''' <summary>
    ''' Index starts at Note, the first member (value 0); nothing in this class reads or updates it.
    ''' </summary>
    Public Index As ColumnIndexType = ColumnIndexType.Note
    Enum ColumnIndexType
        Note
        Number
        Gender
        Lang
        LangStr
        Ndx
        NdxStr
        Name
        PinYin
        Singer
        Singer1Index
        Singer2Index
        FileTypeId
        FileTypeIdStr
        Groups
        GroupsStr
        Party
        PartyStr
        Favorites
        RecordVolume
        FileHave
        DirPath
        FilePath
        NewDate
        Protect
        Hot
    End Enum

    Private _Count As Integer = 0
    ''' <summary>
    ''' GetNames returns names in ascending value order, which for these unassigned members is
    ''' declaration order, so _ColumnName(CInt(x)) equals x.ToString.
    ''' </summary>
    Private _ColumnName() As String = System.Enum.GetNames(GetType(ColumnIndexType))
    Private _ColumnNameUpper() As String

    Public ReadOnly Property Count() As Integer
        Get
            Return _Count
        End Get
    End Property

    Public ReadOnly Property ColumnName() As String()
        Get
            Return _ColumnName
        End Get
    End Property

    ''' <summary>
    ''' Reads the enum's ToString directly instead of the cached array, giving the same text as
    ''' _ColumnName at that position.
    ''' </summary>
    Public ReadOnly Property ColumnName(ByVal TmpIndex As ColumnIndexType) As String
        Get
            Return TmpIndex.ToString
        End Get
    End Property

    Public ReadOnly Property ColumnNameUpper() As String()
        Get
            Return _ColumnNameUpper
        End Get
    End Property

    Public ReadOnly Property ColumnNameUpper(ByVal TmpIndex As ColumnIndexType) As String
        Get
            Return TmpIndex.ToString.ToUpper
        End Get
    End Property

    Public Function GetColumnNames() As String()
        Return _ColumnName
    End Function

    Public Function GetColumnNamesUpper() As String()
        Return _ColumnNameUpper
    End Function

    ''' <summary>
    ''' Count and the upper-case cache are built per instance. The arrays are returned by reference,
    ''' so a caller writing into them changes what this instance reports.
    ''' </summary>
    Public Sub New()
        _Count = _ColumnName.Length

        ReDim _ColumnNameUpper(_Count - 1)

        For I As Integer = 0 To _Count - 1
            _ColumnNameUpper(I) = _ColumnName(I).ToUpper
        Next
    End Sub
End Class
