' Wraps one Windows registry key named by a full path such as HKEY_CURRENT_USER\Software\App.
' Setting SubKey runs Assay, which splits the path into a root hive and a relative path and opens
' that key for writing. Every other operation then acts on the opened key or its root. Most
' operations report results as RegKeyMess codes instead of throwing. ReadData leaves the value it
' read in one of the public Read fields, chosen by the returned code. Until a valid path is set,
' SubKeyRoot and regVersion stay Nothing and the operations return Dont_Have codes.
Imports Microsoft.Win32

Public Class ClassRegKey

#Region "  系統註冊表  "

    ''' <summary>
    ''' The key opened for writing by Assay or AddSubKey. It is Nothing when the path is invalid or
    ''' the key does not exist yet, and most operations test that first.
    ''' </summary>
    Private regVersion As RegistryKey                  '用於對註冊表的操作
    ''' <summary>
    ''' After a successful parse, this is the path below the root, with its parts joined by \\. When
    ''' parsing fails it keeps the trimmed input as given.
    ''' </summary>
    Private _SubKey As String = ""                     '註冊表子鍵(路徑)
    ''' <summary>
    ''' The hive chosen from the first part of the path. It is set even when the key below it is
    ''' missing, so AddSubKey can create that key.
    ''' </summary>
    Private SubKeyRoot As RegistryKey                  '根鍵

#End Region

