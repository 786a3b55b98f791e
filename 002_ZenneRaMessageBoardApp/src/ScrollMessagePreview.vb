Imports ZenneRa.Messages
Imports ZenneRa.HighResTimer

''' <summary>
''' Moves the text across the view one LED column per timer tick: it enters at the right edge and
''' leaves at the left, then starts over until stopped. Mirrored text moves the other way.
''' </summary>
Public Class ScrollMessagePreview
    Inherits MessagePreviewPictureBox

    Private ReadOnly m_Message As ScrollMessage
    Private ReadOnly m_TextImages As New List(Of Bitmap)
    Private ReadOnly m_StepPixels As Integer
    Private ReadOnly m_Graphics As Graphics
    Private m_Timer As Timer
    Private m_Offset As Integer
    Private m_OffBackColor As Color

    ''' <summary>
    ''' Period in ms between steps, about 60 columns a second.
    ''' </summary>
    Private Const ScrollPeriod As Integer = 16

    Public Sub New(ByVal l_Message As ScrollMessage, _
                   ByVal l_PreviewCreator As PreviewImageCreator)
        MyBase.New()
        If l_Message Is Nothing Or l_PreviewCreator Is Nothing Then
            Throw New ArgumentNullException
        End If
        m_Message = DirectCast(l_Message.DeepClone, ScrollMessage)
        m_OffBackColor = l_PreviewCreator.BackColor
        ' One LED column in final pixels.
        m_StepPixels = CInt(l_PreviewCreator.HorizontalResizeRatio)

        ' The blank view is shown until display starts, and each step redraws it.
        l_PreviewCreator.Reset()
        Image = l_PreviewCreator.Image
        m_Graphics = Graphics.FromImage(Image)

        ' One image as wide as long text would pass the 32767-pixel bitmap width Mono allows, so
        ' the text is padded with spaces to whole views and drawn one view per image: 16 plain or 8
        ' bold characters.
        Dim l_ViewChars As Integer = PreviewImageCreator.BaseImageWidth \ If(m_Message.Page.Font.IsBold, 12, 6)
        Dim l_Text As String = m_Message.Page.Text
        l_Text = l_Text.PadRight(((l_Text.Length + l_ViewChars - 1) \ l_ViewChars) * l_ViewChars)
        For i = 0 To l_Text.Length - 1 Step l_ViewChars
            l_PreviewCreator.Reset()
            l_PreviewCreator.DrawScrollText(l_Text.Substring(i, l_ViewChars), m_Message.Page.Font)
            m_TextImages.Add(l_PreviewCreator.Image)
        Next

        m_Timer = New Timer
        m_Timer.SynchronizingObject = Me
        m_Timer.Resolution = 0
        m_Timer.Period = ScrollPeriod
        AddHandler m_Timer.Tick, AddressOf HandleTimerExpired
    End Sub


    Public Overrides Sub Display()
        If m_Timer.IsRunning Then
            Throw New InvalidOperationException("Already displaying")
        End If
        m_Offset = 0
        m_Timer.Start()
        HandleTimerExpired(Nothing, Nothing)
    End Sub


    Public Overrides Sub StopDisplaying()
        If Not m_Timer Is Nothing Then
            m_Timer.Stop()
            m_Timer.Dispose()
            m_Timer = Nothing
        End If

        m_Graphics.Clear(m_OffBackColor)
        Invalidate()
    End Sub


    ''' <summary>
    ''' Draws the text m_Offset pixels in from the right edge, each view image following the one
    ''' before (mirrored: from the left edge, each to the left of the one before), then advances
    ''' one column. Once the text has left the view the offset starts again at 0.
    ''' </summary>
    Private Sub HandleTimerExpired(ByVal sender As Object, _
                                   ByVal e As EventArgs)
        m_Graphics.Clear(m_OffBackColor)
        For i = 0 To m_TextImages.Count - 1
            Dim l_Left As Integer = Image.Width * (i + 1) - m_Offset
            If m_Message.Page.Font.IsMirrored Then
                l_Left = m_Offset - Image.Width * (i + 1)
            End If
            If Math.Abs(l_Left) < Image.Width Then
                m_Graphics.DrawImage(m_TextImages(i), l_Left, 0)
            End If
        Next
        Invalidate()

        m_Offset += m_StepPixels
        If m_Offset > Image.Width * (m_TextImages.Count + 1) Then
            m_Offset = 0
        End If
    End Sub

End Class
