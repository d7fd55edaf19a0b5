Imports System.Management
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
''' <summary>
''' Holds one license record in public fields and converts it to and from a fixed 1934-byte block.
''' Each text slot is obscured and checksummed by Text2EncByte. ReadLicenseFile, LoadLicenseFileList
''' and CheckLicense all load into these same fields, so after any of them the fields describe the
''' last file read.
''' </summary>
Public Class ClassEvmeTorLicenseTools
    Public Version As String = "V 1.00"
    Public Text As String = ""
    ''' <summary>
    ''' Each ByteLen constant is a slot width in the record. Text slots spend their last 4 bytes on
    ''' a checksum, so a 512-byte slot holds (512-4)/2 = 254 UTF-16 code units and a 50-byte slot
    ''' holds 23.
    ''' </summary>
    Private Const TextByteLen = 512
    Public Text2 As String = ""
    Private Const Text2ByteLen = 512
    ''' <summary>
    ''' Stored as lowercase hex text, so negative values round-trip through their two's-complement
    ''' form; for example -1 is written as "ffffffff".
    ''' </summary>
    Public EncCode As Integer = 0
    Private Const EncCodeByteLen = 50
    Public OldEncCode As Integer = 0
    Private Const OldEncCodeByteLen = 50

    Public IsCanEnc As Boolean = False
    Private Const IsCanEncByteLen = 1
    Public IsChangeEnc As Boolean = False
    Private Const IsChangeEncByteLen = 1

    Public IsSupperMp3G As Boolean = False
    Private Const IsSupperMp3GByteLen = 1

    Public IsSetProtect As Boolean = False
    Private Const IsSetProtectByteLen = 1
    Public IsEditSongPaperStyle As Boolean = False
    ''' <summary>
    ''' Only the first byte of this 96-byte slot carries the flag; the other 95 stay zero as padding
    ''' before Password.
    ''' </summary>
    Private Const IsEditSongPaperStyleByteLen = 96

    Public Password As String = ""
    Private Const PasswordByteLen = 50
    Public BeginDate As Date = Date.Now
    ''' <summary>
    ''' Dates are written as yyyy-MM-dd, exactly 10 characters, which is the most a 24-byte slot can
    ''' hold after its checksum.
    ''' </summary>
    Private Const BeginDateByteLen = 24
    Public EndDate As Date = Date.Now
    Private Const EndDateByteLen = 24
    Public DefPinyin As String = ""
    Private Const DefPinyinByteLen = 50
    Public Note As String = ""
    Private Const NoteByteLen = 512
    Public NoteInt As Integer = 0 '2020.02.17 日 
    Private Const NoteIntByteLen = 50

    Public LicenseFilePath As String = ""
    ''' <summary>
    ''' Set from Bytes2License when the file gave at least Length bytes. It does not mean the
    ''' checksums passed, since a failed slot simply decodes to an empty string.
    ''' </summary>
    Private IsLicenseFile As Boolean = False
    Public IsLicenseOK As Boolean = False
    Public IsPassError As Boolean = False
    Public Extension As String = ".License"
    ''' <summary>
    ''' Must equal the sum of all slot widths in write order: 512+512+50+50, then four 1-byte flags
    ''' plus the 96-byte slot, then 50+24+24+50+512+50, giving 1934.
    ''' </summary>
    Private ReadOnly Property Length As Integer
        Get
            Dim TmpLen As Integer = 0
            TmpLen += 512 + 512 + 50 + 50 + 3
            TmpLen += 50 + 24 + 24 + 50 + 512 + 50
            TmpLen += 96 + 1
            Return TmpLen
        End Get
    End Property
    ''' <summary>
    ''' Resets the fields touched by a license check. OldEncCode, IsCanEnc, IsChangeEnc,
    ''' IsSupperMp3G, IsSetProtect and DefPinyin are not reset here and keep their values until
    ''' Bytes2License overwrites them.
    ''' </summary>
    Public Sub ClearLicense()
        Text = ""
        Text2 = ""
        EncCode = 0
        Password = ""
        BeginDate = Date.Now
        EndDate = Date.Now
        Note = ""
        NoteInt = 0
        IsLicenseFile = False
        IsLicenseOK = False
        IsPassError = False
        IsEditSongPaperStyle = False
        LicenseFilePath = ""
    End Sub
    ''' <summary>
    ''' Only rooted, existing paths are read; otherwise the object stays cleared with IsLicenseFile
    ''' False.
    ''' </summary>
    Public Sub ReadLicenseFile(TmpPath As String)
        ClearLicense()
        TmpPath = TmpPath.Trim
        If Path.IsPathRooted(TmpPath) = True Then
            If File.Exists(TmpPath) Then
                Dim TmpFileStream As New FileStream(TmpPath, FileMode.Open, FileAccess.Read, System.IO.FileShare.Delete)
                Dim TmpBinaryReader As New BinaryReader(TmpFileStream)
                ' For a file shorter than Length, ReadBytes returns fewer bytes, which
                ' Bytes2License then rejects.
                Dim TmpLicenseBytes() As Byte = TmpBinaryReader.ReadBytes(Length)
                TmpBinaryReader.Close()
                TmpFileStream.Close()
                IsLicenseFile = Bytes2License(TmpLicenseBytes)
                If IsLicenseFile Then LicenseFilePath = TmpPath
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates or overwrites the file with exactly Length bytes; a non-rooted path is silently
    ''' ignored.
    ''' </summary>
    Public Sub SaveLicenseFile(TmpPath As String)
        TmpPath = TmpPath.Trim
        If Path.IsPathRooted(TmpPath) = True Then
            Dim TmpFileStream As New FileStream(TmpPath, FileMode.Create, FileAccess.Write, System.IO.FileShare.Delete)
            Dim TmpBinaryWriter As New BinaryWriter(TmpFileStream)
            Dim TmpLicenseBytes() As Byte = License2Bytes()
            TmpBinaryWriter.Write(TmpLicenseBytes)
            TmpBinaryWriter.Close()
            TmpFileStream.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes each field into its fixed slot and advances CopyIndex by the full slot width. Unused
    ''' slot bytes therefore stay zero, and offsets never depend on content.
    ''' </summary>
    Public Function License2Bytes() As Byte()
        Dim TmpLen As Integer = Length
        Dim TmpLicenseBytes(TmpLen - 1) As Byte
        Dim TmpBytes() As Byte
        Dim CopyLen As Integer
        Dim CopyIndex As Integer = 0
        Dim TmpStr As String
        Dim TmpMaxLen As Integer

        CopyLen = 0
        CopyIndex = 0
        ' For a non-empty string Text2EncByte returns exactly the slot width. For an empty string
        ' it returns no bytes, and the slot stays all zero.
        TmpBytes = Text2EncByte(Text, TextByteLen)
        If TmpBytes.Length > TextByteLen Then
            CopyLen = TextByteLen
        Else
            CopyLen = TmpBytes.Length
        End If
        If CopyLen > 0 Then Array.Copy(TmpBytes, 0, TmpLicenseBytes, CopyIndex, CopyLen)
        CopyIndex += TextByteLen

        TmpBytes = Text2EncByte(Text2, Text2ByteLen)
        If TmpBytes.Length > Text2ByteLen Then
            CopyLen = Text2ByteLen
        Else
            CopyLen = TmpBytes.Length
        End If
        If CopyLen > 0 Then Array.Copy(TmpBytes, 0, TmpLicenseBytes, CopyIndex, CopyLen)
        CopyIndex += Text2ByteLen

        TmpStr = Convert.ToString(EncCode, 16)
        TmpMaxLen = EncCodeByteLen
        TmpBytes = Text2EncByte(TmpStr, TmpMaxLen)
        If TmpBytes.Length > TmpMaxLen Then
            CopyLen = TmpMaxLen
        Else
            CopyLen = TmpBytes.Length
        End If
        If CopyLen > 0 Then Array.Copy(TmpBytes, 0, TmpLicenseBytes, CopyIndex, CopyLen)
        CopyIndex += TmpMaxLen

        TmpStr = Convert.ToString(OldEncCode, 16)
        TmpMaxLen = OldEncCodeByteLen
        TmpBytes = Text2EncByte(TmpStr, TmpMaxLen)
        If TmpBytes.Length > TmpMaxLen Then
            CopyLen = TmpMaxLen
        Else
            CopyLen = TmpBytes.Length
        End If
        If CopyLen > 0 Then Array.Copy(TmpBytes, 0, TmpLicenseBytes, CopyIndex, CopyLen)
        CopyIndex += TmpMaxLen

        ' Convert.ToByte maps True to 1 and False to 0.
        TmpLicenseBytes(CopyIndex) = Convert.ToByte(IsCanEnc)
        CopyIndex += 1
        TmpLicenseBytes(CopyIndex) = Convert.ToByte(IsChangeEnc)
        CopyIndex += 1
        TmpLicenseBytes(CopyIndex) = Convert.ToByte(IsSupperMp3G)
        CopyIndex += 1
        TmpLicenseBytes(CopyIndex) = Convert.ToByte(IsSetProtect)
        CopyIndex += 1
        TmpLicenseBytes(CopyIndex) = Convert.ToByte(IsEditSongPaperStyle)
        ' Skips the whole 96-byte slot, leaving its remaining 95 bytes zero.
        CopyIndex += IsEditSongPaperStyleByteLen     ' 96

        TmpMaxLen = PasswordByteLen
        TmpBytes = Text2EncByte(Password, TmpMaxLen)
        If TmpBytes.Length > TmpMaxLen Then
            CopyLen = TmpMaxLen
        Else
            CopyLen = TmpBytes.Length
        End If
        If CopyLen > 0 Then Array.Copy(TmpBytes, 0, TmpLicenseBytes, CopyIndex, CopyLen)
        CopyIndex += TmpMaxLen    ' 50

        ' The yyyy-MM-dd format drops the time of day, so a round trip returns midnight of the
        ' same date.
        TmpStr = Format(BeginDate, "yyyy-MM-dd")
        TmpMaxLen = BeginDateByteLen
        TmpBytes = Text2EncByte(TmpStr, TmpMaxLen)
        If TmpBytes.Length > TmpMaxLen Then
            CopyLen = TmpMaxLen
        Else
            CopyLen = TmpBytes.Length
        End If
        If CopyLen > 0 Then Array.Copy(TmpBytes, 0, TmpLicenseBytes, CopyIndex, CopyLen)
        CopyIndex += TmpMaxLen  ' 24

        TmpStr = Format(EndDate, "yyyy-MM-dd")
        TmpMaxLen = EndDateByteLen
        TmpBytes = Text2EncByte(TmpStr, TmpMaxLen)
        If TmpBytes.Length > TmpMaxLen Then
            CopyLen = TmpMaxLen
        Else
            CopyLen = TmpBytes.Length
        End If
        If CopyLen > 0 Then Array.Copy(TmpBytes, 0, TmpLicenseBytes, CopyIndex, CopyLen)
        CopyIndex += TmpMaxLen  ' 24

        TmpMaxLen = DefPinyinByteLen
        TmpBytes = Text2EncByte(DefPinyin, TmpMaxLen)
        If TmpBytes.Length > TmpMaxLen Then
            CopyLen = TmpMaxLen
        Else
            CopyLen = TmpBytes.Length
        End If
        If CopyLen > 0 Then Array.Copy(TmpBytes, 0, TmpLicenseBytes, CopyIndex, CopyLen)
        CopyIndex += TmpMaxLen  ' 50

        TmpMaxLen = NoteByteLen
        TmpBytes = Text2EncByte(Note, TmpMaxLen)
        If TmpBytes.Length > TmpMaxLen Then
            CopyLen = TmpMaxLen
        Else
            CopyLen = TmpBytes.Length
        End If
        If CopyLen > 0 Then Array.Copy(TmpBytes, 0, TmpLicenseBytes, CopyIndex, CopyLen)
        CopyIndex += TmpMaxLen     ' 512

        '2020.02.17 日
        TmpStr = NoteInt.ToString
        ' NoteInt is stored as decimal text, unlike the hex EncCode fields.
        TmpMaxLen = NoteIntByteLen
        TmpBytes = Text2EncByte(TmpStr, TmpMaxLen)
        If TmpBytes.Length > TmpMaxLen Then
            CopyLen = TmpMaxLen
        Else
            CopyLen = TmpBytes.Length
        End If
        If CopyLen > 0 Then Array.Copy(TmpBytes, 0, TmpLicenseBytes, CopyIndex, CopyLen)
        CopyIndex += TmpMaxLen
        Return TmpLicenseBytes
    End Function
    ''' <summary>
    ''' Reads slots in the same order and widths that License2Bytes writes them. Returns False
    ''' without touching any field when the array is shorter than Length, and True otherwise, even
    ''' if individual slots fail their checksum.
    ''' </summary>
    Public Function Bytes2License(TmpLicenseBytes() As Byte) As Boolean
        Bytes2License = False
        If TmpLicenseBytes.Length < Length Then Exit Function

        Dim TmpLen As Integer
        ' TmpIndex starts at 0 by default and is the running offset into the record.
        Dim TmpIndex As Integer
        Dim TmpBytes() As Byte
        Dim TmpStr As String

        TmpLen = TextByteLen '512
        ReDim TmpBytes(TmpLen - 1)
        Array.Copy(TmpLicenseBytes, TmpIndex, TmpBytes, 0, TmpLen)
        Text = EncByte2Text(TmpBytes)
        TmpIndex += TmpLen

        TmpLen = Text2ByteLen '512
        ReDim TmpBytes(TmpLen - 1)
        Array.Copy(TmpLicenseBytes, TmpIndex, TmpBytes, 0, TmpLen)
        Text2 = EncByte2Text(TmpBytes)
        TmpIndex += TmpLen

        TmpLen = EncCodeByteLen
        ReDim TmpBytes(TmpLen - 1)
        Array.Copy(TmpLicenseBytes, TmpIndex, TmpBytes, 0, TmpLen)
        TmpStr = EncByte2Text(TmpBytes)
        ' An empty result, from a blank or failed slot, gives 0 instead of being parsed.
        If TmpStr <> "" Then EncCode = Convert.ToInt32(TmpStr, 16) Else EncCode = 0
        TmpIndex += TmpLen

        TmpLen = OldEncCodeByteLen      '50
        ReDim TmpBytes(TmpLen - 1)
        Array.Copy(TmpLicenseBytes, TmpIndex, TmpBytes, 0, TmpLen)
        TmpStr = EncByte2Text(TmpBytes)
        If TmpStr <> "" Then OldEncCode = Convert.ToInt32(TmpStr, 16) Else OldEncCode = 0
        TmpIndex += TmpLen

        ' Any nonzero byte reads as True.
        IsCanEnc = Convert.ToBoolean(TmpLicenseBytes(TmpIndex))
        TmpIndex += 1
        IsChangeEnc = Convert.ToBoolean(TmpLicenseBytes(TmpIndex))
        TmpIndex += 1
        IsSupperMp3G = Convert.ToBoolean(TmpLicenseBytes(TmpIndex))
        TmpIndex += 1
        IsSetProtect = Convert.ToBoolean(TmpLicenseBytes(TmpIndex))
        TmpIndex += 1
        IsEditSongPaperStyle = Convert.ToBoolean(TmpLicenseBytes(TmpIndex))
        TmpIndex += IsEditSongPaperStyleByteLen     ' 96
        TmpLen = PasswordByteLen         '50
        ReDim TmpBytes(TmpLen - 1)
        Array.Copy(TmpLicenseBytes, TmpIndex, TmpBytes, 0, TmpLen)
        Password = EncByte2Text(TmpBytes)
        TmpIndex += TmpLen

        TmpLen = BeginDateByteLen        '24
        ReDim TmpBytes(TmpLen - 1)
        Array.Copy(TmpLicenseBytes, TmpIndex, TmpBytes, 0, TmpLen)
        TmpStr = EncByte2Text(TmpBytes)
        ' If the slot is blank or does not parse as a date, BeginDate keeps its prior value, which
        ' is Date.Now after ClearLicense.
        If IsDate(TmpStr) = True Then BeginDate = Convert.ToDateTime(TmpStr)
        TmpIndex += TmpLen

        TmpLen = EndDateByteLen        '24
        ReDim TmpBytes(TmpLen - 1)
        Array.Copy(TmpLicenseBytes, TmpIndex, TmpBytes, 0, TmpLen)
        TmpStr = EncByte2Text(TmpBytes)
        If IsDate(TmpStr) = True Then EndDate = Convert.ToDateTime(TmpStr)
        TmpIndex += TmpLen

        TmpLen = DefPinyinByteLen           '50
        ReDim TmpBytes(TmpLen - 1)
        Array.Copy(TmpLicenseBytes, TmpIndex, TmpBytes, 0, TmpLen)
        DefPinyin = EncByte2Text(TmpBytes)
        TmpIndex += TmpLen

        TmpLen = NoteByteLen        '512
        ReDim TmpBytes(TmpLen - 1)
        Array.Copy(TmpLicenseBytes, TmpIndex, TmpBytes, 0, TmpLen)
        Note = EncByte2Text(TmpBytes)
        TmpIndex += TmpLen

        '2020.02.17 日 
        TmpLen = NoteIntByteLen        '50
        ReDim TmpBytes(TmpLen - 1)
        Array.Copy(TmpLicenseBytes, TmpIndex, TmpBytes, 0, TmpLen)
        TmpStr = EncByte2Text(TmpBytes)
        ' Parsed as decimal; a blank slot leaves NoteInt unchanged.
        If TmpStr <> "" Then NoteInt = Convert.ToInt32(TmpStr)
        TmpIndex += TmpLen

        Bytes2License = True
    End Function
    ''' <summary>
    ''' Encodes the string as UTF-16LE and pads or truncates it to TmpMaxLen-4 bytes. It then swaps
    ''' each byte pair and XORs both bytes with the pair number plus one, wrapping to 0 at pair 256.
    ''' Finally it appends the sum of the plain bytes as a 4-byte integer. With TmpMaxLen -1, the
    ''' output is sized to fit the whole string.
    ''' </summary>
    Public Function Text2EncByte(ByVal TmpStr As String, Optional ByVal TmpMaxLen As Integer = -1) As Byte()

        Text2EncByte = New Byte() {}
        ' Empty input yields an empty array, not a padded block.
        If TmpStr = "" Then Exit Function

        Dim tmCheck As Integer = 0
        Dim largeByte() As Byte = System.Text.Encoding.Unicode.GetBytes(TmpStr)
        If largeByte.Length <= (TmpMaxLen - 4) OrElse TmpMaxLen = -1 Then
            tmCheck = 0
        Else
            tmCheck = 1
        End If
        ' tmCheck is an Integer used as a condition. A value of 1 truncates to TmpMaxLen-4 bytes,
        ' so a 50-byte slot keeps the first 46 bytes, which is 23 characters.
        If tmCheck Then ReDim Preserve largeByte(TmpMaxLen - 4 - 1)

        If TmpMaxLen = -1 Then
            TmpMaxLen = largeByte.Length + 4
        End If

        Dim TmpEncBytes(TmpMaxLen - 1) As Byte
        ' Pads with zero bytes up to the payload size. These zeros are encoded too, so they do not
        ' stay zero in the output.
        ReDim Preserve largeByte(TmpMaxLen - 4 - 1)
        Dim tmLast As Integer = largeByte.Length - 1
        Dim tmSum As Integer = 0
        Dim tm As Integer = 0
        ' Example for "A" with TmpMaxLen 50: the bytes are hex 41 00 and the pair key is 1, so the
        ' output is hex 01 40. The sum is 65, stored as 65 0 0 0 in bytes 46 to 49.
        For i As Integer = 0 To tmLast Step 2
            tm = Int(i / 2) + 1
            If tm > 255 Then
                tm = tm Mod 256
            End If
            TmpEncBytes(i) = largeByte(i + 1) Xor tm
            TmpEncBytes(i + 1) = largeByte(i) Xor tm
            tmSum += largeByte(i)
            tmSum += largeByte(i + 1)
        Next

        ' BitConverter uses the machine byte order, and EncByte2Text reads the sum back with that
        ' same order.
        largeByte = BitConverter.GetBytes(tmSum)
        TmpEncBytes(TmpMaxLen - 4) = largeByte(0)
        TmpEncBytes(TmpMaxLen - 3) = largeByte(1)
        TmpEncBytes(TmpMaxLen - 2) = largeByte(2)
        TmpEncBytes(TmpMaxLen - 1) = largeByte(3)
        Text2EncByte = TmpEncBytes
    End Function
    ''' <summary>
    ''' Reverses Text2EncByte: it swaps and XORs each pair with the same key and sums the decoded
    ''' bytes. It returns the string only when that sum equals the trailing 4-byte value; otherwise
    ''' it returns an empty string.
    ''' </summary>
    Public Function EncByte2Text(ByVal TmpEncBytes() As Byte) As String
        EncByte2Text = ""
        If IsNothing(TmpEncBytes) Then Exit Function

        ' The last 4 bytes are the checksum, so decoding stops before them.
        Dim tmLastEnc As Integer = TmpEncBytes.Length - 4 - 1
        Dim largeByteDec(tmLastEnc) As Byte
        Dim tmSum As Integer = 0
        Dim tm As Integer = 0
        For i As Integer = 0 To tmLastEnc Step 2
            tm = Int(i / 2) + 1
            If tm > 255 Then
                tm = tm Mod 256
            End If
            largeByteDec(i) = TmpEncBytes(i + 1) Xor tm
            largeByteDec(i + 1) = TmpEncBytes(i) Xor tm
            tmSum += largeByteDec(i)
            tmSum += largeByteDec(i + 1)
        Next

        Dim tmCheckSum As Integer = BitConverter.ToInt32(TmpEncBytes, tmLastEnc + 1)
        ' An all-zero slot decodes to the key values themselves, whose sum is nonzero, so it fails
        ' this check and yields an empty string.
        If tmCheckSum = tmSum Then
            ' TrimEnd removes the zero padding, which decodes to null characters.
            EncByte2Text = System.Text.Encoding.Unicode.GetString(largeByteDec).TrimEnd(vbNullChar)
        End If
    End Function

    ''' <summary>
    ''' Returns the paths of files ending in Extension in the given folder (the application folder
    ''' by default) that are long enough to be records. Each candidate goes through ReadLicenseFile,
    ''' so afterwards the fields hold whatever the last file produced.
    ''' </summary>
    Public Function LoadLicenseFileList(Optional TmpPath As String = "") As String()
        LoadLicenseFileList = New String() {}

        If TmpPath = "" Then TmpPath = My.Application.Info.DirectoryPath
        Dim TmpFiles() As String = Directory.GetFiles(TmpPath, "*" + Extension, SearchOption.TopDirectoryOnly)
        If TmpFiles.Length > 0 Then
            Dim TmpCount As Integer = TmpFiles.Length - 1
            Dim TmpFileIndex As Integer = -1

            ' Sized for every file first, then shrunk to the count that passed.
            Dim TmpList(TmpCount) As String
            For i As Integer = 0 To TmpCount
                ReadLicenseFile(TmpFiles(i))
                If IsLicenseFile Then
                    TmpFileIndex += 1
                    TmpList(TmpFileIndex) = TmpFiles(i)
                End If
            Next
            If TmpFileIndex >= 0 Then
                ReDim Preserve TmpList(TmpFileIndex)
                LoadLicenseFileList = TmpList
            Else
                ' ReDim to -1 gives an empty array.
                ReDim LoadLicenseFileList(-1)
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True when a license is accepted, leaving that file's fields loaded. No files,
    ''' Cancel, or three wrong passwords return False.
    ''' </summary>
    Public Function CheckLicense() As Boolean
        ClearLicense()
        Dim TmpFileList() As String = LoadLicenseFileList()
        If TmpFileList.Length < 1 Then
            Exit Function
        End If

        Dim TmpErrNum As Integer = 0
        ReadLicenseFile(TmpFileList(0))
        ' A single file with no password is accepted without a prompt. A password on the first
        ' file, or more than one file, brings up the dialog.
        If Password <> "" OrElse TmpFileList.Length > 1 Then
            Dim TmpPass As String
            Dim TmpBox As New ClassInputBox
            TmpBox.Text_Title = App.Lang("Please input the password?")
            TmpBox.Text_Prompt = App.Lang("Please input the password?")
            TmpBox.Text_InputInfo = ""
            TmpBox.Text_ButtonOk = App.Lang("Confirm")
            TmpBox.Text_ButtonCancle = App.Lang("End")
            Dim IsOk As Boolean = False
            While IsOk = False
                If TmpBox.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' The input is tried against every file in turn; the first file whose password
                    ' matches, ignoring case, stays loaded.
                    For i As Integer = 0 To TmpFileList.Length - 1
                        ReadLicenseFile(TmpFileList(i))
                        TmpPass = TmpBox.Text_Input
                        ' Only the input is trimmed, not the stored password.
                        If TmpPass.Trim.ToUpper = Password.ToUpper Then
                            IsLicenseOK = True
                            Exit While
                        End If
                    Next
                    ' Reached only when no file matched.
                    ClearLicense()
                    TmpBox.Text_Title = App.Lang("Input error, please input again!")
                    TmpBox.Text_Prompt = App.Lang("Input error, please input again!")
                    TmpErrNum += 1

                    ' TmpErrNum reaches 3 on the third wrong entry, which ends the loop with
                    ' IsPassError set.
                    If TmpErrNum > 2 Then
                        IsPassError = True
                        Exit While
                    End If
                Else
                    ' Cancel ends the loop with IsLicenseOK still False.
                    Exit While
                End If
            End While
        Else
            IsLicenseOK = True
        End If
        Return IsLicenseOK
    End Function

End Class
