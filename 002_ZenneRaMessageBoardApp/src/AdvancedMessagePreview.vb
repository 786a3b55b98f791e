' Plays an AdvancedMessage as a preview. Each page's text is drawn once and paired with a scroller
' that carries it onto a blank background, and the pages are then cycled on a timer. The
' constructor builds this per-page list from a deep clone of the message, using one
' PreviewImageCreator whose Reset and DrawText calls must come before each scroller is made.
' HandleTimerExpired moves each page through two phases: a scroll phase that ticks at the page's
' step period until its scroller reports no more data, then a hold phase lasting TimeOn.
' StopDisplaying ends the timer and paints the image in the off colour.
Imports ZenneRa.Messages
Imports System.Diagnostics
Imports System.Math
Imports System.Drawing
Imports ZenneRa.HighResTimer


Public Class AdvancedMessagePreview
    Inherits MessagePreviewPictureBox

    ''' <summary>
    ''' Holds what the timer handler needs for one page: the page for its TimeOn, the scroller that
    ''' draws it, and the step period in ms from GetMsPerScroll.
    ''' </summary>
    Private Class PageScrollData
        Public Page As AdvancedPage
        Public Scroll As Scroller
        Public ScrollPeriod As Integer
    End Class


    Private ReadOnly m_Message As AdvancedMessage
    Private ReadOnly m_ScrollDataList As New List(Of PageScrollData)

    ''' <summary>
    ''' Index into m_ScrollDataList of the page being scrolled or held; it wraps to 0 after the last
    ''' page.
    ''' </summary>
    Private m_ActivePageIndex As Integer
    Private m_OffBackColor As Color
    Private m_Timer As Timer

    Private m_TestStopwatch As Stopwatch
    ''' <summary>
    ''' True during a page's scroll phase and False during its hold phase; HandleTimerExpired flips
    ''' it at the end of each phase.
    ''' </summary>
    Private m_IsScrolling As Boolean

    Public Sub New(ByVal l_Message As AdvancedMessage, _
                   ByVal l_PreviewCreator As PreviewImageCreator)
        MyBase.New()
        If l_Message Is Nothing Or l_PreviewCreator Is Nothing Then
            Throw New ArgumentNullException
        End If

        m_Message = DirectCast(l_Message.DeepClone, AdvancedMessage)
        m_OffBackColor = l_PreviewCreator.BackColor()

        ' Reset before taking Image gives the blank bitmap that is shown first and serves as every
        ' scroller's background.
        l_PreviewCreator.Reset()
        Dim l_MasterPreviewImage As Bitmap = l_PreviewCreator.Image
        Image = l_MasterPreviewImage

        For Each l_Page As AdvancedPage In m_Message.PageList
            ' Reset then DrawText leaves the creator's Image holding only this page's text, which
            ' CreateScroller reads, so these calls must stay in this order.
            l_PreviewCreator.Reset()
            l_PreviewCreator.DrawText(l_Page.Text, l_Page.Justification, l_Page.Font)
            Dim l_ScrollData As New PageScrollData
            l_ScrollData.Page = l_Page
            l_ScrollData.Scroll = CreateScroller(l_Page, l_MasterPreviewImage, l_PreviewCreator)
            l_ScrollData.ScrollPeriod = GetMsPerScroll(l_Page)
            m_ScrollDataList.Add(l_ScrollData)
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

        m_IsScrolling = True
        m_ActivePageIndex = 0
        m_Timer.Period = m_ScrollDataList(m_ActivePageIndex).ScrollPeriod
        ' Calling the handler directly takes the first scroll step at once; the handler then
        ' starts the timer with the period set just above.
        HandleTimerExpired(Me, EventArgs.Empty)

    End Sub


    Public Overrides Sub StopDisplaying()
        If Not m_Timer Is Nothing Then
            m_Timer.Stop()
            m_Timer.Dispose()
            m_Timer = Nothing
        End If

        ' The preview is left blank by painting the control's Width by Height in the off colour;
        ' with the timer set to Nothing, a repeated call skips the stop.
        Using l_Graphics As Graphics = Graphics.FromImage(Image), l_Brush As New SolidBrush(m_OffBackColor)
            l_Graphics.FillRectangle(l_Brush, _
                                     New Rectangle(0, 0, Width, Height))
        End Using
    End Sub


    Private Sub HandleTimerExpired(ByVal sender As Object, _
                                   ByVal e As EventArgs)
        ' The timer stays stopped during the step and restarts at the end, so the next wait is
        ' whatever period this call leaves set.
        m_Timer.Stop()

        If m_IsScrolling Then
            Dim l_MoreScrollData As Boolean = True

            ' Scroll returns False once the page is fully shown, which switches to the hold phase.
            ' For example, Up at Fast with TimeOn 3000 takes one step every 40 ms until then,
            ' followed by a single 3000 wait.
            l_MoreScrollData = m_ScrollDataList(m_ActivePageIndex).Scroll.Scroll()
            Image = m_ScrollDataList(m_ActivePageIndex).Scroll.ViewPort
            If Not l_MoreScrollData Then 'Checking to see if we have scrolled all the data
                m_IsScrolling = False
                m_Timer.Period = m_ScrollDataList(m_ActivePageIndex).Page.TimeOn
            End If
        Else
            ' When the hold ends, the index moves to the next page and its step period is set, but
            ' its first scroll step comes on the next tick, not here.
            m_IsScrolling = True 'If the message is not scrolling, then flip flop m_IsScrolling to true

            'Set the next m_ActivePageIndex page index
            m_ActivePageIndex = m_ActivePageIndex + 1
            If m_ActivePageIndex >= m_ScrollDataList.Count Then
                m_ActivePageIndex = 0
            End If
            m_Timer.Period = m_ScrollDataList(m_ActivePageIndex).ScrollPeriod
        End If
        m_Timer.Start()
    End Sub


    ''' <summary>
    ''' Gives the timer period in ms between scroll steps, chosen by direction and speed: the
    ''' faster the speed, the shorter the period. An unlisted speed takes its group's Very Slow
    ''' value. Directions outside these groups, such as None, take 4. For example, Up at Fast
    ''' gives 40 ms, which is 25 steps a second.
    ''' </summary>
    Private Function GetMsPerScroll(ByVal l_Page As AdvancedPage) As Integer
        Dim l_Result As Integer

        Select Case l_Page.ScrollOnDirection
            Case AdvancedPage.DirectionEnum.Left, _
                 AdvancedPage.DirectionEnum.Right

                Select Case l_Page.ScrollOnSpeed
                    Case AdvancedPage.ScrollSpeedEnum.VeryFast : l_Result = 4
                    Case AdvancedPage.ScrollSpeedEnum.Fast : l_Result = 8
                    Case AdvancedPage.ScrollSpeedEnum.Slow : l_Result = 12
                    Case AdvancedPage.ScrollSpeedEnum.VerySlow : l_Result = 16
                    Case Else : l_Result = 16
                End Select

            Case AdvancedPage.DirectionEnum.Up, _
                 AdvancedPage.DirectionEnum.Down

                Select Case l_Page.ScrollOnSpeed
                    Case AdvancedPage.ScrollSpeedEnum.VeryFast : l_Result = 30
                    Case AdvancedPage.ScrollSpeedEnum.Fast : l_Result = 40
                    Case AdvancedPage.ScrollSpeedEnum.Slow : l_Result = 50
                    Case AdvancedPage.ScrollSpeedEnum.VerySlow : l_Result = 60
                    Case Else : l_Result = 60
                End Select

            Case AdvancedPage.DirectionEnum.InScroll, _
                 AdvancedPage.DirectionEnum.OutScroll

                Select Case l_Page.ScrollOnSpeed
                    Case AdvancedPage.ScrollSpeedEnum.VeryFast : l_Result = 4
                    Case AdvancedPage.ScrollSpeedEnum.Fast : l_Result = 8
                    Case AdvancedPage.ScrollSpeedEnum.Slow : l_Result = 12
                    Case AdvancedPage.ScrollSpeedEnum.VerySlow : l_Result = 32
                    Case Else : l_Result = 32
                End Select

            Case Else
                l_Result = 4
        End Select

        Return l_Result
    End Function


    ''' <summary>
    ''' Reads the text the creator has just drawn, so it must run right after DrawText. Up and Down
    ''' step by the vertical resize ratio, and the sideways and In/Out kinds by the horizontal one.
    ''' CInt rounds a fractional ratio to the nearest whole number with halves to even, so 2.5 gives
    ''' 2.
    ''' </summary>
    Private Function CreateScroller(ByVal l_Page As AdvancedPage, _
                                    ByVal l_Background As Bitmap, _
                                    ByVal l_PreviewCreator As PreviewImageCreator) As Scroller
        Dim l_Result As Scroller
        Dim l_Text As Bitmap = l_PreviewCreator.Image

        Select Case l_Page.ScrollOnDirection
            Case AdvancedPage.DirectionEnum.Down
                l_Result = New DownScroller(l_Background, l_Text, CInt(l_PreviewCreator.VerticalResizeRatio))
            Case AdvancedPage.DirectionEnum.InScroll
                l_Result = New InScroller(l_Background, l_Text, CInt(l_PreviewCreator.HorizontalResizeRatio))
            Case AdvancedPage.DirectionEnum.None
                l_Result = New InstantScroller(l_Background, l_Text)
            Case AdvancedPage.DirectionEnum.OutScroll
                l_Result = New OutScroller(l_Background, l_Text, CInt(l_PreviewCreator.HorizontalResizeRatio))
            Case AdvancedPage.DirectionEnum.Right
                l_Result = New RightScroller(l_Background, l_Text, CInt(l_PreviewCreator.HorizontalResizeRatio))
            Case AdvancedPage.DirectionEnum.Up
                l_Result = New UpScroller(l_Background, l_Text, CInt(l_PreviewCreator.VerticalResizeRatio))
            Case AdvancedPage.DirectionEnum.Left
                l_Result = New LeftScroller(l_Background, l_Text, CInt(l_PreviewCreator.HorizontalResizeRatio))
            ' An unlisted direction scrolls left, but it takes GetMsPerScroll's Case Else step of
            ' 4 ms rather than the Left group's period.
            Case Else
                l_Result = New LeftScroller(l_Background, l_Text, CInt(l_PreviewCreator.HorizontalResizeRatio))
        End Select

        Return l_Result
    End Function

    End Class
