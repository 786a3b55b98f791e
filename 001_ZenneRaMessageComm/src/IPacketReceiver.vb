' Disposable source that raises events for received packets and for I/O errors.
Imports ZenneRa.MessageComm.Events

Public Interface IPacketReceiver
    Inherits IDisposable

    Event PacketReceived As EventHandler(Of PacketReceivedEventArgs)
    Event IoError As EventHandler(Of ErrorEventArgs)
End Interface
