' Reveals the arrival bitmap from both side edges towards the centre. Each Scroll call widens a
' strip at the left edge and a strip at the right edge by half the step, and copies those same
' regions from the source onto the viewport. When the strips meet, Scroll resets and returns
' False.
Imports System.Drawing.Drawing2D

Partial Public Class InScroller
    Inherits Scroller

    Public Sub New(l_Background As Bitmap, l_Arrival As Bitmap, l_ScrollPixels As Integer)
        MyBase.New(l_Background, l_Arrival)
        If l_ScrollPixels < 0 Then
            Throw New ArgumentOutOfRangeException()
        End If
        ' The base constructor runs first and rejects a null bitmap, so Size is only read here on
        ' real bitmaps.
        If l_Background.Size.Equals(l_Arrival.Size) = False Then
            Throw New ArgumentException("Bitmaps must be of identical size")
        End If
        ' Each side moves half the step, so a step of 0 or 1 moves each side one pixel.
        m_ScrollPixels = Math.Max(2, l_ScrollPixels)
        Reset()
    End Sub
    Public Overrides Function Scroll() As Boolean
        ' Converting the Double to Integer rounds to nearest with halves to even: a step of 12
        ' gives 6, 3 gives 2 and 5 gives 2.
        Dim l_ScrollPoint As Integer = m_ScrollPixels / 2

        m_LeftRect.Width += l_ScrollPoint
        m_RightRect.X -= l_ScrollPoint
        m_RightRect.Width += l_ScrollPoint

        Gfx.DrawImage(SourceImage, m_RightRect, m_RightRect, GraphicsUnit.Pixel)
        Gfx.DrawImage(SourceImage, m_LeftRect, m_LeftRect, GraphicsUnit.Pixel)

        ' For a width of 576 and a step of 12, the 48th call makes both edges 288, so this is
        ' False.
        Dim l_ScrollDataRemains As Boolean = m_LeftRect.Right < m_RightRect.Left
        If l_ScrollDataRemains = False Then
            Reset()
        End If
        Return l_ScrollDataRemains
    End Function
    ''' <summary>
    ''' Starts with nothing shown: an empty rectangle at each edge.
    ''' </summary>
    Private Sub Reset()
        m_LeftRect = New Rectangle(0, 0, 0, ViewPort.Height)
        m_RightRect = New Rectangle(ViewPort.Width, 0, 0, ViewPort.Height)
    End Sub

    Private m_ScrollPixels As Integer
    Private m_LeftRect As Rectangle
    Private m_RightRect As Rectangle
End Class
