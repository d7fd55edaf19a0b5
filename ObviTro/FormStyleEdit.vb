' Windows Forms window that owns its designer components, declares scroll bars, toolbar buttons
' and a tooltip text box with events, and holds per-form state such as zoom, a selection object, a
' print object, a mouse object, a background bitmap and a copy buffer. Every field initializer
' runs before the constructor's InitializeComponent call.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormStyleEdit
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' Components are released only on explicit disposal, not on the finalizer path where
            ' disposing is False.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents VScrollBarAttrib As System.Windows.Forms.VScrollBar
    Friend WithEvents HScrollBarAttrib As System.Windows.Forms.HScrollBar
    Friend WithEvents ToolStripButtonZoomAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonDec As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents TextBoxAttribTooltip As System.Windows.Forms.TextBox

    Dim BaseWidth As Integer = 827
    Dim BaseHeight As Integer = 1169
    Dim ZoomVal As Integer = 100

    Dim ControlList As New ArrayList
    Dim SelData As New ClassSelectType

    Dim WithEvents ViewPrint As New ClassPrint '閲覧用

    Dim Mouse As New ClassMouse

    Dim BackImage As New Bitmap(10, 10)

    Dim _PrinterName As String = ""
    Public ScrollOffset As Integer = 100

    ''' <summary>
    ''' Declared as Object and starts as Nothing.
    ''' </summary>
    Dim ControlCopyBuffer As Object = Nothing

    Dim IsAttribChange As Boolean = True
    Dim IsAttribEdit As Boolean = False

    ''' <summary>
    ''' The WithEvents controls stay Nothing until InitializeComponent creates and assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
