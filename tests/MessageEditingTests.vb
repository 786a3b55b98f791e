Imports System.IO
Imports ZenneRa.MessageBoardApp
Imports ZenneRa.Messages.Serialization.Binary
Imports ZenneRa.Security

Public Class MessageEditingTests

    <Fact>
    Public Sub SaveRunsTheNameAndDateChecks()
        ' Each of the three saves must be refused, so the form stays open. The first reuses the
        ' name STEADY, which the sample set already holds. The second leaves the name empty. The
        ' third uses a new name but turns on the date restriction and leaves the dates as the form
        ' set them.
        Dim l_Set = CreateSetOfEachType()
        For Each l_Case In {Tuple.Create("STEADY", False), Tuple.Create("", False), Tuple.Create("NEW", True)}
            Using l_Form As New MessageEditForm(Messages.Message.TypeEnum.Steady, l_Set)
                l_Form.Show()
                l_Form.m_Name.Text = l_Case.Item1
                l_Form.m_DateRestrictBox.Checked = l_Case.Item2
                l_Form.m_SaveButton.PerformClick()
                Assert.True(l_Form.Visible)
            End Using
        Next
        ' None of the refused saves added a message, so the set still has its four sample
        ' messages.
        Assert.Equal(4, l_Set.Count())
    End Sub

    <Fact>
    Public Sub NameCheckComparesTheNameAsStored()
        Dim l_Set = CreateSetOfEachType()
        Using l_Form As New MessageEditForm(l_Set(1), l_Set)
            l_Form.Show()
            ' "STEADY " differs from STEADY only by its trailing space. The duplicate check has to
            ' catch it, so the save is refused and message 1 keeps the name SCROLL.
            l_Form.m_Name.Text = "STEADY "
            l_Form.m_SaveButton.PerformClick()
            Assert.True(l_Form.Visible)
            Assert.Equal("SCROLL", l_Set(1).Name)
        End Using
    End Sub

    <Fact>
    Public Sub BinExportLeavesTheNewSetUnsaved()
        Dim l_Path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bin")
        Using l_Form = StartMainForm()
            l_Form.m_NewButton.PerformClick()
            ' Save As with a .bin path exports the set. ChooseFile is the only step, so any
            ' further modal window, such as a save question, fails the test.
            Answer(AddressOf l_Form.m_SaveAsButtonMenu.PerformClick, ChooseFile(l_Path))
            Assert.True(File.Exists(l_Path))
            ' The export writes the file but does not count as saving the set, so the tab stays
            ' dirty.
            Assert.True(DirectCast(l_Form.m_TabControl.SelectedTab, MessageSetTab).IsDirty)
        End Using
        File.Delete(l_Path)
    End Sub

    <Fact>
    Public Sub AdvancedPageIsCopiedOnlyWhenValid()
        Dim l_Set = CreateSetOfEachType()
        Using l_Form As New MessageEditForm(l_Set(3), l_Set)
            l_Form.Show()
            Dim l_List = l_Form.Controls.OfType(Of AdvancedMessageControl)().Single().m_PageList
            Dim l_Page = DirectCast(l_List.m_ListPanel.Controls(0), AdvancedPageControl)
            ' 9000 is rejected as a time on, so Copy adds nothing and the list keeps its three
            ' sample pages.
            l_Page.m_TimeOn.Value = 9000
            l_Page.m_CopyButton.PerformClick()
            Assert.Equal(3, l_List.PageCount())
            ' A long run of digits is out of range, not a crash.
            l_Page.m_TimeOn.m_TextBox.Text = "99999999"
            ' The digits are typed straight into the text box, bypassing Value. Copy must still
            ' refuse them and must not throw.
            l_Page.m_CopyButton.PerformClick()
            Assert.Equal(3, l_List.PageCount())
            l_Page.m_TimeOn.Value = 2000
            l_Page.m_CopyButton.PerformClick()
            ' With an accepted value of 2000, Copy adds one page, bringing the count to 4.
            Assert.Equal(4, l_List.PageCount())
        End Using
    End Sub

    <Fact>
    Public Sub DraggedPageDropsWhereTheIndicatorShows()
        Dim l_Set = CreateSetOfEachType()
        Using l_Form As New MessageEditForm(l_Set(3), l_Set)
            l_Form.Show()
            Dim l_List = l_Form.Controls.OfType(Of AdvancedMessageControl)().Single().m_PageList
            Dim l_Panel = l_List.m_ListPanel
            Dim l_Target = l_Panel.Controls(1)
            ' This stands for a drag that began on page 0.
            l_List.DraggedControl = l_Panel.Controls(0)
            ' Over page 1's upper half the indicator goes before it, over its lower half after it.
            For Each l_Case In {Tuple.Create(0.25, 1), Tuple.Create(0.75, 2)}
                ' The cursor goes 5 px inside page 1, at a quarter or three quarters of its
                ' height. The drag event passes zero coordinates, so the real cursor position is
                ' what the control can read.
                Cursor.Position = l_Panel.PointToScreen(New Point(l_Target.Left + 5, l_Target.Top + CInt(l_Target.Height * l_Case.Item1)))
                Raise(l_Target, "OnDragOver")
                ' The test treats the one Panel among the list's controls as the drop indicator.
                ' With page 1 at index 1, the indicator goes to index 1 (before page 1) or index 2
                ' (after it).
                Assert.Equal(l_Case.Item2, l_Panel.Controls.Cast(Of Control)().ToList().FindIndex(Function(c) TypeOf c Is Panel))
            Next
            ' The drop uses the last indicator position, which is after page 1. Page 0 therefore
            ' moves between page 1 and page 2.
            Raise(l_Target, "OnDragDrop")
            Assert.Equal({"PAGE 1", "PAGE 0", "PAGE 2"}, l_List.CreatePageList().Select(Function(p) p.Text))
        End Using
    End Sub

    <Fact>
    Public Sub SpecialCharacterPickerOffersItsButtons()
        Dim l_Set = CreateSetOfEachType()
        Using l_Form As New MessageEditForm(l_Set(0), l_Set)
            l_Form.Show()
            Dim l_Box = l_Form.Controls.OfType(Of SteadyMessageControl)().Single().m_TextBox
            Dim l_Counts As New List(Of Integer)
            ' The picker is opened twice. The first time the pi button is clicked; the second time
            ' no button matches, so the dialog is cancelled.
            For Each l_Pick In {True, False}
                Answer(AddressOf l_Box.m_Button.PerformClick,
                       Sub(f)
                           ' Buttons of zero width are left out of the count, so 62 counts only
                           ' buttons with some width.
                           Dim l_Buttons = DirectCast(f, SpecialCharactersForm).m_Layout.Controls.OfType(Of Button)().Where(Function(b) b.Width > 0)
                           l_Counts.Add(l_Buttons.Count())
                           Dim l_Button = l_Buttons.FirstOrDefault(Function(b) l_Pick AndAlso b.Text = ChrW(960))
                           If l_Button Is Nothing Then f.DialogResult = DialogResult.Cancel Else l_Button.PerformClick()
                       End Sub)
            Next
            Assert.Equal({62, 62}, l_Counts)
            Assert.Contains(ChrW(960).ToString(), l_Box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub BinaryFormatReadsBackTheLastMessageNumber()
        Dim l_Set = CreateSetOfEachType()
        ' The highest message number gets the same message as slot 3, so the round trip must also
        ' keep the last slot.
        l_Set(MessageSet.MaxMessageNumber) = l_Set(3)
        AssertSameSet(l_Set, BinarySerialization.DeserializeSet(BinarySerialization.Serialize(l_Set).ToArray()))
    End Sub

    <Fact>
    Public Sub DeleteTellsWhetherItDeleted()
        Dim l_Set = CreateSetOfEachType()
        Dim l_Flash = l_Set(2)
        ' The second delete of the same message returns False because it is no longer in the set.
        Assert.True(l_Set.Delete(l_Flash, True))
        Assert.False(l_Set.Delete(l_Flash, True))
        ' After the delete, the message that followed FLASH is found at index 2.
        Assert.Equal("ADVANCED", l_Set(2).Name)
    End Sub

    ''' <summary>
    ''' Raises a drag event on l_Control through its protected On method, as a drag over it does.
    ''' </summary>
    Private Shared Sub Raise(ByVal l_Control As Control, ByVal l_Method As String)
        ' OnDragOver and OnDragDrop are protected, so they are found on Control by reflection.
        ' Invoking them on the control runs the control's own override.
        GetType(Control).GetMethod(l_Method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke( _
            l_Control, {New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move)})
    End Sub

End Class
