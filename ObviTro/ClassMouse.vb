''' <summary>
''' Holds one control's rectangle and the mouse positions of an edit, and sorts a pointer position
''' against that rectangle. Callers must keep Location and RightLocation current, because neither
''' method works out the corners from Size. IsLocationRectangle tests whether a point lies inside
''' the corners, and IsReSize tests whether it lies on a resize handle. IsReSize returns an
''' ActTypeEnum, the same type that ActType holds.
''' </summary>
Public Class ClassMouse

    ''' <summary>
    ''' Starts as None, the enum's first member, because a new instance zero-fills its fields.
    ''' </summary>
    Public ActType As ActTypeEnum
    Public Location As Point      ' 位置（Panel中的绝对位置）
    Public RightLocation As Point '右下位置  
    Public Size As Size     ' 当前大小 
    Public BeginPoint As Point    ' 开始位置
    Public DownPoint As Point     ' 鼠标按下时位置
    Public EndPoint As Point      ' 结束位置
    Public DecPoint As Point     '保存鼠标按下位置减去控件位置的差
    Public ControlPoint As Point '控件的位置保存

    Public Enum ActTypeEnum
        None
        PaintControl
        MoveControl
        ReSizeLeft
        ReSizeRight
        ReSizeTop
        ReSizeBottom
        ReSizeUpperRight
        ReSizeLowerRight
        ReSizeUpperLeft
        ReSizeLowerLeft
        ''' <summary>
        ''' The editor's names for the handles IsReSize returns; each equals the value above it names.
        ''' </summary>
        ReSizeTopLeft = ReSizeUpperLeft
        ReSizeTopCenter = ReSizeTop
        ReSizeTopRight = ReSizeUpperRight
        ReSizeBottomLeft = ReSizeLowerLeft
        ReSizeBottomCenter = ReSizeBottom
        ReSizeBottomRight = ReSizeLowerRight

    End Enum

    Public Function IsLocationRectangle(ByVal TmpPoint As Point) As Boolean
        Dim bl As Boolean = False
        If Not IsNothing(TmpPoint) Then
            ' The bounds are inclusive, so border pixels count as inside: with Location (10,10)
            ' and RightLocation (50,30), (50,30) gives True and (51,30) gives False.
            If TmpPoint.X >= Me.Location.X AndAlso _
                TmpPoint.X <= Me.RightLocation.X AndAlso _
                TmpPoint.Y >= Me.Location.Y AndAlso _
                TmpPoint.Y <= Me.RightLocation.Y Then
                bl = True
                Return bl
            End If
            bl = False
            Return bl
        End If
        Return bl
    End Function

    ''' <summary>
    ''' Does the same inclusive test as the Point overload but takes the coordinates separately.
    ''' </summary>
    Public Function IsLocationRectangle(ByVal TmpX As Integer, ByVal TmpY As Integer) As Boolean
        Dim bl As Boolean = False
        If TmpX >= Me.Location.X AndAlso _
            TmpX <= Me.RightLocation.X AndAlso _
            TmpY >= Me.Location.Y AndAlso _
            TmpY <= Me.RightLocation.Y Then
            bl = True
            Return bl
        End If
        bl = False
        Return bl
    End Function


    ''' <summary>
    ''' Tests the corners first with a 5-pixel box (±2), then the edges with a 3-pixel band (±1)
    ''' that stops 2 pixels short of each corner; the first match is returned.
    ''' </summary>
    Public Function IsReSize(ByVal TmpX As Integer, ByVal TmpY As Integer) As ActTypeEnum
        Dim act As ActTypeEnum = ActTypeEnum.None
        Dim bl As Boolean = False
        ' With Location (10,10) and RightLocation (50,30), the point (11,29) fails this box but
        ' falls in the next one (x 8..12, y 28..32), so it gives ReSizeLowerLeft.
        If TmpX >= Me.Location.X - 2 AndAlso _
            TmpX <= Me.Location.X + 2 AndAlso _
            TmpY >= Me.Location.Y - 2 AndAlso _
            TmpY <= Me.Location.Y + 2 Then
            bl = True
        End If
        If bl Then
            Return ActTypeEnum.ReSizeUpperLeft
        End If
        If TmpX >= Me.Location.X - 2 AndAlso _
            TmpX <= Me.Location.X + 2 AndAlso _
            TmpY >= Me.RightLocation.Y - 2 AndAlso _
            TmpY <= Me.RightLocation.Y + 2 Then
            bl = True
        End If
        If bl Then
            Return ActTypeEnum.ReSizeLowerLeft
        End If
        If TmpX >= Me.RightLocation.X - 2 AndAlso _
            TmpX <= Me.RightLocation.X + 2 AndAlso _
            TmpY >= Me.Location.Y - 2 AndAlso _
            TmpY <= Me.Location.Y + 2 Then
            bl = True
        End If
        If bl Then
            Return ActTypeEnum.ReSizeUpperRight
        End If
        If TmpX >= Me.RightLocation.X - 2 AndAlso _
            TmpX <= Me.RightLocation.X + 2 AndAlso _
            TmpY >= Me.RightLocation.Y - 2 AndAlso _
            TmpY <= Me.RightLocation.Y + 2 Then
            bl = True
        End If
        If bl Then
            Return ActTypeEnum.ReSizeLowerRight
        End If
        ' The edge bands touch the corner boxes at Location.Y+2, and there the earlier corner test
        ' wins: (10,12) gives ReSizeUpperLeft, while (10,20) gives ReSizeLeft.
        If TmpX >= Me.Location.X - 1 AndAlso _
            TmpX <= Me.Location.X + 1 AndAlso _
            TmpY >= Me.Location.Y + 2 AndAlso _
            TmpY <= Me.RightLocation.Y - 2 Then
            bl = True
        End If
        If bl Then
            Return ActTypeEnum.ReSizeLeft
        End If
        If TmpX >= Me.RightLocation.X - 1 AndAlso _
           TmpX <= Me.RightLocation.X + 1 AndAlso _
           TmpY >= Me.Location.Y + 2 AndAlso _
           TmpY <= Me.RightLocation.Y - 2 Then
            bl = True
        End If
        If bl Then
            Return ActTypeEnum.ReSizeRight
        End If
        If TmpX >= Me.Location.X + 2 AndAlso _
            TmpX <= Me.RightLocation.X - 2 AndAlso _
            TmpY >= Me.Location.Y - 1 AndAlso _
            TmpY <= Me.Location.Y + 1 Then
            bl = True
        End If
        If bl Then
            Return ActTypeEnum.ReSizeTop
        End If
        If TmpX >= Me.Location.X + 2 AndAlso _
            TmpX <= Me.RightLocation.X - 2 AndAlso _
            TmpY >= Me.RightLocation.Y - 1 AndAlso _
            TmpY <= Me.RightLocation.Y + 1 Then
            bl = True
        End If
        If bl Then
            Return ActTypeEnum.ReSizeBottom
        End If
        ' This is reached by a point inside the rectangle but off every handle, such as (30,20),
        ' and by any point outside it.
        Return act
    End Function
End Class
