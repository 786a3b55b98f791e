Imports System.Windows.Forms.Form

Partial Public Class PreviewForm
    Inherits System.Windows.Forms.Form


    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Wraps a preview control for display and throws ArgumentNullException when it is Nothing.
    ''' </summary>
    Public Sub New(l_MessagePreview As MessagePreviewPictureBox)
        InitializeComponent()
        If l_MessagePreview Is Nothing Then
            Throw New ArgumentNullException()
        End If
        m_MessagePreview = l_MessagePreview
        m_MessagePreview.Location = New Point(ImageMargin, ImageMargin)
        ' 26 is ImageMargin on both sides. Sizing the client area leaves the title bar to the
        ' window manager: a 576x42 preview gives a 602x68 client area.
        Me.ClientSize = New Size(m_MessagePreview.Width + 26, m_MessagePreview.Height + 26)

        Me.Controls.Add(m_MessagePreview)
    End Sub

    ''' <summary>
    ''' Starts the preview when the form loads and stops it when the form closes, so nothing
    ''' draws into a form that is going away.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        If m_MessagePreview IsNot Nothing Then
            m_MessagePreview.Display()
        End If
        MyBase.OnLoad(e)
    End Sub
    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        If m_MessagePreview IsNot Nothing Then
            m_MessagePreview.StopDisplaying()
        End If
        MyBase.OnClosing(e)
    End Sub

    Private Const ImageMargin As Integer = 13
    Private m_MessagePreview As MessagePreviewPictureBox


End Class
