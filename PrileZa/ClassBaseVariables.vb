Imports System.Data.OleDb

''' <summary>
''' Values and windows the whole program shares (ModuleBase.BaseVar).
''' </summary>
Public Class ClassBaseVariables
    ''' <summary>
    ''' True gives singers and songs the simplified (CN) pinyin, False the TW one.
    ''' </summary>
    Public PinyinIsCn As Boolean = False
    ''' <summary>
    ''' How file names are split into song fields when songs are added.
    ''' </summary>
    Public Assay As New ClassAssaySongDateBase
    Public FmSelectHdFormat As New FormSelectUdbFormat
    Public FmMakeSongDisc As New FormMakeSongDisc
    Public FmMakeSongDiscDataPath As String = ""
    Public BaseSort As New ClassSortType
    ''' <summary>
    ''' The print tool's database (PrintTools\Print.mdb, table Song), filled before the tool runs.
    ''' </summary>
    Public PrintSongMdbPath As String = App.Path & "PrintTools\Print.mdb"

    ''' <summary>
    ''' Returns the INSERT of one row into table Song and puts the row's values into the command's
    ''' parameters, in the order of the statement's placeholders.
    ''' </summary>
    Friend Function GetPrintSqlInserStr(ByVal TmpValue As ClassPrintMdbColumnValue, ByVal TmpCommand As OleDbCommand) As String
        Dim TmpNames() As String = {"Number", "SongName", "Singer", "Lyric", "Suit", "Gender", "FileFullName", "FileType", "Lang", "LangSort", "Ndx", "NdxSort", "Strokes", "PinyinQuick", "PinyinTwQuick", "Pinyin", "PinyinTw", "PinyinNdx", "PinyinTwNdx"}
        TmpCommand.Parameters.Clear()
        For Each TmpName As String In TmpNames
            TmpCommand.Parameters.AddWithValue("@" & TmpName, GetType(ClassPrintMdbColumnValue).GetField(TmpName).GetValue(TmpValue))
        Next
        Return "INSERT INTO Song (`" & String.Join("`, `", TmpNames) & "`) VALUES (" & String.Join(", ", Enumerable.Repeat("?", TmpNames.Length)) & ")"
    End Function
End Class
