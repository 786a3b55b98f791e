Namespace Packets

''' <summary>
''' Packet used to acknowledge receipt of a valid read packet.
''' </summary>
''' <remarks>Packets are acknowledged when they are read, however
''' a packet is not acknowledged when the validation on the packet
''' fails, e.g. CRC, client specific parameter validation, etc.</remarks>
Public Class AcknowledgementTxPacket
    Inherits TransmitPacket

    Public Sub New(ByVal rxPacket As ReceivePacket)
        ' Copies the received packet's id and number, so the sender can tell which packet was
        ' acknowledged.
        Me.New(rxPacket.PacketId, rxPacket.PacketNumber)
    End Sub

    ''' <summary>
    ''' The payload is 2 bytes: the acknowledged id, then the acknowledged number.
    ''' </summary>
    Public Sub New(ByVal ackedId As Byte, ByVal ackedNumber As Byte)

        ' The base constructor gives this packet its own number. AckedPacketNumber is the number
        ' of the packet being acknowledged.
        MyBase.New([Id])

        Me.m_AckedId = ackedId
        Me.m_AckedNumber = ackedNumber

    End Sub

#Region " Public Properties "

    Public ReadOnly Property AckedPacketId() As Byte
        Get
            Return Me.m_AckedId
        End Get
    End Property

    Public ReadOnly Property AckedPacketNumber() As Byte
        Get
            Return Me.m_AckedNumber
        End Get
    End Property

#End Region

#Region " Overridden Public Methods "
    Public Overrides Function ToString() As String
        Return String.Format("AckTxPacket (AckID: 0x{0}, AckNum: {1})", Me.AckedPacketId.ToString("X"), _
                             Me.AckedPacketNumber)
    End Function
#End Region

#Region " Protected Methods "
    Protected Overrides Function GetPayloadAsBytes() As Byte()

        ' An upper bound of 1 gives two bytes.
        Dim payload() As Byte = New Byte(1) {}
        payload(0) = Me.AckedPacketId
        payload(1) = Me.AckedPacketNumber

        Return payload

    End Function
#End Region

#Region " Private Instance Members "
    Private ReadOnly m_AckedId As Byte
    Private ReadOnly m_AckedNumber As Byte
#End Region

#Region " Public Shared Members "

    Public Const [Id] As Byte = &H55

#End Region

End Class
End Namespace
