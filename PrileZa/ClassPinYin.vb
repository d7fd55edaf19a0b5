' Converts text into romanized and phonetic forms by looking up each character in three tables
' loaded from files. The constructor sets the three path properties, and each setter reads its
' file and fills one table and its flag. Assigning Text clears six result fields and then takes
' one of two paths: English text is split into words, and any other text is looked up character by
' character. The Get properties return those fields, and reassign Text first when given an
' argument. All results live in shared instance fields, so each new text overwrites what an
' earlier one produced.
Option Explicit On
Option Strict On

Public Class ClassPinYin
	''' <summary>
	''' Replacement letters for Tw2PinYin: a character with code &amp;H3105 plus n becomes entry n,
	''' so the 37 entries cover codes &amp;H3105 through &amp;H3129.
	''' </summary>
	Private PinYin2TwTable() As Char = {"B"c, "P"c, "M"c, "F"c, "D"c, "T"c, "N"c, "L"c, "G"c, "K"c, "H"c, "J"c, "Q"c, "X"c, "Z"c, "C"c, "S"c, "R"c, "Z"c, "C"c, "S"c, "A"c, "O"c, "E"c, "E"c, "A"c, "E"c, "A"c, "O"c, "A"c, "E"c, "A"c, "E"c, "E"c, "Y"c, "W"c, "Y"c}

	''' <summary>
	''' When False, a trailing tone mark is removed from each looked-up entry before it is appended.
	''' </summary>
	Public IsHaveTone As Boolean = False
	Private PinYinTone() As String = {"1", "2", "3", "4", "5"}
	Private TwPinYinTone() As String = {"ˉ"c, "ˊ"c, "ˇ"c, "ˋ"c, "˙"c}
	''' <summary>
	''' When True, a character with no table entry is copied unchanged into both the full and quick
	''' results; when False it is dropped from them.
	''' </summary>
	Public IsAddDontHavePinYinStr As Boolean = False
	''' <summary>
	'''  檢查是否有大陸拼音表
	''' </summary>
	'''<remark>
	''' IsHavePinyin是否有檔,每個字是否單一音(TRUE=單一字,FALSE=同部首或多音)
	'''</remark>
	'''<member>
	''' True=有拼音資料檔且載入成功
	''' False=沒拼音資料檔或沒成功
	'''</member>
	Public IsHavePinyin As Boolean = False
	''' <summary>
	''' 大陸拼音全表
	''' </summary>
	Public PinYinFullTable() As String = New String() {}

	''' <summary>
	'''  檢查是否有台灣拼音表
	''' </summary>
	Public IsHavePinyinTw As Boolean = False
	''' <summary>
	'''  台灣拼音
	''' </summary>
	Public PinYinTwFullTable() As String = New String() {}

	''' <summary>
	'''  是否有日文拼音表
	''' </summary>
	Public IsHavePinyinJp As Boolean = False
	''' <summary>
	'''  日文拼音
	''' </summary>
	Public PinYinJpFullTable As String = ""

	''' <summary>
	''' 判断文字的各种类型
	''' </summary>
	''' <remarks>详情请看ClassStringType类 </remarks>
	Public StringType As New ClassStringType

