' Wraps a single Message as a transmit packet with id &HFE. The message is serialized once, in the
' constructor, and the stored bytes become the payload that TransmitPacket.ToBytes frames.
Imports ZenneRa.Messages.Serialization.Binary.BinarySerialization
Imports ZenneRa.Messages

Namespace Packets

''' <summary>
''' This class is one that wraps a message and generates a packet for it
''' </summary>
Public Class MessageTxPacket
    Inherits TransmitPacket

    Public Sub New(ByVal Msg As ZenneRa.Messages.Message)

        MyBase.New(Id)

        ' This check runs after MyBase.New, so a Nothing message has already used up a packet
        ' number.
        If (Msg Is Nothing) Then Throw New ArgumentNullException("Msg")

        Me.m_Message = Msg
        ' Later changes to the Message do not reach the packet, because the bytes are captured
        ' here.
        Me.m_DataBytes = Messages.Serialization.Binary.BinarySerialization.Serialize(Me.m_Message).ToArray()

    End Sub

#Region " Overridden Public Methods "
    Public Overrides Function ToString() As String
        Return String.Format("MessageTxPacket [{0}]", Me.m_Message.ToString())
    End Function

#End Region

#Region " Overridden Protected Methods "
    Protected Overrides Function GetPayloadAsBytes() As Byte()
        Return Me.m_DataBytes
    End Function
#End Region

#Region " Private Instance Members "
    Private m_Message As ZenneRa.Messages.Message
    Private m_DataBytes() As Byte
#End Region

#Region " Public Shared Members "

    Public Const [Id] As Byte = &HFE

#End Region

End Class
End Namespace
