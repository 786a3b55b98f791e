' Dialog that asks which kind of message to create. OK stores the type matching the checked radio
' button and closes with DialogResult OK, while Cancel closes with DialogResult Cancel. The caller
' reads ChosenType after ShowDialog returns.
Imports ZenneRa.Messages.Message
Public Class NewMessageForm

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private m_ChosenType As TypeEnum

    Public ReadOnly Property ChosenType() As TypeEnum
        Get
            Return m_ChosenType
        End Get
    End Property

    Private Sub CloseOk(ByRef Type As TypeEnum)
        ' The type is stored before Close, so it is ready when the caller's ShowDialog returns.
        m_ChosenType = Type
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub HandleOkButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_OkButton.Click
        If m_FlashRadio.Checked = True Then
            CloseOk(TypeEnum.Flash)
        ElseIf m_ScrollRadio.Checked = True Then
            CloseOk(TypeEnum.Scroll)
        ElseIf m_SteadyRadio.Checked = True Then
            CloseOk(TypeEnum.Steady)
        Else
            ' If none of the three named radios is checked, the choice falls through to Advanced.
            CloseOk(TypeEnum.Advanced)
        End If
    End Sub

    Private Sub m_CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CancelButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
