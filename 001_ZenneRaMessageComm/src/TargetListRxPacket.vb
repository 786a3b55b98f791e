' Decodes a received packet whose payload is a plain run of target ids, each
' ConnectionTarget.TargetId.ValidLength bytes long. The constructor copies the base packet and
' rejects any payload that is not a whole number of ids. It then parses the ids once into the list
' that TargetList returns.
Imports ZenneRa.Messages.Serialization.Binary
Imports System.IO

''' <summary>
''' Packet that is sent by connected hardware to inform the querying application
''' of the connected targets
''' </summary>
Public Class TargetListRxPacket
    Inherits Packets.ReceivePacket

    Public Sub New(ByVal rxPacket As MessageComm.Packets.ReceivePacket)
        MyBase.New(rxPacket)

        ' An empty payload passes this check, because 0 Mod n is 0, and yields an empty list.
        If PayloadReader.BaseStream.Length Mod ConnectionTarget.TargetId.ValidLength <> 0 Then
            Throw New PacketParameterInvalidException( _
                      String.Format("TargetListRxPacket: invalid payload length " & _
                      "of {0}", PayloadReader.BaseStream.Length))
        End If

        Me.m_IdList = Me.ParsePayloadForIds()

    End Sub

#Region " Public Properties "

    Public ReadOnly Property TargetList() As List(Of ConnectionTarget.TargetId)
        Get
            Return Me.m_IdList
        End Get
    End Property

    Public Function ParsePayloadForIds() As List(Of ConnectionTarget.TargetId)

        Dim idList As New List(Of ConnectionTarget.TargetId)
        Dim r As BinaryReader = Me.PayloadReader

        ' The method is public, so it seeks to 0 first, letting a later call read from the start
        ' and build a new list.
        r.BaseStream.Position = 0
        While r.BaseStream.Position < r.BaseStream.Length
            ' The length check guarantees whole ids, so every ReadBytes gets a full id; for
            ' example, a 12-byte payload of 4-byte ids gives three ids.
            idList.Add(New ConnectionTarget.TargetId(r.ReadBytes(ConnectionTarget.TargetId.ValidLength)))
        End While

        Return idList

    End Function
#End Region

#Region " Public Shared Members "

    Public Const [Id] As Byte = &H9

#End Region

#Region " Class Fields "

    Private m_IdList As List(Of ConnectionTarget.TargetId)

#End Region

End Class
