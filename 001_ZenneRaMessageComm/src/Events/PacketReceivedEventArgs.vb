' Wraps a received packet for the PacketReceived event; the constructor throws
' ArgumentNullException on Nothing, so RxPacket is never Nothing for an instance it creates.
Imports ZenneRa.MessageComm.Packets

Namespace Events
Public Class PacketReceivedEventArgs
    Inherits EventArgs
#Region " Member Variables "
    Private m_Packet As ReceivePacket
#End Region

#Region " Constructors "
    Public Sub New(ByVal rxPacket As ReceivePacket)
        If rxPacket Is Nothing Then Throw New ArgumentNullException()
        m_Packet = rxPacket
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property RxPacket() As ReceivePacket
        Get
            Return m_Packet
        End Get
    End Property
#End Region

End Class
End Namespace
