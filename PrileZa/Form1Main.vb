' Declares the designer-side half of the main window: the WithEvents menu items, panels, labels,
' buttons, check boxes and media player control, together with form-level state for the
' auto-update thread, search, filtering and column names. Keeping controls in WithEvents fields
' lets handlers declared elsewhere with Handles attach to their events. The constructor and
' Dispose frame the form's lifetime around the shared components container.
Imports PrileZa.ClassNdxLangGenderOne
Imports system.IO
Imports System.Runtime.InteropServices
Imports JkDataView.JkDataView
Imports PrileZa.ClassFilterCollection
Imports PrileZa.ClassSongList

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1Main
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Fomr1MenuItemSortUdb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBoxSinger1Country As System.Windows.Forms.ComboBox
    Friend WithEvents PanelSongMode As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxIsHdHaveNetwork As System.Windows.Forms.CheckBox
    Friend WithEvents Form1ButtonHdReNew As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Form1LabelHdVolumeLabel As System.Windows.Forms.Label
    Friend WithEvents Form1LabelHdTotalFreeSpace As System.Windows.Forms.Label
    Friend WithEvents Form1LabelHdTotalSize As System.Windows.Forms.Label
    Friend WithEvents Form1LabelHdName As System.Windows.Forms.Label
    Friend WithEvents Form1LabelHdType As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItemDefPinyin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDefPinyinTw As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDefPinyinCn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonSortUdb As System.Windows.Forms.Button
    Friend WithEvents MenuItemPrintSongPaper As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPrintSongPaperLang As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPrintSongPaperLangCN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPrintSongPaperGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemPrintSongPaperGroupCN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxFavorites As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxProtect As System.Windows.Forms.CheckBox
    Friend WithEvents LabelSelectCategory As System.Windows.Forms.Label
    Friend WithEvents AxWindowsMediaPlayer1 As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents Form1MenuTransform As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Form1MenuTransform4Menu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Form1MenuTransform8Menu As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Created together with the main form, so the same Form3AddSong instance is reused each time
    ''' it is referenced.
    ''' </summary>
    Dim AddSongFm As New Form3AddSong

#Region "自动升级设置" '自动升级设置

    ''' <summary>
    ''' The thread object is built at field initialization but does not run GoAutoUpDate until Start
    ''' is called, and a Thread can only be started once.
    ''' </summary>
    Dim CheckAutoUpdate As New System.Threading.Thread(AddressOf GoAutoUpDate) '声明线程,准备调用GoAutoUpDate()本地方法
    Dim HaveUpDateStr As String = ""
    Dim UpDateExe As String = "update3.exe" '升级的EXE文件
    Dim UpUpDate As String = "update3.upd" '自动升级配置文件名


#End Region


#Region "全局数据"
    Public SelectHD As String = ""
#End Region

#Region "运行状态信息"
    Dim IsShowSongListRun As Boolean = True
#End Region

#Region "现行暂用"
    Dim IsEditTextBox As Boolean = True
#End Region

#Region "FilterIndexs 索引筛选列表"
    ''' <summary>
    ''' Allocated up front, so it starts as an empty list rather than Nothing.
    ''' </summary>
    Public FilterIndexs As New List(Of Integer)
#End Region

#Region "UDB信息列名"
    ''' <summary>
    ''' Only declared, not allocated, so it stays Nothing until something assigns it and must not be
    ''' indexed before then.
    ''' </summary>
    Public ColumnNames() As String
#End Region

#Region "公共变量"
    Public ActOk As Boolean = False
    ''' <summary>
    ''' Because it is WithEvents, any Handles InputSelectList handlers follow the field if a new
    ''' instance is assigned.
    ''' </summary>
    Public WithEvents InputSelectList As New ClassInputSelectList
    Dim _FormEnabled As Boolean = True
    ''' <summary>
    ''' Starts at -1, which is before the first valid list index 0.
    ''' </summary>
    Dim FindIndex As Integer = -1
    Dim FindStr As String = ""
    Dim FindMode As FindModeType = FindModeType.FindNo

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            ' When disposing is False, the managed components are left alone and only the base
            ' cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
