Imports System.Windows.Forms
Imports ZenneRa.MessageBoardApp

''' <summary>
''' Each preview is built as MessageEditForm builds it and shown in a PreviewForm, whose load calls
''' Display; the message loop is pumped so timer ticks arrive through the preview control.
''' </summary>
Public Class PreviewTests

    <Fact>
    Public Sub SteadyShowsItsTextCentred()
        ' HELLO in bold takes LED columns 18 to 77: pixels 108 to 467, checked at cell centres.
        ShowPreview(New SteadyMessagePreview(DirectCast(SampleSets.CreateSetOfEachType()(0), SteadyMessage), NewCreator()), _
                    Function(l_First, l_Last) l_First = 111 AndAlso l_Last = 453)
    End Sub

    <Fact>
    Public Sub ScrollMovesMirroredTextInFromTheLeftAndLongTextFromTheRight()
        ShowPreview(New ScrollMessagePreview(DirectCast(SampleSets.CreateSetOfEachType()(1), ScrollMessage), NewCreator()), _
                    Function(l_First, l_Last) l_First = 3 AndAlso l_Last < 288)
        Dim l_Long As New ScrollMessage()
        l_Long.Page.Font = New Messages.FontStyle(True, False)
        l_Long.Page.Text = New String("W"c, ScrollPage.TextMaximum)
        ShowPreview(New ScrollMessagePreview(l_Long, NewCreator()), _
                    Function(l_First, l_Last) l_First > 288 AndAlso l_Last > 540)
    End Sub

    <Fact>
    Public Sub FlashShowsEachPageThenBlanks()
        ' FL LEFT at the left edge, off, then FL RIGHT at the right edge.
        ShowPreview(New FlashMessagePreview(DirectCast(SampleSets.CreateSetOfEachType()(2), FlashMessage), NewCreator()), _
                    Function(l_First, l_Last) l_First = 3 AndAlso l_Last < 288, _
                    Function(l_First, l_Last) l_Last < 0, _
                    Function(l_First, l_Last) l_First > 288 AndAlso l_Last > 540)
    End Sub

    <Fact>
    Public Sub AdvancedScrollsItsFirstPageInFromTheRight()
        ' PAGE 0 scrolls left until it fills LED columns 0 to 35, sooner at Very Fast than at Very
        ' Slow.
        Dim l_Times As New List(Of Long)
        For Each l_Speed In {AdvancedPage.ScrollSpeedEnum.VeryFast, AdvancedPage.ScrollSpeedEnum.VerySlow}
            Dim l_Message = DirectCast(SampleSets.CreateSetOfEachType()(3), AdvancedMessage)
            l_Message.PageList(0).ScrollOnSpeed = l_Speed
            Dim l_Watch = Stopwatch.StartNew()
            ShowPreview(New AdvancedMessagePreview(l_Message, NewCreator()), _
                        Function(l_First, l_Last) l_First > 500, _
                        Function(l_First, l_Last) l_First = 3 AndAlso l_Last < 216)
            l_Times.Add(l_Watch.ElapsedMilliseconds)
        Next
        Assert.True(l_Times(0) < l_Times(1), String.Join(" ms, ", l_Times) & " ms")
    End Sub

    <Fact>
    Public Sub EachScrollerStepsUntilTheWholeImageIsShown()
        Dim l_Creator As PreviewImageCreator = NewCreator()
        l_Creator.DrawText("SCROLL ME", MessagePage.JustificationEnum.Center, New Messages.FontStyle())
        Dim l_Text As Bitmap = l_Creator.Image
        Dim l_Scrollers As Func(Of Bitmap, Scroller)() = { _
            Function(b) New LeftScroller(b, l_Text, 6), Function(b) New RightScroller(b, l_Text, 6), _
            Function(b) New UpScroller(b, l_Text, 6), Function(b) New DownScroller(b, l_Text, 6), _
            Function(b) New InScroller(b, l_Text, 6), Function(b) New OutScroller(b, l_Text, 6), _
            Function(b) New InScroller(b, l_Text, 1), Function(b) New OutScroller(b, l_Text, 0), _
            Function(b) New UpScroller(b, l_Text, 0)}
        ' One LED column (or row) of 6 pixels per step; a step of 0 or 1 still moves each edge one
        ' pixel.
        Dim l_ExpectedSteps = {96, 96, 7, 7, 96, 96, 288, 288, 42}
        For i = 0 To l_Scrollers.Length - 1
            Dim l_Scroller = l_Scrollers(i)(New Bitmap(576, 42))
            Dim l_Steps = 1
            Do While l_Scroller.Scroll() AndAlso l_Steps < 1000
                l_Steps += 1
            Loop
            Assert.Equal(l_ExpectedSteps(i), l_Steps)
            Dim l_Wrong = 0
            For x = 0 To 575
                For y = 0 To 41
                    If l_Scroller.ViewPort.GetPixel(x, y) <> l_Text.GetPixel(x, y) Then l_Wrong += 1
                Next
            Next
            Assert.Equal(0, l_Wrong)
        Next
    End Sub

    Private Shared Function NewCreator() As PreviewImageCreator
        Return New PreviewImageCreator(New Size(576, 42), Color.Orange, Color.Black)
    End Function

    ''' <summary>
    ''' Pumps the message loop until each check holds in turn for the first and last lit cell
    ''' centres (in pixels; -1 when none is lit), then closes the form and checks the image is
    ''' blank. Mono's scaling blurs block edges, so a cell is lit when its centre is more than
    ''' half red.
    ''' </summary>
    Private Shared Sub ShowPreview(l_Preview As MessagePreviewPictureBox, ParamArray l_Checks() As Func(Of Integer, Integer, Boolean))
        l_Preview.Size = New Size(576, 42)
        Dim l_Form As New PreviewForm(l_Preview)
        l_Form.Show()
        Dim l_Watch = Stopwatch.StartNew()
        For Each l_Check In l_Checks
            Do Until LitCells(l_Preview.Image, l_Check)
                Assert.True(l_Watch.ElapsedMilliseconds < 5000, "the preview never showed the expected text")
                Application.DoEvents()
                Threading.Thread.Sleep(1)
            Loop
        Next
        Dim l_Image = l_Preview.Image
        l_Form.Close()
        Assert.True(LitCells(l_Image, Function(l_First, l_Last) l_Last < 0))
    End Sub

    Private Shared Function LitCells(l_Image As Image, l_Check As Func(Of Integer, Integer, Boolean)) As Boolean
        Dim l_Bitmap = DirectCast(l_Image, Bitmap)
        Dim l_First = Integer.MaxValue, l_Last = -1
        For x = 3 To l_Bitmap.Width - 1 Step 6
            For y = 3 To l_Bitmap.Height - 1 Step 6
                If l_Bitmap.GetPixel(x, y).R > 127 Then
                    l_First = Math.Min(l_First, x)
                    l_Last = x
                End If
            Next
        Next
        Return l_Check(l_First, l_Last)
    End Function

End Class
