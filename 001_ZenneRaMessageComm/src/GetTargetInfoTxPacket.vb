''' <summary>
''' A packet sent by the PC to request the connected target's information
''' </summary>
Public Class GetTargetInfoTxPacket
    Inherits Packets.TransmitPacket

    Public Sub New()
        ' No payload: the id alone asks for the connected target's information. Each instance uses
        ' up a packet number.
        MyBase.New([Id])
    End Sub

#Region " Public Methods "

#End Region

#Region " Overridden Public Methods "
    Public Overrides Function ToString() As String
        Return "GetTargetInfoTxPacket"
    End Function
#End Region

#Region " Public Class Members "
    Public Const [Id] As Byte = &H6
#End Region

End Class
