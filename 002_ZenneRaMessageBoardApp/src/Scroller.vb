' Base for transitions that draw a source bitmap onto a viewport bitmap step by step. The
' constructor keeps both bitmaps and opens one Graphics on the viewport. Subclasses draw through
' it in Scroll and return True while steps remain. ViewPort is the background bitmap the caller
' passed in, so each step changes that bitmap.
Imports System.Drawing.Drawing2D

Public MustInherit Class Scroller
    Public Sub New(l_Background As Bitmap, l_SourceImage As Bitmap)
        If (l_Background Is Nothing Or l_SourceImage Is Nothing) Then
            Throw New ArgumentNullException()
        End If

        SourceImage = l_SourceImage
        ViewPort = l_Background

        Gfx = Graphics.FromImage(ViewPort)
        Gfx.PixelOffsetMode = PixelOffsetMode.Half
    End Sub
    Public Property ViewPort As Bitmap
        Private Set(value As Bitmap)
            m_ViewPort = value
        End Set
        Get
            Return m_ViewPort
        End Get
    End Property
    Protected Property Gfx As Graphics
        Set(value As Graphics)
            m_Graphics = value
        End Set
        Get
            Return m_Graphics
        End Get
    End Property

    ''' <summary>
    ''' Draws through the same Graphics as Scroll, so it can blank the viewport between transitions.
    ''' </summary>
    Public Sub FillViewPort(l_Color As Color)
        Using l_Brush As New SolidBrush(l_Color)
            Gfx.FillRectangle(l_Brush, New Rectangle(0, 0, m_ViewPort.Width, m_ViewPort.Height))
        End Using
    End Sub
    Protected Property SourceImage As Bitmap
        Set(value As Bitmap)
            m_SourceImage = value
        End Set
        Get
            Return m_SourceImage
        End Get
    End Property

    ''' <summary>
    ''' Each call draws one step and returns True while more steps remain. The classes shown here
    ''' return False on the final step.
    ''' </summary>
    Public MustOverride Function Scroll() As Boolean

    Private m_ViewPort As Bitmap ' the image that is displayed when we scroll
    Private m_SourceImage As Bitmap
    Private m_Graphics As Graphics
End Class
