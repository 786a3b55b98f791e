''' <summary>
''' Packet used to indicate that a scan is complete, and that the app can 
''' disable scan related operations.
''' </summary>
Public Class ScanCompleteRxPacket
    Inherits Packets.ReceivePacket

    ''' <summary>
    ''' There are no fields. The packet id alone signals that the scan finished, and the payload
    ''' length is not checked.
    ''' </summary>
    Public Sub New(ByVal rxPacket As ZenneRa.MessageComm.Packets.ReceivePacket)
        MyBase.New(rxPacket)
    End Sub

#Region " Public Shared Members "

    Public Const [Id] As Byte = &H8

#End Region

End Class
