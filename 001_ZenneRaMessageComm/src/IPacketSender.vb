Imports ZenneRa.MessageComm.Events
Imports ZenneRa.MessageComm.Packets

''' <summary>
''' PacketSendFailed is not part of this interface. Callers see it only through SerialPacketSender.
''' </summary>
Public Interface IPacketSender
    Inherits IDisposable

    Event PacketSendComplete As EventHandler(Of PacketSentEventArgs)
    Event IoError As EventHandler(Of ErrorEventArgs)

    Sub SendPacket(ByVal TxPacket As TransmitPacket)

End Interface
