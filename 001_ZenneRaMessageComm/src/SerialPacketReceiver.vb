''' <summary>
''' A IPacketReceiver that reads data from a serial port
''' </summary>
''' <remarks>This packet receiver will handle incoming data and parse it
''' into packets.</remarks>
Public Class SerialPacketReceiver
    Implements IPacketReceiver

    ''' <summary>
    ''' Raised when a packet has been received
    ''' </summary>
    Public Event PacketReceived As EventHandler(Of Events.PacketReceivedEventArgs) Implements IPacketReceiver.PacketReceived

    ''' <summary>
    ''' Raised when an I/O error is encountered
    ''' </summary>
    Public Event IoError As EventHandler(Of Events.ErrorEventArgs) Implements IPacketReceiver.IoError

    ''' <summary>
    ''' The port must already be open. This class only reads from it and never opens or closes it.
    ''' </summary>
    Public Sub New(ByVal Port As DisposableSerialPort)

        If (Port Is Nothing) Then Throw New ArgumentNullException("Port")
        If (Not Port.IsOpen) Then Throw New ArgumentException("Port is not open")

        m_SerialPort = Port
        m_ReadBuffer = New List(Of Byte)
        m_IsDisposed = False

        ' DataReceived is raised on a port thread, so parsing runs there and packets are handed on
        ' to thread-pool threads.
        AddHandler m_SerialPort.DataReceived, AddressOf Me.HandleSerialDataReceived

        ' Mono never raises DataReceived, so there a thread of its own polls the port instead.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            Dim l_Poller As New Threading.Thread(AddressOf Me.PollSerialPort)
            l_Poller.IsBackground = True
            l_Poller.Start()
        End If

    End Sub

#Region " Public Methods "

    ''' <summary>
    ''' Cleans up the resources used by this object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements System.IDisposable.Dispose

        ' Flag that has been disposed
        m_IsDisposed = True

        ' Remove event handlers
        RemoveHandler m_SerialPort.DataReceived, AddressOf Me.HandleSerialDataReceived

    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Handles the serial Port's DataReceived event
    ''' </summary>
    ''' <param name="sender">This can be safely recast to type SerialPort</param>
    ''' <param name="e">This parameter's value is never set or used</param>
    Private Sub HandleSerialDataReceived(ByVal sender As Object, _
                                         ByVal e As System.IO.Ports.SerialDataReceivedEventArgs)

        Dim rxPacket As Packets.ReceivePacket = Nothing

        ' Since the packet receiver can be disposed then the data served serially,
        '   ignore the packet when fed to a disposed packet receiver
        If (Not Me.m_IsDisposed) Then

            ' Keep reading to pull out any available packets in the 
            '    buffer.
            Do

                ' This is reset on every pass, so a failed read ends the loop instead of raising
                ' the previous packet again.
                rxPacket = Nothing

                Try
                    rxPacket = Me.ReadPacket()
                Catch ex As IO.IOException
                    RaiseEvent IoError(Me, New Events.ErrorEventArgs(ex))
                Catch ex As InvalidOperationException
                    ' A port that has gone away shows up as InvalidOperationException. It is
                    ' wrapped so listeners only ever see IOException in IoError.
                    RaiseEvent IoError(Me, New Events.ErrorEventArgs(New IO.IOException(ex.Message, ex)))
                End Try

                ' If we have received a packet, let somebody know about that
                If (Not (rxPacket Is Nothing)) Then
                    ' We may want to post this to another (GUI) thread.
                    Threading.ThreadPool.QueueUserWorkItem(AddressOf RaisePacketReceived, rxPacket)

                End If

                ' Stay in the loop while there is still data in the buffer that produces 
                '   a packet.
            Loop While rxPacket IsNot Nothing

        End If

    End Sub

#End Region

#Region " Private Utility Methods "

    ''' <summary>
    ''' Does what DataReceived would, every few milliseconds, until this receiver is disposed.
    ''' </summary>
    Private Sub PollSerialPort()
        While Not Me.m_IsDisposed
            Me.HandleSerialDataReceived(Me.m_SerialPort, Nothing)
            Threading.Thread.Sleep(PollInterval)
        End While
    End Sub

    ''' <summary>
    ''' Reads a packet from the serial device
    ''' </summary>
    ''' <returns>A packet if one is available on the serial device, Nothing if not</returns>
    ''' <remarks>This method reads what inputs it can from the serial port to the readBuffer
    ''' then calls PacketParser.Parse to convert the data in the buffer into a packet</remarks>
    ''' <exception cref="IO.IOException">Thrown if a resource failure
    ''' occurs</exception> 
    Private Function ReadPacket() As Packets.ReceivePacket

        Dim rxPacket As Packets.ReceivePacket = Nothing
        Dim bufferCount As Integer

        SyncLock Me.m_ReadBuffer

            ' ISO-8859-1 maps each character 0-255 to one byte, so the string from ReadExisting turns
            ' back into the raw bytes unchanged. ReadExisting blocks under Mono while nothing is pending.
            ' Read under the lock, so a second DataReceived cannot add while this one parses.
            If Me.m_SerialPort.BytesToRead > 0 Then
                Me.m_ReadBuffer.AddRange(byteEncoding.GetBytes(Me.m_SerialPort.ReadExisting()))
            End If

            Do
                bufferCount = Me.m_ReadBuffer.Count
                Try
                    rxPacket = Packets.PacketParser.Parse(Me.m_ReadBuffer)
                Catch ex As PacketFormatException
                    ' The parser has already removed the bad frame from the buffer, so it is not
                    ' seen again, and parsing goes on with the frames behind it.
                    Trace.TraceError("Received packet not well formed: {0}", ex.Message)
                End Try
            Loop While rxPacket Is Nothing AndAlso Me.m_ReadBuffer.Count < bufferCount
        End SyncLock

        Return rxPacket

    End Function

    ''' <summary>
    ''' Calls an event handler to raise the packet received event
    ''' </summary>
    ''' <param name="o">Expects a packet</param>
    ''' <remarks>This form is used for binding to ThreadPool threads.</remarks>
    Private Sub RaisePacketReceived(ByVal o As Object)
        ' This runs on a thread-pool thread, so handlers for different packets may run at the same
        ' time and in any order.
        RaiseEvent PacketReceived(Me, New Events.PacketReceivedEventArgs(DirectCast(o, Packets.ReceivePacket)))
    End Sub
#End Region

#Region " Private Instance Fields "

    Private ReadOnly m_SerialPort As DisposableSerialPort
    Private ReadOnly m_ReadBuffer As List(Of Byte)
    Private m_IsDisposed As Boolean
    Private Shared byteEncoding As Text.Encoding = Text.Encoding.GetEncoding("iso-8859-1")
    Private Const PollInterval As Integer = 5

#End Region


End Class
