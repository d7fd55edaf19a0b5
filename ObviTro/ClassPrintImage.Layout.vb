Partial Public Class ClassPrintImage
    ''' <summary>
    ''' White back colour (shown only with IsShowBackColor), empty name, tag and image path, and a
    ''' 100 x 100 box, so that a box with no picture yet shows its placeholder.
    ''' </summary>
    Public Sub New()
        BackColor = New ClassColor(Color.White)
        Tag = ""
        _Name = ""
        _ImagePath = ""
        _Size = New Size(100, 100)
    End Sub

#Region "AutoSize"
    ''' <summary>
    ''' ImageSize: Size becomes the size of the loaded picture; with no picture Size stays. The
    ''' picture is drawn unscaled in every mode, so the other modes change nothing.
    ''' </summary>
    Private Sub ChangeAutoSize()
        If _AutoSize = AutoSizeType.ImageSize AndAlso _Image IsNot Nothing Then
            _Size = _Image.Size
        End If
    End Sub
#End Region

#Region "Align"
    ''' <summary>
    ''' Places the box in the printable area of TmpArea, by the same rules as ClassPrintLabel:
    ''' TopLeft to BottomRight set X and Y, Left/Center/Right only X, Top/Middle/Bottom only Y,
    ''' None keeps Location.
    ''' </summary>
    Protected Sub ChangeAlign(ByVal TmpArea As ClassPrintAreaInfo)
        _Location = TmpArea.AlignLocation(_Align, _Location, _Size)
    End Sub
#End Region
End Class
