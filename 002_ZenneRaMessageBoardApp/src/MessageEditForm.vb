Imports ZenneRa.Messages

Public Class MessageEditForm

    ''' <summary>
    ''' This property is about what message is being edited
    ''' </summary>
    Public Property Msg() As Message
        Get
            Return m_Msg
        End Get
        Set(ByVal value As Message)
            m_Msg = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the designer's controls; the other constructors run this first.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Six final pixels per LED, 576x42, in amber on black.
        m_PreviewImageSize = New Size(PreviewImageCreator.BaseImageWidth * 6, PreviewImageCreator.BaseImageHeight * 6)
        m_PreviewCreator = New PreviewImageCreator(m_PreviewImageSize, Color.Orange, Color.Black)
    End Sub

    ''' <summary>
    ''' Constructor for CREATING a new message
    ''' </summary>
    ''' <param name="MsgType">Type of new message to create</param>
    ''' <param name="MsgList">A reference to the messageList top which the new message will be added</param>
    Public Sub New(ByRef MsgType As Message.TypeEnum, ByRef MsgList As MessageSet)
        ' Runs the designer-built constructor first, so every control exists before this
        ' constructor sets any of them.
        MyClass.New()

        ' Only the create path raises the name limit from the designer's 16 to 20 characters.
        ' Editing an existing message keeps 16.
        m_Name.MaxLength = Message.MaxNameLength
        m_MessageList = MsgList
        m_EditedMessage = Nothing
        Me.Text = String.Format("Creating {0} Message", MsgType.ToString)

        'Set the defaults in the dialog box
        m_Name.Text = String.Empty
        m_SaveButton.Text = "Create Message"
        ' The box is a DropDownList, so setting Text selects the item with that exact string. The
        ' strings in ModuleIdToString must match the designer items "Both", "Front" and "Rear".
        m_ModuleIdBox.Text = ModuleIdToString(Message.ModuleIdEnum.Rear)


        'Create and initialize the mesage
        Select Case MsgType
            Case ZenneRa.Messages.Message.TypeEnum.Steady
                Dim Msg As New SteadyMessage
                InitForSteady(Msg)
            Case ZenneRa.Messages.Message.TypeEnum.Scroll
                Dim Msg As New ScrollMessage
                InitForScroll(Msg)
            Case ZenneRa.Messages.Message.TypeEnum.Flash
                Dim Msg As New FlashMessage
                InitForFlash(Msg)
            Case ZenneRa.Messages.Message.TypeEnum.Advanced
                Dim Msg As New AdvancedMessage
                InitForAdvanced(Msg)
        End Select
    End Sub

    ''' <summary>
    ''' Constructor for editing an existing message
    ''' </summary>
    ''' <param name="Msg">Message to edit</param>
    ''' <param name="MsgList">A reference to the messageList top which the new message will be added</param>
    Public Sub New(ByRef Msg As Message, ByRef MsgList As MessageSet)
        MyClass.New()


        m_MessageList = MsgList
        m_EditedMessage = Msg
        Me.Text = String.Format("Editing {0} Message", Msg.Type.ToString)

        'Set the defaults in the dialog box
        m_Name.Text = Msg.Name
        m_SaveButton.Text = "Save Message"
        m_ModuleIdBox.Text = ModuleIdToString(Msg.ModuleId)

        If Msg.DateRestriction IsNot Nothing Then
            ' Checking the box raises CheckedChanged, which enables both date controls. Without a
            ' restriction they stay disabled, as the designer leaves them.
            m_DateRestrictBox.Checked = True
            m_DateRestrictStart.Value = Msg.DateRestriction.StartDate
            m_DateRestrictEnd.Value = Msg.DateRestriction.EndDate
        End If



        'Create and initialize the mesage
        Select Case Msg.Type
            Case ZenneRa.Messages.Message.TypeEnum.Steady

                ' Each InitFor routine uses DirectCast, so Msg.Type must agree with the message's
                ' actual class or an InvalidCastException is thrown here.
                InitForSteady(Msg)
            Case ZenneRa.Messages.Message.TypeEnum.Scroll
                InitForScroll(Msg)
            Case ZenneRa.Messages.Message.TypeEnum.Flash
                InitForFlash(Msg)
            Case ZenneRa.Messages.Message.TypeEnum.Advanced
                InitForAdvanced(Msg)
        End Select

    End Sub

    ''' <summary>
    ''' Initializes the controls on this dialog box specific to Steady messages
    ''' </summary>
    Private Sub InitForSteady(ByRef Msg As Message)

        Dim SteadyMsg As SteadyMessage = DirectCast(Msg, SteadyMessage)

        Dim editor As New SteadyMessageControl(SteadyMsg)
        editor.TabIndex = 5
        editor.Location = New Point(12, 115)
        editor.Size = New Size(565, 51)
        editor.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.Controls.Add(editor)

        ' m_ActiveEditor is set only by the four InitFor routines. CreateMessage and IsInputValid
        ' both call it.
        Me.m_ActiveEditor = editor
    End Sub

    ''' <summary>
    ''' Initializes the controls on this dialog box specific to Scroll messages
    ''' </summary>
    Private Sub InitForScroll(ByRef Msg As Message)

        Dim ScrollMsg As ScrollMessage = DirectCast(Msg, ScrollMessage)

        Dim editor As New ScrollMessageControl(ScrollMsg)
        editor.TabIndex = 5
        editor.Location = New Point(12, 115)
        editor.Size = New Size(565, 51)
        editor.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.Controls.Add(editor)

        ' Only the width changes here. The editor is anchored left and right, so it widens with
        ' the form while keeping its 51 pixel height.
        Me.Width = 900

        Me.m_ActiveEditor = editor
    End Sub

    ''' <summary>
    ''' Initializes the controls on this dialog box specific to flash messages
    ''' </summary>
    Private Sub InitForFlash(ByRef Msg As Message)

        Dim FlashMsg As FlashMessage = DirectCast(Msg, FlashMessage)

        Dim editor As New FlashMessageControl(FlashMsg)
        editor.TabIndex = 5
        editor.Location = New Point(12, 115)
        editor.Size = New Size(565, 50)
        ' Anchoring top and bottom as well lets this editor stretch down when the form is resized
        ' to 640 high below.
        editor.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.Controls.Add(editor)

        Me.Size = New Size(950, 640)

        Me.m_ActiveEditor = editor
    End Sub

    ''' <summary>
    ''' Initializes the controls on this dialog box specific to advanced messages
    ''' </summary>
    Private Sub InitForAdvanced(ByRef Msg As Message)

        Dim AdvancedMsg As AdvancedMessage = DirectCast(Msg, AdvancedMessage)

        Dim editor As New AdvancedMessageControl(AdvancedMsg)
        editor.TabIndex = 5
        editor.Location = New Point(12, 115)
        editor.Size = New Size(565, 50)
        editor.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.Controls.Add(editor)

        Me.Size = New Size(950, 600)

        Me.m_ActiveEditor = editor
    End Sub

    ''' <summary>
    '''  Translates the current diolog box state into a ready to save message
    ''' </summary>
    Private Function CreateMessage() As Message

        Dim msg As Message
        ' The editor builds a fresh Message. Name, module and date restriction are then set on top
        ' of it, overwriting whatever the editor put there.
        msg = m_ActiveEditor.CreateMessage
        msg.Name = m_Name.Text
        msg.ModuleId = StringToModuleId(Me.m_ModuleIdBox.Text)

        ' Set Date restrictions
        If m_DateRestrictBox.Checked Then
            msg.DateRestriction = New DateRestriction(m_DateRestrictStart.Value, m_DateRestrictEnd.Value)
        Else
            ' An unchecked box removes any restriction the edited message had.
            msg.DateRestriction = Nothing
        End If

        Return msg
    End Function

    ''' <summary>
    ''' Makes sure a valid message has been entered by running the name and date checks and then
    ''' checking for errors in the error providers
    ''' </summary>
    ''' <returns>True, if the input was deemed valid; False otherwise</returns>
    Private Function IsInputValid() As Boolean
        CheckMessageNameValid()
        CheckDateRestrictionValid()
        If m_NameErrorProvider.GetError(m_Name).Equals(String.Empty) = False Then Return False
        If m_DateRestrictErrorProvider.GetError(m_DateRestrictGroupBox).Equals(String.Empty) = False Then Return False
        If Not m_ActiveEditor.IsInputValid Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Checks to see that the message does not conflict with ny existing messages
    ''' </summary>
    Private Sub CheckMessageNameValid()
        ' Compared as Message.Name will store it: upper-cased, trailing spaces trimmed.
        Dim l_Name As String = m_Name.Text.ToUpper().TrimEnd(New Char() {" "c})
        ' An empty name is rejected before the uniqueness lookup is made.
        If l_Name = String.Empty Then
            m_NameErrorProvider.SetError(m_Name, "A message name is required")
            Return
        End If

        If m_EditedMessage Is Nothing Then
            'Creating a new message
            If m_MessageList.IsMessageNameUnique(l_Name) = False Then
                m_NameErrorProvider.SetError(m_Name, "This message name is already in use")
                Return
            End If
        Else
            If m_MessageList.IsMessageNameUnique(l_Name, m_EditedMessage.Number) = False Then
                m_NameErrorProvider.SetError(m_Name, "This message name is already in use")
                Return
            End If
        End If

        'Passed all tests.  Clear the error
        m_NameErrorProvider.SetError(m_Name, String.Empty)
    End Sub

    ''' <summary>
    ''' Makes sure the date restriction is valid
    ''' </summary>
    Private Sub CheckDateRestrictionValid()
        Dim df As Integer

        df = DateTime.Compare(m_DateRestrictStart.Value, m_DateRestrictEnd.Value)
        ' A result of 0 counts as an error, so a start equal to the end is refused. For example,
        ' two identical times give 0 and show the error. When the box is unchecked the error is
        ' cleared whatever the dates are.
        If m_DateRestrictBox.Checked AndAlso df >= 0 Then
            m_DateRestrictErrorProvider.SetError(Me.m_DateRestrictGroupBox, "Start date must be before end date")
        Else ' Success 
            m_DateRestrictErrorProvider.SetError(Me.m_DateRestrictGroupBox, String.Empty)
        End If
    End Sub

    Private Sub HandleSaveButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_SaveButton.Click
        ' Insure all inputs are valid before saving
        If Not IsInputValid() Then Return
        'Create the message
        Dim Msg As Message
        'Assign the message number, add to the MessageList
        If m_EditedMessage Is Nothing Then
            Msg = CreateMessage()
            ' The number is assigned before Add, using the lowest free number searched from 0.
            Msg.Number = m_MessageList.GetLowestUnassignedNumber(0)
            m_MessageList.Add(Msg)
        Else
            Msg = CreateMessage()
            Msg.Number = m_EditedMessage.Number
            ' The list slot for this number is replaced by the new object. m_EditedMessage still
            ' refers to the old one with its old values.
            m_MessageList(m_EditedMessage.Number) = Msg
        End If

        ' DialogResult is set to OK before Close, so the caller of ShowDialog sees OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub HandleNameFocusLost(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_Name.LostFocus
        CheckMessageNameValid()
    End Sub

    Private Sub HandleDateRestrictionFocusLost(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DateRestrictStart.Leave, m_DateRestrictEnd.Leave
        Me.CheckDateRestrictionValid()
    End Sub

    Private Sub HandleCancelButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CancelButton.Click
        ' Discard inputs and close the dialog
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Function ModuleIdToString(ByVal Mid As Message.ModuleIdEnum) As String
        Select Case Mid
            Case Message.ModuleIdEnum.Both
                Return "Both"
            Case Message.ModuleIdEnum.Front
                Return "Front"
            Case Message.ModuleIdEnum.Rear
                Return "Rear"
            Case Else
                ' Unknown values fall back to Rear, the same default a new message gets.
                Return "Rear"
        End Select
    End Function

    Private Function StringToModuleId(ByVal Str As String) As Message.ModuleIdEnum
        Select Case Str
            Case "Both"
                Return Message.ModuleIdEnum.Both
            Case "Front"
                Return Message.ModuleIdEnum.Front
            Case "Rear"
                Return Message.ModuleIdEnum.Rear
            Case Else
                ' Any unmatched text, including an empty selection, maps to Rear.
                Return Message.ModuleIdEnum.Rear
        End Select
    End Function


    Private Sub HandlePreviewButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_PreviewButton.Click
        'Can't create the preview if any inputs are currently marked as in error
        If IsInputValid() = False Then
            m_PreviewDisabledToolTip.Show("Preview is disabled because errors exist", m_PreviewButton)
            Return
        End If

        'Create the message
        Dim Msg As Message = CreateMessage()


        Dim preview As MessagePreviewPictureBox = Nothing
        Select Case Msg.Type
            Case ZenneRa.Messages.Message.TypeEnum.Steady
                preview = New SteadyMessagePreview(DirectCast(Msg, SteadyMessage), m_PreviewCreator)
            Case ZenneRa.Messages.Message.TypeEnum.Scroll
                preview = New ScrollMessagePreview(DirectCast(Msg, ScrollMessage), m_PreviewCreator)
            Case ZenneRa.Messages.Message.TypeEnum.Flash
                preview = New FlashMessagePreview(DirectCast(Msg, FlashMessage), m_PreviewCreator)
            Case ZenneRa.Messages.Message.TypeEnum.Advanced
                preview = New AdvancedMessagePreview(DirectCast(Msg, AdvancedMessage), m_PreviewCreator)
        End Select

        'Show the preview
        If preview IsNot Nothing Then
            preview.Size = Me.m_PreviewImageSize
            Dim form As New PreviewForm(preview)
            form.ShowDialog(Me)
        End If
    End Sub

    Private Sub HandleTimeRestrictionChecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DateRestrictBox.CheckedChanged
        ' Both date controls follow the checkbox. Their values are kept while they are disabled.
        m_DateRestrictStart.Enabled = m_DateRestrictBox.Checked
        m_DateRestrictEnd.Enabled = m_DateRestrictBox.Checked
    End Sub

    Private ReadOnly m_PreviewImageSize As Size
    Private m_ActiveEditor As IMessageEditor
    Private m_MessageList As MessageSet
    Private m_EditedMessage As Message
    Private m_Msg As Message
    Private m_PreviewCreator As PreviewImageCreator

End Class
