' Keeps the selectable target disc sizes and the chosen one. The constructor copies every
' EnumDiscType value into four parallel arrays that share one index, which SelectIndex uses to map
' a list position to a disc type. SelectSize yields bytes: the enum value, or for User_Custom the
' custom size, which is kept at 100 MB or more.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal


''' <summary>
''' udb目标盘 大小选择
''' </summary>
''' <remarks></remarks>
Public Class ClassDiscType

    Enum EnumDiscType As Long
        ''' <summary>
        ''' Each value is a size in bytes: 100 * 1048576 = 104,857,600.
        ''' </summary>
        Mini_CD = 100 * 1048576
        Mini_CD2 = 200 * 1048576
        CD = 600 * 1048576
        ''' <summary>
        ''' The L suffix keeps the product in Long, because 4 * 1024 * 1048576 = 4,294,967,296 would
        ''' overflow Integer.
        ''' </summary>
        DVD_D5 = 4L * 1024 * 1048576 'DVD5
        DVD_D9 = 8L * 1024 * 1048576  'DVD9
        User_Custom = 0
    End Enum


    Public Const MBytes As Long = CType(1 * 1048576, Long)

    Public EnumTypes As EnumDiscType()
    Public EnumValues() As Long
    Public EnumNames() As String
    Public EnumNamesUpper() As String
    Public ItemCount As Integer = 0

    '最小自定义大小为 100MB
    Private MinSize As Long = 100 * MBytes

    Sub New()
        GetEnumValuesNames()

        ItemCount = EnumValues.Length

    End Sub

    Public Property UserCustomSize As Long

        Get
            Return _UserCustomSize
        End Get
        Set(value As Long)
            ' Clamps to the minimum, so setting 50 MB stores 104,857,600.
            If value < MinSize Then
                value = MinSize
            End If

            _UserCustomSize = value
        End Set
    End Property
    Private _UserCustomSize As Long = 100 * 1048576  '100mb

    Public SelectType As EnumDiscType

    ReadOnly Property SelectSize As Long
        Get
            If SelectType = EnumDiscType.User_Custom Then
                Return UserCustomSize
            Else
                ' Disc types carry their byte size as the enum value, so CD returns 629,145,600.
                Return SelectType
            End If
        End Get
    End Property

    Property SelectIndex As Integer
        Get
            Return Array.IndexOf(EnumTypes, SelectType)
        End Get
        Set(value As Integer)
            ' Out-of-range indexes are ignored and leave the selection unchanged.
            If (value >= 0) AndAlso (value < EnumTypes.Length) Then
                SelectType = EnumTypes(value)
            End If
        End Set
    End Property


    Private Sub GetEnumValuesNames()

        ' Enum.GetValues returns the values sorted by magnitude, so User_Custom (0) lands at index
        ' 0.
        Dim vals() As Long = System.Enum.GetValues(GetType(EnumDiscType))

        ReDim EnumValues(vals.Length - 1)
        ReDim EnumNames(vals.Length - 1)
        ReDim EnumNamesUpper(vals.Length - 1)
        ReDim EnumTypes(vals.Length - 1)

        Dim index As Integer = -1
        For Each type As Long In vals
            index += 1

            Dim discType As EnumDiscType = type
            EnumValues(index) = type
            EnumNames(index) = discType.ToString.Trim
            EnumNamesUpper(index) = EnumNames(index).ToUpper
            EnumTypes(index) = discType
        Next

    End Sub

End Class
