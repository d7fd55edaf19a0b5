''' <summary>
''' Holds a set of license fields and converts them to and from one fixed-size byte record, which it
''' saves to or loads from a file. Each string or number is first turned into text and passed
''' through Text2EncByte, which swaps each byte pair, XORs it with a position-based value and
''' appends a four-byte sum check; EncByte2Text reverses this and returns an empty string when the
''' check does not match. License2Bytes writes the fields at fixed offsets whose widths come from
''' the ByteLen constants, and Bytes2License reads them back at the same offsets in the same order,
''' so any change to a constant or to the field order must be made in both. ReadLicenseFile clears
''' the fields first, and sets IsHaveLicenseFile and LicenseFilePath only when the record it reads
''' is long enough to parse.
''' </summary>
Public Class ClassEvmeTorLicenseTools
    '版本号,字符串
    '512byte 开始
    Public Version As String = "V 1.00"
    '字符串
    '512byte 开始
    Public Text As String = ""
    ''' <summary>
    ''' Each ByteLen constant is the width of one slot in the record; the last four bytes of a text
    ''' slot hold the sum check, so a 512-byte slot keeps at most 508 bytes of UTF-16 text, which is
    ''' 254 characters.
    ''' </summary>
    Private Const TextByteLen As Integer = 512

    '字符串2
    '512byte 开始
    Public Text2 As String = ""
    Private Const Text2ByteLen As Integer = 512

    '激活字符串String
    '50byte 开始
    Public EncCode As Integer = 0
    ''' <summary>
    ''' EncCode is not stored as raw integer bytes but as hexadecimal text in this 50-byte slot, so
    ''' 46 bytes remain for the text itself.
    ''' </summary>
    Private Const EncCodeByteLen As Integer = 50

    '旧的激活字符串
    '50byte 开始
    Public OldEncCode As Integer = 0
    Private Const OldEncCodeByteLen As Integer = 50

    '是否可以重复激活
    '不启用
    '1byte 开始
    Public IsCanEnc As Boolean = False
    ''' <summary>
    ''' Each flag takes one byte, written with Convert.ToByte, so True is stored as 1 and False as
    ''' 0.
    ''' </summary>
    Private Const IsCanEncByteLen As Integer = 1


    '是否可以修改激活
    '不启用
    '1byte 开始
    Public IsChangeEnc As Boolean = False
    Private Const IsChangeEncByteLen As Integer = 1


    '是否可以超过3000首
    '必须是V2 Mp3G
    '1byte 开始
    Public IsSupperMp3G As Boolean = False
    Private Const IsSupperMp3GByteLen As Integer = 1


    '是否加密
    '97byte
    Public IsSetProtect As Boolean = False
    ''' <summary>
    ''' Only the first byte of this slot carries the flag; the other 96 bytes are left zero on write
    ''' and skipped on read.
    ''' </summary>
    Private Const IsSetProtectByteLen As Integer = 97


    '密码
    '50byte
    Public Password As String = ""
    Private Const PasswordByteLen As Integer = 50

    '开始日期
    '24byte
    Public BeginDate As Date = Date.Now
    ''' <summary>
    ''' Dates are stored as yyyy-MM-dd text, so the time of day is lost on a save and load round
    ''' trip.
    ''' </summary>
    Private Const BeginDateByteLen As Integer = 24


    '结束日期
    '24byte
    Public EndDate As Date = Date.Now
    Private Const EndDateByteLen As Integer = 24


    ''自定义的拼音
    '50byte
    Public DefPinyin As String = ""
    Private Const DefPinyinByteLen As Integer = 50


    '注释
    '512byte
    Public Note As String = ""
    Private Const NoteByteLen As Integer = 512


    ''' <summary>
    ''' NoteInt is stored as decimal text, unlike EncCode and OldEncCode, which use hexadecimal.
    ''' </summary>
    Public NoteInt As Integer = 0
    Private Const NoteIntByteLen As Integer = 50


    ''License File
    Private ReadOnly Property Length As Integer
        Get
            ' With the current constants the total is 1127 + 710 + 97 = 1934 bytes; this value
            ' sizes the output buffer in License2Bytes and is the minimum input length in
            ' Bytes2License.
            Dim tmpLen As Integer = 0
            tmpLen += TextByteLen + Text2ByteLen + EncCodeByteLen + OldEncCodeByteLen + IsCanEncByteLen + IsChangeEncByteLen + IsSupperMp3GByteLen
            tmpLen += PasswordByteLen + BeginDateByteLen + EndDateByteLen + DefPinyinByteLen + NoteByteLen + NoteIntByteLen
            tmpLen += IsSetProtectByteLen
            Return tmpLen
        End Get
    End Property

    ''' <summary>
    ''' Only these values and the file state are reset; the flags, OldEncCode and DefPinyin keep
    ''' their current values until Bytes2License overwrites them.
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

        IsHaveLicenseFile = False
        LicenseFilePath = ""
    End Sub
    '读取License文件
    Public Sub ReadLicenseFile(ByVal TmpPath As String)
        ' Clearing first means a missing file or a failed read leaves default values rather than
        ' the previously loaded license.
        ClearLicense()
        TmpPath = TmpPath.Trim
        ' Relative paths and missing files are ignored without error, so the fields simply stay
        ' cleared.
        If System.IO.Path.IsPathRooted(TmpPath) Then
            If System.IO.File.Exists(TmpPath) Then
                Dim fs1 As New System.IO.FileStream(TmpPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Delete)
                Dim buffer1 As New System.IO.BinaryReader(fs1)
                ' At most Length bytes are read; a shorter file yields a shorter array, which
                ' Bytes2License then rejects.
                Dim TmpLicense() As Byte = buffer1.ReadBytes(Me.Length)
                buffer1.Close()
                fs1.Close()
                IsHaveLicenseFile = Bytes2License(TmpLicense)
                If IsHaveLicenseFile Then
                    LicenseFilePath = TmpPath
                End If
            End If
        End If
    End Sub
    '保存License文件
    Public Sub SaveLicenseFile(ByVal TmpPath As String)
        TmpPath = TmpPath.Trim
        If System.IO.Path.IsPathRooted(TmpPath) Then
            ' FileMode.Create overwrites an existing file; for a relative path nothing is written
            ' at all.
            Dim fs1 As New System.IO.FileStream(TmpPath, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Delete)
            Dim buwriter As New IO.BinaryWriter(fs1)
            Dim bytes() As Byte = License2Bytes()
            buwriter.Write(bytes)
            buwriter.Close()
            fs1.Close()
        End If
    End Sub
    ''' <summary>
    ''' 导出Lic的数据流，仅仅用于SaveLicenseFile
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' 严格这这个文件格式导出
    ''' </remarks>
    Public Function License2Bytes() As Byte()
        ' The new array starts zero-filled, so any part of a slot that receives no bytes stays
        ' zero.
        Dim len As Integer = Length
        Dim bytes() As Byte
        '创建一个指定长度的Bytes缓冲区
        Dim rtnBytes(len - 1) As Byte
        Dim TmpLen As Integer = 0
        Dim idx As Integer = 0
        '#1 字符串 字符串 512byte 
        bytes = Text2EncByte(Text, TextByteLen)
        ' For non-empty text Text2EncByte already returns exactly the slot width, and for empty
        ' text an empty array, so the copy length is either the full slot or zero, and an empty
        ' string leaves the slot all zeros.
        If bytes.Length > TextByteLen Then
            TmpLen = TextByteLen
        Else
            TmpLen = bytes.Length
        End If
        If TmpLen > 0 Then
            System.Array.Copy(bytes, 0, rtnBytes, idx, TmpLen)
        End If
        ' The offset always advances by the full slot width, whatever was copied, which keeps
        ' every later field at its fixed position.
        idx += TextByteLen
        '#2 字符串 字符串 512byte 
        bytes = Text2EncByte(Text2, Text2ByteLen)
        If bytes.Length > Text2ByteLen Then
            TmpLen = Text2ByteLen
        Else
            TmpLen = bytes.Length
        End If
        If TmpLen > 0 Then
            System.Array.Copy(bytes, 0, rtnBytes, idx, TmpLen)
        End If
        idx += Text2ByteLen
        '#1 激活字符串 string 50byte
        Dim TmpText As String = System.Convert.ToString(EncCode, 16)
        ' For example, EncCode 255 becomes the text "ff", four UTF-16 bytes, which are padded to
        ' 46 bytes and followed by the four-byte check.
        TmpLen = EncCodeByteLen
        bytes = Text2EncByte(TmpText, TmpLen)
        If bytes.Length > TmpLen Then
            TmpLen = TmpLen
        Else
            TmpLen = bytes.Length
        End If
        If TmpLen > 0 Then
            System.Array.Copy(bytes, 0, rtnBytes, idx, TmpLen)
        End If
        idx += EncCodeByteLen
        '#旧的激活字符串 string 50byte
        TmpText = System.Convert.ToString(OldEncCode, 16)
        TmpLen = OldEncCodeByteLen
        bytes = Text2EncByte(TmpText, TmpLen)
        If bytes.Length > TmpLen Then
            TmpLen = TmpLen
        Else
            TmpLen = bytes.Length
        End If
        If TmpLen > 0 Then
            System.Array.Copy(bytes, 0, rtnBytes, idx, TmpLen)
        End If
        idx += OldEncCodeByteLen
        '#6 是否可以重复激活 
        rtnBytes(idx) = System.Convert.ToByte(IsCanEnc)
        idx += 1
        '#7 是否可以修改激活
        rtnBytes(idx) = System.Convert.ToByte(IsChangeEnc)
        idx += 1
        '#8 是否可以超过3000首
        rtnBytes(idx) = System.Convert.ToByte(IsSupperMp3G)
        idx += 1

        '#9 加密
        '97byte
        rtnBytes(idx) = System.Convert.ToByte(IsSetProtect)
        ' This skips the rest of the 97-byte slot after its single flag byte.
        idx += IsSetProtectByteLen

        '输出50byte的密码
        bytes = Text2EncByte(Password, PasswordByteLen)
        If bytes.Length > PasswordByteLen Then
            TmpLen = PasswordByteLen
        Else
            TmpLen = bytes.Length
        End If
        If TmpLen > 0 Then
            System.Array.Copy(bytes, 0, rtnBytes, idx, TmpLen)
        End If
        idx += PasswordByteLen

        '开始日期
        TmpText = Format(BeginDate, "yyyy-MM-dd")
        ' A yyyy-MM-dd date is ten characters, 20 UTF-16 bytes, which exactly fills the 20 text
        ' bytes of the 24-byte slot ahead of the check.
        TmpLen = BeginDateByteLen
        bytes = Text2EncByte(TmpText, TmpLen)
        If bytes.Length > TmpLen Then
            TmpLen = TmpLen
        Else
            TmpLen = bytes.Length
        End If
        If TmpLen > 0 Then
            System.Array.Copy(bytes, 0, rtnBytes, idx, TmpLen)
        End If
        idx += BeginDateByteLen

        '结束日期
        TmpText = Format(EndDate, "yyyy-MM-dd")
        TmpLen = EndDateByteLen
        bytes = Text2EncByte(TmpText, TmpLen)
        If bytes.Length > TmpLen Then
            TmpLen = TmpLen
        Else
            TmpLen = bytes.Length
        End If
        If TmpLen > 0 Then
            System.Array.Copy(bytes, 0, rtnBytes, idx, TmpLen)
        End If
        idx += EndDateByteLen

        '自定义的拼音
        bytes = Text2EncByte(DefPinyin, DefPinyinByteLen)
        If bytes.Length > DefPinyinByteLen Then
            TmpLen = DefPinyinByteLen
        Else
            TmpLen = bytes.Length
        End If
        If TmpLen > 0 Then
            System.Array.Copy(bytes, 0, rtnBytes, idx, TmpLen)
        End If
        idx += DefPinyinByteLen

        'Note
        bytes = Text2EncByte(Note, NoteByteLen)
        If bytes.Length > NoteByteLen Then
            TmpLen = NoteByteLen
        Else
            TmpLen = bytes.Length
        End If
        If TmpLen > 0 Then
            System.Array.Copy(bytes, 0, rtnBytes, idx, TmpLen)
        End If
        idx += NoteByteLen

        'NoteInt
        TmpText = NoteInt.ToString
        ' NoteInt is written in decimal, and Bytes2License reads it back with Convert.ToInt32
        ' without a base.
        TmpLen = NoteIntByteLen
        bytes = Text2EncByte(TmpText, TmpLen)
        If bytes.Length > TmpLen Then
            TmpLen = TmpLen
        Else
            TmpLen = bytes.Length
        End If
        If TmpLen > 0 Then
            System.Array.Copy(bytes, 0, rtnBytes, idx, TmpLen)
        End If
        idx += NoteIntByteLen

        '输出结果
        License2Bytes = rtnBytes
    End Function
    ''' <summary>
    ''' 读取数据流到数据，仅仅用于ReadLicenseFile
    ''' </summary>
    ''' <param name="TmpLicenseBytes"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 严格这这个文件格式导出
    ''' </remarks>
    Public Function Bytes2License(ByVal TmpLicenseBytes() As Byte) As Boolean
        ' The result stays False when the input is shorter than Length; in that case no field is
        ' changed.
        Bytes2License = False
        '读取解密
        Dim idx As Integer
        ' Any bytes beyond Length are ignored.
        If TmpLicenseBytes.Length >= Length Then
            '读取Text
            Dim tmplen As Integer
            Dim tmpBytes() As Byte
            tmplen = TextByteLen
            ReDim tmpBytes(tmplen - 1)
            ' idx starts at zero, and each slot is copied into its own buffer so that EncByte2Text
            ' sees exactly one slot, with the check in its last four bytes.
            System.Array.Copy(TmpLicenseBytes, idx, tmpBytes, 0, tmplen)
            Text = EncByte2Text(tmpBytes)
            idx += tmplen
            '读取Text2
            tmplen = Text2ByteLen
            ReDim tmpBytes(tmplen - 1)
            System.Array.Copy(TmpLicenseBytes, idx, tmpBytes, 0, tmplen)
            Text2 = EncByte2Text(tmpBytes)
            idx += tmplen

            '读取激活码
            '读取大小CodeLen
            Dim TmpText As String
            tmplen = EncCodeByteLen
            ReDim tmpBytes(tmplen - 1)
            System.Array.Copy(TmpLicenseBytes, idx, tmpBytes, 0, tmplen)
            TmpText = EncByte2Text(tmpBytes)
            ' An empty result comes from an all-zero slot or a failed check, and both cases give
            ' EncCode 0.
            If TmpText <> "" Then
                EncCode = Convert.ToInt32(TmpText, 16)
            Else
                EncCode = 0
            End If
            idx += tmplen
            '读取大小CodeLen
            tmplen = OldEncCodeByteLen
            ReDim tmpBytes(tmplen - 1)
            System.Array.Copy(TmpLicenseBytes, idx, tmpBytes, 0, tmplen)
            TmpText = EncByte2Text(tmpBytes)
            If TmpText <> "" Then
                OldEncCode = Convert.ToInt32(TmpText, 16)
            Else
                OldEncCode = 0
            End If
            idx += tmplen

            '读取是否可以重复激活
            IsCanEnc = Convert.ToBoolean(TmpLicenseBytes(idx))
            idx += 1
            '读取是否可以修改激活
            IsChangeEnc = Convert.ToBoolean(TmpLicenseBytes(idx))
            idx += 1
            '读取是否可以超过3000首
            IsSupperMp3G = Convert.ToBoolean(TmpLicenseBytes(idx))
            idx += 1

            '读取加密
            IsSetProtect = Convert.ToBoolean(TmpLicenseBytes(idx))
            idx += IsSetProtectByteLen

            '读取密码
            tmplen = PasswordByteLen
            ReDim tmpBytes(tmplen - 1)
            System.Array.Copy(TmpLicenseBytes, idx, tmpBytes, 0, tmplen)
            Password = EncByte2Text(tmpBytes)
            idx += tmplen

            '读取开始日期
            tmplen = BeginDateByteLen
            ReDim tmpBytes(tmplen - 1)
            System.Array.Copy(TmpLicenseBytes, idx, tmpBytes, 0, tmplen)
            TmpText = EncByte2Text(tmpBytes)
            ' When the text is empty or not a date, BeginDate keeps its earlier value, which is
            ' Date.Now after ClearLicense.
            If IsDate(TmpText) Then
                BeginDate = Convert.ToDateTime(TmpText)
            End If
            idx += tmplen

            '读取结束日期
            tmplen = EndDateByteLen
            ReDim tmpBytes(tmplen - 1)
            System.Array.Copy(TmpLicenseBytes, idx, tmpBytes, 0, tmplen)
            TmpText = EncByte2Text(tmpBytes)
            If IsDate(TmpText) Then
                EndDate = Convert.ToDateTime(TmpText)
            End If
            idx += tmplen

            '自定义的拼音
            tmplen = DefPinyinByteLen
            ReDim tmpBytes(tmplen - 1)
            System.Array.Copy(TmpLicenseBytes, idx, tmpBytes, 0, tmplen)
            DefPinyin = EncByte2Text(tmpBytes)
            idx += tmplen

            '读取Note
            tmplen = NoteByteLen
            ReDim tmpBytes(tmplen - 1)
            System.Array.Copy(TmpLicenseBytes, idx, tmpBytes, 0, tmplen)
            Note = EncByte2Text(tmpBytes)
            idx += tmplen

            '读取NoteInt
            tmplen = NoteIntByteLen
            ReDim tmpBytes(tmplen - 1)
            System.Array.Copy(TmpLicenseBytes, idx, tmpBytes, 0, tmplen)

            TmpText = EncByte2Text(tmpBytes)
            If TmpText <> "" Then
                ' When the slot decodes to an empty string, NoteInt keeps its earlier value.
                NoteInt = Convert.ToInt32(TmpText)
            End If
            idx += tmplen

            ' True is returned once every slot has been read, even if some slots failed their
            ' check and produced empty text.
            Bytes2License = True
        End If
    End Function
    '将一段字符串转换为 经过变换后的 Bytes数组
    Public Function Text2EncByte(ByVal TmpStr As String, Optional ByVal TmpMaxLen As Integer = -1) As Byte()
        ' Empty input returns an empty array whatever TmpMaxLen is, which is why License2Bytes can
        ' copy zero bytes and leave a slot blank.
        Dim rtn() As Byte = {}
        If TmpStr <> "" Then
            Dim idx1 As Integer
            Dim idx2 As Integer
            Dim bytes() As Byte
            Dim Text2Int As Integer
            Dim tmp1 As Integer
            Text2Int = 0
            '注意由于Encoding.Unicode的随机性，所以判断字符串的Byte数组是否大于需要返回的长度
            '如果大于需要返回的最大长度减去4（认为ToInt32加密后是4byte）
            '这个根据实际情况变化
            bytes = System.Text.Encoding.Unicode.GetBytes(TmpStr)
            ' With a limit, the UTF-16 bytes are cut to TmpMaxLen minus 4; since each character
            ' here takes two bytes, an even limit cuts between characters.
            If bytes.Length > TmpMaxLen - 4 AndAlso TmpMaxLen <> -1 Then
                ReDim Preserve bytes(TmpMaxLen - 4 - 1)
            End If
            '如果直接调用返回最大长度，则认为是没有限制，直接使用该体长度
            If TmpMaxLen = -1 Then
                ' Without a limit, the output is the text bytes plus the four-byte check.
                TmpMaxLen = bytes.Length + 4
            End If
            ReDim rtn(TmpMaxLen - 1)
            ' This pads the text with zero bytes up to the slot's text area; EncByte2Text later
            ' trims the resulting trailing Chr(0) characters.
            ReDim Preserve bytes(TmpMaxLen - 4 - 1)
            idx2 = bytes.Length - 1
            tmp1 = 0
            For idx1 = 0 To idx2 Step 2
                ' Pair n, counting from zero, is XORed with n+1, wrapping to 0 at pair 255; for
                ' example, "A" is bytes 41 00, swapped to 00 41 and XORed with 1 to give 01 40.
                tmp1 = Int(idx1 / 2) + 1
                If tmp1 > 255 Then
                    tmp1 = tmp1 Mod 256
                End If
                rtn(idx1) = bytes(idx1 + 1) Xor tmp1
                rtn(idx1 + 1) = bytes(idx1) Xor tmp1
                ' The check is the plain sum of every byte of the padded text, and zero padding
                ' adds nothing to it.
                Text2Int += bytes(idx1)
                Text2Int += bytes(idx1 + 1)
            Next
            '加入校验信息
            bytes = BitConverter.GetBytes(Text2Int)
            ' The sum is stored in BitConverter's byte order, the same order EncByte2Text uses to
            ' read it back.
            rtn(TmpMaxLen - 4) = bytes(0)
            rtn(TmpMaxLen - 3) = bytes(1)
            rtn(TmpMaxLen - 2) = bytes(2)
            rtn(TmpMaxLen - 1) = bytes(3)
        End If
        Return rtn
    End Function
    '将经过变换的 Bytes数组 转换为 一段字符串
    Public Function EncByte2Text(ByVal TmpEncBytes() As Byte) As String
        Dim rtn As String = ""
        ' Nothing passed in gives an empty string.
        If Not IsNothing(TmpEncBytes) Then
            Dim idx1 As Integer
            Dim idx2 As Integer
            Dim bytes() As Byte
            Dim Text2Int As Integer
            Dim CheckInt As Integer
            Dim tmp1 As Integer
            ' The last four bytes are treated as the check, and everything before them as swapped
            ' text pairs.
            idx2 = TmpEncBytes.Length - 4 - 1
            ReDim bytes(idx2)
            Text2Int = 0
            tmp1 = 0
            ' The same position-based XOR and pair swap undo the encoding. An all-zero slot
            ' decodes to bytes 1, 1, 2, 2 and so on, whose sum is not the stored 0, so a blank
            ' slot reads back as an empty string.
            For idx1 = 0 To idx2 Step 2
                tmp1 = Int(idx1 / 2) + 1
                If tmp1 > 255 Then
                    tmp1 = tmp1 Mod 256
                End If
                bytes(idx1) = TmpEncBytes(idx1 + 1) Xor tmp1
                bytes(idx1 + 1) = TmpEncBytes(idx1) Xor tmp1
                Text2Int += bytes(idx1)
                Text2Int += bytes(idx1 + 1)
            Next
            '校验 解密后的注册码是否被修改
            CheckInt = BitConverter.ToInt32(TmpEncBytes, idx2 + 1)
            If CheckInt = Text2Int Then
                ' The text is returned only when the sums match, with its zero padding trimmed;
                ' any mismatch returns an empty string.
                rtn = System.Text.Encoding.Unicode.GetString(bytes).TrimEnd(Chr(0))
            End If
        End If
        Return rtn
    End Function

    '加载一个文件夹中的LicenseFile文件（默认扩展名.License）
    Public Function LoadLicenseFileList(Optional ByVal TmpPath As String = "") As String()
        Dim rtn(-1) As String
        ' An empty argument searches the application's own folder.
        If TmpPath = "" Then
            TmpPath = My.Application.Info.DirectoryPath
        End If
        ' Returns full paths of files in that folder only, not its subfolders, whose names end
        ' with Extension.
        rtn = System.IO.Directory.GetFiles(TmpPath, "*" & Extension, IO.SearchOption.TopDirectoryOnly)
        Return rtn
    End Function

    ''' <summary>
    ''' Set by ReadLicenseFile only after a successful parse; ClearLicense resets it together with
    ''' IsHaveLicenseFile.
    ''' </summary>
    Public LicenseFilePath As String = ""
    Public IsHaveLicenseFile As Boolean = False
    ''' <summary>
    ''' Used only to filter LoadLicenseFileList; SaveLicenseFile writes to the given path without
    ''' adding this extension.
    ''' </summary>
    Public Extension As String = ".License"


End Class
