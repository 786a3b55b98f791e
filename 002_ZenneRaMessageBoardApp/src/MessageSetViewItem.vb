' Shows one message as a list view row with columns for number, name, type and module id, and
' keeps the message number so callers can map a row back to its message.
Imports ZenneRa.Messages

Public Class MessageSetViewItem
    Inherits ListViewItem

    Private m_MessageNumber As Integer

    Public Sub New()
        ' -1 marks a row that Update has not yet filled.
        m_MessageNumber = -1
    End Sub

    Public Sub New(ByVal msg As Message)
        Update(msg)
    End Sub

    Public Sub Update(ByVal Msg As Message)
        'Make sure we have enough subitems in the list
        While SubItems.Count < 4
            SubItems.Add("")
        End While

        m_MessageNumber = Msg.Number
        ' The row shows the number one higher than it is stored: Number 0 displays as "1", while
        ' MessageNumber returns 0.
        SubItems(0).Text = (Msg.Number + 1).ToString
        SubItems(1).Text = Msg.Name
        SubItems(2).Text = Msg.Type.ToString
        SubItems(3).Text = Msg.ModuleId.ToString
    End Sub
    Public ReadOnly Property MessageNumber() As Integer
        Get
            Return m_MessageNumber
        End Get
    End Property
End Class
