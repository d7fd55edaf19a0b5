''' <summary>
''' Lists the machine's drives and keeps the ready ones, skipping network drives unless
''' IsHaveNetWork is set before GetDrives is called. Each kept drive gets a ClassDriveData snapshot
''' in Data and, at the same index, a fixed-width line in DriveText. That line holds the type, root,
''' total size, free space and label. DriveCount says how many entries are valid, and any drive that
''' throws while being read is skipped silently. If no drive qualifies, both arrays keep one slot
''' per drive found, with index 0 reset to an empty entry and empty text.
''' </summary>
Public Class ClassDrive
    Public Data() As ClassDriveData
    Public DriveText() As String
    Private _DriveCount As Integer
    Public IsHaveNetWork As Boolean = False

    Public Sub New()
        ReDim Data(0)
        ReDim DriveText(0)
    End Sub

    Public ReadOnly Property DriveCount As Integer
        Get
            Return _DriveCount
        End Get
    End Property

    Public Sub GetDrives()
        Dim TmpDrives() As IO.DriveInfo = IO.DriveInfo.GetDrives
        Dim I, TmpLen As Integer
        Dim TmpStr As String = ""

        _DriveCount = 0

        ' UBound is the last index, one less than the drive count, so the arrays can hold every
        ' drive before filtering.
        TmpLen = UBound(TmpDrives)

        ReDim Preserve Data(TmpLen)
        ReDim Preserve DriveText(TmpLen)

        Data(0) = New ClassDriveData()

        DriveText(0) = ""

        For I = 0 To TmpLen
            Try
                If TmpDrives(I).DriveType <> IO.DriveType.Network OrElse IsHaveNetWork Then
                    If TmpDrives(I).IsReady Then
                        Try
                            Data(_DriveCount) = New ClassDriveData()
                            Data(_DriveCount).Name = TmpDrives(I).Name

                            TmpStr = Data(_DriveCount).DriveType

                            ' Widths count bytes in the system default encoding, so a double-byte
                            ' type name uses two columns per character; "Fixed" (5 bytes) gets 7
                            ' spaces.
                            If System.Text.Encoding.Default.GetByteCount(TmpStr) < 12 Then TmpStr &= Space(12 - System.Text.Encoding.Default.GetByteCount(TmpStr))
                            TmpStr &= " " & Data(_DriveCount).Name & " "
                            TmpStr &= Space(9 - System.Text.Encoding.Default.GetByteCount(Data(_DriveCount).TotalSizeStr)) & Data(_DriveCount).TotalSizeStr
                            TmpStr &= Space(9 - System.Text.Encoding.Default.GetByteCount(Data(_DriveCount).TotalFreeSpaceStr)) & Data(_DriveCount).TotalFreeSpaceStr
                            TmpStr &= " " & Data(_DriveCount).VolumeLabel

                            DriveText(_DriveCount) = TmpStr

                            _DriveCount += 1
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Catch ex As Exception

            End Try

        Next

        If _DriveCount > 0 Then
            ReDim Preserve Data(_DriveCount - 1)
            ReDim Preserve DriveText(_DriveCount - 1)
        End If
    End Sub

End Class
