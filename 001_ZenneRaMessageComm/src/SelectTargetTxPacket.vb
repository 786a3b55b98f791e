''' <summary>
''' Packet used to indicate which target the MCT is going to make active
''' </summary>
Public Class SelectTargetTxPacket
    Inherits Packets.TransmitPacket

    ''' <summary>
    ''' Both constructors keep only a TargetId, and its Value bytes form the whole payload.
    ''' </summary>
    Public Sub New(ByVal target As ConnectionTarget)
        MyBase.New([Id])

        ' The null check comes after MyBase.New, so a rejected call still advances the shared
        ' packet number.
        If (target Is Nothing) Then Throw New ArgumentNullException("target")

        Me.m_TargetId = target.Id

    End Sub
    Public Sub New(ByVal targetId As ConnectionTarget.TargetId)
        MyBase.New([Id])

        If (targetId Is Nothing) Then Throw New ArgumentNullException("targetId")

        Me.m_TargetId = targetId

    End Sub

#Region " Public Properties "

#End Region

#Region " Overridden Public Methods "

    Public Overrides Function ToString() As String
        Return String.Format("SelectTargetTxPacket {0}", Me.m_TargetId.ToString())
    End Function

#End Region

#Region " Overridden Protected Methods "

    Protected Overrides Function GetPayloadAsBytes() As Byte()
        ' ToBytes copies this array, or its encrypted form, into the frame after the packet id
        ' byte.
        Return Me.m_TargetId.Value
    End Function
#End Region

#Region " Private Instance Members "
    Private m_TargetId As ConnectionTarget.TargetId
#End Region


#Region " Public Shared Members "

    Public Const [Id] As Byte = &H7

#End Region

End Class
