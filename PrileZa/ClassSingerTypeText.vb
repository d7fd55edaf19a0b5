''' <summary>
''' Keeps a table of singer names mapped to one-letter codes (M, F, C, X) and answers which code a
''' name or an "&amp;"-joined list of names has. The constructor first builds lookup arrays from the
''' SingerType enum. It then loads "NAME = CODE" lines from a table file, or, if that yields
''' nothing, from two parallel one-entry-per-line files. LoadSingerTable appends entries from
''' further table files, the lookup functions read the loaded table, and SaveSinger sorts it and
''' writes it back to whichever files the constructor found. SingerName and SingerGender are
''' parallel arrays: the same index always refers to the same singer, and names are stored
''' upper-cased, so each lookup upper-cases its input first.
''' </summary>
Public Class ClassSingerTypeText
	Public SingerNameFilePath As String = ""
	Public SingerGenderFilePath As String = ""
	Public SingerTableFilePath As String = ""

	''' <summary>
	''' These four arrays are filled in step from the enum, so index i describes the i-th enum value
	''' everywhere.
	''' </summary>
	Public SingerTypeName() As String
	Public SingerTypeId() As Integer
	Public SingerTypeType() As SingerType
	Public SingerTypeValue() As String

	Public Count As Integer = 0
	Public SingerName() As String = {}
	Public SingerGender() As String = {}

	Public Enum SingerType
		MaleSinger = 0
		FemaleSinger = 1
		ChoirSinger = 2
		NoTypeSinger = 3
	End Enum

	Sub New()
		Dim Max As Integer = 0
		Dim SingerTypeArray = System.Enum.GetValues(GetType(SingerType))
		Dim I As Integer = 0

		ReDim SingerTypeName(SingerTypeArray.Length - 1)
		ReDim SingerTypeId(SingerTypeArray.Length - 1)
		ReDim SingerTypeType(SingerTypeArray.Length - 1)
		ReDim SingerTypeValue(SingerTypeArray.Length - 1)

		' GetValues returns the members sorted by value, so index equals the enum value and
		' SingerTypeValue becomes M, F, C, X.
		For I = 0 To SingerTypeArray.Length - 1
			SingerTypeName(I) = SingerTypeArray(I).ToString.Trim.ToUpper
			SingerTypeId(I) = SingerTypeArray(I)
			SingerTypeType(I) = SingerTypeArray(I)
			SingerTypeValue(I) = SingerTypeToValue(SingerTypeType(I))
		Next

		Count = 0

		If System.IO.File.Exists(App.Relation + "SingerTable.txt") = True Then
			SingerTableFilePath = App.Relation + "SingerTable.txt"
			Dim Reader = New System.IO.StreamReader(SingerTableFilePath, System.Text.Encoding.Unicode)
			' The whole file is read as UTF-16, upper-cased and split on CRLF, so names compare
			' case-insensitively later.
			Dim TmpStr As String = Reader.ReadToEnd.Trim.ToUpper
			Reader.Close()
			Dim TmpAry() As String = Split(TmpStr, vbCrLf)
			Dim K As Integer = 0

			Max = TmpAry.Length - 1
			Count = 0
			' The line count is only an upper bound; the arrays are shrunk to Count once parsing
			' ends.
			ReDim SingerName(Max)
			ReDim SingerGender(Max)

			For I = 0 To Max
				TmpAry(I) = TmpAry(I).Trim
				' Text after a second "=" is ignored. Lines with no "=", an empty name, a leading
				' "/" or an empty code are skipped.
				Dim TmpAry2() As String = TmpAry(I).Split("=")
				TmpAry2(0) = TmpAry2(0).Trim

				If TmpAry2(0) <> "" AndAlso TmpAry2.Length > 1 Then
					If TmpAry2(0).Substring(0, 1) <> "/" Then
						TmpAry2(1) = TmpAry2(1).Trim

						If TmpAry2(1) <> "" Then
							' For a repeated name, the first code is kept unless it is "X". For
							' example, "A=X" then "A=F" gives F, while "A=M" then "A=F" keeps M.
							K = Array.IndexOf(Of String)(SingerName, TmpAry2(0))

							If K > -1 Then
								If SingerGender(K) <> TmpAry2(1) AndAlso SingerGender(K) = "X" Then
									SingerGender(K) = TmpAry2(1)
								End If
							Else
								SingerName(Count) = TmpAry2(0)
								SingerGender(Count) = TmpAry2(1)
								Count += 1
							End If
						End If
					End If
				End If
			Next

			If Count > 0 Then
				ReDim Preserve SingerName(Count - 1)
				ReDim Preserve SingerGender(Count - 1)
			Else
				' A zero-length result leaves Count at 0, which lets the two-file fallback below
				' run.
				ReDim SingerName(-1)
				ReDim SingerGender(-1)
			End If
		End If

		' The two-file format is used only when the table gave no entries and both files exist,
		' and only then are its paths recorded for SaveSinger.
		If Count < 1 AndAlso System.IO.File.Exists(App.Relation + "SingerName.txt") AndAlso System.IO.File.Exists(App.Relation + "SingerGender.txt") Then
			SingerNameFilePath = App.Relation + "SingerName.txt"
			SingerGenderFilePath = App.Relation + "SingerGender.txt"
			Dim Reader = New System.IO.StreamReader(App.Relation + "SingerName.txt", System.Text.Encoding.Unicode)
			Dim TmpStr As String = Reader.ReadToEnd.Trim.ToUpper
			SingerName = Split(TmpStr, vbCrLf)
			Reader.Close()
			Reader = New System.IO.StreamReader(App.Relation + "SingerGender.txt", System.Text.Encoding.Unicode)
			TmpStr = Reader.ReadToEnd.Trim.ToUpper
			SingerGender = Split(TmpStr, vbCrLf)
			Reader.Close()

			' Missing codes are padded with "X". With 5 names and 3 codes, indices 3 and 4 become
			' "X".
			If SingerGender.Length < SingerName.Length Then
				Max = SingerGender.Length
				ReDim Preserve SingerGender(SingerName.Length - 1)

				For I = Max To SingerName.Length - 1
					SingerGender(I) = SingerTypeToValue(SingerType.NoTypeSinger)
				Next
			End If
		End If

		' Count ends as the number of loaded names, or 0 if no file was found.
		Count = SingerName.Length
	End Sub

	''' <summary>
	''' Files of one byte or less are ignored. A known name can only upgrade an "X" code, while new
	''' names are deduplicated within the file by the same rule and then appended.
	''' </summary>
	Public Sub LoadSingerTable(ByVal TmpPath As String)
		Dim Fi = New System.IO.FileInfo(TmpPath)

		If Fi.Exists = True Then
			If Fi.Length > 1 Then
				Dim Reader = New System.IO.StreamReader(TmpPath, System.Text.Encoding.Unicode)
				Dim TmpStr As String = Reader.ReadToEnd.Trim.ToUpper
				Reader.Close()
				Dim TmpAry() As String = Split(TmpStr, vbCrLf)
				Dim Max As Integer = TmpAry.Length - 1
				Dim I As Integer = 0
				Dim J As Integer = 0
				Dim K As Integer = 0
				Dim SingerNameTmp() As String = {}
				Dim SingerGenderTmp() As String = {}

				ReDim SingerNameTmp(Max)
				ReDim SingerGenderTmp(Max)

				For I = 0 To Max
					TmpAry(I) = TmpAry(I).Trim
					Dim TmpAry2() As String = TmpAry(I).Split("=")
					TmpAry2(0) = TmpAry2(0).Trim

					If TmpAry2(0) <> "" AndAlso TmpAry2.Length > 1 Then
						If TmpAry2(0).Substring(0, 1) <> "/" Then
							TmpAry2(1) = TmpAry2(1).Trim

							If TmpAry2(1) <> "" Then
								K = Array.IndexOf(Of String)(SingerName, TmpAry2(0))

								If K > -1 Then
									If SingerGender(K) <> TmpAry2(1) AndAlso SingerGender(K) = "X" Then
										SingerGender(K) = TmpAry2(1)
									End If
								Else
									' The search is limited to the J slots filled so far.
									Dim L As Integer = Array.IndexOf(Of String)(SingerNameTmp, TmpAry2(0), 0, J)

									If L > -1 Then
										If SingerGenderTmp(L) <> TmpAry2(1) AndAlso SingerGenderTmp(L) = "X" Then
											SingerGenderTmp(L) = TmpAry2(1)
										End If
									Else
										SingerNameTmp(J) = TmpAry2(0)
										SingerGenderTmp(J) = TmpAry2(1)
										J += 1
									End If
								End If
							End If
						End If
					End If
				Next

				If J > 0 Then
					Max = J - 1
					' Count restarts at the current length and is advanced past each appended
					' entry, ending at the new total.
					Count = SingerName.Length

					ReDim Preserve SingerName(Count + J - 1)
					ReDim Preserve SingerGender(Count + J - 1)

					For I = 0 To Max
						SingerName(Count) = SingerNameTmp(I)
						SingerGender(Count) = SingerGenderTmp(I)
						Count += 1
					Next
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Any value not matched below yields "M".
	''' </summary>
	Public Function SingerTypeToValue(ByVal TmpType As SingerType) As String
		Dim TmpStr As String = "M"

		Select Case TmpType
			Case SingerType.MaleSinger
				TmpStr = "M"

			Case SingerType.FemaleSinger
				TmpStr = "F"

			Case SingerType.ChoirSinger
				TmpStr = "C"

			Case SingerType.NoTypeSinger
				TmpStr = "X"
		End Select

		Return TmpStr
	End Function

	''' <summary>
	''' Returns the enum position of a code, so "f" gives 1; an empty or unknown code gives -1.
	''' </summary>
	Public Function SingerGenderValueToIndex(ByVal TmpValue As String) As Integer
		Dim ReturnIndex As Integer = -1
		TmpValue = TmpValue.Trim.ToUpper

		If TmpValue <> "" Then
			ReturnIndex = Array.IndexOf(Of String)(SingerTypeValue, TmpValue)
		End If

		Return ReturnIndex
	End Function

	''' <summary>
	''' An out-of-range index gives an empty string.
	''' </summary>
	Public Function SingerGenderIndexToValue(ByVal TmpIndex As Integer) As String
		Dim TmpStr As String = ""

		If TmpIndex >= 0 AndAlso TmpIndex < SingerTypeValue.Length Then
			TmpStr = SingerTypeValue(TmpIndex)
		End If

		Return TmpStr
	End Function

	''' <summary>
	''' An empty name gives "", and an unknown name gives "X".
	''' </summary>
	Public Function GetSingerGender(ByVal TmpStr As String) As String
		Dim TmpIndex As Integer = 0
		Dim RetStr As String = ""

		TmpStr = TmpStr.Trim.ToUpper

		If TmpStr <> "" Then
			TmpIndex = Array.IndexOf(Of String)(SingerName, TmpStr)

			If TmpIndex < 0 Then
				RetStr = Me.SingerTypeToValue(SingerType.NoTypeSinger)
			Else
				RetStr = SingerGender(TmpIndex)
			End If
		End If

		Return RetStr
	End Function

	Public Function GetSingersStrGender(ByVal TmpStr As String) As String
		Dim TmpIndex As Integer = 0
		Dim RetStr As String = ""

		TmpStr = TmpStr.Trim

		If TmpStr <> "" Then
			' Without "&" this behaves like GetSingerGender.
			If TmpStr.IndexOf("&") < 0 Then
				TmpIndex = Array.IndexOf(Of String)(SingerName, TmpStr.ToUpper)

				If TmpIndex < 0 Then
					RetStr = Me.SingerTypeToValue(SingerType.NoTypeSinger)
				Else
					RetStr = SingerGender(TmpIndex)
				End If
			Else
				Dim TmpAry() As String = TmpStr.Split("&")
				Dim I As Integer = 0
				Dim Max As Object = TmpAry.Length - 1
				Dim TmpStr2 As String = ""

				' Each distinct code is collected once, in order of appearance. Unknown names are
				' skipped here rather than counted as "X".
				For I = 0 To Max
					If TmpAry(I).Trim <> "" Then
						TmpIndex = Array.IndexOf(Of String)(SingerName, TmpAry(I).Trim.ToUpper)

						If TmpIndex > -1 Then
							If TmpStr2.IndexOf(SingerGender(TmpIndex)) = -1 Then
								TmpStr2 &= SingerGender(TmpIndex)
							End If
						End If
					End If
				Next

				' If M and F both appear, the result is "C"; otherwise it is the first collected
				' code. For example, M and X give "M", and all-unknown names give "".
				If TmpStr2.Length >= 2 Then
					If TmpStr2.IndexOf("M") >= 0 AndAlso TmpStr2.IndexOf("F") >= 0 Then
						RetStr = "C"
					Else
						RetStr = TmpStr2.Substring(0, 1)
					End If
				Else
					RetStr = TmpStr2
				End If
			End If
		End If

		Return RetStr
	End Function

	Public Sub SaveSinger()
		Dim I As Integer
		Dim Writer As System.IO.StreamWriter
		Dim TmpText As New System.Text.StringBuilder("")
		Dim TmpText2 As New System.Text.StringBuilder("")
		Dim TmpText3 As New System.Text.StringBuilder("")
		Dim Max As Integer = SingerName.Length - 1

		' Sorting the names as keys moves each gender with its name, so the pairs stay aligned.
		Array.Sort(Of String, String)(SingerName, SingerGender)

		For I = 0 To Max
			' Blank names are dropped. The trailing CRLF is removed by the Trim applied when
			' writing.
			If SingerName(I).Trim <> "" Then
				TmpText.Append(SingerName(I).Trim & vbCrLf)
				TmpText2.Append(SingerGender(I).Trim & vbCrLf)
				TmpText3.Append(SingerName(I).Trim + " = " + SingerGender(I).Trim & vbCrLf)
			End If
		Next

		' Each format is written back only to the files the constructor read, using the same
		' UTF-16 encoding.
		If SingerNameFilePath <> "" Then
			Writer = New System.IO.StreamWriter(SingerNameFilePath, False, System.Text.Encoding.Unicode)
			Writer.Write(TmpText.ToString.Trim)
			Writer.Close()

			Writer = New System.IO.StreamWriter(SingerGenderFilePath, False, System.Text.Encoding.Unicode)
			Writer.Write(TmpText2.ToString.Trim)
			Writer.Close()
		End If

		If SingerTableFilePath <> "" Then
			Writer = New System.IO.StreamWriter(SingerTableFilePath, False, System.Text.Encoding.Unicode)
			Writer.Write(TmpText3.ToString.Trim)
			Writer.Close()
		End If
	End Sub
End Class
