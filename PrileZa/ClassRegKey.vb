' Wraps one registry key named by a full path such as "HKEY_CURRENT_USER\Software\App". Setting
' SubKey runs Assay, which picks the hive from the first path segment, keeps the rest as a
' relative path, and tries to open that key writable into regVersion. The add, delete, read and
' write methods then act on regVersion or SubKeyRoot and report their results through RegKeyMess
' codes. ReadData puts its result in one of the public Read fields, chosen by the type of the
' stored value.
Option Explicit On
Imports Microsoft.Win32

Public Class ClassRegKey
#Region "Class Base"
	''' <summary>
	''' Nothing here means the key is not open, which most methods report as Dont_Have_SubKey.
	''' </summary>
	Dim regVersion As RegistryKey

	Public IsHaveRegKey As Boolean = False        '是否有regkey(只读)
	Public IsRegKeyRootOK As Boolean = False      '设定的key是否正确(只读)


	Private _SubKey As String = ""
	Private SubKeyRoot As RegistryKey
	Public ReadBytes() As Byte = New Byte(0) {}
	Public ReadString As String = ""
	Public ReadInteger As Integer = 0
	Public ReadObject As Object = New Object

	''' <summary>
	'''  读取SubKey
	''' </summary>
	''' <value>
	'''  完整的SubKey信息
	''' </value>
	''' <returns>
	'''  返回完整的SubKey信息 例如HKEY_CLASSES_ROOT\\ABC
	''' </returns>
	Public Property SubKey() As String
		Get
			' RegistryKey.ToString gives the hive name, and collapsing doubled backslashes shows a
			' stored "Software\\App" as "HKEY_CURRENT_USER\Software\App".
			Dim Tmpstr As String = SubKeyRoot.ToString & "\\" & _SubKey
			Tmpstr = Tmpstr.Replace("\\", "\")
			Return Tmpstr
		End Get
		Set(ByVal value As String)
			_SubKey = value.Trim
			' A blank value skips Assay, leaving the previously opened key and root in place.
			If _SubKey <> "" Then
				Assay()
			End If
		End Set
	End Property

	Private Sub Assay()
		' Any exception below is swallowed, leaving the fields as they were at the point of
		' failure.
		Try

			Dim TSubkey As String = _SubKey
			Dim i As Integer

			regVersion = Nothing
			SubKeyRoot = Nothing
			IsHaveRegKey = False

			'check for errors
			If TSubkey.Trim = "" Then
				IsRegKeyRootOK = False
				Exit Sub
			End If

			' Leaves exactly one leading backslash and none trailing, so the split puts "" at
			' index 0, the hive at 1 and the path from 2; e.g. "HKEY_CURRENT_USER\Software\App\"
			' gives "", "HKEY_CURRENT_USER", "Software", "App".
			TSubkey = TSubkey.TrimStart("\"c) : TSubkey = "\" & TSubkey : TSubkey = TSubkey.TrimEnd("\"c) : TSubkey = TSubkey.Replace("\\", "\")


			Dim Pth() As String = TSubkey.Split(CType("\", Char))


			Dim Path As String = ""
			' A hive with no path below it is rejected, as is an empty segment anywhere in the
			' path.
			If TSubkey.Trim = "" Or UBound(Pth) < 2 Then
				IsRegKeyRootOK = False
				Exit Sub
			End If

			If Pth(2).Trim = "" Then
				IsRegKeyRootOK = False
				Exit Sub
			End If


			Path = Pth(2).Trim

			For i = 3 To UBound(Pth)
				If Pth(i).Trim = "" Then
					IsRegKeyRootOK = False
					Exit Sub
				End If
				Path = Path & "\\" & Pth(i)
			Next

			' This is set before the hive is checked; an unknown hive name, compared
			' case-insensitively, clears it again and leaves SubKeyRoot Nothing.
			IsRegKeyRootOK = True

			Select Case UCase(Pth(1))
				Case "HKEY_CLASSES_ROOT"
					SubKeyRoot = Registry.ClassesRoot
					_SubKey = Path
				Case "HKEY_CURRENT_CONFIG"
					SubKeyRoot = Registry.CurrentConfig
					_SubKey = Path
				Case "HKEY_CURRENT_USER"
					SubKeyRoot = Registry.CurrentUser
					_SubKey = Path
				Case "HKEY_DYN_DATA"
					SubKeyRoot = Registry.DynData
					_SubKey = Path
				Case "HKEY_LOCAL_MACHINE"
					SubKeyRoot = Registry.LocalMachine
					_SubKey = Path
				Case "HKEY_PERFORMANCE_DATA"
					SubKeyRoot = Registry.PerformanceData
					_SubKey = Path
				Case "HKEY_USERS"
					SubKeyRoot = Registry.Users
					_SubKey = Path
				Case Else
					IsRegKeyRootOK = False
			End Select

			If Not SubKeyRoot Is Nothing Then
				' The key is opened writable so the value and subkey methods can change it; a
				' missing key leaves regVersion Nothing while the hive stays known, which
				' SubKeyStatus reports as Have_MainKey.
				regVersion = SubKeyRoot.OpenSubKey(_SubKey, True)
				If regVersion Is Nothing Then
					IsHaveRegKey = False
					Exit Sub
				Else
					IsHaveRegKey = True
					Exit Sub
				End If
			Else
				Exit Sub
			End If

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Codes 10 to 16 describe what exists, and 101 to 109 give the type found by ReadData.
	''' </summary>
	Public Enum RegKeyMess
		Action_Ok = 0
		Action_Err = 9
		Have_Full_SubKey = 10
		Dont_Have_Main_Key = 11
		Have_MainKey = 12
		Dont_Have_SubKey = 13
		Have_SubKey = 14
		Dont_Have_DataName = 15
		Have_DataName = 16
		Is_String = 101
		Is_Integer = 102
		Is_Byte = 103
		Is_Nothing = 108
		Is_Object = 109
	End Enum

#End Region

#Region "ReadSubKey"
	'返回SUBKEY的状态
	Public ReadOnly Property SubKeyStatus() As RegKeyMess
		Get
			If SubKeyRoot Is Nothing OrElse regVersion Is Nothing Then
				If Not SubKeyRoot Is Nothing Then
					Return RegKeyMess.Have_MainKey
				Else
					Return RegKeyMess.Dont_Have_Main_Key
				End If
			Else
				Return RegKeyMess.Have_Full_SubKey
			End If
		End Get
	End Property
#End Region

#Region "Write RegKey"
	''' <summary>
	'''  增加一个subkey
	''' </summary>
	Public Function AddSubKey() As RegKeyMess
		If regVersion Is Nothing Then
			If Not SubKeyRoot Is Nothing Then
				Try
					SubKeyRoot.CreateSubKey(_SubKey)
					' The key is reopened writable after creation, so later calls on this instance
					' work without setting SubKey again.
					regVersion = SubKeyRoot.OpenSubKey(_SubKey, True)
					Return RegKeyMess.Action_Ok
				Catch ex As Exception
					Return RegKeyMess.Action_Err
				End Try
			Else
				Return RegKeyMess.Dont_Have_Main_Key
			End If
		Else
			Return RegKeyMess.Have_SubKey
		End If
	End Function
	Public Function AddSubKey(ByVal TmpKey As String) As RegKeyMess
		If regVersion Is Nothing Then
			Return RegKeyMess.Dont_Have_SubKey
		Else
			' Unlike the parameterless overload, this one does not catch exceptions from
			' CreateSubKey.
			SubKeyRoot.CreateSubKey(_SubKey & "\\" & TmpKey)
			Return RegKeyMess.Action_Ok
		End If
	End Function
#End Region

#Region "Del SubKey"
	Public Function DelSubKey() As RegKeyMess
		If regVersion Is Nothing Then
			Return RegKeyMess.Dont_Have_SubKey
		Else
			Try
				' This removes the key and all its children; SubKeyRoot and the path remain, so
				' AddSubKey() can recreate it.
				SubKeyRoot.DeleteSubKeyTree(_SubKey)
				regVersion = Nothing
				Return RegKeyMess.Action_Ok
			Catch ex As Exception
				Return RegKeyMess.Action_Err
			End Try
		End If
	End Function
	Public Function DelSubKey(ByVal TmpKey As String) As RegKeyMess
		Dim TRegKey As RegistryKey

		If regVersion Is Nothing Then
			Return RegKeyMess.Dont_Have_SubKey
		Else
			' The child is opened read-only just to test that it exists before its tree is
			' deleted.
			TRegKey = SubKeyRoot.OpenSubKey(_SubKey & "\\" & TmpKey)
			If TRegKey Is Nothing Then
				Return RegKeyMess.Dont_Have_SubKey
			Else
				Try
					SubKeyRoot.DeleteSubKeyTree(_SubKey & "\\" & TmpKey)
					Return RegKeyMess.Action_Ok
				Catch ex As Exception
					Return RegKeyMess.Action_Err
				End Try
			End If
		End If
	End Function
#End Region

#Region "Read and write and delete Data"
	''' <summary>
	''' 读取一个data
	''' </summary>
	Public Function ReadData(ByVal TmpName As String) As RegKeyMess              '例如SoundName = Form1\NEWSOUND 
		' Outputs are reset first, so a failed read or a value of another type never leaves an
		' earlier value in them; CInt(Nothing) gives 0.
		ReadBytes = New Byte(0) {}
		ReadString = ""
		ReadInteger = CInt(Nothing)
		ReadObject = New Object
		Dim Tmpobj As Object
		If regVersion Is Nothing Then
			Return RegKeyMess.Dont_Have_SubKey
		Else
			Try
				Tmpobj = regVersion.GetValue(TmpName)
				' TypeName reflects what GetValue returns: binary data arrives as Byte(), a DWORD
				' as Integer, string kinds as String and a missing name as Nothing; other kinds,
				' such as multi-string, go to ReadObject.
				Dim Tstr As String = TypeName(Tmpobj)
				If Tstr = "Byte()" Then
					Dim TmpBytes() As Byte = CType(Tmpobj, Byte())
					ReDim ReadBytes(UBound(TmpBytes))
					ReadBytes = TmpBytes
					Return RegKeyMess.Is_Byte
				ElseIf Tstr = "Integer" Then
					ReadInteger = CInt(Tmpobj)
					Return RegKeyMess.Is_Integer
				ElseIf Tstr = "String" Then
					ReadString = CStr(Tmpobj)
					Return RegKeyMess.Is_String
				ElseIf Tstr = "Nothing" Then
					Return RegKeyMess.Dont_Have_DataName
				Else
					ReadObject = Tmpobj
					Return RegKeyMess.Is_Object
				End If
			Catch ex As Exception
				Return RegKeyMess.Action_Err
			End Try
		End If
	End Function
	Public Function WriteData(ByVal TmpName As String, ByVal TmpValue As Object) As RegKeyMess
		If regVersion Is Nothing Then
			Return RegKeyMess.Dont_Have_SubKey
		Else
			Try
				' SetValue infers the registry kind from the runtime type of TmpValue, e.g. an
				' Integer is stored as a DWORD and a String as a string value.
				regVersion.SetValue(TmpName, TmpValue)
				Return RegKeyMess.Action_Ok
			Catch ex As Exception
				Return RegKeyMess.Action_Err
			End Try
		End If
	End Function
	Public Function DelData(ByVal TmpName As String) As RegKeyMess
		If regVersion Is Nothing Then
			Return RegKeyMess.Dont_Have_SubKey
		Else
			Try
				' Deleting a name that does not exist throws, so that case is reported as
				' Action_Err rather than Dont_Have_DataName.
				regVersion.DeleteValue(TmpName)
				Return RegKeyMess.Action_Ok
			Catch ex As Exception
				Return RegKeyMess.Action_Err
			End Try
		End If
	End Function

#End Region
End Class
