' Holds application-wide paths and helper objects, and parses song file base names into song
' fields that are then written into a JkDataView row. ClassApp finds the executable's folder once,
' derives the language and relation folders from it, and points the ini file and language
' directory at those paths. ClassAssaySongDateBase splits a file base name on AssaySplitStr and
' maps each piece to a field through AssayColumnIndex. AssayFileName must run before
' Assay2JkDataView, because the second method only copies the fields the first one filled.
Imports System.Data.OleDb
Imports System.IO

Imports JkDataView
Imports System.Windows.Forms
Imports ModuleBase.UdbBase


Public Class ClassApp


    Public Version As String = "V " & "1.69.20110824"

    Public Text As String = My.Application.Info.AssemblyName
    Public Text2 As String = ""

    ''' <summary>
    ''' Set again by GetPath to whichever separator ended the application folder, so it holds "/"
    ''' when the folder path has no backslash.
    ''' </summary>
    Public PathChar As String = "\"

    Private _Path As String = ""
    Private _Relation As String = ""
    Private _LangPath As String = ""

    Public License As New ClassEvmeTorLicenseTools

    Public Lang As New ClassLanguage

    Public Drive As New ClassDrive

    Public Ini As New ClassBaseIni

    Public Sub New()
        ' _Path must be assigned first, because the LangPath and Relation setters below fall back
        ' to or prepend Path.
        _Path = GetPath()
        LangPath = _Path + "Language"
        Relation = _Path + "Relation"
        Lang.Dir = _LangPath

        ' Set before GetDrives so the flag is already in place when the drives are read.
        Drive.IsHaveNetWork = False

        Drive.GetDrives()

        Ini.IniFile = _Path & My.Application.Info.AssemblyName & ".ini"

    End Sub
    ''' <summary>
    ''' Same setup as the default constructor, except that the relation folder comes from the caller
    ''' and is resolved by the Relation setter.
    ''' </summary>
    Public Sub New(ByVal TmpRelation As String)
        _Path = GetPath()
        LangPath = _Path + "Language"
        Relation = TmpRelation
        Lang.Dir = _LangPath

        Drive.IsHaveNetWork = False

        Drive.GetDrives()

        Ini.IniFile = _Path & My.Application.Info.AssemblyName & ".ini"

    End Sub

    ReadOnly Property Path() As String
        Get
            Path = _Path
        End Get
    End Property
    ''' <summary>
    ''' Returns the application folder with a trailing separator, using a backslash if the path
    ''' already contains one and "/" otherwise; for example "C:\App" becomes "C:\App\" and
    ''' "/opt/app" becomes "/opt/app/".
    ''' </summary>
    Private Function GetPath() As String
        Dim TmpPath As String = My.Application.Info.DirectoryPath

        If Right(TmpPath, 1) <> "\" AndAlso Right(TmpPath, 1) <> "/" Then
            If TmpPath.IndexOf("\") >= 0 Then
                TmpPath = TmpPath & "\"
            Else
                TmpPath = TmpPath & "/"
            End If
        End If

        PathChar = Right(TmpPath, 1)

        GetPath = TmpPath
    End Function

    Property Relation() As String
        Get
            Relation = _Relation
        End Get
        Set(ByVal value As String)

            ' A value containing a separator is kept as a full path, and a bare name is placed
            ' under Path; for example, with Path "C:\App\", "Relation" becomes "C:\App\Relation\"
            ' and a blank value gives "C:\App\".
            value = value.Trim()

            If value = "" Then
                _Relation = Path
            Else
                If value.IndexOf("\") >= 0 OrElse value.IndexOf("/") >= 0 Then
                    _Relation = AddPath(value)
                Else
                    _Relation = AddPath(Path + value)
                End If
            End If

        End Set
    End Property
    Property LangPath() As String
        Get
            LangPath = _LangPath
        End Get
        Set(ByVal value As String)

            ' Follows the same blank, full-path and bare-name rules as the Relation setter.
            value = value.Trim()

            If value = "" Then
                _LangPath = Path
            Else
                If value.IndexOf("\") >= 0 OrElse value.IndexOf("/") >= 0 Then
                    _LangPath = AddPath(value)
                Else
                    _LangPath = AddPath(Path + value)
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Ensures a trailing separator, choosing "/" when the text contains any "/", so "D:\x/y"
    ''' becomes "D:\x/y/"; blank input shows a warning box and returns "".
    ''' </summary>
    Function AddPath(ByVal TmpStr As String) As String
        Dim RetStr As String = ""
        Dim TmpDirChar As String = ""
        If TmpStr.Trim() = "" Then
            MsgBox("Path Error :" & vbCrLf & _
                           "Path = """ & TmpStr & """.", MsgBoxStyle.Exclamation, "Path Error")
        Else
            RetStr = TmpStr
            TmpDirChar = Right(TmpStr, 1)
            If TmpDirChar <> "\" AndAlso TmpDirChar <> "/" Then
                If TmpStr.IndexOf("/") >= 0 Then
                    RetStr = TmpStr + "/"
                Else
                    RetStr = TmpStr + "\"
                End If
            End If
        End If
        AddPath = RetStr
    End Function

    ''' <summary>
    ''' Lists every control under the form in depth-first order, with each control placed before its
    ''' children; the form itself is not included.
    ''' </summary>
    Public Function AllControls(ByVal frm As Form) As ArrayList
        Dim controlsArray As New ArrayList '最后返回
        '调用函数，根元素
        AddContainerControls(frm, controlsArray)
        Return controlsArray
    End Function
    Private Sub AddContainerControls(ByVal ctlContainer As Control, ByVal colControls As ArrayList)
        '将控件及其下的所有控件递归添加到colControls中
        For Each ctl As Control In ctlContainer.Controls
            colControls.Add(ctl)
            AddContainerControls(ctl, colControls)
        Next
    End Sub

End Class


''' <summary>
''' Holds the fields parsed from one file name, together with the split settings that drive the
''' parsing.
''' </summary>
Public Class ClassAssaySongDateBase
    Public DataNumber As String = ""
    Public DataName As String = ""
    Public DataNamePinyin As String = ""

    ''' <summary>
    ''' -1 means no singer; these hold IDs returned by SingerData.CheckAndAddSinger.
    ''' </summary>
    Public DataSingerID1 As Integer = -1
    Public DataSingerID2 As Integer = -1
    Public DataSingerStr As String = ""

    Public DataGender As Byte = 0
    Public DataLang As Integer = 0
    Public DataLangStr As String = ""
    Public DataNdx As Integer = 0
    Public DataNdxStr As String = ""


    Public IsAutoAssay As Boolean = False
    Public AssaySplitStr As String = ""
    ''' <summary>
    ''' Entry i gives the field code of the i-th split piece: 1 number, 2 gender, 3 or 4 language
    ''' group, 5 or 6 sub-index, 7 name, 9 singers; any other code is ignored.
    ''' </summary>
    Public AssayColumnIndex As Integer()


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Resets only the parsed results; the split settings keep their values between calls.
    ''' </summary>
    Public Sub Clean()
        DataNumber = ""
        DataName = ""
        DataNamePinyin = ""

        DataSingerID1 = -1
        DataSingerID2 = -1
        DataSingerStr = ""

        DataGender = 0
        DataLang = 0
        DataLangStr = ""
        DataNdx = 0
        DataNdxStr = ""
    End Sub
    ''' <summary>
    ''' Returns True when the name splits into at least as many pieces as AssayColumnIndex has
    ''' entries, even if every piece is empty; extra pieces are ignored. For example, "A12 - Love -
    ''' Ann&amp;Bob" with " - " and {1,7,9} gives number "A12", name "Love" and two singers.
    ''' </summary>
    Public Function AssayFileName(ByVal TmpFileBaseName As String) As Boolean
        Dim RetBool As Boolean = False
        Call Clean()
        If TmpFileBaseName <> "" AndAlso AssaySplitStr <> "" Then
            Dim TmpArrStr As String()
            ' VB Split treats the whole AssaySplitStr as one delimiter, not as a set of
            ' characters.
            TmpArrStr = Split(TmpFileBaseName, AssaySplitStr)
            ' Records the matched language group so that a later code 5 or 6 column can look up
            ' its sub-item within that group.
            Dim DataLangGroupIndex As Integer = -1
            If TmpArrStr.Length >= AssayColumnIndex.Length Then
                RetBool = True


                Dim i, Cnt As Integer
                Dim j As Integer
                Dim j2 As Integer
                Cnt = AssayColumnIndex.Length - 1
                For i = 0 To Cnt
                    TmpArrStr(i) = TmpArrStr(i).Trim()
                    If TmpArrStr(i) <> "" Then
                        Select Case AssayColumnIndex(i)


                            Case 3, 4
                                '群组
                                j = ModuleBase.UdbBase.LangIdxStr.GroupStrToIdIndex(TmpArrStr(i))
                                If j > -1 Then
                                    DataLang = ModuleBase.UdbBase.LangIdxStr.Data.Item(j).ID
                                    DataLangStr = ModuleBase.LangNdx.AllDataLangId2Str(DataLang)
                                    DataLangGroupIndex = j
                                Else
                                    DataLang = 0
                                    DataLangStr = ""
                                End If

                            Case 5, 6
                                ' A sub-index is resolved only when a group column earlier in the
                                ' same name matched; otherwise the piece is skipped and DataNdx
                                ' stays 0.
                                If DataLangGroupIndex > -1 Then
                                    j = ModuleBase.UdbBase.LangIdxStr.PartyStrToIndex(DataLangGroupIndex, TmpArrStr(i))
                                    If j > -1 Then
                                        DataNdx = ModuleBase.UdbBase.LangIdxStr.Data.Item(DataLangGroupIndex).SubItem(j).ID
                                        DataNdxStr = ModuleBase.UdbBase.LangIdxStr.Data.Item(DataLangGroupIndex).SubItem(j).Text
                                    Else
                                        DataNdx = 0
                                        DataNdxStr = ""
                                    End If
                                End If

                            Case 1
                                ' Upper-cased, so "a12" is stored as "A12".
                                DataNumber = TmpArrStr(i).ToUpper
                            Case 2
                                DataGender = ModuleBase.UdbBase.SongType.SongKeyToByte(TmpArrStr(i))


                            Case 7
                                DataName = TmpArrStr(i)
                                ' The pinyin routine is chosen by the global PinyinIsCn setting.
                                If ModuleBase.BaseVar.PinyinIsCn Then
                                    DataNamePinyin = ModuleBase.MyPinYin.GetPinyinQuick(DataName)
                                Else
                                    DataNamePinyin = ModuleBase.MyPinYin.GetPinyinTwQuick(DataName)
                                End If
                            Case 9
                                Dim TmpSingerArrStr() As String
                                Dim TmpstrSinger As String
                                Dim SingerCnt As Integer
                                Dim SingerCount As Integer = 0
                                TmpstrSinger = TmpArrStr(i).Trim()
                                ' Up to two non-empty names separated by "&" are used; the loop
                                ' leaves after the second one, so in "Ann&Bob&Cy" the name "Cy" is
                                ' ignored.
                                TmpSingerArrStr = TmpstrSinger.Split("&"c)
                                SingerCnt = TmpSingerArrStr.Length - 1
                                For j2 = 0 To SingerCnt
                                    TmpstrSinger = TmpSingerArrStr(j2).Trim
                                    If TmpstrSinger <> "" Then
                                        Dim AddSingerIndex As Integer
                                        ' The returned index is stored directly as the singer ID.
                                        AddSingerIndex = ModuleBase.UdbBase.SingerData.CheckAndAddSinger(TmpstrSinger, ModuleBase.BaseVar.PinyinIsCn, "", 0, 0, 0)
                                        If SingerCount = 0 Then
                                            DataSingerID1 = AddSingerIndex
                                        ElseIf SingerCount = 1 Then
                                            DataSingerID2 = AddSingerIndex
                                            Exit For
                                        End If
                                        SingerCount = SingerCount + 1
                                    End If
                                Next
                                ' Moves a valid second ID into the first slot so that singer 1 is
                                ' always filled before singer 2.
                                If DataSingerID1 < 0 AndAlso DataSingerID2 > -1 Then
                                    DataSingerID1 = DataSingerID2
                                    DataSingerID2 = -1
                                End If
                                If DataSingerID1 > -1 Then
                                    ' The display string is rebuilt from stored singer names
                                    ' rather than from the raw text, joined with "&".
                                    DataSingerStr = ModuleBase.UdbBase.SingerData.Name(DataSingerID1)
                                    If DataSingerID2 > -1 Then
                                        DataSingerStr = DataSingerStr & "&" & ModuleBase.UdbBase.SingerData.Name(DataSingerID2)
                                    End If
                                End If

                        End Select
                    End If

                Next
            End If
        End If
        AssayFileName = RetBool
    End Function
    ''' <summary>
    ''' Parses the given base name and writes the results into row TmpId only when parsing succeeds.
    ''' </summary>
    Public Function AssayFileName2JkDataView(ByVal TmpFileName As String,
                                             ByVal TmpId As Integer,
                                             ByRef TmpJkDataView As JkDataView.JkDataView) As Boolean
        Dim RetBool As Boolean = False
        RetBool = AssayFileName(TmpFileName)
        If RetBool Then
            Call Assay2JkDataView(TmpId, TmpJkDataView)
        End If
        AssayFileName2JkDataView = RetBool
    End Function
    Public Function AssayFileName2JkDataView(ByVal TmpId As Integer,
                                             ByRef TmpJkDataView As JkDataView.JkDataView) As Boolean
        Dim RetBool As Boolean = False
        Dim TmpFileName As String
        ' Reads the row's FilePath cell and uses element 1 of SplitFileName's result as the base
        ' name to parse.
        TmpFileName = SplitFileName(TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.FilePath, True, "").ToString.Trim)(1).Trim

        RetBool = AssayFileName2JkDataView(TmpFileName, TmpId, TmpJkDataView)

        AssayFileName2JkDataView = RetBool
    End Function

    ''' <summary>
    ''' Writes only fields that hold a value, so empty names, gender 0, language 0 and sub-index 0
    ''' leave the row's existing cells unchanged.
    ''' </summary>
    Public Sub Assay2JkDataView(ByVal TmpId As Integer,
                                ByRef TmpJkDataView As JkDataView.JkDataView)
        If DataNumber <> "" Then
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Number, False, Nothing) = DataNumber
        End If

        If DataName <> "" Then
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Name, False, Nothing) = DataName
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.PinYin, False, Nothing) = DataNamePinyin
        End If

        If DataGender > 0 Then
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Gender, False, Nothing) = DataGender
        End If

        If DataSingerID1 > -1 Then
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Singer1Index, False, Nothing) = DataSingerID1
            ' Written even when it is -1, so a row that gains a single singer has any older second
            ' singer cleared.
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Singer2Index, False, Nothing) = DataSingerID2
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Singer, False, Nothing) = DataSingerStr
        End If

        If DataLang > 0 Then
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing) = DataLang
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.LangStr, False, Nothing) = DataLangStr
        End If

        If DataNdx > 0 Then
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Ndx, False, Nothing) = DataNdx
            TmpJkDataView.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.NdxStr, False, Nothing) = DataNdxStr
        End If
    End Sub

End Class
