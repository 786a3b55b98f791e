Imports ZenneRa.MessageComm.Events
Imports ZenneRa.MessageComm.Packets

''' <summary>
''' Sends packets and reports each one as complete or failed, and any I/O error on the line.
''' </summary>
Public Interface IPacketSender
    Inherits IDisposable

    Event PacketSendComplete As EventHandler(Of PacketSentEventArgs)
    Event PacketSendFailed As EventHandler(Of PacketSendFailedEventArgs)
    Event IoError As EventHandler(Of ErrorEventArgs)

    Sub SendPacket(ByVal TxPacket As TransmitPacket)

End Interface
