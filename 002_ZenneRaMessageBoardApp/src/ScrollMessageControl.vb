' Edits a scroll message: the constructor copies a ScrollMessage's page text and its bold and
' mirror flags into the controls, and CreateMessage builds a fresh ScrollMessage from their
' current state. The shared flags are read only by that constructor, so they must be set before a
' control is created.
Imports ZenneRa.Messages

Public Class ScrollMessageControl
    Implements IMessageEditor

    Public Shared BoldAllowed As Boolean = True
    Public Shared MirrorAllowed As Boolean = True
    Public Shared LowercaseTextAllowed As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal Msg As ScrollMessage)
        InitializeComponent()

        m_TextBox.TextBox.MaxLength = ScrollPage.TextMaximum 'Scroll messages can hold more characters
        m_TextBox.Text = Msg.Page.Text

        If LowercaseTextAllowed Then
            m_TextBox.TextBox.CharacterCasing = CharacterCasing.Normal
        End If

        ' A disallowed option is cleared and disabled, so CreateMessage then writes False whatever
        ' the original font held.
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
    End Sub

    Public Function CreateMessage() As ZenneRa.Messages.Message Implements IMessageEditor.CreateMessage
        Dim Msg As New ScrollMessage
        Msg.Page = New ScrollPage

        Msg.Page.Font.IsBold = m_BoldCheck.Checked
        Msg.Page.Font.IsMirrored = m_MirrorCheck.Checked
        Msg.Page.Text = m_TextBox.Text
        Return Msg
    End Function

    Public Function IsInputValid() As Boolean Implements IMessageEditor.IsInputValid
        Return True
    End Function

End Class
