' Lets callers fill an about window's caption, two title labels, body text and images through
' properties that pass straight to the form and its controls. The path-taking setters load an icon
' or bitmap from disk only when the file exists, and otherwise leave the current one unchanged.
' Links in the text open through the shell.
Imports System.IO
Public Class FormAbout
    Public Property SetFormTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property
    Public Property SetTiTle() As String
        Get
            Return LabelTitle.Text
        End Get
        Set(ByVal value As String)
            LabelTitle.Text = value
        End Set
    End Property
    Public Property SetTitleEn() As String
        Get
            Return LabelTitleEn.Text
        End Get
        Set(ByVal value As String)
            LabelTitleEn.Text = value
        End Set
    End Property
    Public Property SetText() As String
        Get
            Return RichTextBox1.Text
        End Get
        Set(ByVal value As String)
            RichTextBox1.Text = value
        End Set
    End Property
    Public Property SetIcon() As Icon
        Get
            Return Me.Icon
        End Get
        Set(ByVal value As Icon)
            Me.Icon = value
        End Set
    End Property
    ''' <summary>
    ''' Write-only: the loaded icon is kept only on the form, so it is read back through SetIcon.
    ''' </summary>
    Public WriteOnly Property SetIconPath() As String
        Set(ByVal value As String)
            If File.Exists(value) = True Then
                Dim Temp123 As New Icon(value)
                Me.Icon = Temp123
            End If
        End Set
    End Property
    Public Property SetImage() As Bitmap
        Get
            ' Returns Nothing when no picture is set; the cast expects a Bitmap, which both
            ' setters here assign.
            Return CType(Me.PictureBox1.Image, Bitmap)
        End Get
        Set(ByVal value As Bitmap)
            PictureBox1.Image = value
        End Set
    End Property
    Public WriteOnly Property SetImagePath() As String
        Set(ByVal value As String)
            If File.Exists(value) = True Then
                Dim Temp123 As New Bitmap(value)
                PictureBox1.Image = Temp123
            End If
        End Set
    End Property
    Public Property SetBackImage() As Bitmap
        Get
            Return CType(Me.BackgroundImage, Bitmap)
        End Get
        Set(ByVal value As Bitmap)
            Me.BackgroundImage = value
        End Set
    End Property
    Public WriteOnly Property SetBackImagePath() As String
        Set(ByVal value As String)
            If File.Exists(value) = True Then
                Dim Temp123 As New Bitmap(value)
                Me.BackgroundImage = Temp123
            End If
        End Set
    End Property
    Private Sub RichTextBox1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        ' The link text goes to the shell to open with its default handler; any exception from
        ' that is dropped, so the window stays open.
        Try : Process.Start(e.LinkText) : Catch ex As Exception : End Try
    End Sub
    Private Sub FormAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
    Public Sub New()
        Call InitializeComponent() '此為設計工具所需的呼叫。 
        '在呼叫 InitializeComponent() 之後加入任何初始設定。
    End Sub
End Class
