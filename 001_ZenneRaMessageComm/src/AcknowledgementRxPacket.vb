Imports ZenneRa.Messages
Imports ZenneRa.MessageComm.Packets

''' <summary>
''' ACK payload is 2 bytes: the acknowledged packet id at offset 0, then the acknowledged packet
''' number at offset 1.
''' </summary>
Public Class AcknowledgementRxPacket
  Inherits ReceivePacket

  ' Suggested Packet Id for using this PacketParser
  Public Const Id As Byte = &H55
  ' Length of this packet's payload (ie not including PID or packet length).
  Private Const PayloadLength As Integer = 2

  Public Sub New(ByVal rxPacket As ReceivePacket)
    MyBase.New(rxPacket)
    ' Length is checked once here, so the reads at positions 0 and 1 in the properties are always
    ' in range.
    If Not PayloadReader.BaseStream.Length = PayloadLength Then Throw New PacketParameterInvalidException(String.Format("AcknowledgementRxPacket: invalid payload length of {0}", PayloadReader.BaseStream.Length))
  End Sub

  ' Returns true if the specified TransmitPacket matches the packet id and packet
  ' number for which this ACK packet is acknowledging.
  Public Function MatchesForAck(ByVal txPacket As TransmitPacket) As Boolean
    ' Both id and number must match. An ACK for an earlier packet of the same id but another
    ' number does not release the head.
    Return ((AckedPacketId = txPacket.PacketId) And (AckedPacketNumber = txPacket.PacketNumber))
  End Function

  '********************************************************************************************************
  ' Properties
  '********************************************************************************************************

  ''' <summary>
  ''' The id of the packet that this packet is acknowledging
  ''' </summary>
  Public ReadOnly Property AckedPacketId As Byte
    Get
      ' Each property seeks before reading because the stream position is shared. This lets the
      ' properties be read in any order and more than once.
      PayloadReader.BaseStream.Position = 0
      Return PayloadReader.ReadByte
    End Get
  End Property
  ''' <summary>
  ''' The number of the packet that this packet is acknowledging
  ''' </summary>
  Public ReadOnly Property AckedPacketNumber as Byte
    Get
      PayloadReader.BaseStream.Position = 1
      Return PayloadReader.ReadByte
    End Get
  End Property

  '********************************************************************************************************
  ' Overrides
  '********************************************************************************************************

  Public Overrides Function ToString() As String
    Return String.Format("AckRxPacket (AckID: 0x{0}, AckNum: {1})", AckedPacketId.ToString("X"), AckedPacketNumber)
  End Function

End Class
