' Carries the SerialPortMonitor.SerialPortInfo of an added serial port; unlike the other argument
' classes here, it does not inherit EventArgs.
Namespace Events
Public Class SerialPortAddedEventArgs

    Private m_PortInfo As SerialPortMonitor.SerialPortInfo

    Public Sub New(ByVal info As SerialPortMonitor.SerialPortInfo)
        m_PortInfo = info
    End Sub

    Public ReadOnly Property PortInfo() As SerialPortMonitor.SerialPortInfo
        Get
            Return m_PortInfo
        End Get
    End Property

End Class
End Namespace
