' Writes packets to a serial port that is already open and reports the outcome through events.
' SendPacket turns the packet into bytes and writes them all synchronously, then raises
' PacketSendComplete. If the write throws an IOException, it raises IoError and then
' PacketSendFailed with SendFailed instead.
Imports ZenneRa.MessageComm.Events
Imports ZenneRa.MessageComm.Packets

Public Class SerialPacketSender
    Implements IPacketSender

    Public Event PacketSendComplete As EventHandler(Of PacketSentEventArgs) Implements IPacketSender.PacketSendComplete
    Public Event PacketSendFailed As EventHandler(Of PacketSendFailedEventArgs) Implements IPacketSender.PacketSendFailed
    Public Event IoError As EventHandler(Of ErrorEventArgs) Implements IPacketSender.IoError


    Private m_SerialPort As DisposableSerialPort

    Public Sub New(ByVal Port As DisposableSerialPort)
        If Port Is Nothing Then Throw New ArgumentNullException("port")
        ' The port must already be open when the sender is built, and this class never opens or
        ' closes it, so that stays with the caller.
        If Not Port.IsOpen Then Throw New ArgumentException("Port is not open")
        m_SerialPort = Port
    End Sub

    Public Sub SendPacket(ByVal TxPacket As TransmitPacket) Implements IPacketSender.SendPacket
        Dim Buffer As Byte() = TxPacket.ToBytes

        Try
            m_SerialPort.Write(Buffer, 0, Buffer.Length)

            RaiseEvent PacketSendComplete(Me, New PacketSentEventArgs(TxPacket))
        Catch ioe As System.IO.IOException
            ' Only IOException is caught here, so any other exception from Write, such as a
            ' timeout, reaches the caller of SendPacket.
            RaiseEvent IoError(Me, New ErrorEventArgs(ioe))
            RaiseEvent PacketSendFailed(Me, New PacketSendFailedEventArgs(TxPacket, CommandResult.ResultEnum.SendFailed))

            Exit Sub
        End Try
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose

    End Sub
End Class
