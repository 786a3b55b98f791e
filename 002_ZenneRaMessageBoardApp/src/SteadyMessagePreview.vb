' Shows a steady message. The constructor renders a blank bitmap and the text bitmap through the
' creator, calling Reset in between so that each is a separate bitmap. It then builds an
' InstantScroller that copies the text onto the blank bitmap. Display runs that copy, and
' StopDisplaying fills the shown bitmap with the back colour again.
Imports ZenneRa.Messages.MessagePage
Imports ZenneRa.Messages

Public Class SteadyMessagePreview
    Inherits MessagePreviewPictureBox

    Public Sub New(l_Message As SteadyMessage, l_PreviewCreator As PreviewImageCreator)
        If (l_Message Is Nothing Or l_PreviewCreator Is Nothing) Then
            Throw New ArgumentNullException()
        End If
        m_Message = l_Message.DeepClone()
        m_OffBackColor = l_PreviewCreator.BackColor

        l_PreviewCreator.Reset()
        Dim l_OffImage As Bitmap = l_PreviewCreator.Image
        MyBase.Image = l_OffImage

        ' A fresh bitmap keeps the text from being drawn onto l_OffImage, which the control is
        ' already showing.
        l_PreviewCreator.Reset()
        l_PreviewCreator.DrawText(m_Message.Page.Text, m_Message.Page.Justification, m_Message.Page.Font)

        m_InstantScroller = New InstantScroller(l_OffImage, l_PreviewCreator.Image)
    End Sub
    Public Overrides Sub Display()
        ' Scroll copies the text bitmap into l_OffImage, which is the ViewPort, so the shown
        ' bitmap now holds the text.
        m_InstantScroller.Scroll()
        MyBase.Image = m_InstantScroller.ViewPort
    End Sub
    Public Overrides Sub StopDisplaying()
        ' Fills the shown bitmap, which is the scroller's viewport, so a later Display draws the
        ' text onto a blank view again.
        Using l_Gfx As Graphics = Graphics.FromImage(Me.Image), l_Brush As New SolidBrush(m_OffBackColor)
            l_Gfx.FillRectangle(l_Brush, New Rectangle(0, 0, Me.Width, Me.Height))
        End Using
    End Sub

    Private m_Message As SteadyMessage
    Private m_InstantScroller As InstantScroller
    Private m_OffBackColor As Color
End Class
