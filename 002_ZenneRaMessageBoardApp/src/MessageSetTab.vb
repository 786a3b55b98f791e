' A tab page that shows one message set in a list, lets the user add, edit, delete and reorder its
' messages, edit the set's name and password, and save the set to disk. The constructor binds the
' set to the list view and subscribes to the set's ListChanged event, so every change to the set
' marks the tab dirty and refreshes the message count. Dirty state is shown by a trailing "*" on
' the tab text; IsDirty and FilePath both rewrite that text. Save copies the name and password
' boxes, the current time and the fleet password into the set, then writes it in a format chosen
' by the file extension.
Public Partial Class MessageSetTab
    Inherits TabPage

    Private m_MessageSet As Messages.MessageSet
    Private m_FilePath As String
    Private m_IsDirty As Boolean
    Private m_Serializer As Security.Serializer
    Private m_FleetPassword As Messages.FleetPassword

    Private ReadOnly m_EncryptionMethod As Security.IEncryptionMethod

    Sub New()
        ' With no encryption method, a ".bin" save writes the plain binary serialization instead
        ' of encrypted packets.
        Me.New(New Messages.MessageSet(), Nothing, New Messages.FleetPassword())
    End Sub

    ''' <summary>
    ''' Null checks come before InitializeComponent so that a bad argument throws before any control
    ''' is built; encryptionMethod may be Nothing.
    ''' </summary>
    Sub New(ByVal msgSet As Messages.MessageSet, ByVal encryptionMethod As Security.IEncryptionMethod, ByVal fleetPass As Messages.FleetPassword)
        If msgSet Is Nothing Then
            Throw New ArgumentNullException("msgSet")
        End If

        If fleetPass Is Nothing Then
            Throw New ArgumentNullException("fleetPass")
        End If

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        m_FleetPassword = fleetPass

        ' Add any initialization after the InitializeComponent() call.
        m_NameBox.MaxLength = Messages.MessageSet.MaxNameLength
        ' The length limits on the boxes match the set's own maximum name and password lengths, so
        ' typed values always fit when Save copies them into the set.
        m_PasswordBox.MaxLength = Messages.MessageSet.MaxPasswordLength
        Me.m_MessageSet = msgSet
        Me.m_EncryptionMethod = encryptionMethod
        Me.m_Serializer = New Security.Serializer(Me.m_EncryptionMethod)

        Me.m_ListView.MsgSet = Me.m_MessageSet

        ' Any later change to the set marks the tab dirty and refreshes the message count through
        ' HandleMessageListChange.
        AddHandler Me.m_MessageSet.ListChanged, AddressOf Me.HandleMessageListChange

        UpdateTabInfo()
        UpdateSetDataInfo()

        ' The setter only changes the tab text when the value changes, so the tab starts clean
        ' without a "*" being added or removed.
        Me.IsDirty = False
    End Sub

    Public ReadOnly Property MsgSet() As Messages.MessageSet
        Get
            Return Me.m_MessageSet
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            ' This is the tab text with every "*" removed, so the dirty marker never appears in
            ' the result.
            Return Me.Text.Replace("*", "")
        End Get
    End Property

    Public Property IsDirty() As Boolean
        Get
            Return Me.m_IsDirty
        End Get
        Set(ByVal value As Boolean)
            ' The marker is added only on a change from clean to dirty, so repeated True
            ' assignments never stack "*" characters; clearing removes all of them.
            If (Me.m_IsDirty <> value) Then
                If (value) Then
                    Me.Text = Me.Text & "*"
                Else
                    Me.Text = Me.Text.Replace("*", "")
                End If
            End If
            Me.m_IsDirty = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return Me.m_FilePath
        End Get
        Set(ByVal value As String)
            ' A path such as "sets\a.mgs" on a dirty tab gives the text "a.mgs*"; a Nothing path
            ' leaves the tab text empty.
            Dim newText As String = String.Empty
            Me.m_FilePath = value

            If (Not Me.m_FilePath Is Nothing) Then
                newText = IO.Path.GetFileName(Me.m_FilePath)

                If (Me.IsDirty()) Then
                    newText += "*"
                End If
            End If

            Me.Text = newText
        End Set
    End Property

    Public ReadOnly Property SelectedMessages() As System.Collections.Generic.List(Of Messages.Message)
        Get
            Dim results As New System.Collections.Generic.List(Of Messages.Message)
            Dim item As ListViewItem
            Dim message As Messages.Message

            For Each item In Me.m_ListView.SelectedItems
                message = Me.GetMessageForListItem(item)
                ' Selected rows whose message lookup returns Nothing are left out, so the list can
                ' be shorter than the selection.
                If (Not message Is Nothing) Then
                    results.Add(message)
                End If
            Next

            Return results
        End Get
    End Property

    Public ReadOnly Property ListView() As MessageSetListView
        Get
            Return Me.m_ListView
        End Get
    End Property


    ''' <summary>
    ''' Saves message set to file.
    ''' </summary>
    ''' <returns>true if saved; false on error.</returns>
    Public Function Save(ByVal filePath As String) As Boolean
        Dim fileStream As IO.FileStream = Nothing
        Dim message As Messages.Message

        ' The box values, a fresh time stamp and the fleet password are written into the set
        ' before the stream opens, so they stay in the set even if the save then fails.
        Me.MsgSet.Name = Me.m_NameBox.Text
        Me.MsgSet.Password = Me.m_PasswordBox.Text
        Me.MsgSet.Time = DateTime.Now
        Me.MsgSet.FleetPassword = Me.m_FleetPassword

        Try
            ' FileMode.Create truncates an existing file. A Nothing or invalid path fails here, is
            ' reported to the user, and Save returns False without touching the stream.
            fileStream = New IO.FileStream(filePath, IO.FileMode.Create)
        Catch ex As Exception
            MessageBox.Show(Me,
                            "The following error occurred while trying to save the file: " & ex.Message,
                            "Error",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
            Return False
        End Try

        Try
            Dim payload As Byte()

            ' The extension is lowercased, so ".MGS" and ".mgs" pick the same format. Only ".mgs"
            ' and ".bin" write any data.
            Select Case IO.Path.GetExtension(filePath).ToLower()
                Case ".mgs"
                    Me.m_Serializer.Serialize(fileStream, Me.MsgSet)

                Case ".bin"
                    If (Me.m_EncryptionMethod Is Nothing) Then
                        payload = Messages.Serialization.Binary.BinarySerialization.Serialize(Me.MsgSet).ToArray()
                        fileStream.Write(payload, 0, payload.Length)
                    Else
                        ' The encrypted layout is one set packet followed by one packet per
                        ' message, in the order the set enumerates them, each encrypted by the
                        ' same encryptor.
                        Dim setPacket As New MessageComm.Packets.MessageSetTxPacket(Me.MsgSet)
                        Dim txPacket As MessageComm.Packets.TransmitPacket

                        setPacket.PayloadEncryptor = Me.m_EncryptionMethod.Encryptor

                        payload = setPacket.ToBytes()
                        fileStream.Write(payload, 0, payload.Length)

                        For Each message In Me.MsgSet
                            txPacket = New MessageComm.Packets.MessageTxPacket(message)
                            txPacket.PayloadEncryptor = Me.m_EncryptionMethod.Encryptor
                            payload = txPacket.ToBytes()
                            fileStream.Write(payload, 0, payload.Length)
                        Next
                    End If

            End Select

        Catch ex As Exception
            Trace.TraceError("While saving tab ({0}): {1}", filePath, ex.ToString())
            MessageBox.Show(Me, "An error occurred while trying to save the file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' The stream is closed on both success and failure; the earlier Return False exits
            ' before this block, when no stream exists.
            fileStream.Close()
        End Try

        ' After a successful save, this reloads the boxes and date label from the set and shows
        ' the stamped time. IsDirty is left as it was.
        UpdateSetDataInfo()

        Return True
    End Function

    Public Function Save() As Boolean
        Return Me.Save(Me.FilePath)
    End Function


    Private Sub UpdateTabInfo()
        ' The text has a plural "s" for every count except one, so the label reads "0 messages",
        ' "1 message", "3 messages".
        Dim result As String = String.Format("{0} message", Me.m_MessageSet.Count())

        If Not Me.m_MessageSet.Count = 1 Then
            result += "s"
        End If

        Me.m_FileInfoLabel.Text = result
    End Sub

    Private Sub UpdateSetDataInfo()
        Me.m_NameBox.Text = Me.MsgSet.Name
        Me.m_PasswordBox.Text = Me.MsgSet.Password
        ' The time is shown with an abbreviated month name and a 12-hour clock with AM/PM.
        Me.m_DateTimeLabel.Text = Me.MsgSet.Time.ToString("MMM d, yyyy h:mm tt")
    End Sub

    Private Sub HandleMessageListChange(ByVal sender As Object, ByVal e As ZenneRa.Messages.MessageSet.MessageListChangeEventArgs)
        Me.IsDirty = True
        UpdateTabInfo()
    End Sub

    Private Sub SwapMessagePosition(ByVal ListViewIndex1 As Integer, ByVal ListViewIndex2 As Integer)
        ' Both list rows are mapped to their messages through GetMessageForListItem, and the swap
        ' is done on the set itself, not on the list view rows.
        Me.MsgSet.Swap(Me.GetMessageForListItem(Me.m_ListView.Items(ListViewIndex1)), Me.GetMessageForListItem(Me.m_ListView.Items(ListViewIndex2)))
    End Sub

    Private Sub ShowEditMessageForm(ByVal Msg As Messages.Message)
        If (Not Msg Is Nothing) Then
            Dim editForm As New MessageEditForm(Msg, Me.MsgSet)
            editForm.ShowDialog(Me)
        End If
    End Sub

    Private Sub ShowMessageCreateForm(ByVal Type As Messages.Message.TypeEnum)
        Dim editForm As New MessageEditForm(Type, Me.MsgSet)
        editForm.ShowDialog(Me)
    End Sub

    Private Sub HandleListSelection(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ListView.SelectedIndexChanged
        ' Edit needs exactly one selected row; Delete works on one or more.
        Me.m_EditButton.Enabled = (Me.m_ListView.SelectedItems.Count = 1)
        Me.m_DeleteButton.Enabled = (Me.m_ListView.SelectedItems.Count > 0)
    End Sub

    Private Sub HandleDeleteButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DeleteButton.Click
        Dim messagesToDelete As New Generic.List(Of Messages.Message)
        Dim item As ListViewItem

        ' All selected messages are gathered into a separate list before the prompt, so the
        ' deletions loop over that list and not over the live selection.
        For Each item In Me.m_ListView.SelectedItems
            messagesToDelete.Add(Me.GetMessageForListItem(item))
        Next

        Dim result As DialogResult
        Dim promptText As String

        If messagesToDelete.Count = 1 Then
            promptText = String.Format("Are you sure you want to delete the message '{0}'?", messagesToDelete(0).Name)
        ElseIf messagesToDelete.Count > 1 Then
            promptText = String.Format("Are you sure you want to delete these {0} messages?", messagesToDelete.Count)
        Else
            ' With nothing selected, no prompt is shown and nothing is deleted.
            Exit Sub
        End If

        result = MessageBox.Show(Me, promptText, "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If (result = Windows.Forms.DialogResult.Yes) Then
            Dim message As Messages.Message

            For Each message In messagesToDelete
                Me.MsgSet.Delete(message, True)
            Next
        End If
    End Sub

    Private Sub HandleNewButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_NewButton.Click
        ' Count > MaxMessageNumber refuses a new message once the set holds 512.
        If (Me.m_MessageSet.Count > Messages.MessageSet.MaxMessageNumber) Then
            ' The limit is checked before the type dialog opens, so a full set never reaches the
            ' create form.
            MessageBox.Show(Me, "This file already contains the maximum number of messages.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        Dim newMessageForm As New NewMessageForm()
        Dim result As DialogResult = newMessageForm.ShowDialog(Me)

        If (result = DialogResult.OK) Then
            ' The create form opens only when the type dialog returns OK, and it uses the type
            ' chosen there.
            Me.ShowMessageCreateForm(newMessageForm.ChosenType)
        End If
    End Sub

    Private Sub HandleEditButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_EditButton.Click
        Dim selectedItems As ListView.SelectedListViewItemCollection = Me.m_ListView.SelectedItems

        If (selectedItems.Count = 1) Then
            Me.ShowEditMessageForm(Me.GetMessageForListItem(selectedItems(0)))
            Me.m_ListView.Focus()
        End If
    End Sub

    Private Sub HandleMoveUpButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_MoveUpButton.Click
        Dim Index As Integer

        If (Me.m_ListView.SelectedItems.Count = 1) Then
            Index = Me.m_ListView.SelectedItems.Item(0).Index

            ' The first row cannot move up. For a selection at row 3, the messages at rows 3 and 2
            ' are swapped and the selection moves to row 2 to follow the message.
            If (Index > 0) Then
                Me.SwapMessagePosition(Index, Index - 1)
                Me.m_ListView.Items(Index).Selected = False
                Me.m_ListView.Items(Index - 1).Selected = True
            End If
        End If

        ' Focus returns to the list even when nothing moved, so keyboard navigation carries on
        ' from the list.
        Me.m_ListView.Focus()
    End Sub

    Private Sub HandleMoveDownButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_moveDownButton.Click
        Dim Index As Integer

        If (Me.m_ListView.SelectedItems.Count = 1) Then
            Index = Me.m_ListView.SelectedItems.Item(0).Index

            ' The last row cannot move down. For a selection at row 3 of 5, the messages at rows 3
            ' and 4 are swapped and the selection moves to row 4.
            If (Index < Me.m_ListView.Items.Count - 1) Then
                Me.SwapMessagePosition(Index, Index + 1)
                Me.m_ListView.Items(Index).Selected = False
                Me.m_ListView.Items(Index + 1).Selected = True
            End If
        End If

        Me.m_ListView.Focus()
    End Sub

    Private Sub HandlePreviewButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_PreviewButton.Click
        If (Me.m_ListView.SelectedItems.Count = 1) Then
            Dim Index As Integer = Me.m_ListView.SelectedItems.Item(0).Index
            If (Index < Me.m_ListView.Items.Count - 1) Then
            End If
        End If
    End Sub

    Private Sub HandleListViewDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ListView.DoubleClick
        If (Me.m_ListView.SelectedItems.Count = 1) Then
            ' A double-click opens the editor only when exactly one row is selected, the same rule
            ' the Edit button follows.
            Me.ShowEditMessageForm(Me.GetMessageForListItem(Me.m_ListView.SelectedItems(0)))
        End If
    End Sub

    Private Function GetMessageForListItem(ByVal Item As ListViewItem) As Messages.Message
        ' Every row must be a MessageSetViewItem, or the cast throws. The message is looked up by
        ' the row's MessageNumber, not by the row's position in the list.
        Dim setItem As MessageSetViewItem = CType(Item, MessageSetViewItem)
        Return Me.MsgSet.Item(setItem.MessageNumber)
    End Function

    Private Sub HandlePasswordKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_PasswordBox.KeyPress
        ' Only backspace, "." and the digits 0 to 9 reach the password box. Each accepted key
        ' marks the tab dirty, and every other key is swallowed by setting Handled.
        If (e.KeyChar = ControlChars.Back Or e.KeyChar = ".") Then
            ' backspace
            Me.IsDirty = True
        Else
            If (e.KeyChar >= "0" AndAlso e.KeyChar <= "9") Then
                ' numbers
                Me.IsDirty = True
            Else
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any keypress marks the tab dirty, even keys that leave the name unchanged.
    ''' </summary>
    Private Sub HandleNameKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_NameBox.KeyPress
        ' Accept all keypresses.
        Me.IsDirty = True
    End Sub

    Private Sub HandleFleetPasswordButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_FleetPasswordButton.Click

    End Sub
End Class
