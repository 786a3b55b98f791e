''' <summary>
''' A packet sent by the PC to start a scan
''' </summary>
Public Class StartScanTxPacket
    Inherits Packets.TransmitPacket

    Public Sub New()
        ' No payload: the id alone starts the scan. Each instance uses up a packet number.
        MyBase.New([Id])
    End Sub

#Region " Public Methods "

#End Region

#Region " Overridden Public Methods "
    Public Overrides Function ToString() As String
        Return "StartScanTxPacket"
    End Function
#End Region

#Region " Public Class Members "
    Public Const [Id] As Byte = &H4
#End Region

End Class
