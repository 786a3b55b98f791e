''' <summary>
''' Packet used to indicate an error arising from a received packet
''' </summary>
Public Class ErrorTxPacket
    Inherits Packets.TransmitPacket

    ''' <summary>
    ''' Copies the received packet's id and number, so the other side can match the error to the
    ''' packet it sent.
    ''' </summary>
    Public Sub New(ByVal rxPacket As ZenneRa.MessageComm.Packets.ReceivePacket, _
                   ByVal errorCode As Byte)

        Me.New(rxPacket.PacketId, rxPacket.PacketNumber, errorCode)

    End Sub
    ''' <summary>
    ''' The payload is 3 bytes: the failed packet's id, its number, and the error code. This is the
    ''' same layout ErrorRxPacket reads.
    ''' </summary>
    Public Sub New(ByVal errorId As Byte, _
                   ByVal errorNumber As Byte, _
                   ByVal errorCode As Byte)

        ' MyBase.New gives this packet its own number from the shared counter. ErrorPacketNumber
        ' is the number of the packet being reported, not this one.
        MyBase.New([Id])
        Me.m_ErrorPacketId = errorId
        Me.m_ErrorPacketNumber = errorNumber
        Me.m_ErrorCode = errorCode

    End Sub

#Region " Public Properties "

    ''' <summary>
    ''' Gets the packet id that the error was encoutnered with
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorPacketId() As Byte
        Get
            Return Me.m_ErrorPacketId
        End Get
    End Property

    ''' <summary>
    ''' Gets the packet number for the packet that the error was recieved on.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorPacketNumber() As Byte
        Get
            Return Me.m_ErrorPacketNumber
        End Get
    End Property

    ''' <summary>
    ''' Gets the error code associated with the error
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorCode() As Byte
        Get
            Return Me.m_ErrorCode
        End Get
    End Property

#End Region

#Region " Overridden Protected Methods "

    ''' <summary>
    ''' Returns the binary payload for the packet
    ''' </summary>
    ''' <returns>Returns an array of Bytes containing the error ID, error number,
    ''' and command result code.</returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetPayloadAsBytes() As Byte()

        ' An upper bound of 2 gives three bytes. The order must stay id, number, code.
        Dim Payload(2) As Byte
        Payload(0) = Me.ErrorPacketId
        Payload(1) = Me.ErrorPacketNumber
        Payload(2) = Me.ErrorCode

        Return Payload

    End Function

#End Region

#Region " Overridden Public Methods "
    ''' <summary>
    ''' Returns a string representation of this object
    ''' </summary>
    Public Overrides Function ToString() As String

        Return String.Format("ErrorTxPacket (AckID: 0x{0}, AckNum: {1}, Err: {2})", _
                             Me.ErrorPacketId.ToString("X"), Me.ErrorPacketNumber, Me.ErrorCode)

    End Function

#End Region

#Region " Public Shared Members "

    ''' <summary>
    ''' Matches ErrorRxPacket.Id.
    ''' </summary>
    Public Const [Id] As Byte = &HEE

#End Region

#Region " Private Instance Members "
    Private ReadOnly m_ErrorPacketId As Byte
    Private ReadOnly m_ErrorPacketNumber As Byte
    Private ReadOnly m_ErrorCode As Byte
#End Region

End Class
