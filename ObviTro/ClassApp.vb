Imports System.Windows.Forms

Public Class ClassApp
    Public Version As String = "V 01.3320110907"
    Public Text As String = "EvmeTor Song Paper Print "
    Public Text2 As String = ""
    Public PathChar As String = "\"
    Public License As New ClassEvmeTorLicenseTools
    Public Lang As New ClassLanguage
    Public Ini As New ClassIni

    Sub New()
        Call DefVar()
    End Sub

    Sub New(ByVal TmpRelation As String)
        ' DefVar must run before Relation is assigned, because the Relation setter resolves short
        ' names against Path.
        Call DefVar()
        Relation = TmpRelation
    End Sub

    Private _Relation As String = ""

    ''' <summary>
    ''' The application folder is set first because every other path here is built from it.
    ''' Assigning Ini.IniFile loads that settings file if it exists, or creates an empty one if not.
    ''' </summary>
    Private Sub DefVar()
        _Path = GetPath()
        _Relation = AddPath(_Path & "Relation")
        Lang.Dir = AddPath(_Path & "Language")
        Ini.IniFile = _Path & My.Application.Info.AssemblyName & ".ini"
    End Sub

    Private _Path As String
    Public ReadOnly Property Path() As String
        Get
            Return _Path
        End Get
    End Property

    Private Function GetPath() As String
        Dim tmpPath As String = My.Application.Info.DirectoryPath

        ' A missing trailing separator is added: a backslash when the folder already contains one,
        ' and a forward slash otherwise. That separator is then recorded in PathChar.
        If Not (Right(tmpPath, 1) = "\" Or Right(tmpPath, 1) = "/") Then
            If tmpPath.IndexOf("\") >= 0 Then
                tmpPath &= "\"
            Else
                tmpPath &= "/"
            End If
        End If

        PathChar = Right(tmpPath, 1)

        Return tmpPath
    End Function

    Property Relation() As String
        Get
            Return _Relation
        End Get
        Set(ByVal value As String)
            ' A blank value means the application folder itself, and a value containing either
            ' slash is taken as a full path. Anything else is a subfolder, so Songs becomes the
            ' application folder plus Songs and a trailing backslash.
            value = value.Trim
            If value = "" Then
                _Relation = Path
            ElseIf value.IndexOf("\") >= 0 Or value.IndexOf("/") >= 0 Then
                _Relation = AddPath(value)
            Else
                _Relation = AddPath(Path & value)
            End If
        End Set
    End Property

    Public Function AddPath(ByVal TmpStr As String) As String
        Dim Result As String = ""
        ' A blank argument only warns the user and returns an empty string. Otherwise a forward
        ' slash is appended when the text already uses one, and a backslash in every other case.
        If TmpStr.Trim = "" Then
            MsgBox("Path Error :" & vbCrLf & "Path = """ & TmpStr & """.", MsgBoxStyle.Exclamation, "Path Error")
        Else
            Result = TmpStr
            Select Case Right(TmpStr, 1)
                Case "\", "/"
                Case Else
                    If TmpStr.IndexOf("/") >= 0 Then
                        Result = TmpStr & "/"
                    Else
                        Result = TmpStr & "\"
                    End If
            End Select
        End If

        Return Result
    End Function

    Function AllControls(ByVal frm As Form) As ArrayList
        Dim TmpCtl As New ArrayList
        AddContainerControls(frm, TmpCtl)
        Return TmpCtl
    End Function

    ''' <summary>
    ''' The walk is depth-first: each child is added before its own children, and the starting form
    ''' itself is not included.
    ''' </summary>
    Private Sub AddContainerControls(ByVal ctlContainer As Control, _
                        ByVal colControls As ArrayList)
        Dim ctlChild As Control
        For Each ctlChild In ctlContainer.Controls
            colControls.Add(ctlChild)
            AddContainerControls(ctlChild, colControls)
        Next
    End Sub
End Class
