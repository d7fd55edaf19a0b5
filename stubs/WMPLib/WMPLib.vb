' Stand-in for the Windows Media Player ActiveX control (AxWMPLib.AxWindowsMediaPlayer and its WMPLib
' settings), which is COM and not on Mono. A plain WinForms control that takes the URL and the settings
' the forms set and plays nothing: no media renderer or sound device is rebuilt here.
Namespace Global.AxWMPLib

    Public Class AxWindowsMediaPlayer
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        ''' <summary>The media file to play; kept only.</summary>
        Public Property URL As String = ""

        ''' <summary>Player settings (autoStart); kept only.</summary>
        Public ReadOnly Property settings As New Global.WMPLib.WMPSettings

        ''' <summary>Designer state of the ActiveX control; may be Nothing and is not used.</summary>
        Public Property OcxState As System.Windows.Forms.AxHost.State

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Global.WMPLib

    Public Class WMPSettings
        Public Property autoStart As Boolean = True
    End Class

End Namespace
