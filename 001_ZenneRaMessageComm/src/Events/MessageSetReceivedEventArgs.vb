' Hands a received MessageSet to event handlers through MsgSet; the reference is stored unchecked
' in a read-only field, so it cannot be replaced later.
Imports ZenneRa.Messages

Namespace Events
Public Class MessageSetReceivedEventArgs
    Inherits EventArgs
#Region " Member Variables "
    Private ReadOnly m_MessageSet As MessageSet
#End Region

#Region " Constructors "
    Public Sub New(ByVal msgSet As MessageSet)
        m_MessageSet = msgSet
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property MsgSet() As MessageSet
        Get
            Return m_MessageSet
        End Get
    End Property
#End Region


End Class
End Namespace
