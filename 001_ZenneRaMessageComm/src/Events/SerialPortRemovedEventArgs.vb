' Carries only the name of a removed serial port, stored unchecked, so PortName may be Nothing.
Namespace Events
Public Class SerialPortRemovedEventArgs

    Private m_PortName As String

    Public Sub New(ByVal name As String)
        m_PortName = name
    End Sub

    Public ReadOnly Property PortName() As String
        Get
            Return m_PortName
        End Get
    End Property

End Class
End Namespace
