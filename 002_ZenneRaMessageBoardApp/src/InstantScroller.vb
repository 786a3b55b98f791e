' Reveals the arrival bitmap in a single step: Scroll copies the whole source onto the viewport
' and always returns False.
Imports System.Drawing.Drawing2D

Public Class InstantScroller
    Inherits Scroller

    Public Sub New(l_Background As Bitmap, l_Arrival As Bitmap)
        MyBase.New(l_Background, l_Arrival)
        If l_Background.Size.Equals(l_Arrival.Size) = False Then
            Throw New ArgumentException("Bitmaps must be of identical size")
        End If
    End Sub
    Public Overrides Function Scroll() As Boolean
        Gfx.DrawImage(SourceImage, 0, 0)
        Return False
    End Function
End Class
