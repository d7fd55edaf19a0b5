Imports System.IO

''' <summary>
''' Encodes song files for the library. Each byte is XOR'd with a byte of Code (low byte on even
''' positions, high byte on odd ones), so running it twice with one Code gives the bytes back.
''' With ReadToBytes, Run reads SouFile into Sou first and writes Dst to DstFile after (they may be
''' the same file); otherwise it encodes Sou into Dst in memory. The caller sets IsRun and polls it
''' until Run clears it; Rate is the count of bytes done.
''' Encoded files keep their type with the last extension of their ClassElriliaSongTypeItem (MPG
''' becomes MGX, MP3 becomes M3X, ...).
''' </summary>
Public Class ClassEvmeTorEnc
    Public Code As Integer = &H6B7A
    Public ReadToBytes As Boolean = False
    Public SouFile As String = ""
    Public DstFile As String = ""
    Public Sou() As Byte = {}
    Public Dst() As Byte = {}
    Public IsRun As Boolean = False
    Public Rate As Long = 0
    Private SongFileType As New ClassElriliaSongFileType

    Public Sub Run()
        IsRun = True
        Rate = 0
        Try
            If ReadToBytes Then Sou = File.ReadAllBytes(SouFile)
            Dim TmpKey() As Byte = {CByte(Code And &HFF), CByte((Code >> 8) And &HFF)}
            Dim TmpDst(Sou.Length - 1) As Byte
            For I As Integer = 0 To Sou.Length - 1
                TmpDst(I) = Sou(I) Xor TmpKey(I And 1)
                If (I And &HFFFF) = 0 Then Rate = I
            Next
            Dst = TmpDst
            Rate = Sou.Length
            If ReadToBytes AndAlso DstFile <> "" Then File.WriteAllBytes(DstFile, Dst)
        Finally
            IsRun = False
        End Try
    End Sub

    ''' <summary>
    ''' True for an encoded extension (".MGX", "M3X", ...).
    ''' </summary>
    Public Function ExtensionIS(ByVal TmpExtension As String) As Boolean
        Dim TmpItem As ClassElriliaSongTypeItem = SongFileType.StrToTypeID(TmpExtension)
        Return TmpItem.FileExtension.Length > 0 AndAlso TmpExtension.Trim.ToUpper.TrimStart("."c) = TmpItem.FileExtension(TmpItem.FileExtension.Length - 1)
    End Function

    ''' <summary>
    ''' The encoded extension of a song file type, with its dot: ".MPG" gives ".MGX". An extension of
    ''' no song type comes back as it is.
    ''' </summary>
    Public Function ExtensionChangeToEnc(ByVal TmpExtension As String) As String
        Dim TmpItem As ClassElriliaSongTypeItem = SongFileType.StrToTypeID(TmpExtension)
        If TmpItem.FileExtension.Length = 0 Then Return TmpExtension
        Return "." & TmpItem.FileExtension(TmpItem.FileExtension.Length - 1)
    End Function

    ''' <summary>
    ''' The plain extension of a song file type, with its dot: ".MGX" gives ".MPG".
    ''' </summary>
    Public Function ExtensionChangeToNoEnc(ByVal TmpExtension As String) As String
        Dim TmpItem As ClassElriliaSongTypeItem = SongFileType.StrToTypeID(TmpExtension)
        If TmpItem.FileExtension.Length = 0 Then Return TmpExtension
        Return "." & TmpItem.FileExtension(0)
    End Function
End Class
