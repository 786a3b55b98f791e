Imports System.Drawing.Drawing2D

Partial Public Class UpScroller
    Inherits Scroller

    ''' <summary>
    ''' Slides the arrival image up into the viewport, m_ScrollPixels rows per Scroll call. Both
    ''' bitmaps must be the same size.
    ''' </summary>
    Public Sub New(l_Background As Bitmap, l_Arrival As Bitmap, l_ScrollPixels As Integer)
        MyBase.New(l_Background, l_Arrival)

        If l_ScrollPixels < 0 Then
            Throw New ArgumentOutOfRangeException()
        End If
        If l_Background.Size.Equals(l_Arrival.Size) = False Then
            Throw New ArgumentException("Bitmaps must be of identical size")
        End If

        ' A step of 0 would never finish, so it moves one pixel.
        m_ScrollPixels = Math.Max(1, l_ScrollPixels)

        Reset()
    End Sub
    ''' <summary>
    ''' The source and destination heights grow by the same amount, so the strip is drawn
    ''' unscaled.
    ''' </summary>
    Public Overrides Function Scroll() As Boolean
        m_SourceRect.Height += m_ScrollPixels
        m_DestRect.Y -= m_ScrollPixels
        m_DestRect.Height += m_ScrollPixels

        Gfx.DrawImage(SourceImage, m_DestRect, m_SourceRect, GraphicsUnit.Pixel)

        ' True means more steps remain. On completion the state is reset so the next call
        ' starts over.
        Dim l_ScrollDataRemains As Boolean = m_DestRect.Y > 0
        If l_ScrollDataRemains = False Then
            Reset()
        End If
        Return l_ScrollDataRemains
    End Function

    ''' <summary>
    ''' Starts with nothing shown: an empty source at the image's top and an empty destination at
    ''' the bottom edge.
    ''' </summary>
    Private Sub Reset()
        m_SourceRect = New Rectangle(0, 0, ViewPort.Width, 0)
        m_DestRect = New Rectangle(0, ViewPort.Height, ViewPort.Width, 0)
    End Sub

    Private m_ScrollPixels As Integer
    Private m_SourceRect As Rectangle
    Private m_DestRect As Rectangle

End Class
