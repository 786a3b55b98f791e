Imports System.IO
Imports ZenneRa.Messages
Imports ZenneRa.Security

Public Partial Class MainForm
    ' Openfile and Savefile dialogs.
    Private ReadOnly m_OpenDialog As New OpenFileDialog
    Private ReadOnly m_SaveDialog As New SaveFileDialog

    ' The FleetPassword serves as a structure for encryption.
    Private ReadOnly m_FleetPassword As FleetPassword

    ' The serializer is used to save the messages.
    Private ReadOnly m_Serializer As Serializer

    ''' <summary>
    ''' This stays Nothing when the parameterless constructor is used alone.
    ''' </summary>
    Private ReadOnly m_EncryptionMethod As IEncryptionMethod

    Private m_NewFileNumber As Integer


    ''' <summary>
    ''' One clipboard serves all tabs, so messages cut in one set can be pasted into another.
    ''' </summary>
    Private m_MessageClipboard As MessageClipboard

    ' A dialog to notify the user when something is happening.
    Private m_ProgressDialog As ProgressDialog


#Region " Default Constructor "
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()

        ' This variable is used to set new file names.
        Me.m_NewFileNumber = 1

        Me.m_ProgressDialog = New ProgressDialog()

        ' The clipboard is used, for obvious reasons.
        Me.m_MessageClipboard = New MessageClipboard()

        Me.m_FleetPassword = New FleetPassword()

        Me.m_Serializer = New Serializer()

        ' This gives "Message Files (*.mgs)|*.mgs", one label and pattern pair.
        Me.m_OpenDialog.Filter = String.Format("Message Files (*{0})|*{1}", ".mgs", ".mgs")
        ' Two pairs here, so .mgs is filter index 1 and .bin is index 2.
        Me.m_SaveDialog.Filter = String.Format("Message File (*{0})|*{1}|Binary File (*{2})|*{3}", ".mgs", ".mgs", ".bin", ".bin")

    End Sub
