Imports System.Drawing.Drawing2D

Partial Public Class OutScroller
    Inherits Scroller

    ''' <summary>
    ''' Reveals the arrival image from the centre outward. The same rectangle is used as source
    ''' and destination, so pixels are never moved.
    ''' </summary>
    Public Sub New(l_Background As Bitmap, l_Arrival As Bitmap, l_ScrollPixels As Integer)
        MyBase.New(l_Background, l_Arrival)

        If l_ScrollPixels < 0 Then
            Throw New ArgumentOutOfRangeException()
        End If
        If l_Background.Size.Equals(l_Arrival.Size) = False Then
            Throw New ArgumentException("Bitmaps must be of identical size")
        End If

        ' Each edge moves half the step, so a step of 0 or 1 moves each edge one pixel.
        m_ScrollPixels = Math.Max(2, l_ScrollPixels)
        Reset()
    End Sub
    Public Overrides Function Scroll() As Boolean
        ' CInt rounds half to even: a step of 5 moves the left edge 2 and the right edge 3.
        m_Rectangle.X -= CInt(m_ScrollPixels / 2)
        m_Rectangle.Width += m_ScrollPixels

        Gfx.DrawImage(SourceImage, m_Rectangle, m_Rectangle, GraphicsUnit.Pixel)

        ' Finishes once the left edge reaches 0, then resets for replay.
        Dim l_ScrollDataRemains As Boolean = m_Rectangle.Left > 0
        If l_ScrollDataRemains = False Then
            Reset()
        End If
        Return l_ScrollDataRemains
    End Function
    ''' <summary>
    ''' Starts with nothing shown: an empty rectangle at the centre.
    ''' </summary>
    Private Sub Reset()
        m_Rectangle = New Rectangle(ViewPort.Width \ 2, 0, 0, ViewPort.Height)
    End Sub

    Private m_ScrollPixels As Integer
    Private m_Rectangle As Rectangle
End Class
