''' <summary>
''' Watches a serial port for removal. A thread-pool timer, started and stopped through Enabled,
''' checks once a second whether the port's name is still among the system's port names. If the name
''' is gone, it stops polling, disposes and closes the port, runs the base cleanup and closes Conn.
''' </summary>
Public Class SerialConnectionResourceMonitor

    Inherits ConnectionResourceMonitor

    Public Sub New(ByVal l_Port As DisposableSerialPort)

        If (l_Port Is Nothing) Then Throw New ArgumentNullException()
        m_Port = l_Port

        ' The timer is created stopped, with an infinite due time and period, and only the Enabled
        ' setter starts it.
        m_Timer = New System.Threading.Timer( _
            New Threading.TimerCallback(AddressOf HandleTimerElapsed), Nothing, Threading.Timeout.Infinite, Threading.Timeout.Infinite)

    End Sub

#Region " Public Properties "

    Public Overrides Property Enabled() As Boolean
        Get
            Return m_Monitoring
        End Get
        Set(ByVal value As Boolean)

            ' Conn must be set even to disable monitoring, so CloseResources, which sets Enabled
            ' to False, throws while Conn is Nothing.
            If (Me.Conn Is Nothing) Then Throw New InvalidOperationException("Connection is not set")
            If (m_Monitoring <> value) Then

                m_Monitoring = value
                If (m_Monitoring = True) Then
                    ' The first check fires one PollTime (1000 ms) after enabling, then every 1000
                    ' ms.
                    m_Timer.Change(PollTime, PollTime)
                Else
                    m_Timer.Change(Threading.Timeout.Infinite, Threading.Timeout.Infinite)
                End If

            End If

        End Set
    End Property

#End Region

#Region " Overridden Public Methods "
    ''' <summary>
    ''' Closes the resources this class is monitoring
    ''' </summary>
    ''' <remarks>Explicitly disposes, then calls the Close() method on the 
    ''' underlying serial port.</remarks>
    Public Overrides Sub CloseResources()

        Me.Enabled = False

        ' Errors from Dispose or Close are swallowed, so the base CloseResources still runs.
        Try
            m_Port.Dispose()
            m_Port.Close()
        Catch ex As Exception
        End Try

        MyBase.CloseResources()

    End Sub

#End Region

#Region " Private Utility Methods "

    Private Sub CheckConnection()

        Dim currentPorts() As String = IO.Ports.SerialPort.GetPortNames()

        If (Not currentPorts.Contains(m_Port.PortName)) Then
            Me.CloseResources()
            Me.Conn.Close()
        End If

    End Sub

#End Region

#Region " Event Handlers "

    Private Sub HandleTimerElapsed(ByVal state As Object)

        ' A callback that was already queued can still run after monitoring is switched off, and
        ' this flag makes it do nothing.
        If (Me.m_Monitoring = True) Then
            Me.CheckConnection()
        End If

    End Sub

#End Region

#Region " Private Instance Fields "

    Private Const PollTime As Integer = 1000 'in ms
    Private ReadOnly m_Timer As Threading.Timer
    Private ReadOnly m_Port As DisposableSerialPort
    Private m_Monitoring As Boolean

#End Region

End Class
