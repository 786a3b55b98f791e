''' <summary>
''' Wraps a text box with a button that opens one SpecialCharactersForm shared by every instance. It
''' inserts the chosen character at the caret, replacing any selection.
''' </summary>
Public Class SpecialInputTextBox

    Private Shared SpecialForm As New SpecialCharactersForm

    Private Sub m_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Button.Click
        Dim result As DialogResult = SpecialForm.ShowDialog()
        m_TextBox.Focus()
        If result = Windows.Forms.DialogResult.OK Then

            Dim CursorPosition As Integer = m_TextBox.SelectionStart

            If m_TextBox.SelectionLength > 0 Then
                m_TextBox.Text = m_TextBox.Text.Remove(m_TextBox.SelectionStart, m_TextBox.SelectionLength)
            End If

            ' Keeps the insert index inside the text after the selection is removed, since
            ' String.Insert throws for an index past Length.
            If CursorPosition > m_TextBox.Text.Length Then
                CursorPosition = m_TextBox.Text.Length - 1
            End If

            m_TextBox.Text = m_TextBox.Text.Insert(CursorPosition, SpecialForm.SelectedString)
            ' Each button text is one character, so adding 1 puts the caret right after the
            ' inserted character.
            m_TextBox.SelectionStart = CursorPosition + 1
            m_TextBox.SelectionLength = 0
        End If
    End Sub

    Public Overrides Property Text() As String
        Get
            Return m_TextBox.Text
        End Get
        Set(ByVal value As String)
            m_TextBox.Text = value
        End Set
    End Property

    Public ReadOnly Property TextBox() As TextBox
        Get
            Return m_TextBox
        End Get
    End Property

End Class