#Region "serialize"

	''' <summary>
	''' Each assignment goes through a property setter that loads the file at once, so all three
	''' tables are ready when construction ends; a missing file leaves that table empty and its flag
	''' False.
	''' </summary>
	Public Sub New()
		PinYinFullPath = ModuleBase.App.Relation & "PinyinFull.txt"
		PinYinTwFullPath = ModuleBase.App.Relation & "PinyinTwFull.txt"
		PinYinJpFullPath = ModuleBase.App.Relation & "Pinyinjp.txt"
	End Sub

#End Region

#Region "Tw2PinYin"

	''' <summary>
	''' 台音转大陆拼音
	''' </summary>
	''' <param name="TmpStr">台湾拼音</param>
	''' <returns>大陆拼音</returns>
	''' <remarks></remarks>
	Public Function Tw2PinYin(ByVal TmpStr As String) As String
		' A code in range is replaced by the table letter at its offset, e.g. &H3107 minus &H3105
		' gives index 2, "M"; any other character is copied unchanged.
		Tw2PinYin = ""
		If TmpStr = "" Then Exit Function
		Dim Tarray() As Char
		Tarray = TmpStr.ToCharArray
		Dim i As Integer
		Dim j As Integer
		For i = 0 To TmpStr.Length - 1
			j = AscW(Tarray(i))
			If j >= &H3105 And j <= &H3129 Then
				j -= &H3105
				Tw2PinYin &= PinYin2TwTable(j)
			Else
				Tw2PinYin &= Tarray(i)
			End If
		Next
	End Function


#End Region

#Region "PinYinFullPath"
	Private _PinyinFullPath As String
	''' <summary>
	'''  全拼路径
	''' </summary>
	''' <value>
	'''  全拼路径
	''' </value>
	'''  
	Public Property PinYinFullPath() As String
		Get
			Return _PinyinFullPath
		End Get
		Set(ByVal value As String)
			' A missing file empties the table but keeps the previously stored path, so the getter
			' can return a path whose table is not loaded.
			If IO.File.Exists(value) Then
				_PinyinFullPath = value
			Else
				ReDim PinYinFullTable(-1)
				IsHavePinyin = False
				Exit Property
			End If

			' The file is read as UTF-16 and split on commas; GetChPinYin indexes the result by
			' character code, so entry k holds the reading for code k and an empty entry means no
			' reading.
			Dim sr As New IO.StreamReader(value, System.Text.Encoding.Unicode)
			Dim TmpStr As String = sr.ReadToEnd
			sr.Close()

			TmpStr = TmpStr.Trim
			PinYinFullTable = TmpStr.Split(","c)
			IsHavePinyin = True
		End Set
	End Property
	Private _PinyinTwFullPath As String
	''' <summary>
	'''  台拼全路径
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	Public Property PinYinTwFullPath() As String
		Get
			Return _PinyinTwFullPath
		End Get
		Set(ByVal TmpPath As String)
			If IO.File.Exists(TmpPath) Then
				_PinyinTwFullPath = TmpPath
			Else
				ReDim PinYinTwFullTable(-1)
				IsHavePinyinTw = False
				Exit Property
			End If

			Dim sr As New IO.StreamReader(TmpPath, System.Text.Encoding.Unicode)
			Dim TmpStr As String = sr.ReadToEnd
			sr.Close()

			TmpStr = TmpStr.Trim
			PinYinTwFullTable = TmpStr.Split(","c)

			IsHavePinyinTw = True
		End Set
	End Property
	Private _PinyinJpFullPath As String
	Public Property PinYinJpFullPath() As String
		Get
			Return _PinyinJpFullPath
		End Get
		Set(ByVal TmpPath As String)
			If IO.File.Exists(TmpPath) Then
				_PinyinJpFullPath = TmpPath
			Else
				PinYinJpFullTable = ""
				IsHavePinyinJp = False
				Exit Property
			End If

			' Unlike the other two tables, this one is kept as one untrimmed string: the single
			' character at position k is the reading for character code k.
			Dim sr As New IO.StreamReader(TmpPath, System.Text.Encoding.Unicode)
			PinYinJpFullTable = sr.ReadToEnd
			sr.Close()
			IsHavePinyinJp = True
		End Set
	End Property


#End Region


