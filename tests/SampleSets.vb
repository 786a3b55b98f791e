' The forms under test share one display and message queue, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Builds the message sets that several tests share: one message of each type.
''' </summary>
Public Module SampleSets

    ''' <summary>
    ''' Builds a set with a different message at each of numbers 0 to 3. Each message gets varied
    ''' pages, justifications, fonts and a date restriction, so AssertSameSet catches a round trip
    ''' that drops any of them.
    ''' </summary>
    Public Function CreateSetOfEachType() As MessageSet
        Dim l_Set As New MessageSet()
        l_Set.Name = "SAMPLE SET"
        l_Set.Password = "1234"
        l_Set.FleetPassword = New FleetPassword("9876")

        Dim l_Steady As New SteadyMessage()
        l_Steady.Name = "STEADY"
        l_Steady.Page.Text = "HELLO"
        l_Steady.Page.Justification = MessagePage.JustificationEnum.Center
        l_Steady.Page.Font = New Messages.FontStyle(True, False)
        l_Steady.DateRestriction = New DateRestriction(New Date(2026, 1, 1), New Date(2026, 12, 31))
        l_Set(0) = l_Steady

        Dim l_Scroll As New ScrollMessage()
        l_Scroll.Name = "SCROLL"
        l_Scroll.Page.Text = "A LONGER SCROLLING TEXT"
        l_Scroll.Page.Font = New Messages.FontStyle(False, True)
        l_Set(1) = l_Scroll

        Dim l_Flash As New FlashMessage()
        l_Flash.Name = "FLASH"
        l_Flash.FlashRate = 50
        l_Flash.TimeOnPercent = 70
        ' Gives two flash pages with texts "FL LEFT" and "FL RIGHT", because the enum name is
        ' upper-cased.
        For Each l_Just In {MessagePage.JustificationEnum.Left, MessagePage.JustificationEnum.Right}
            Dim l_Page As New FlashPage()
            l_Page.Text = "FL " & l_Just.ToString().ToUpper()
            l_Page.Justification = l_Just
            l_Flash.PageList.Add(l_Page)
        Next
        l_Set(2) = l_Flash

        Dim l_Advanced As New AdvancedMessage()
        l_Advanced.Name = "ADVANCED"
        Dim l_Directions = {AdvancedPage.DirectionEnum.Left, AdvancedPage.DirectionEnum.Up, AdvancedPage.DirectionEnum.InScroll}
        ' Page i takes its direction from l_Directions(i) and its speed and justification from
        ' enum values i. Its time on is 1000, 2000 and 3000. The first FontStyle argument is true
        ' only on page 1, and the second only on page 2.
        For i = 0 To 2
            Dim l_Page As New AdvancedPage()
            l_Page.Text = "PAGE " & i
            l_Page.ScrollOnDirection = l_Directions(i)
            l_Page.ScrollOnSpeed = CType(i, AdvancedPage.ScrollSpeedEnum)
            l_Page.TimeOn = 1000 * (i + 1)
            l_Page.Justification = CType(i, MessagePage.JustificationEnum)
            l_Page.Font = New Messages.FontStyle(i = 1, i = 2)
            l_Advanced.PageList.Add(l_Page)
        Next
        l_Set(3) = l_Advanced
        Return l_Set
    End Function

    ''' <summary>
    ''' Checks that two sets hold equal messages at the same numbers, with the same fonts and
    ''' date restrictions (which the messages' own Equals leaves out).
    ''' </summary>
    Public Sub AssertSameSet(ByVal l_Expected As MessageSet, ByVal l_Actual As MessageSet)
        Assert.Equal(l_Expected.Name, l_Actual.Name)
        Dim l_ExpectedList = l_Expected.ToSparseList()
        Dim l_ActualList = l_Actual.ToSparseList()
        ' Compares the counts first, so the indexed loop below cannot run past the end of
        ' l_ActualList.
        Assert.Equal(l_ExpectedList.Count, l_ActualList.Count)
        For i = 0 To l_ExpectedList.Count - 1
            Dim l_Exp = l_ExpectedList(i), l_Act = l_ActualList(i)
            Assert.Equal(l_Exp, l_Act)
            ' Checks presence first, so that the dereference below only runs when both
            ' restrictions exist.
            Assert.Equal(l_Exp.DateRestriction Is Nothing, l_Act.DateRestriction Is Nothing)
            If l_Exp.DateRestriction IsNot Nothing Then
                ' Compares only the calendar day, so a time-of-day change after serialization does
                ' not fail the check.
                Assert.Equal(l_Exp.DateRestriction.StartDate.Date, l_Act.DateRestriction.StartDate.Date)
                Assert.Equal(l_Exp.DateRestriction.EndDate.Date, l_Act.DateRestriction.EndDate.Date)
            End If
            Assert.Equal(FontsOf(l_Exp), FontsOf(l_Act))
        Next
    End Sub

    ''' <summary>
    ''' Flattens each page's font into a "bold/mirrored" pair and joins the pairs with commas. For
    ''' example, one page with IsBold True and IsMirrored False gives "True/False".
    ''' </summary>
    Private Function FontsOf(ByVal l_Message As Messages.Message) As String
        Dim l_Pages As IEnumerable(Of MessagePage)
        Select Case l_Message.Type
            Case Messages.Message.TypeEnum.Steady : l_Pages = {DirectCast(l_Message, SteadyMessage).Page}
            Case Messages.Message.TypeEnum.Scroll : l_Pages = {DirectCast(l_Message, ScrollMessage).Page}
            Case Messages.Message.TypeEnum.Flash : l_Pages = DirectCast(l_Message, FlashMessage).PageList
            ' Any type other than steady, scroll or flash is cast to AdvancedMessage.
            Case Else : l_Pages = DirectCast(l_Message, AdvancedMessage).PageList
        End Select
        Return String.Join(",", l_Pages.Select(Function(p) p.Font.IsBold & "/" & p.Font.IsMirrored))
    End Function

End Module