#End Region

    Public Sub New(ByVal encryptionMethod As IEncryptionMethod, ByVal fleetPass As FleetPassword)
        ' The parameterless constructor runs first to build the form and set the dialog filters.
        ' The password and serializer it made are then replaced.
        Me.New()

        Me.m_EncryptionMethod = encryptionMethod
        Me.m_FleetPassword = fleetPass
        Me.m_Serializer = New Serializer(encryptionMethod)

    End Sub


    ''' <summary>
    ''' Tabs are checked in order. The first one that refuses cancels the close, and later tabs are
    ''' not asked.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        For Each tab As MessageSetTab In m_TabControl.TabPages
            If Not m_TabControl.CheckSafeToClose(tab, True) Then
                e.Cancel = True
                Return
            End If
        Next
    End Sub

#Region "Helper methods for clipboard functions"

    ' Returns the currently selected tab, if it exists, or null if it doesn't.
    Private ReadOnly Property SelectedTab() As MessageSetTab
        Get
            ' DirectCast requires every page in the control to be a MessageSetTab. It returns
            ' Nothing when no tab is selected.
            Return DirectCast(Me.m_TabControl.SelectedTab, MessageSetTab)
        End Get
    End Property

    Private Sub CutSelectedMessages()
        If Not SelectedTab Is Nothing Then
            ' Once we know a tab is selected, we know we have a
            ' message set. Pass that into the clipboard to store
            ' our selected messages.
            Me.m_MessageClipboard.Cut(SelectedTab)

            ' Both the button and the menu item are set from the clipboard after every operation
            ' so the two always agree.
            Me.m_PasteButton.Enabled = Me.m_MessageClipboard.CanPaste
            Me.m_PasteMenuItem.Enabled = Me.m_MessageClipboard.CanPaste
        End If
    End Sub

    Private Sub CopySelectedMessages()
        If Not SelectedTab Is Nothing Then
            ' Same as the cut function. Copy the selected messages.
            Me.m_MessageClipboard.Copy(SelectedTab)

            Me.m_PasteButton.Enabled = Me.m_MessageClipboard.CanPaste
            Me.m_PasteMenuItem.Enabled = Me.m_MessageClipboard.CanPaste
        End If

    End Sub

    Private Sub PasteToSelectedTab()
        If Not Me.m_MessageClipboard Is Nothing And Not SelectedTab Is Nothing Then
            Me.m_MessageClipboard.Paste(SelectedTab)

            Me.m_PasteButton.Enabled = Me.m_MessageClipboard.CanPaste
            Me.m_PasteMenuItem.Enabled = Me.m_MessageClipboard.CanPaste
        End If
    End Sub

#End Region

#Region " Event Handlers "

    Private Sub HandleNewMessageSetClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_NewButtonMenu.Click, m_NewButton.Click

        ' Create a new message set to store.
        Dim newSet As New MessageSet
        newSet.FleetPassword = Me.m_FleetPassword

        ' Create our new MessageSetTab.
        Dim newTab As New MessageSetTab(newSet, Me.m_EncryptionMethod, Me.m_FleetPassword)
        newTab.Text = "New" & Me.m_NewFileNumber.ToString
        ' A new tab starts dirty so that Save acts on it and closing asks first, even if it holds
        ' no messages.
        newTab.IsDirty = True

        ' The counter only grows, so closing a tab never frees its number. The first new tab is
        ' "New1", the next "New2".
        Me.m_NewFileNumber += 1

        Me.m_TabControl.AddTab(newTab)

    End Sub

    Private Sub HandleOpenButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_OpenButton.Click, m_OpenButtonMenu.Click

        Dim fs As FileStream = Nothing
        Dim result As DialogResult

        '' Set the initial directory for the OpenDialog.
        If SelectedTab Is Nothing Then
            'If we don't have a tab selected, then we don't have
            'an opened file. Load the program default save directory.
            Me.m_OpenDialog.InitialDirectory = Program.DefaultSaveDirectory
        Else
            'Otherwise just start in the same saved directory that
            'our current tab is in.
            Me.m_OpenDialog.InitialDirectory = Path.GetDirectoryName(SelectedTab.FilePath)
        End If
        ' Always default to blank file name.
        Me.m_OpenDialog.FileName = String.Empty

        ' Show the open dialog and store the result.
        result = Me.m_OpenDialog.ShowDialog(Me)

        If result = System.Windows.Forms.DialogResult.OK Then

            ' Open the file to check if it's already opened in another program.
            Try
                ' FileMode.Open fails on a missing file too. Every failure here gets the same
                ' message and abandons the open.
                fs = New FileStream(m_OpenDialog.FileName, FileMode.Open, FileAccess.Read)
            Catch ex As Exception
                MessageBox.Show("Unable to open the specified file. Ensure it isn't open in another program.", _
                                    "Error", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                Return
            End Try

            ' Next become the message set that we want to add to the board.
            Dim loadedSet As MessageSet
            Try
                ' Any failure while reading, whatever its type, is logged in full and the user
                ' only sees a generic invalid file message.
                loadedSet = DirectCast(Me.m_Serializer.Deserialize(fs), MessageSet)
            Catch ex As Exception
                Trace.TraceError("While deserializing file {0}: {1}", m_OpenDialog.FileName, ex.ToString())
                MessageBox.Show("The specified file is not a valid message set.", _
                                "Invalid File", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)

                Return
            Finally
                ' The stream is closed on success and on failure, including the early return from
                ' the Catch above.
                fs.Close()
            End Try

            ' Create a new tab with loaded message set.
            Dim newTab As New MessageSetTab(loadedSet, Me.m_EncryptionMethod, Me.m_FleetPassword)

            ' Later Open dialogs start in this file's folder while this tab is selected.
            newTab.FilePath = m_OpenDialog.FileName

            Me.m_TabControl.AddTab(newTab)

        End If


    End Sub

    Private Sub HandleSaveButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_SaveButton.Click, m_SaveButtonMenu.Click

        ' If its not dirty, just forget about it.
        If SelectedTab.IsDirty Then
            ' Save skips tabs with no changes. Save As below runs whether or not the tab is dirty.
            Me.m_TabControl.SaveTab(SelectedTab, False)
        End If
    End Sub

    Private Sub HandleSaveAsButtonMenuClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_SaveAsButtonMenu.Click
        Me.m_TabControl.SaveTab(SelectedTab, True)
    End Sub

    Private Sub HandleCloseButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_CloseButtonMenu.Click

        If Not Me.m_TabControl.SelectedTab Is Nothing Then
            If Me.m_TabControl.CheckSafeToClose(SelectedTab, True) Then
                ' Removing the page raises ControlRemoved, which unhooks the list handler and
                ' updates the buttons.
                Me.m_TabControl.CloseTab(SelectedTab)
            End If
        End If
    End Sub

    '' Handles the case in which a new message set is added.
    Private Sub HandleTabAdded(ByVal sender As Object, ByVal e As ControlEventArgs) Handles m_TabControl.ControlAdded

        '' Enable the save buttons if at least one tab is in the control.
        Dim b As Boolean = (Me.m_TabControl.TabCount > 0)
        Me.m_SaveButton.Enabled = b
        Me.m_SaveButtonMenu.Enabled = b
        Me.m_SaveAsButtonMenu.Enabled = b
        Me.m_CloseButtonMenu.Enabled = b
        Me.m_SelectAllMenuItem.Enabled = b
        '' Entend the add to add a list selection change event warning.

        '' The tab will be the last one inserted.
        AddHandler DirectCast(e.Control, MessageSetTab).ListView.SelectedIndexChanged, AddressOf Me.HandleListSelectionChange
        ' The first tab is selected without the user choosing it, so the button states are
        ' refreshed here directly.
        If Me.m_TabControl.TabCount = 1 Then
            Me.HandleTabSelectionChange(Me, EventArgs.Empty)
        End If
    End Sub

    '' Handles the case in which a tab is removed.
    Private Sub HandleTabRemoved(ByVal sender As Object, ByVal e As ControlEventArgs) Handles m_TabControl.ControlRemoved
        ' Any page but the removed one, which Mono has already taken out of TabPages here.
        Dim b As Boolean = Me.m_TabControl.TabPages.Cast(Of TabPage)().Any(Function(l_Page) l_Page IsNot e.Control)
        Me.m_SaveButton.Enabled = b
        Me.m_SaveButtonMenu.Enabled = b
        Me.m_SaveAsButtonMenu.Enabled = b
        Me.m_CloseButtonMenu.Enabled = b
        Me.m_SelectAllMenuItem.Enabled = b

        ' This must name the same method on the same form as the AddHandler call, or the removed
        ' tab's list keeps calling into this form.
        RemoveHandler DirectCast(e.Control, MessageSetTab).ListView.SelectedIndexChanged, AddressOf Me.HandleListSelectionChange
    End Sub

    Public Sub HandleListSelectionChange(ByVal sender As Object, ByVal e As EventArgs)

        ' Cut and copy need at least one selected message. Paste is left as it is.
        Dim b As Boolean = (Me.SelectedTab.SelectedMessages.Count > 0)
        Me.m_CopyButton.Enabled = b
        Me.m_CopyMenuItem.Enabled = b
        Me.m_CutButton.Enabled = b
        Me.m_CutMenuItem.Enabled = b

    End Sub

    Private Sub HandleTabSelectionChange(ByVal sender As Object, ByVal e As EventArgs) Handles m_TabControl.Selected

        If SelectedTab Is Nothing Then
            Me.m_CopyButton.Enabled = False
            Me.m_CopyMenuItem.Enabled = False
            Me.m_CutButton.Enabled = False
            Me.m_CutMenuItem.Enabled = False
            Me.m_PasteButton.Enabled = False
            Me.m_PasteMenuItem.Enabled = False
            Return
        End If

        Dim b As Boolean = (Me.SelectedTab.SelectedMessages.Count > 0)
        SelectedTab.ListView.Focus()
        Me.m_CopyButton.Enabled = b
        Me.m_CopyMenuItem.Enabled = b
        Me.m_CutButton.Enabled = b
        Me.m_CutMenuItem.Enabled = b
        ' Paste depends only on the clipboard, so a tab with nothing selected can still receive a
        ' paste.
        Me.m_PasteButton.Enabled = Me.m_MessageClipboard.CanPaste
        Me.m_PasteMenuItem.Enabled = Me.m_MessageClipboard.CanPaste

    End Sub


    '' The cut, copy and paste buttons handle the clipboard like everyone would think.
    Private Sub HandleCutButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_CutButton.Click, m_CutMenuItem.Click
        Me.CutSelectedMessages()
    End Sub

    Private Sub HandleCopyButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_CopyButton.Click, m_CopyMenuItem.Click
        Me.CopySelectedMessages()
    End Sub

    Private Sub HandlePasteButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_PasteButton.Click, m_PasteMenuItem.Click
        Me.PasteToSelectedTab()
    End Sub

    Private Sub HandleSelectAllMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_SelectAllMenuItem.Click
        If Not SelectedTab Is Nothing Then

            Dim listView As ListView = SelectedTab.ListView

            ' Setting Selected on each item raises SelectedIndexChanged once per item, so the list
            ' handler runs for every message.
            For Each itm As ListViewItem In listView.Items
                itm.Selected = True
            Next
        End If
        SelectedTab.ListView.Focus()
    End Sub
#End Region

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' 1.0.0.1 New Format Activated
        ' 1.0.0.2 Code & EW dates implemented
        ' 1.0.0.3 Changes needed by Subversion
        ' 1.0.0.4 directory structure set up 
        ' 1.0.0.5 directory structure reorg
        ' 1.0.0.6 Merged
        ' 1.0.0.7 Undo check-in applied - removed incorrect version update for .net applications (hwIDs)
        ' 1.0.0.8 Added distribution
        ' 1.0.0.9 Updated software to send/receive files over TCP and save with correct format.
        ' 1.0.0.10 Removed TabControl Focus Bug, removed sp
        ' 1.0.0.11 Removed 'show in' checkbox
        ' 1.0.0.12 Removes CRLF line endings, numerous small security patches, updated extensions to .mgs and .bin
        ' 1.0.0.13 Disconnect Notifier
        MessageBox.Show("Software Version 1.0.0.13")
    End Sub


    Private Sub HandleTabSelectionChange(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles m_TabControl.Selected

    End Sub
End Class
