Imports System.Drawing
Imports System.Math

Partial Public Class DownScroller
    Inherits Scroller

    Private m_ScrollPixels As Integer
    Private m_SourceRect As Rectangle
    Private m_DestRect As Rectangle

    Public Sub New(ByVal l_Background As Bitmap, _
                   ByVal l_Arrival As Bitmap, _
                   ByVal l_ScrollPixels As Integer)
        ' VB requires the base constructor call first, so it runs before the checks below.
        MyBase.New(l_Background, l_Arrival)

        ' Zero is allowed and moves one pixel a step, since a step of 0 would never finish.
        If l_ScrollPixels < 0 Then Throw New ArgumentOutOfRangeException
        If Not l_Background.Size.Equals(l_Arrival.Size) Then Throw New ArgumentException("Bitmaps must be of identical size")
        m_ScrollPixels = Math.Max(1, l_ScrollPixels)
        Reset()
    End Sub


    ''' <summary>
    ''' Each step moves the source top up by m_ScrollPixels and grows the source and destination
    ''' heights by the same amount, so the band is copied at 1:1 scale.
    ''' </summary>
    Public Overrides Function Scroll() As Boolean
        m_SourceRect.Y -= m_ScrollPixels
        m_SourceRect.Height += m_ScrollPixels
        m_DestRect.Height += m_ScrollPixels

        Gfx.DrawImage(SourceImage, m_DestRect, m_SourceRect, GraphicsUnit.Pixel)

        ' The scroll is finished once the source top is at or above row 0, and Reset readies the
        ' next call to start over. For example, Y of 10 with a step of 4 gives 6, then 2, then -2,
        ' so the third call returns False.
        Dim l_ScrollDataRemains As Boolean = (m_SourceRect.Y > 0)
        If Not l_ScrollDataRemains Then Reset()
        Return l_ScrollDataRemains
    End Function


    ''' <summary>
    ''' Starts with nothing shown: an empty source at the image's bottom and an empty destination
    ''' at the top edge.
    ''' </summary>
    Private Sub Reset()
        m_SourceRect = New Rectangle(0, ViewPort.Height, ViewPort.Width, 0)
        m_DestRect = New Rectangle(0, 0, ViewPort.Width, 0)
    End Sub

End Class
