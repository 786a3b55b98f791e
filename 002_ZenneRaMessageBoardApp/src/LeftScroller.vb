Imports System.Drawing.Drawing2D

Partial Public Class LeftScroller
    Inherits Scroller

    ''' <summary>
    ''' Slides the arrival image in from the right, m_ScrollPixels columns per Scroll call. Both
    ''' bitmaps must be the same size.
    ''' </summary>
    Public Sub New(l_Background As Bitmap, l_SourceImage As Bitmap, l_ScrollPixels As Integer)
        MyBase.New(l_Background, l_SourceImage)

        If l_ScrollPixels < 0 Then
            Throw New ArgumentOutOfRangeException()
        End If
        If l_Background.Size.Equals(l_SourceImage.Size) = False Then
            Throw New ArgumentException("Images must be of identical size")
        End If

        ' A step of 0 would never finish, so it moves one pixel.
        m_ScrollPixels = Math.Max(1, l_ScrollPixels)

        Reset()
    End Sub
    Public Overrides Function Scroll() As Boolean
        m_SourceRect.Width += m_ScrollPixels
        ' The destination moves left as both widths grow equally, so the image's left part
        ' enters first and is never scaled.
        m_DestRect.X -= m_ScrollPixels
        m_DestRect.Width += m_ScrollPixels

        Gfx.DrawImage(SourceImage, m_DestRect, m_SourceRect, GraphicsUnit.Pixel)

        ' Stays True until the destination reaches column 0. The reset then lets the
        ' transition replay.
        Dim l_ScrollDataRemains As Boolean = m_DestRect.X > 0
        If l_ScrollDataRemains = False Then
            Reset()
        End If
        Return l_ScrollDataRemains
    End Function

    ''' <summary>
    ''' Starts with nothing shown: an empty destination at the right edge and an empty source at
    ''' the image's left edge.
    ''' </summary>
    Private Sub Reset()
        m_SourceRect = New Rectangle(0, 0, 0, ViewPort.Height)
        m_DestRect = New Rectangle(ViewPort.Width, 0, 0, ViewPort.Height)
    End Sub

    Private m_ScrollPixels As Integer
    Private m_SourceRect As Rectangle
    Private m_DestRect As Rectangle
End Class
