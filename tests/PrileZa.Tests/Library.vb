Imports System.Reflection

''' <summary>
''' A karaoke drive the tests make: a temp folder that stands as the first drive of the main
''' window's drive list, its songs written by the program's own writers (the main grid, SaveUdb).
''' </summary>
Public Module Library

    ''' <summary>
    ''' One song: number, name, language id, index id, singer, file type bits, and the name's
    ''' TW pinyin.
    ''' </summary>
    Public Class Song
        Public Number, Name, Singer, PinYin As String
        Public Lang, Ndx, TypeId As Integer
        Public Sub New(ByVal TmpNumber As String, ByVal TmpName As String, ByVal TmpSinger As String, Optional ByVal TmpLang As Integer = 1, Optional ByVal TmpNdx As Integer = 2, Optional ByVal TmpTypeId As Integer = 8)
            Number = TmpNumber : Name = TmpName : Singer = TmpSinger : Lang = TmpLang : Ndx = TmpNdx : TypeId = TmpTypeId
            PinYin = MyPinYin.GetPinyinTwQuick(TmpName)
        End Sub
    End Class

    ''' <summary>
    ''' Makes an empty drive folder and puts it first in the drive list, named as Mono names a
    ''' mount point (no trailing separator). Returns the folder with its separator.
    ''' </summary>
    Public Function MakeDrive() As String
        Dim TmpDrive As String = Path.Combine(Path.GetTempPath, "drive" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(TmpDrive)
        GetType(ClassDriveData).GetField("_Name", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(App.Drive.Data(0), TmpDrive)
        Program.Run(Program.Main, "ChangeHdListLang")
        Return TmpDrive & "/"
    End Function

    ''' <summary>
    ''' Puts the songs into the main grid as the loader does, column by column.
    ''' </summary>
    Public Sub FillGrid(ByVal Songs() As Song)
        Dim TmpView As MelnoNor.JkDataView = Program.Main.JkDataView1
        Dim TmpColumns(TmpView.ColumnCount - 1)() As String
        For C As Integer = 0 To TmpColumns.Length - 1
            TmpColumns(C) = New String(Songs.Length - 1) {}
        Next
        UdbBase.SingerData.Clear()
        Dim TmpType As New ClassElriliaSongFileType
        For I As Integer = 0 To Songs.Length - 1
            Dim S As Song = Songs(I)
            TmpType.TypeIdToClassType(S.TypeId, True)
            TmpColumns(1)(I) = S.Number : TmpColumns(2)(I) = "0"
            TmpColumns(3)(I) = CStr(S.Lang) : TmpColumns(4)(I) = LangNdx.AllDataLangId2Str(S.Lang)
            TmpColumns(5)(I) = CStr(S.Ndx) : TmpColumns(6)(I) = LangNdx.AllDataNdxId2Str(S.Lang, S.Ndx)
            TmpColumns(7)(I) = S.Name : TmpColumns(8)(I) = S.PinYin : TmpColumns(9)(I) = S.Singer
            TmpColumns(10)(I) = CStr(UdbBase.SingerData.CheckAndAddSinger(S.Singer, False))
            TmpColumns(11)(I) = "-1"
            TmpColumns(12)(I) = CStr(S.TypeId) : TmpColumns(13)(I) = TmpType.IsHaveToIdStr
            For Each C As Integer In New Integer() {14, 16, 19}
                TmpColumns(C)(I) = "0"
            Next
        Next
        TmpView.RemoveAllItem()
        For C As Integer = 0 To TmpColumns.Length - 1
            TmpView.ColumnAllItemS(C) = TmpColumns(C)
        Next
    End Sub

    ''' <summary>
    ''' Writes the grid to the drive in the given format with SaveUdb.
    ''' </summary>
    Public Sub Save(ByVal TmpDrive As String, ByVal TmpFormat As ClassUdbSongType.UdbFormatType)
        Program.Main.SelectHD = TmpDrive
        UdbBase.UdbFormat = TmpFormat
        Program.Main.SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
    End Sub

    ''' <summary>
    ''' Makes a drive, writes the songs to it as a SongS1 library and opens it from the drive list.
    ''' </summary>
    Public Function OpenLibrary(ByVal Songs() As Song) As String
        Dim TmpDrive As String = MakeDrive()
        FillGrid(Songs)
        Save(TmpDrive, ClassUdbSongType.UdbFormatType.SongS1)
        Open()
        Return TmpDrive
    End Function

    ''' <summary>
    ''' Chooses the drive in the drive list, which loads its library.
    ''' </summary>
    Public Sub Open()
        Program.Main.Form1ListBoxHd.SelectedIndex = -1
        Program.Main.Form1ListBoxHd.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' One column of the shown rows, joined with ",".
    ''' </summary>
    Public Function Shown(ByVal TmpColumn As Integer) As String
        Dim TmpView As MelnoNor.JkDataView = Program.Main.JkDataView1
        Dim TmpTexts As New List(Of String)
        For I As Integer = 0 To TmpView.RowCount - 1
            TmpTexts.Add(CStr(TmpView.Item(I, TmpColumn, True, "")))
        Next
        Return String.Join(",", TmpTexts)
    End Function

    ''' <summary>
    ''' Selects rows of the main list as clicks do; the first is the row clicked last.
    ''' </summary>
    Public Sub SelectRows(ByVal ParamArray TmpIndexes() As Integer)
        Program.Main.JkDataView1.SelectedClear()
        For Each TmpIndex As Integer In TmpIndexes
            Program.Main.JkDataView1.Selected(TmpIndex)
        Next
        Program.Main.JkDataView1.SelectIndex = TmpIndexes(0)
    End Sub
End Module
