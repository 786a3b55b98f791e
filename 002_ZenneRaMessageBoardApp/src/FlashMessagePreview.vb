' Previews a FlashMessage by turning each page on and off in turn. The constructor turns the flash
' rate and on percentage into on and off times, then wraps each drawn page in an InstantScroller
' over a blank background. HandleTimerExpired alternates between showing the next page for the on
' time and filling it with the off colour for the off time.
Imports ZenneRa.Messages
Imports System.Math
Imports ZenneRa.HighResTimer

Public Class FlashMessagePreview
    Inherits MessagePreviewPictureBox

    Private ReadOnly m_Message As FlashMessage
    Private ReadOnly m_ScrollerList As New List(Of Scroller)
    Private ReadOnly m_Timer As Timer

    Private ReadOnly m_MsOnTime As Integer
    Private ReadOnly m_MsOffTime As Integer
    Private m_ActivePageIndex As Integer
    Private m_IsPageOn As Boolean

    Private m_OffBackColor As Color

    Public Sub New(ByVal l_Message As FlashMessage, _
                   ByVal l_PreviewCreator As PreviewImageCreator)
        MyBase.New()
        If l_Message Is Nothing Or l_PreviewCreator Is Nothing Then
            Throw New ArgumentNullException
        End If
        m_Message = DirectCast(l_Message.DeepClone, FlashMessage)
        m_OffBackColor = l_PreviewCreator.BackColor

        ' FlashRate counts flashes per minute, so the period is 60000 divided by it, rounded by
        ' CInt. For example, a rate of 30 gives 2000 ms, and 75 percent on gives 1500 on and 500
        ' off. Taking off as the remainder keeps the two summing to the period.
        Dim l_PeriodInMs As Integer = CInt(60000R / m_Message.FlashRate)
        m_MsOnTime = CInt(m_Message.TimeOnPercent / 100R * l_PeriodInMs)
        m_MsOffTime = l_PeriodInMs - m_MsOnTime

        l_PreviewCreator.Reset()
        Dim l_BlankImage As Bitmap = l_PreviewCreator.Image()
        Image = l_BlankImage
        For Each l_Page As FlashPage In l_Message.PageList
            l_PreviewCreator.Reset()
            l_PreviewCreator.DrawText(l_Page.Text, l_Page.Justification, l_Page.Font)

            m_ScrollerList.Add(New InstantScroller(l_BlankImage, l_PreviewCreator.Image))
        Next

        m_Timer = New Timer
        m_Timer.SynchronizingObject = Me
        m_Timer.Resolution = 0
        AddHandler m_Timer.Tick, AddressOf HandleTimerExpired
    End Sub


    Public Overrides Sub Display()
        If m_Timer.IsRunning Then
            Throw New InvalidOperationException("Already displaying")
        End If
        m_IsPageOn = False
        ' Starting at -1 with the page off makes the first handler call advance to page 0, turn it
        ' on and set the period to the on time.
        m_ActivePageIndex = -1
        m_Timer.Period = 1000
        m_Timer.Start()
        HandleTimerExpired(Nothing, Nothing)
    End Sub


    Public Overrides Sub StopDisplaying()
        If Not m_Timer Is Nothing Then
            m_Timer.Stop()
            m_Timer.Dispose()
        End If

        Using l_Graphics As Graphics = Graphics.FromImage(Image), l_Brush As New SolidBrush(m_OffBackColor)
            l_Graphics.FillRectangle(l_Brush, _
                                     New Rectangle(0, 0, Width, Height))
        End Using
    End Sub


    Private Sub HandleTimerExpired(ByVal sender As Object, _
                                   ByVal e As EventArgs)
        If m_IsPageOn Then
            m_IsPageOn = False
            m_ScrollerList(m_ActivePageIndex).FillViewPort(m_OffBackColor)
            Image = m_ScrollerList(m_ActivePageIndex).ViewPort
            m_Timer.Period = m_MsOffTime

        Else
            m_ActivePageIndex = m_ActivePageIndex + 1
            If m_ActivePageIndex >= m_ScrollerList.Count Then
                m_ActivePageIndex = 0
            End If
            m_IsPageOn = True
            ' Scroll runs each time a page comes on, because the off phase filled this same
            ' viewport with the off colour.
            m_ScrollerList(m_ActivePageIndex).Scroll()
            Image = m_ScrollerList(m_ActivePageIndex).ViewPort
            m_Timer.Period = m_MsOnTime
        End If
    End Sub

End Class
