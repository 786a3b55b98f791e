' Wraps a MessageSet as a transmit packet with id &H3. The payload is built once, in the
' constructor: the serialized set header, then the message count as two bytes, then the
' construction time as a Unix time. GetPayloadAsBytes hands that stored array to
' TransmitPacket.ToBytes, which frames it and enforces the packet size limit.
Imports ZenneRa.Messages
Imports ZenneRa.Messages.Serialization.Binary

Namespace Packets

''' <summary>
''' Packet that contains a message set
''' </summary>
Public Class MessageSetTxPacket
    Inherits TransmitPacket
    Public Sub New(ByVal msgSet As MessageSet)

        MyBase.New(Id)

        ' MyBase.New has already taken a packet number from the shared counter, so a Nothing set
        ' still uses one up.
        If (msgSet Is Nothing) Then Throw New ArgumentNullException("msgSet")

        Me.m_MessageSet = msgSet
        Dim msgList As List(Of Byte) = BinarySerialization.SerializeHeader(Me.m_MessageSet)

        ' Using the header serialize the date and the number of messages in the message set.
        msgList.AddRange(BitConverter.GetBytes(CType(Me.m_MessageSet.Count(), UInt16)))
        ' The timestamp is fixed here, so a packet sent later by ToBytes still carries its
        ' construction time.
        msgList.AddRange(BitConverter.GetBytes(BinarySerialization.DateTimeToUnixTime(Date.Now)))

        Me.m_PayloadBytes = msgList.ToArray()

    End Sub

#Region " Public Properties "
    Public ReadOnly Property MsgSet() As MessageSet
        Get
            Return Me.m_MessageSet
        End Get
    End Property

#End Region

#Region " Overridden Public Methods "
    Public Overrides Function ToString() As String
        Return String.Format("MessageSetTxPacket [{0}]", Me.m_MessageSet.ToString())
    End Function
#End Region

#Region " Overridden Protected Methods "
    Protected Overrides Function GetPayloadAsBytes() As Byte()
        Return Me.m_PayloadBytes
    End Function
#End Region

#Region " Private Instance Members "
    Private m_MessageSet As MessageSet
    Private m_PayloadBytes() As Byte
#End Region

#Region " Public Shared Members "

    Public Const [Id] As Byte = &H3

#End Region

End Class
End Namespace
