' Edits a SteadyMessage through form controls. The message constructor loads the page's text,
' justification and font flags into the controls. CreateMessage builds a new message from them,
' and IsInputValid checks the text length. The shared flags apply to every instance and are read
' only during construction.
Option Explicit On 
Option Strict On 
Imports ZenneRa.Messages

Public Class SteadyMessageControl
    Implements IMessageEditor

    'Indicates whether lowercase text is allowed
    Public Shared BoldAllowed As Boolean = True
    Public Shared MirrorAllowed As Boolean = True
    ''' <summary>
    ''' When False, the text box keeps whatever casing InitializeComponent gave it.
    ''' </summary>
    Public Shared LowercaseTextAllowed As Boolean = True

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    Public Sub New(ByRef Msg As SteadyMessage)
        'Call to initialize all formcomponents
        InitializeComponent()

        'Perform message component initialization
        m_TextBox.TextBox.MaxLength = SteadyPage.NormalTextMaximum

        m_Justification.Justification = Msg.Page.Justification
        m_TextBox.Text = Msg.Page.Text

        'Set whether or not lowercase text is allowed
        If LowercaseTextAllowed Then
            m_TextBox.TextBox.CharacterCasing = CharacterCasing.Normal
        End If

        ' With bold disallowed, the box is forced off and locked, so the bold limit never applies
        ' and IsBold is always written as False.
        If BoldAllowed Then
            m_BoldCheck.Checked = Msg.Page.Font.IsBold
        Else
            m_BoldCheck.Checked = False
            m_BoldCheck.Enabled = False
        End If

        If MirrorAllowed Then
            m_MirrorCheck.Checked = Msg.Page.Font.IsMirrored
        Else
            m_MirrorCheck.Checked = False
            m_MirrorCheck.Enabled = False
        End If

        'Add handlers for embedded objects
        AddHandler m_TextBox.TextBox.TextChanged, AddressOf HandleTextChange

    End Sub

    Public Function CreateMessage() As Message Implements IMessageEditor.CreateMessage
        'Must create a SteadyMessage based on the controls
        Dim Msg As New SteadyMessage

        ' A fresh page is built, so only bold, mirror, justification and text carry over from the
        ' controls; other page settings take SteadyPage defaults.
        Msg.Page = New SteadyPage()

        Msg.Page.Font.IsBold = m_BoldCheck.Checked
        Msg.Page.Font.IsMirrored = m_MirrorCheck.Checked

        Msg.Page.Justification = m_Justification.Justification
        Msg.Page.Text = m_TextBox.Text

        Return Msg
    End Function

    Public Function IsInputValid() As Boolean Implements IMessageEditor.IsInputValid
        Return CheckTextLength()
    End Function

    Private Function CheckTextLength() As Boolean
        ' Normal text is already capped by MaxLength, so only bold needs this check; text longer
        ' than BoldTextMaximum with bold on shows the error and returns False.
        If m_BoldCheck.Checked AndAlso m_TextBox.Text.Length > SteadyPage.BoldTextMaximum Then
            m_TextErrorProvider.SetError(m_TextBox, String.Format("Too many characters (bold text is limited to {0})", SteadyPage.BoldTextMaximum))
            Return False
        End If

        'No errors
        m_TextErrorProvider.SetError(m_TextBox, String.Empty)

        Return True
    End Function

    Private Sub HandleTextChange(ByVal sender As Object, ByVal e As EventArgs)
        CheckTextLength()
    End Sub

    ''' <summary>
    ''' Toggling bold can make existing text too long, or short enough again, so the check reruns on
    ''' click.
    ''' </summary>
    Private Sub HandleBoldClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_BoldCheck.Click
        CheckTextLength()
    End Sub

End Class
