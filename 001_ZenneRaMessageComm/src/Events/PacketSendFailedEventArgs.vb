' Reports a transmit packet that could not be sent, together with the CommandResult code saying
' why. Handlers branch on TxPacket.PacketId to tell which request failed. The constructor rejects
' a Nothing packet, and both fields are read-only.
Imports ZenneRa.MessageComm.Packets

Namespace Events
Public Class PacketSendFailedEventArgs
    Inherits EventArgs
#Region " Member Variables "
    Private ReadOnly m_Packet As TransmitPacket
    Private ReadOnly m_Error As CommandResult.ResultEnum
#End Region

#Region " Constructors "
    Public Sub New(ByVal txPacket As TransmitPacket, ByVal err As CommandResult.ResultEnum)
        If txPacket Is Nothing Then Throw New ArgumentNullException()
        m_Packet = txPacket
        m_Error = err
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property TxPacket() As TransmitPacket
        Get
            Return m_Packet
        End Get
    End Property
    Public ReadOnly Property ErrorCode() As CommandResult.ResultEnum
        Get
            Return m_Error
        End Get
    End Property
#End Region

End Class
End Namespace
