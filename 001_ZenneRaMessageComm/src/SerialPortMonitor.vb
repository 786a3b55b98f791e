' Polls the system's serial port names on a one-second timer and raises events when a port appears
' or disappears. Each tick first compares the remembered names with the current ones to report
' removals, then reports additions. Each new name is looked up through WMI, and it joins the
' remembered list only if that lookup succeeds, so an unidentified port is tried again on every
' tick. Both checks lock the same list, and the events are raised on the timer's thread while that
' lock is held.
Imports ZenneRa.MessageComm.Events
Imports System.IO.Ports
Imports System.Management
Imports System.Threading

Public Class SerialPortMonitor

    Public Event SerialPortAdded(ByVal sender As Object,
                                 ByVal e As SerialPortAddedEventArgs)
    Public Event SerialPortRemoved(ByVal sender As Object,
                                   ByVal e As SerialPortRemovedEventArgs)

    ''' <summary>
    ''' Pairs a port name with the Plug and Play device id or WMI instance name that GetPortInfo
    ''' found for it.
    ''' </summary>
    Public Class SerialPortInfo
        Private ReadOnly m_Name As String
        Private ReadOnly m_SystemInfo As String

        Public Sub New(ByVal name As String,
                       ByVal systemInfo As String)
            m_Name = name
            ' Nothing (a port with no Plug and Play id) is stored as "". For example, "abc&def" is
            ' stored as "ABC+DEF".
            m_SystemInfo = If(systemInfo, "").ToUpper().Replace("&", "+")
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property SystemInfo As String
            Get
                Return m_SystemInfo
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Names already reported through SerialPortAdded, which both checks also use as their lock
    ''' object.
    ''' </summary>
    Private ReadOnly m_PresentPortList As List(Of String)
    ''' <summary>
    ''' Starts ticking one second after construction, even if Monitoring is never set.
    ''' </summary>
    Private ReadOnly m_Timer As New Threading.Timer(AddressOf HandleTimerElapsed, Nothing, 1000, 1000)

    Public Sub New()
        m_PresentPortList = New List(Of String)()
    End Sub

    Public WriteOnly Property Monitoring As Boolean
        Set(ByVal value As Boolean)
            If value Then
                ' True fires a tick at once and then one every second, while False stops the timer
                ' until it is set again.
                m_Timer.Change(0, 1000)
            Else
                m_Timer.Change(Timeout.Infinite, Timeout.Infinite)
            End If
        End Set
    End Property

    Private Function GetPortInfo(ByVal portName As String) As SerialPortInfo
        Try
            ' Tries the Win32_SerialPort class first and then the MSSerial_PortName class. A
            ' ManagementException or an empty result just moves on to the next query, and Nothing
            ' means neither query matched the name.
            Dim Query As String = String.Format("SELECT * FROM Win32_SerialPort WHERE DeviceID='{0}'", portName)

            Dim ObjectSearcher As New ManagementObjectSearcher("root\CIMV2", Query)
            Dim ObjectCollection As ManagementObjectCollection = ObjectSearcher.Get()

            For Each Obj As ManagementObject In ObjectCollection
                ' Only the first matching object is used.
                Return New SerialPortInfo(CStr(Obj("DeviceID")), CStr(Obj("PNPDeviceID")))
            Next
        Catch mgmtEx As ManagementException
        End Try

        Try
            Dim Query As String = String.Format("SELECT * FROM MSSerial_PortName WHERE PortName='{0}'", portName)

            Dim ObjectSearcher As New ManagementObjectSearcher("root\WMI", Query)
            Dim ObjectCollection As ManagementObjectCollection = ObjectSearcher.Get()

            For Each Obj As ManagementObject In ObjectCollection
                Return New SerialPortInfo(CStr(Obj("PortName")), CStr(Obj("InstanceName")))
            Next
        Catch mgmtEx As ManagementException
        End Try

        Return Nothing
    End Function

    Private Sub CheckForNewPorts()
        Dim ActualPorts As String() = SerialPort.GetPortNames()
        Dim ReportingPorts As New List(Of String)()

        SyncLock m_PresentPortList
            For Each ActualPort As String In ActualPorts
                If Not m_PresentPortList.Contains(ActualPort) Then
                    ReportingPorts.Add(ActualPort)
                End If
            Next

            For Each ReportingPort In ReportingPorts
                Dim Info As SerialPortInfo = GetPortInfo(ReportingPort)

                ' For example, when COM3 is plugged in, a tick finds it missing from the list,
                ' looks it up, adds it and raises SerialPortAdded, and later ticks then skip it.
                ' If the lookup fails, COM3 stays out of the list and is looked up again on the
                ' next tick.
                If Info IsNot Nothing Then
                    m_PresentPortList.Add(ReportingPort)

                    RaiseEvent SerialPortAdded(Me, New SerialPortAddedEventArgs(Info))
                End If
            Next
        End SyncLock
    End Sub

    Private Sub CheckExistingPorts()
        Dim ActualPorts As String() = SerialPort.GetPortNames
        Dim ReportingPorts As New List(Of String)()

        SyncLock m_PresentPortList
            ' Verify that any ports in room are in the actual port list.
            For Each ExistingPort As String In m_PresentPortList
                ' Names are only collected here, because removing items from the list while a For
                ' Each runs over it would throw.
                If Not ActualPorts.Contains(ExistingPort) Then
                    ReportingPorts.Add(ExistingPort)
                End If
            Next

            ' For each port no longer in list, remove from room and fire the
            '   removed event.
            For Each ReportingPort In ReportingPorts
                m_PresentPortList.Remove(ReportingPort)

                ' Only the port name is reported, not a SerialPortInfo.
                RaiseEvent SerialPortRemoved(Me, New SerialPortRemovedEventArgs(ReportingPort))
            Next
        End SyncLock
    End Sub

    Private Sub HandleTimerElapsed(ByVal state As Object)
        ' Removals are reported before additions. A port that disappears and returns under the
        ' same name between two ticks raises no event.
        CheckExistingPorts()

        CheckForNewPorts()
    End Sub
End Class
