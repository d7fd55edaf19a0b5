''' <summary>
''' Holds a snapshot of one drive's name, label, type, sizes, format and readiness, taken from
''' IO.DriveInfo when Name is set; the other properties only read that snapshot and never refresh
''' it. Setting Name trims the value and does nothing if it equals the stored name. Otherwise it
''' clears every field and, for a non-empty value, reads them all again. The stored name is
''' DriveInfo's normalized root, so setting "C" stores "C:\" and a later "C" refreshes again. If
''' DriveInfo throws, for example on a drive that is not ready, the exception propagates with fields
''' cleared or partly filled. BytesToStr scales by powers of 1024 to two decimals: 1023 gives
''' "1023B", 1536 gives "1.50KB", 3221225472 gives "3.00GB", and a negative value matches no case
''' and gives "".
''' </summary>
Public Class ClassDriveData
    Private _Name As String = ""
    Private _VolumeLabel As String = ""
    Private _DriveType As String = ""
    Private _TotalSize As Long = 0
    Private _TotalFreeSpace As Long = 0
    Private _Format As String = ""
    Private _IsReady As Boolean = False

    Public Sub New()
        _Name = ""
        _VolumeLabel = ""
        _DriveType = ""
        _TotalSize = 0
        _TotalFreeSpace = 0
        _Format = ""
        _IsReady = False
    End Sub

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            Dim TmpDrive As IO.DriveInfo
            value = value.Trim
            If value <> _Name Then
                _Name = ""
                _VolumeLabel = ""
                _DriveType = ""
                _TotalSize = 0
                _TotalFreeSpace = 0
                _Format = ""
                _IsReady = False

                If value <> "" Then
                    TmpDrive = New IO.DriveInfo(value)
                    _Name = TmpDrive.Name
                    _VolumeLabel = TmpDrive.VolumeLabel
                    _DriveType = TmpDrive.DriveType.ToString
                    _TotalSize = TmpDrive.TotalSize
                    _TotalFreeSpace = TmpDrive.TotalFreeSpace
                    _Format = TmpDrive.DriveFormat
                    _IsReady = TmpDrive.IsReady
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property VolumeLabel() As String
        Get
            Return _VolumeLabel
        End Get
    End Property

    Public ReadOnly Property DriveType() As String
        Get
            Return _DriveType
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Long
        Get
            Return _TotalSize
        End Get
    End Property

    Public ReadOnly Property TotalFreeSpace() As Long
        Get
            Return _TotalFreeSpace
        End Get
    End Property

    Public ReadOnly Property Format() As String
        Get
            Return _Format
        End Get
    End Property

    Public ReadOnly Property IsReady() As Boolean
        Get
            Return _IsReady
        End Get
    End Property

    Public ReadOnly Property TotalSizeStr() As String
        Get
            Return BytesToStr(TotalSize)
        End Get
    End Property

    Public ReadOnly Property TotalFreeSpaceStr() As String
        Get
            Return BytesToStr(TotalFreeSpace)
        End Get
    End Property

    Public Function BytesToStr(ByVal TmpVal As Long) As String
        Dim TmpGB, TmpKB, TmpMB, TmpTB As Long
        Dim TmpStr As String = ""

        TmpKB = 1024
        TmpMB = TmpKB * 1024
        TmpGB = TmpMB * 1024
        TmpTB = TmpGB * 1024

        Select Case TmpVal
            Case 0 To TmpKB - 1
                Return TmpVal.ToString & "B"
            Case TmpKB To TmpMB - 1
                TmpStr = Strings.Format(TmpVal / TmpKB, "0.00KB")
            Case TmpMB To TmpGB - 1
                TmpStr = Strings.Format(TmpVal / TmpMB, "0.00MB")
            Case TmpGB To TmpTB - 1
                TmpStr = Strings.Format(TmpVal / TmpGB, "0.00GB")
            Case Is >= TmpTB
                TmpStr = Strings.Format(TmpVal / TmpTB, "0.00TB")
        End Select

        Return TmpStr
    End Function
End Class
