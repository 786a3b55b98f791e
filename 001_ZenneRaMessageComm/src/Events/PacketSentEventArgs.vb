' Wraps a transmit packet whose send completed, for the PacketSendComplete event; a Nothing packet
' is rejected with ArgumentNullException, so TxPacket is always set.
Imports ZenneRa.MessageComm.Packets

Namespace Events
Public Class PacketSentEventArgs
    Inherits EventArgs
#Region " Member Variables "
    Private m_Packet As TransmitPacket
#End Region

#Region " Constructors "
    Public Sub New(ByVal txPacket As TransmitPacket)
        If txPacket Is Nothing Then Throw New ArgumentNullException()
        m_Packet = txPacket
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property TxPacket() As TransmitPacket
        Get
            Return m_Packet
        End Get
    End Property
#End Region


End Class
End Namespace