#Region "  精簡參數  "

    ''' <summary>
    ''' True only when Assay found and opened the parsed key.
    ''' </summary>
    Public IsHaveRegKey As Boolean = False             '是否存在註冊表
    ''' <summary>
    ''' True when the path parsed into a known root and a non-empty relative path.
    ''' </summary>
    Public IsRegKeyRootOK As Boolean = False           '註冊表根鍵是否正確
    ''' <summary>
    ''' Starts as a one-byte array, and every ReadData call resets it to one.
    ''' </summary>
    Public ReadBytes(0) As Byte                        '讀取byte數組
    Public ReadString As String = ""                   '讀取字符串
    Public ReadInteger As Integer = 0                  '讀取整型
    Public ReadObject As Object = New Object()         '讀取object值

#End Region

#Region "  設置或者獲取註冊表子鍵 (路徑)  "

    Public Property SubKey() As String
        Get
            ' Rebuilds the full path from the root's name and _SubKey, then collapses doubled
            ' backslashes. Example: root HKEY_CURRENT_USER with _SubKey Software\\App returns
            ' HKEY_CURRENT_USER\Software\App.
            SubKey = CStr(If(SubKeyRoot Is Nothing, "", SubKeyRoot.ToString + "\\") + _SubKey)
            SubKey = SubKey.Replace("\\", "\")
        End Get
        Set(ByVal Value As String)
            ' An empty or blank value is ignored, so the previously opened key and its path stay
            ' in use.
            If Not (Value.Trim = "") Then
                _SubKey = Value.Trim
                Assay()
            End If
        End Set
    End Property

#End Region

#Region "  檢查並打開註冊表(路徑)  "

    ''' <summary>
    ''' Parses _SubKey and opens the key. Example: \HKEY_CURRENT_USER\Software\App\ loses its outer
    ''' backslashes, gets one leading backslash back, and splits into an empty part,
    ''' HKEY_CURRENT_USER, Software and App. The root becomes Registry.CurrentUser and _SubKey
    ''' becomes Software\\App. Any exception is swallowed, leaving the cleared state set below.
    ''' </summary>
    Private Sub Assay()
        Dim JoinStrings As String
        Dim ListStrings() As String
        Dim MainPath As String
        Try
            JoinStrings = _SubKey
            ' Closes the previous handle and clears the state before parsing, so a rejected path
            ' leaves no key open.
            If Not regVersion Is Nothing Then regVersion.Close()
            regVersion = Nothing                          '用於對註冊表的操作
            SubKeyRoot = Nothing                          '根鍵目錄
            IsHaveRegKey = False
            '****************取得根目錄
            If JoinStrings.Trim = "" Then
                IsRegKeyRootOK = False
                Exit Sub
            Else
                JoinStrings = JoinStrings.TrimStart(CType("\", Char))
                JoinStrings = "\" & JoinStrings
                JoinStrings = JoinStrings.TrimEnd(CType("\", Char))
                ' Replace runs a single pass, so three backslashes in a row still leave a doubled
                ' one, which later yields an empty part and is rejected.
                JoinStrings = JoinStrings.Replace("\\", "\")
            End If
            ListStrings = JoinStrings.Split(CType("\", Char))
            MainPath = ""
            ' Index 0 is always the empty part before the added leading backslash, index 1 is the
            ' root, and index 2 onward is the relative path. A root with no subkey, such as
            ' HKEY_USERS alone, is therefore rejected.
            If JoinStrings.Trim() = "" Or UBound(ListStrings) < 2 Then
                IsRegKeyRootOK = False
                Exit Sub
            End If

            If ListStrings(2).Trim = "" Then
                IsRegKeyRootOK = False
                Exit Sub
            Else
                MainPath = ListStrings(2).Trim
            End If

            ' An empty part anywhere in the relative path rejects the whole path.
            For i As Integer = 3 To UBound(ListStrings)
                If ListStrings(i).Trim = "" Then
                    IsRegKeyRootOK = False
                    Exit Sub
                Else
                    MainPath = MainPath + "\\" + ListStrings(i)
                End If
            Next
            ' Set before the root name is checked; an unknown root below turns it back to False
            ' and leaves SubKeyRoot as Nothing.
            IsRegKeyRootOK = True

            '*****************選擇根目錄
            ''''''''''''''選擇主鍵
            ''''''''''''''有四種主要的註冊表主鍵：
            ''''''''''''''HKEY_CLASSES_ROOT（HKCR）：包含關於OLE、OCX和文件擴展名的信息。
            ''''''''''''''HKEY_CURRENT_USER（HKCU）：包括桌面設置、狀態和開始菜單。
            ''''''''''''''HKEY_LOCAL_MACHINE（HKLM）：特定計算機硬體、設備驅動程序、網絡協議、軟件安裝信息等。
            ''''''''''''''HKEY_USERS（HKU）：包括輸入法、顯示設置、應用程序首選項等。
            Select Case UCase(ListStrings(1))
                ' The root name is compared in upper case, so hkey_current_user matches as well.
                Case "HKEY_CLASSES_ROOT"
                    SubKeyRoot = Registry.ClassesRoot
                    _SubKey = MainPath
                Case "HKEY_CURRENT_CONFIG"
                    SubKeyRoot = Registry.CurrentConfig
                    _SubKey = MainPath
                Case "HKEY_CURRENT_USER"
                    SubKeyRoot = Registry.CurrentUser
                    _SubKey = MainPath
                Case "HKEY_DYN_DATA"
                    SubKeyRoot = Registry.DynData
                    _SubKey = MainPath
                Case "HKEY_LOCAL_MACHINE"
                    SubKeyRoot = Registry.LocalMachine
                    _SubKey = MainPath
                Case "HKEY_PERFORMANCE_DATA"
                    SubKeyRoot = Registry.PerformanceData
                    _SubKey = MainPath
                Case "HKEY_USERS"
                    SubKeyRoot = Registry.Users
                    _SubKey = MainPath
                Case Else
                    IsRegKeyRootOK = False
            End Select

            '*****************設置註冊表庫
            If SubKeyRoot Is Nothing Then
            Else
                ' Opened for writing. OpenSubKey returns Nothing for a missing key, which
                ' AddSubKey() can then create.
                regVersion = SubKeyRoot.OpenSubKey(_SubKey, True)
                If regVersion Is Nothing Then
                    IsHaveRegKey = False
                Else
                    IsHaveRegKey = True
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "  註冊表操作訊息  "

    ''' <summary>
    ''' Action_Ok is 0. Codes 10 to 16 describe whether a path or value is present, 101 to 109 give
    ''' the kind of value ReadData found, and 9 marks a caught exception.
    ''' </summary>
    Public Enum RegKeyMess
        Action_Ok                      '執行操作成功完成
        Action_Err = 9                 '執行操作過程中發生了不明錯誤
        Have_Full_SubKey = 10          '已經擁有完整路徑
        Dont_Have_Main_Key = 11        '不存在主鍵
        Have_MainKey = 12              '已經擁有主鍵但是不完整
        Dont_Have_SubKey = 13          '不存在子路徑
        Have_SubKey = 14               '已經擁有子路徑
        Dont_Have_DataName = 15        '不存在數據名稱
        Have_DataName = 16             '已經擁有數據名稱
        Is_String = 101                '該註冊表數據是一個String
        Is_Integer = 102               '該註冊表數據是一個Interger
        Is_Byte = 103                  '該註冊表數據是一個Byte數組
        Is_Nothing = 108               '註冊表為空
        Is_Object = 109                '該註冊表數據為其他類型
    End Enum

#End Region

#Region "  操作註冊表路徑  "

    ''' <summary>
    ''' Reports one of three states: root and key both open, root only with the key missing, or no
    ''' valid root.
    ''' </summary>
    Public ReadOnly Property SubKeyStatus() As RegKeyMess
        Get
            If Not SubKeyRoot Is Nothing AndAlso Not regVersion Is Nothing Then
                SubKeyStatus = RegKeyMess.Have_Full_SubKey     '已經擁有完整路徑
            ElseIf Not SubKeyRoot Is Nothing Then
                SubKeyStatus = RegKeyMess.Have_MainKey         '已經擁有主鍵
            Else
                '****************不存在根
                SubKeyStatus = RegKeyMess.Dont_Have_Main_Key   '不存在主鍵
            End If
        End Get
    End Property

    ''' <summary>
    ''' Creates the key at the parsed path when it is missing. The handle from CreateSubKey is
    ''' closed and the key is reopened for writing into regVersion, so later operations can use it.
    ''' </summary>
    Public Function AddSubKey() As RegKeyMess
        ' Only a missing root stops it here; with a root but no key, it goes on to create the key.
        If regVersion Is Nothing And SubKeyRoot Is Nothing Then
            AddSubKey = RegKeyMess.Dont_Have_Main_Key          '不存在主鍵
            Exit Function
        End If
        If regVersion Is Nothing Then
            '************************添加
            Try
                SubKeyRoot.CreateSubKey(_SubKey).Close()
                regVersion = SubKeyRoot.OpenSubKey(_SubKey, True)
                AddSubKey = RegKeyMess.Action_Ok               '執行操作成功完成
            Catch ex As Exception
                AddSubKey = RegKeyMess.Action_Err              '執行操作過程中發生了不明錯誤
            End Try
        Else
            '********已經擁有
            AddSubKey = RegKeyMess.Have_SubKey                 '已經擁有子路徑
        End If
    End Function

    ''' <summary>
    ''' Creates a child named TmpKey under the opened key without switching to it. There is no Try
    ''' here, so a failure from CreateSubKey reaches the caller.
    ''' </summary>
    Public Function AddSubKey(ByVal TmpKey As String) As RegKeyMess
        If regVersion Is Nothing Then
            '********不存在主鍵
            AddSubKey = RegKeyMess.Dont_Have_SubKey            '不存在子路徑
        Else
            '************************添加
            SubKeyRoot.CreateSubKey(CStr(_SubKey + "\\" + TmpKey)).Close()
            AddSubKey = RegKeyMess.Action_Ok                   '執行操作成功完成
        End If
    End Function

    ''' <summary>
    ''' Deletes the opened key with all its subkeys and values, then drops the handle. SubKeyRoot
    ''' and _SubKey stay set, so AddSubKey() can create the key again.
    ''' </summary>
    Public Function DelSubKey() As RegKeyMess
        If regVersion Is Nothing Then
            DelSubKey = RegKeyMess.Dont_Have_SubKey            '不存在子路徑
        ElseIf Not regVersion Is Nothing Then
            '****************存在子鍵準備刪除
            Try
                SubKeyRoot.DeleteSubKeyTree(_SubKey)
                regVersion.Close()
                regVersion = Nothing
                DelSubKey = RegKeyMess.Action_Ok               '執行操作成功完成
            Catch ex As Exception
                DelSubKey = RegKeyMess.Action_Err              '執行操作過程中發生了不明錯誤
            End Try
        End If
    End Function

    ''' <summary>
    ''' Opens the child read-only just to check that it exists, closes that handle, then deletes the
    ''' child's whole tree.
    ''' </summary>
    Public Function DelSubKey(ByVal TmpKey As String) As RegKeyMess
        If regVersion Is Nothing Then
            DelSubKey = RegKeyMess.Dont_Have_SubKey            '不存在子路徑
        Else
            Dim TmpValue As RegistryKey
            TmpValue = SubKeyRoot.OpenSubKey(CStr(_SubKey + "\\" + TmpKey))
            If TmpValue Is Nothing Then
                DelSubKey = RegKeyMess.Dont_Have_SubKey        '不存在子路徑
            Else
                '****************存在子鍵準備刪除
                Try
                    TmpValue.Close()
                    SubKeyRoot.DeleteSubKeyTree(CStr(_SubKey + "\\" + TmpKey))
                    DelSubKey = RegKeyMess.Action_Ok           '執行操作成功完成
                Catch ex As Exception
                    DelSubKey = RegKeyMess.Action_Err          '執行操作過程中發生了不明錯誤
                End Try
            End If
        End If
    End Function

#End Region

#Region "  操作註冊表數據  "

    ''' <summary>
    ''' Reads value TmpName from the opened key. All four Read fields are reset first, so only the
    ''' field matching the returned code holds the new value.
    ''' </summary>
    Public Function ReadData(ByVal TmpName As String) As RegKeyMess
        ReadBytes = New Byte(0) {}
        ReadString = ""
        ReadInteger = 0
        ReadObject = New Object()
        If regVersion Is Nothing Then
            '****************不存在根
            ReadData = RegKeyMess.Dont_Have_SubKey         '不存在子路徑
        Else
            Try
                Dim ValueYong As Object
                Dim ValueClass As String
                ValueYong = regVersion.GetValue(TmpName)
                ' TypeName gives the Visual Basic type name: binary values read as Byte(), DWORD
                ' values as Integer, string values as String, and a missing name as Nothing. Other
                ' kinds, such as QWORD (Long) or multi-string (String()), end up in ReadObject as
                ' Is_Object.
                ValueClass = TypeName(ValueYong)
                If ValueClass = "Byte()" Then
                    Dim shijian As Byte()
                    shijian = CType(ValueYong, Byte())
                    ' The assignment right after the ReDim replaces its array, so ReadBytes ends
                    ' up referring to the array GetValue returned.
                    ReDim ReadBytes(UBound(shijian))
                    ReadBytes = shijian
                    ReadData = RegKeyMess.Is_Byte       '該註冊表數據是一個Byte數組
                ElseIf ValueClass = "Integer" Then
                    ReadInteger = CInt(ValueYong)
                    ReadData = RegKeyMess.Is_Integer       '該註冊表數據是一個Integer
                ElseIf ValueClass = "String" Then
                    ReadString = CType(ValueYong, String)
                    ReadData = RegKeyMess.Is_String        '該註冊表數據是一個String
                ElseIf ValueClass = "Nothing" Then
                    ReadData = RegKeyMess.Dont_Have_DataName    '不存在數據名稱
                Else
                    ReadObject = ValueYong
                    ReadData = RegKeyMess.Is_Object        '該註冊表數據為其他類型
                End If
            Catch ex As Exception
                ReadData = RegKeyMess.Action_Err       '執行操作過程中發生了不明錯誤
            End Try
        End If
    End Function

    ''' <summary>
    ''' SetValue picks the registry kind from the value's .NET type, so a value must be written as
    ''' an Integer for ReadData to return Is_Integer.
    ''' </summary>
    Public Function WriteData(ByVal TmpName As String, ByVal TmpValue As Object) As RegKeyMess
        If regVersion Is Nothing Then
            '****************不存在根
            WriteData = RegKeyMess.Dont_Have_SubKey           '不存在子路徑
        Else
            Try
                regVersion.SetValue(TmpName, TmpValue)
                WriteData = RegKeyMess.Action_Ok              '執行操作成功完成
            Catch ex As Exception
                WriteData = RegKeyMess.Action_Err             '執行操作過程中發生了不明錯誤
            End Try
        End If
    End Function

    ''' <summary>
    ''' DeleteValue throws when the name does not exist, and that case is returned as Action_Err.
    ''' </summary>
    Public Function DelData(ByVal TmpName As String) As RegKeyMess
        If regVersion Is Nothing Then
            '****************不存在根
            DelData = RegKeyMess.Dont_Have_SubKey          '不存在子路徑
        Else
            Try
                regVersion.DeleteValue(TmpName)
                DelData = RegKeyMess.Action_Ok                 '執行操作成功完成
            Catch ex As Exception
                DelData = RegKeyMess.Action_Err                '執行操作過程中發生了不明錯誤
            End Try
        End If
    End Function

#End Region

End Class
