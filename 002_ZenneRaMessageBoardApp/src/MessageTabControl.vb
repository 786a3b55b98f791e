Imports ZenneRa.Messages
Public Class MessageTabControl
    Inherits TabControl

    ''' <summary>
    ''' Shared so the dialog and its filter are built once, by the first instance, and reused by
    ''' every tab control.
    ''' </summary>
    Private Shared m_SaveDialog As SaveFileDialog

    ''' <summary>
    ''' Creates an instance of the MessageTabControl and adds the Mouse up event
    ''' handler.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        If m_SaveDialog Is Nothing Then
            m_SaveDialog = New SaveFileDialog()
            ' Yields "Binary File (*.bin) (Only Fat32 flash drive supported)|*.bin" as the second
            ' entry after the message file type.
            m_SaveDialog.Filter = String.Format("Message File (*{0})|*{1}|Binary File (*{2})|*{3}", ".mgs", ".mgs",
                                                 ".bin) (Only Fat32 flash drive supported", ".bin")
        End If
    End Sub
    ''' <summary>
    ''' Adds a new tab to the tabs of the tab control.
    ''' </summary>
    ''' <param name="newTab"></param>
    ''' <remarks></remarks>
    Public Sub AddTab(ByVal newTab As MessageSetTab)
        'Verify the filename is specified and not currently open
        If Not newTab.FilePath Is Nothing Then
            'Next loop through every tab in combo-box and verify no duplicates
            Dim FoundTab As TabPage = Nothing
            For Each Tab As TabPage In TabPages
                ' Every tab page must be a MessageSetTab or this cast throws. Paths compare
                ' case-insensitively, and a tab without a path never counts as a duplicate.
                If String.Compare(newTab.FilePath, CType(Tab, MessageSetTab).FilePath, True) = 0 Then FoundTab = Tab
            Next
            If Not FoundTab Is Nothing Then
                SelectedTab = FoundTab
                Exit Sub
            End If
        End If
        'Add the tab to the list and set it as the selected tab
        TabPages.Add(newTab)
        SelectedTab = newTab
    End Sub
    ''' <summary>
    ''' Checks if a tab is safe to close.  If the tab is currently considered dirty
    ''' (not yet saved) prompt with the option to save, discard or cancel the close.
    ''' </summary>
    ''' <param name="msgTab"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckSafeToClose(ByVal msgTab As MessageSetTab, ByVal confirmIfUnsaved As Boolean) As Boolean
        ' With confirmIfUnsaved False a dirty tab is reported safe to close without a prompt.
        If msgTab.IsDirty And confirmIfUnsaved Then
            Dim results As DialogResult
            Dim desc As String
            If msgTab.FilePath Is Nothing OrElse msgTab.FilePath.Length = 0 Then
                desc = String.Format("Do you want to save changes to {0}?", msgTab.Description)
            Else
                desc = String.Format("Do you want to save changes to {0}?", System.IO.Path.GetFileName(msgTab.FilePath))
            End If

            results = MessageBox.Show(desc, "Save Changes?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

            If results = DialogResult.Yes Then
                ' Returns False when the user cancels the save dialog or the save fails, so the
                ' tab stays open.
                Return SaveTab(msgTab, False)
            ElseIf results = DialogResult.No Then
                Return True
            Else
                Return False
            End If
        Else
            'Blank, new tab hasn't been dirtied yet
            Return True
        End If
    End Function
    ''' <summary>
    ''' Saves the specified tab.
    ''' </summary>
    ''' <param name="msgTab"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveTab(ByVal msgTab As MessageSetTab, ByVal forceSaveDialog As Boolean) As Boolean
        Dim filePath As String = msgTab.FilePath
        If msgTab Is Nothing Then
            Return False
        ElseIf forceSaveDialog Or msgTab.FilePath Is Nothing Then
            m_SaveDialog.InitialDirectory = System.IO.Path.GetDirectoryName(msgTab.FilePath)
            m_SaveDialog.FileName = String.Empty
            Dim results As DialogResult = m_SaveDialog.ShowDialog(Me)

            If results = DialogResult.OK Then
                filePath = m_SaveDialog.FileName
            Else
                Return False
            End If
        End If

        Dim savedSuccessful As Boolean

        ' A .bin export writes to the chosen path but leaves FilePath and IsDirty unchanged, so
        ' later saves still go to the message file, or prompt again if there is none.
        If System.IO.Path.GetExtension(filePath).ToLower.Equals(".bin") Then
            savedSuccessful = msgTab.Save(filePath)
        Else
            'Normal save of a .mgs filetype
            msgTab.FilePath = filePath
            savedSuccessful = msgTab.Save()
            msgTab.IsDirty = Not savedSuccessful
        End If

        Return savedSuccessful
    End Function
    ''' <summary>
    ''' Close the specified tab and select a neighbouring tab if the closed tab
    ''' was the selected one.
    ''' </summary>
    ''' <param name="tab"></param>
    ''' <remarks></remarks>
    Public Sub CloseTab(ByVal tab As TabPage)
        If Object.ReferenceEquals(SelectedTab, tab) Then
            ' Select the right neighbour before the removal, so its page is shown and the focus
            ' leaves the closing page; if the last tab is closing, select the one before it.
            ' Closing the only tab gives -1, leaving no selection.
            Dim newIndex As Integer = TabPages.IndexOf(tab) + 1
            If newIndex >= TabPages.Count Then
                newIndex -= 2
            End If
            SelectedIndex = newIndex
        End If
        TabPages.Remove(tab)
    End Sub
    ''' <summary>
    ''' Search through the tab pages for the one that was clicked.  If the middle button
    ''' was pressed on a tab, try to close it.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HandleMouseUp(ByVal sender As Object, ByVal e As Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim foundTab As TabPage = Nothing

        'Gets the tab that was clicked on
        For Index As Integer = 0 To TabCount - 1
            ' GetTabRect and e.Location are both in this control's coordinates, so a release over
            ' the page body matches no tab.
            If GetTabRect(Index).Contains(e.Location) Then
                foundTab = TabPages(Index)
                Exit For
            End If
        Next

        'If the tab was found and meets the other requirements, try to close the tab
        If e.Button = Windows.Forms.MouseButtons.Middle AndAlso Not foundTab Is Nothing Then
            If CheckSafeToClose(CType(foundTab, MessageSetTab), True) Then CloseTab(foundTab)
        End If
    End Sub
End Class