#Region "GetPinyin"
	Private _Text As String = ""
	Private _PinyinFull As String = ""               '全拼,例如:我愛你->WoAiNi
	Private _PinYinTwFull As String = ""             '台拼音
	Private _PinYinJpFull As String = ""             '日文假名
	Private _PinyinQuick As String = ""              '简拼
	Private _PinYinTwQuick As String = ""            '台拼简拼
	Private _PinYinJpQuick As String = ""            '日文简拼

	Public Property Text() As String      '传入一个ST或是EN字符串,将自动生成拼音
		Get
			Return _Text
		End Get
		Set(ByVal Value As String)
			' Results are cleared before the empty check, so after assigning "" every Get property
			' returns "".
			EraseAllPinyin()
			_Text = Value

			If _Text = "" Then Exit Property
			StringType.Text = _Text
			Dim TmpType As ClassStringType.MyStringType = StringType.StrType
			If TmpType = ClassStringType.MyStringType.StrIsEn Then
				GetEnPinYin(_Text)
			Else
				GetChPinYin(_Text)
			End If
		End Set
	End Property

	'得到汉字的全拼
	Public ReadOnly Property GetPinyinFull(Optional ByVal TmpStr As String = "") As String
		Get
			' An empty argument does not recompute anything, so these getters then return what the
			' last non-empty Text produced.
			If TmpStr <> "" Then Text = TmpStr
			Return _PinyinFull
		End Get
	End Property
	'得到汉字台拼全拼()
	Public ReadOnly Property GetPinyinTwFull(Optional ByVal TmpStr As String = "") As String
		Get
			If TmpStr <> "" Then Text = TmpStr
			Return _PinYinTwFull
		End Get
	End Property
	Public ReadOnly Property GetPinyinJpFull(Optional ByVal TmpStr As String = "") As String
		Get
			If TmpStr <> "" Then Text = TmpStr
			Return _PinYinJpFull
		End Get
	End Property
	'得到汉字的简拼
	Public ReadOnly Property GetPinyinQuick(Optional ByVal TmpStr As String = "") As String
		Get
			If TmpStr <> "" Then Text = TmpStr
			Return _PinyinQuick
		End Get
	End Property
	'得到汉字台拼简拼()
	Public ReadOnly Property GetPinyinTwQuick(Optional ByVal TmpStr As String = "") As String
		Get
			If TmpStr <> "" Then Text = TmpStr
			Return _PinYinTwQuick
		End Get
	End Property
	Public ReadOnly Property GetPinyinJpQuick(Optional ByVal TmpStr As String = "") As String
		Get
			If TmpStr <> "" Then Text = TmpStr
			Return _PinYinJpQuick
		End Get
	End Property

	'清空所有字符串
	Private Sub EraseAllPinyin()
		_PinyinFull = ""               '全拼
		_PinYinTwFull = ""             '台拼音
		_PinYinJpFull = ""             '日文假名
		_PinyinQuick = ""              '简拼
		_PinYinTwQuick = ""            '台拼简拼
		_PinYinJpQuick = ""            '日文简拼
	End Sub

	'得到全拼和简拼
	Private Sub GetEnPinYin(ByVal TmpStr As String)
		Dim Tstr(5) As String, TStr1 As String = ""

		For i As Integer = 0 To 5
			Tstr(i) = ""
		Next

		' If symbol removal leaves "GOOD DAY" intact, the full forms become "GOODDAY" and the
		' quick forms "GD".
		TmpStr = TmpStr.Replace("'", "")
		TStr1 = StringType.EraseSymBol(TmpStr.Trim).Trim.ToUpper
		If TStr1 = "" Then Exit Sub
		Dim TStrArray() As String
		Dim TmpStr1 As String = TStr1.Replace(" ", "")
		Dim TmpStr2 As String = TStr1.Replace(" ", "")
		Dim TmpStr3 As String = TStr1.Replace(" ", "")           '第三组是日文假名用的
		Dim i0, i1 As Integer
		Dim TmpStr4 As String = ""
		Dim TmpStr5 As String = ""
		Dim TmpStr6 As String = ""
		Dim TJp1 As String = ""
		' Quick forms take the first letter of each space-separated word; the three quick forms
		' are identical to one another, as are the three full forms.
		TStrArray = TStr1.Split(CChar(" "))
		i0 = TStrArray.Length - 1
		For i1 = 0 To i0
			TJp1 = TStrArray(i1).Substring(0, 1)
			TmpStr4 &= TJp1
			TmpStr5 &= TJp1
			TmpStr6 &= TJp1
		Next
		_PinyinQuick = TmpStr4
		_PinyinFull = TmpStr1
		_PinYinTwQuick = TmpStr5
		_PinYinTwFull = TmpStr2
		_PinYinJpQuick = TmpStr6
		_PinYinJpFull = TmpStr3
	End Sub
	' 以下是得到中文的拼音 
	Private Sub GetChPinYin(ByVal TmpStr As String)
		Dim Tstr(4 - 1) As String
		For i As Integer = 0 To 3
			Tstr(i) = ""
		Next
		Dim i0 As Integer
		Dim tTmp As String
		Dim Tmpstr1 As String
		Dim Tmpstr2 As String
		Dim Tmpstr3 As String
		Dim Tmpstr4 As String
		Dim Tmpstr5 As String
		Dim Tmpstr6 As String

		TmpStr = TmpStr.Trim
		If TmpStr <> "" Then
			Tmpstr1 = ""
			Tmpstr2 = ""
			Tmpstr3 = ""
			Tmpstr4 = ""
			Tmpstr5 = ""
			Tmpstr6 = ""

			For i0 = 0 To TmpStr.Length - 1
				' Each UTF-16 code unit is handled separately, and whitespace trims to "" and is
				' skipped even when IsAddDontHavePinYinStr is True.
				tTmp = TmpStr.Substring(i0, 1).Trim
				If tTmp <> "" Then
					' The code unit indexes all three tables directly. A code past the end of
					' a table, or an empty table, counts as having no entry.
					Dim Tint As Integer = AscW(tTmp)
					Dim Ttmp1 As String = ""
					If Tint < PinYinFullTable.Length Then Ttmp1 = PinYinFullTable(Tint).Trim
					If Ttmp1 <> "" Then
						' Length > 1 keeps a one-character entry whole even if it is a tone digit;
						' e.g. "WO3" becomes "WO" while "3" stays.
						If IsHaveTone = False AndAlso Ttmp1.Length > 1 AndAlso Array.IndexOf(PinYinTone, Right(Ttmp1, 1)) > -1 Then
							Ttmp1 = Ttmp1.Substring(0, Ttmp1.Length - 1)
						End If
						Tmpstr1 &= Ttmp1
						' The quick form takes the first character of the entry after any tone
						' removal.
						Tmpstr4 &= Ttmp1.Substring(0, 1)
					Else
						If IsAddDontHavePinYinStr = True Then
							Tmpstr1 &= tTmp
							Tmpstr4 &= tTmp
						End If
					End If
					Dim Ttmp2 As String = ""
					If Tint < PinYinTwFullTable.Length Then Ttmp2 = PinYinTwFullTable(Tint).Trim
					If Ttmp2 <> "" Then
						If IsHaveTone = False AndAlso Ttmp2.Length > 1 AndAlso Array.IndexOf(TwPinYinTone, Right(Ttmp2, 1)) > -1 Then
							Ttmp2 = Ttmp2.Substring(0, Ttmp2.Length - 1)
						End If
						Tmpstr2 &= Ttmp2
						Tmpstr5 &= Ttmp2.Substring(0, 1)
					Else
						If IsAddDontHavePinYinStr = True Then
							Tmpstr2 &= tTmp
							Tmpstr5 &= tTmp
						End If
					End If
					Dim Jp As String = ""
					' Japanese entries are single characters, so the same character is added to
					' both the full and quick results.
					If Tint < PinYinJpFullTable.Length Then Jp = PinYinJpFullTable.Substring(Tint, 1).Trim
					If Jp <> "" Then
						Tmpstr3 &= Jp
						Tmpstr6 &= Jp
					Else
						If IsAddDontHavePinYinStr = True Then
							Tmpstr3 &= tTmp
							Tmpstr6 &= tTmp
						End If
					End If
				End If
			Next
			' Fields are assigned only after the loop and only for non-blank text; otherwise they
			' keep the "" set by EraseAllPinyin.
			_PinyinQuick = Tmpstr4
			_PinyinFull = Tmpstr1
			_PinYinTwQuick = Tmpstr5
			_PinYinTwFull = Tmpstr2
			_PinYinJpQuick = Tmpstr6
			_PinYinJpFull = Tmpstr3
		End If
	End Sub
#End Region
End Class
