Imports System.IO
Imports ZenneRa.MessageBoardApp
Imports ZenneRa.Messages.Serialization.Binary
Imports ZenneRa.Security

''' <summary>
''' One test per job a user has in the program, driven through MainForm and its dialogs as
''' Program.Main builds them. Modal windows are answered from a timer (see Answer).
''' </summary>
Public Class ProgramJobTests

    <Fact>
    Public Sub NewSetsOpenAsNumberedEmptyTabs()
        Using l_Form = StartMainForm()
            l_Form.m_NewButton.PerformClick()
            ' New tabs are numbered from 1, and the asterisk marks a set that has not been saved.
            Assert.Equal("New1*", l_Form.m_TabControl.SelectedTab.Text)
            Assert.Equal(0, SelectedTab(l_Form).MsgSet.Count())
            ' The menu item does the same job as the button, and numbering continues at 2.
            l_Form.m_NewButtonMenu.PerformClick()
            Assert.Equal("New2*", l_Form.m_TabControl.SelectedTab.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CreatesAMessageOfEachTypeThroughTheNewMessageChoice()
        Using l_Form = StartMainForm()
            l_Form.m_NewButton.PerformClick()
            Dim l_Tab = SelectedTab(l_Form)
            Dim l_Expected = CreateSetOfEachType()
            For Each l_Msg In l_Expected
                ' Each New opens two modal windows in turn: the type choice, then the editor.
                ' Answer then checks that exactly these two appeared.
                Answer(AddressOf l_Tab.m_NewButton.PerformClick,
                       Sub(f) ChooseType(DirectCast(f, NewMessageForm), l_Msg.Type),
                       Sub(f) FillAndSave(DirectCast(f, MessageEditForm), l_Msg))
            Next
            l_Expected.Name = String.Empty ' a tab's set takes its name only when saved
            AssertSameSet(l_Expected, l_Tab.MsgSet)
            ' The list rows come in the same order as the messages in the set.
            Assert.Equal(l_Expected.Select(Function(m) m.Name), ListNames(l_Tab))
        End Using
    End Sub

    <Fact>
    Public Sub EditedTextAndNameReachTheSetAndTheList()
        Using l_Form = StartMainForm()
            Dim l_Tab = NewTabWithSampleSet(l_Form)
            ' Edit works on the selected row, which here is the STEADY message.
            l_Tab.ListView.Items(0).Selected = True
            Answer(AddressOf l_Tab.m_EditButton.PerformClick,
                   Sub(f)
                       Dim l_Edit = DirectCast(f, MessageEditForm)
                       l_Edit.m_Name.Text = "GREETING"
                       l_Edit.Controls.OfType(Of SteadyMessageControl)().Single().m_TextBox.Text = "BYE"
                       l_Edit.m_SaveButton.PerformClick()
                   End Sub)
            Dim l_Steady = DirectCast(l_Tab.MsgSet(0), SteadyMessage)
            Assert.Equal({"GREETING", "BYE"}, {l_Steady.Name, l_Steady.Page.Text})
            Assert.Equal("GREETING", ListNames(l_Tab)(0))
        End Using
    End Sub

    <Fact>
    Public Sub DeletesAfterConfirmationAndMovesMessagesUpAndDown()
        Using l_Form = StartMainForm()
            Dim l_Tab = NewTabWithSampleSet(l_Form)
            l_Tab.ListView.Items(1).Selected = True
            ' SCROLL moves from index 1 to index 2 and its row stays selected. Two moves up then
            ' take it to index 0.
            l_Tab.m_moveDownButton.PerformClick()
            Assert.Equal({"STEADY", "FLASH", "SCROLL", "ADVANCED"}, ListNames(l_Tab))
            Assert.Equal(2, l_Tab.ListView.SelectedIndices(0))
            l_Tab.m_MoveUpButton.PerformClick()
            l_Tab.m_MoveUpButton.PerformClick()
            Assert.Equal({"SCROLL", "STEADY", "FLASH", "ADVANCED"}, ListNames(l_Tab))
            Assert.Equal(0, l_Tab.ListView.SelectedIndices(0))

            ' SCROLL at index 0 is still selected, so the selection now covers SCROLL and STEADY.
            ' The Yes delete below removes both and leaves FLASH and ADVANCED.
            l_Tab.ListView.Items(1).Selected = True
            ' Answering No to the confirmation leaves all four messages in place.
            Answer(AddressOf l_Tab.m_DeleteButton.PerformClick, Reply(DialogResult.No))
            Assert.Equal(4, l_Tab.MsgSet.Count())
            Answer(AddressOf l_Tab.m_DeleteButton.PerformClick, Reply(DialogResult.Yes))
            Assert.Equal({"FLASH", "ADVANCED"}, l_Tab.MsgSet.Select(Function(m) m.Name))
            Assert.Equal({"FLASH", "ADVANCED"}, ListNames(l_Tab))
        End Using
    End Sub

    <Fact>
    Public Sub SavedSetOpensAgainAndReopeningSelectsItsTab()
        ' The file sits in a fresh temp folder and its name contains a space. The reopened tab
        ' must show the bare file name as its title.
        Dim l_Path = Path.Combine(NewTempFolder(), "fleet one.mgs")
        Using l_Form = StartMainForm()
            Dim l_Tab = NewTabWithSampleSet(l_Form)
            l_Tab.m_NameBox.Text = "SAMPLE SET"
            Answer(AddressOf l_Form.m_SaveAsButtonMenu.PerformClick, ChooseFile(l_Path))
            ' With no steps, any question shown on close would be cancelled and would fail the
            ' test. A saved set must close silently.
            Answer(AddressOf l_Form.m_CloseButtonMenu.PerformClick) ' saved, so no question
            Assert.Equal(0, l_Form.m_TabControl.TabCount)

            Answer(AddressOf l_Form.m_OpenButton.PerformClick, ChooseFile(l_Path))
            Dim l_Opened = SelectedTab(l_Form)
            Assert.Equal("fleet one.mgs", l_Opened.Text)
            AssertSameSet(l_Tab.MsgSet, l_Opened.MsgSet)

            l_Form.m_NewButton.PerformClick()
            ' Opening a file that is already open adds no tab and selects the existing one. The
            ' two tabs are that one and the new set.
            Answer(AddressOf l_Form.m_OpenButtonMenu.PerformClick, ChooseFile(l_Path))
            Assert.Equal(2, l_Form.m_TabControl.TabCount)
            Assert.Same(l_Opened, l_Form.m_TabControl.SelectedTab)
        End Using
    End Sub

    <Fact>
    Public Sub ListShowsOnlyTheRowsOfTheSetGivenLast()
        Using l_List As New MessageSetListView()
            l_List.MsgSet = CreateSetOfEachType()
            Dim l_Other As New MessageSet()
            l_Other.Add(New SteadyMessage() With {.Name = "OTHER"})
            ' Assigning a second set replaces the rows instead of adding to them. Column 1 of each
            ' row holds the message name.
            l_List.MsgSet = l_Other
            Assert.Equal({"OTHER"}, l_List.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text))
        End Using
    End Sub

    <Fact>
    Public Sub ExportedBinHoldsEncryptedPacketsOfTheSet()
        Dim l_Path = Path.Combine(NewTempFolder(), "board.bin")
        Using l_Form = StartMainForm()
            Dim l_Tab = NewTabWithSampleSet(l_Form)
            Answer(AddressOf l_Form.m_SaveAsButtonMenu.PerformClick, ChooseFile(l_Path))
            Dim l_File = File.ReadAllBytes(l_Path)
            Dim l_Ids As New List(Of Byte), l_Plain As New List(Of Byte)
            Dim l_Start = 0
            While l_Start < l_File.Length
                ' The test reads each packet this way: a 16-bit total length at offset 3, an id
                ' byte at offset 6, and an encrypted payload from offset 7. The payload is 9 bytes
                ' shorter than the packet, because of the 7 header bytes and 2 trailing bytes.
                Dim l_Length As Integer = BitConverter.ToUInt16(l_File, l_Start + 3)
                l_Ids.Add(l_File(l_Start + 6))
                Dim l_Payload = EncryptionManager.Primary.Decrypt(l_File.Skip(l_Start + 7).Take(l_Length - 9).ToArray())
                ' The first packet belongs to the set. Its payload has 71 header bytes, then a
                ' 16-bit message count (4 for the sample), then the time. Only the 71 header bytes
                ' are compared.
                If l_Ids.Count = 1 Then
                    ' The set packet: the set's header, then its message count and the time.
                    Assert.Equal(4, BitConverter.ToUInt16(l_Payload, 71))
                    l_Payload = l_Payload.Take(71).ToArray()
                End If
                l_Plain.AddRange(l_Payload)
                l_Start += l_Length
            End While
            ' Id 3 marks the one set packet, followed by one &HFE packet for each of the four
            ' messages.
            Assert.Equal(New Byte() {&H3, &HFE, &HFE, &HFE, &HFE}, l_Ids)
            ' Joined in order, the decrypted payloads equal the plain binary form of the set.
            Assert.Equal(BinarySerialization.Serialize(l_Tab.MsgSet), l_Plain)
        End Using
    End Sub

    <Fact>
    Public Sub CutCopyPasteAndSelectAllBetweenTwoTabs()
        Using l_Form = StartMainForm()
            Dim l_First = NewTabWithSampleSet(l_Form)
            l_Form.m_NewButton.PerformClick()
            Dim l_Second = SelectedTab(l_Form)
            ' Paste stays disabled until something has been cut or copied.
            Assert.False(l_Form.m_PasteButton.Enabled)

            l_Form.m_TabControl.SelectedTab = l_First
            l_First.ListView.Items(0).Selected = True
            l_Form.m_CutButton.PerformClick()
            l_Form.m_TabControl.SelectedTab = l_Second
            Assert.True(l_Form.m_PasteButton.Enabled)
            l_Form.m_PasteButton.PerformClick()
            Assert.Equal({"STEADY"}, ListNames(l_Second))
            Assert.Equal({"SCROLL", "FLASH", "ADVANCED"}, ListNames(l_First))
            ' The cut message can be pasted only once, after which Paste is disabled again.
            Assert.False(l_Form.m_PasteButton.Enabled)

            l_Form.m_TabControl.SelectedTab = l_First
            l_Form.m_SelectAllMenuItem.PerformClick()
            ' Copy, unlike cut, leaves the source set with its three messages. Pasting appends
            ' them after STEADY.
            l_Form.m_CopyMenuItem.PerformClick()
            l_Form.m_TabControl.SelectedTab = l_Second
            l_Form.m_PasteMenuItem.PerformClick()
            Assert.Equal({"STEADY", "SCROLL", "FLASH", "ADVANCED"}, ListNames(l_Second))
            Assert.Equal(3, l_First.MsgSet.Count())
        End Using
    End Sub

    <Fact>
    Public Sub PasteWithoutRoomForEveryMessageLeavesBothSets()
        Using l_Form = StartMainForm()
            Dim l_First = NewTabWithSampleSet(l_Form)
            l_Form.m_NewButton.PerformClick()
            Dim l_Second = SelectedTab(l_Form)
            ' Filling the second tab with 510 numbered messages leaves it without room for all
            ' three cut messages.
            For i = 0 To 509
                l_Second.MsgSet.Add(New SteadyMessage() With {.Name = "M" & i, .Number = i})
            Next

            l_Form.m_TabControl.SelectedTab = l_First
            For i = 0 To 2
                l_First.ListView.Items(i).Selected = True
            Next
            l_Form.m_CutButton.PerformClick()
            l_Form.m_TabControl.SelectedTab = l_Second
            ' OK dismisses the message shown for the refused paste. Neither set changes, so the
            ' cut messages are still in the first tab.
            Answer(AddressOf l_Form.m_PasteButton.PerformClick, Reply(DialogResult.OK))
            Assert.Equal(510, l_Second.MsgSet.Count())
            Assert.Equal(4, l_First.MsgSet.Count())
        End Using
    End Sub

    <Fact>
    Public Sub ClosingATabAsksToSaveAndLeavesTheNextTabShown()
        Dim l_Path = Path.Combine(NewTempFolder(), "closed.mgs")
        Using l_Form = StartMainForm()
            l_Form.m_NewButton.PerformClick()
            ' Cancel on the save question keeps the tab open.
            Answer(AddressOf l_Form.m_CloseButtonMenu.PerformClick, Reply(DialogResult.Cancel))
            Assert.Equal(1, l_Form.m_TabControl.TabCount)
            ' The new set has no file yet, so Yes is followed by a file dialog, which ChooseFile
            ' answers.
            Answer(AddressOf l_Form.m_CloseButtonMenu.PerformClick, Reply(DialogResult.Yes), ChooseFile(l_Path))
            Assert.Equal(0, l_Form.m_TabControl.TabCount)
            Assert.True(File.Exists(l_Path))
            l_Form.m_NewButton.PerformClick()
            ' No closes the tab without saving.
            Answer(AddressOf l_Form.m_CloseButtonMenu.PerformClick, Reply(DialogResult.No))
            Assert.Equal(0, l_Form.m_TabControl.TabCount)

            ' Closing the selected first of two tabs shows the other one's page at once.
            Dim l_First = NewTabWithSampleSet(l_Form), l_Second = NewTabWithSampleSet(l_Form)
            l_Form.m_TabControl.SelectedTab = l_First
            Answer(AddressOf l_Form.m_CloseButtonMenu.PerformClick, Reply(DialogResult.No))
            Assert.Same(l_Second, l_Form.m_TabControl.SelectedTab)
            Assert.True(l_Second.Visible)
            ' Both buttons must be enabled for the remaining tab.
            Assert.True(l_Form.m_SaveButton.Enabled And l_Form.m_CloseButtonMenu.Enabled)
            ' Closing the last tab while its list has the focus leaves the empty window.
            l_Second.ListView.Items(0).Selected = True
            l_Second.ListView.Select()
            Assert.Same(l_Second.ListView, l_Form.ActiveControl)
            Answer(AddressOf l_Form.m_CloseButtonMenu.PerformClick, Reply(DialogResult.No))
            Assert.Equal(0, l_Form.m_TabControl.TabCount)
            Assert.True(l_Form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub LoginAcceptsOnlyTheRightUserNameAndPassword()
        Using l_Login As New LoginForm1()
            Dim l_Result As DialogResult
            ' The login form is the first modal window, and step 1 enters a wrong password. The
            ' message box this opens becomes the top window while step 1 is still running, so step
            ' 2 answers it with OK. Once it closes, step 1 ends and the login form is picked up
            ' again by step 3, which uses the right password.
            Answer(Sub() l_Result = l_Login.ShowDialog(),
                   Sub(f) LogIn(DirectCast(f, LoginForm1), "operator", "WRONG"),
                   Reply(DialogResult.OK),
                   Sub(f) LogIn(DirectCast(f, LoginForm1), "operator", "CHANGE_ME"))
            Assert.Equal(DialogResult.OK, l_Result)
        End Using
    End Sub

#Region " Helpers "

    Private Shared Function SelectedTab(ByVal l_Form As MainForm) As MessageSetTab
        Return DirectCast(l_Form.m_TabControl.SelectedTab, MessageSetTab)
    End Function

    Private Shared Function NewTabWithSampleSet(ByVal l_Form As MainForm) As MessageSetTab
        l_Form.m_NewButton.PerformClick()
        ' Each sample message is added as a clone, not the original, to the new tab's set.
        For Each l_Msg In CreateSetOfEachType().ToSparseList()
            SelectedTab(l_Form).MsgSet.Add(l_Msg.DeepClone())
        Next
        Return SelectedTab(l_Form)
    End Function

    Private Shared Function ListNames(ByVal l_Tab As MessageSetTab) As String()
        Return l_Tab.ListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray()
    End Function

    Private Shared Sub ChooseType(ByVal l_Choice As NewMessageForm, ByVal l_Type As Messages.Message.TypeEnum)
        Dim l_Radios = {l_Choice.m_SteadyRadio, l_Choice.m_ScrollRadio, l_Choice.m_FlashRadio, l_Choice.m_AdvancedRadio}
        ' Indexing the array by the type relies on Steady to Advanced having the values 0 to 3 in
        ' this order.
        l_Radios(l_Type).Checked = True
        l_Choice.m_OkButton.PerformClick()
    End Sub

    ''' <summary>
    ''' Enters l_Msg into the editor the way a user would, then clicks Create Message.
    ''' </summary>
    Private Shared Sub FillAndSave(ByVal l_Edit As MessageEditForm, ByVal l_Msg As Messages.Message)
        l_Edit.m_Name.Text = l_Msg.Name
        l_Edit.m_ModuleIdBox.Text = l_Msg.ModuleId.ToString()
        ' The restriction box and its dates are set only when the message has a restriction.
        ' Otherwise the box keeps its default state.
        If l_Msg.DateRestriction IsNot Nothing Then
            l_Edit.m_DateRestrictBox.Checked = True
            l_Edit.m_DateRestrictStart.Value = l_Msg.DateRestriction.StartDate
            l_Edit.m_DateRestrictEnd.Value = l_Msg.DateRestriction.EndDate
        End If
        Select Case l_Msg.Type
            Case Messages.Message.TypeEnum.Steady
                Dim l_Editor = l_Edit.Controls.OfType(Of SteadyMessageControl)().Single(), l_Page = DirectCast(l_Msg, SteadyMessage).Page
                FillPage(l_Editor.m_TextBox, l_Editor.m_BoldCheck, l_Editor.m_MirrorCheck, l_Page)
                l_Editor.m_Justification.Justification = l_Page.Justification
            Case Messages.Message.TypeEnum.Scroll
                Dim l_Editor = l_Edit.Controls.OfType(Of ScrollMessageControl)().Single()
                FillPage(l_Editor.m_TextBox, l_Editor.m_BoldCheck, l_Editor.m_MirrorCheck, DirectCast(l_Msg, ScrollMessage).Page)
            Case Messages.Message.TypeEnum.Flash
                Dim l_Flash = DirectCast(l_Msg, FlashMessage)
                Dim l_Editor = l_Edit.Controls.OfType(Of FlashMessageControl)().Single()
                l_Editor.m_FlashRate.Value = l_Flash.FlashRate
                l_Editor.m_TimeOn.Value = l_Flash.TimeOnPercent
                Dim l_Pages = l_Editor.m_PageList.m_ListPanel.Controls
                For i = 0 To l_Flash.PageList.Count - 1
                    ' The editor starts with one page. Each later page is made by clicking Add on
                    ' the page before it, which must place the new page at index i.
                    If i > 0 Then DirectCast(l_Pages(i - 1), FlashPageControl).m_AddButton.PerformClick()
                    Dim l_Page = DirectCast(l_Pages(i), FlashPageControl)
                    FillPage(l_Page.m_TextBox, l_Page.m_BoldCheck, l_Page.m_MirrorCheck, l_Flash.PageList(i))
                    l_Page.m_Justification.Justification = l_Flash.PageList(i).Justification
                Next
            Case Messages.Message.TypeEnum.Advanced
                Dim l_Advanced = DirectCast(l_Msg, AdvancedMessage)
                Dim l_Pages = l_Edit.Controls.OfType(Of AdvancedMessageControl)().Single().m_PageList.m_ListPanel.Controls
                For i = 0 To l_Advanced.PageList.Count - 1
                    If i > 0 Then DirectCast(l_Pages(i - 1), AdvancedPageControl).m_AddButton.PerformClick()
                    Dim l_Page = DirectCast(l_Pages(i), AdvancedPageControl), l_Source = l_Advanced.PageList(i)
                    FillPage(l_Page.m_TextBox, l_Page.m_BoldCheck, l_Page.m_MirrorCheck, l_Source)
                    l_Page.m_Justification.Justification = l_Source.Justification
                    ' The combo box indices are taken to match the values of the direction and
                    ' speed enums.
                    l_Page.m_Direction.SelectedIndex = l_Source.ScrollOnDirection
                    l_Page.m_ScrollSpeed.SelectedIndex = l_Source.ScrollOnSpeed
                    l_Page.m_TimeOn.Value = l_Source.TimeOn
                Next
        End Select
        l_Edit.m_SaveButton.PerformClick()
    End Sub

    ''' <summary>
    ''' All four message types use this to fill their text, bold and mirror inputs from a stored
    ''' page.
    ''' </summary>
    Private Shared Sub FillPage(ByVal l_Text As SpecialInputTextBox, ByVal l_Bold As CheckBox, ByVal l_Mirror As CheckBox, ByVal l_Page As MessagePage)
        l_Text.Text = l_Page.Text
        l_Bold.Checked = l_Page.Font.IsBold
        l_Mirror.Checked = l_Page.Font.IsMirrored
    End Sub

    Private Shared Sub LogIn(ByVal l_Login As LoginForm1, ByVal l_User As String, ByVal l_Password As String)
        l_Login.m_UsernameText.Text = l_User
        l_Login.m_PasswordText.Text = l_Password
        l_Login.m_LoginButton.PerformClick()
    End Sub

#End Region

End Class
