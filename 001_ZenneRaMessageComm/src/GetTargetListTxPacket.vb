''' <summary>
''' A packet sent by the PC to request a complete list of targets
''' </summary>
Public Class GetTargetListTxPacket
    Inherits Packets.TransmitPacket

    Public Sub New()
        ' No payload: the id alone asks for the list of target ids. Each instance uses up a packet
        ' number.
        MyBase.New([Id])
    End Sub

#Region " Public Methods "

#End Region

#Region " Overridden Public Methods "
    Public Overrides Function ToString() As String
        Return "GetTargetListTxPacket"
    End Function
#End Region

#Region " Public Class Members "
    Public Const [Id] As Byte = &H5
#End Region

End Class
