Imports System.Threading
Imports ZenneRa.MessageComm.Events
Imports ZenneRa.MessageComm.Packets

''' <summary>
''' Runs one operation at a time (scan or info refresh) as a small state machine; packets and send
''' callbacks that arrive while Idle are ignored.
''' </summary>
Public Class ConnectionTargetManager
    ''' <summary>
    ''' Milliseconds, so 10000 is 10 seconds.
    ''' </summary>
    Public Const DefaultScanTimeout As Integer = 10000
#Region " Events "
    'These events will be fired when a scan or refresh completes/fails
    Public Event ScanComplete As EventHandler(Of ScanCompleteEventArgs)
    Public Event RefreshInfoComplete As EventHandler(Of EventArgs)
#End Region

#Region " Member Variables "
    Private ReadOnly m_PacketSender As IPacketSender
    Private ReadOnly m_PacketReceiver As IPacketReceiver
    Private ReadOnly m_StateLock As Object
    Private ReadOnly m_TargetList As List(Of ConnectionTarget)
    Private ReadOnly m_IdList As List(Of ConnectionTarget.TargetId)
    Private ReadOnly m_ScanTimer As Timer
    Private ReadOnly Scan_Timer As Timer
    Private m_IdListIndex As Integer
    Private m_State As StateEnum
    Private m_TargetSelected As Boolean
    Private m_ScanTimeout As Integer
#End Region

#Region " Constructors "
    Public Sub New(ByVal sender As IPacketSender, ByVal receiver As IPacketReceiver)
        If sender Is Nothing Or receiver Is Nothing Then
            Throw New ArgumentNullException()
        End If

        m_StateLock = New Object()
        m_PacketSender = sender
        m_PacketReceiver = receiver
        m_TargetList = New List(Of ConnectionTarget)
        m_IdList = New List(Of ConnectionTarget.TargetId)
        m_TargetSelected = False
        ' Created disarmed; it is armed only once the start-scan packet is reported sent.
        m_ScanTimer = New Timer(AddressOf ScanTimerExpired, Nothing, Timeout.Infinite, Timeout.Infinite)
        m_ScanTimeout = DefaultScanTimeout

        ' All three callbacks check State first, so they do nothing while the manager is Idle.
        AddHandler m_PacketReceiver.PacketReceived, AddressOf HandlePacketReceived
        AddHandler m_PacketSender.PacketSendComplete, AddressOf HandlePacketSent
        AddHandler m_PacketSender.PacketSendFailed, AddressOf HandlePacketSendFailed
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Milliseconds, passed to Timer.Change when the start-scan send completes, so a change applies
    ''' to the next scan; values below -1 make Timer.Change throw.
    ''' </summary>
    Public Property ScanTimeout() As Integer
        Get
            Return m_ScanTimeout
        End Get
        Set(ByVal value As Integer)
            m_ScanTimeout = value
        End Set
    End Property
    ''' <summary>
    ''' A copy is taken under the list lock so callers can enumerate it while a refresh is still
    ''' adding targets.
    ''' </summary>
    Public ReadOnly Property TargetList() As List(Of ConnectionTarget)
        'Returns a copy of the target list
        Get
            SyncLock m_TargetList
                Return New List(Of ConnectionTarget)(m_TargetList)
            End SyncLock
        End Get
    End Property
#End Region

#Region " State Machine Enum "
    Public Enum StateEnum
        Idle
        Scanning
        RefreshingInfo
    End Enum
#End Region

    'Attempt to scan for connection targets
    Public Function ScanForTargets() As Boolean
        ' The state check and the state change happen under one lock, so two concurrent callers
        ' cannot both start an operation.
        SyncLock m_StateLock
            'If we are not idle, return false
            If State <> StateEnum.Idle Then
                Return False
            End If

            'Set our state  and tell our packet sender to start scanning
            m_State = StateEnum.Scanning
            m_PacketSender.SendPacket(New StartScanTxPacket())
            Trace.TraceInformation("Scan for targets started")
            Return True
        End SyncLock
    End Function

    'Attempt to refresh all targets in a target list
    Public Function RefreshTargets() As Boolean
        SyncLock m_StateLock
            'If we are not idle, return false
            If State <> StateEnum.Idle Then
                Return False
            End If

            'Set our state  and tell our packet sender to request the target list
            m_State = StateEnum.RefreshingInfo
            m_PacketSender.SendPacket(New GetTargetListTxPacket())
            Trace.TraceInformation("Target refresh started")
            Return True
        End SyncLock
    End Function

    'The current state of the connection target manager
    Public ReadOnly Property State() As StateEnum
        Get
            ' Read without the lock; callers that need a consistent check take m_StateLock
            ' themselves.
            Return m_State
        End Get
    End Property

    'Move to target manager to the next ConnectionTarget, if appropriate
    'Returns true if there was a next target, false if this was the last in the list
    Private Function SelectNextTarget() As Boolean
        ' The index starts at -1, so the first call selects id 0; with 3 ids, calls select 0, 1
        ' and 2, and the fourth call ends the refresh. An empty id list ends the refresh on the
        ' first call.
        m_IdListIndex += 1
        If m_IdListIndex >= m_IdList.Count Then
            m_State = StateEnum.Idle
            RaiseEvent RefreshInfoComplete(Me, EventArgs.Empty)
            m_ScanTimer.Change(Timeout.Infinite, Timeout.Infinite)
            Trace.TraceInformation("Done refreshing all targets (count: {0})", m_TargetList.Count)
            Return False
        Else
            SyncLock m_IdList
                Trace.TraceInformation("Sent info request for Target {0}", m_IdList(m_IdListIndex).ToString())
                m_PacketSender.SendPacket(New SelectTargetTxPacket(m_IdList(m_IdListIndex)))
            End SyncLock
            m_TargetSelected = True
            Return True
        End If
    End Function

    'Request information about the currently selected target
    Private Sub RequestTargetInfo()
        m_PacketSender.SendPacket(New GetTargetInfoTxPacket())
    End Sub

    Private Sub HandleScanCompletePacketReceived(ByVal rxPacket As Packets.ReceivePacket)
        ' The acknowledgement goes out before the state check, so it is sent even when no scan is
        ' running.
        Dim scanCompleted As Boolean = False

        'Send an acknowledgement that we received this packet
        m_PacketSender.SendPacket(New Packets.AcknowledgementTxPacket(rxPacket))

        'Double check that we don't think we're in some other state, shouldn't be scanning elsewhere
        SyncLock m_StateLock
            If State = StateEnum.Scanning Then
                m_State = StateEnum.Idle
                scanCompleted = True
            End If
        End SyncLock

        ' Raised after the lock is released, so handlers do not run while holding m_StateLock.
        If scanCompleted Then
            Trace.WriteLine("Scan completed successfully")
            RaiseEvent ScanComplete(Me, New ScanCompleteEventArgs(CommandResult.ResultEnum.Success))
        End If
    End Sub

    Private Sub HandleTargetListPacketReceived(ByVal rxPacket As Packets.ReceivePacket)
        'We should have received the target list, start the process of selecting each target and getting its info
        SyncLock m_StateLock
            If State <> StateEnum.RefreshingInfo Then
                Return
            End If
        End SyncLock

        ' Parsing happens before the acknowledgement, so a malformed packet throws
        ' PacketFormatException and gets an error packet instead of an acknowledgement.
        Dim targetListPacket As New TargetListRxPacket(rxPacket)

        'Send an acknowledgement that we received this packet
        m_PacketSender.SendPacket(New Packets.AcknowledgementTxPacket(rxPacket))

        ' Resetting to -1 makes SelectNextTarget start at the first id, and clearing the targets
        ' makes a refresh replace earlier results rather than merge with them.
        SyncLock m_IdList
            m_IdList.Clear()
            m_IdList.AddRange(targetListPacket.TargetList)
            m_IdListIndex = -1
        End SyncLock
        SyncLock m_TargetList
            m_TargetList.Clear()
        End SyncLock
        SelectNextTarget()
    End Sub

    Private Sub HandleTargetInfoPacketReceived(ByVal rxPacket As Packets.ReceivePacket)
        SyncLock m_StateLock
            If State <> StateEnum.RefreshingInfo Then
                Return
            End If
        End SyncLock

        Dim targetInfoPacket As New TargetInfoRxPacket(rxPacket)
        m_PacketSender.SendPacket(New Packets.AcknowledgementTxPacket(rxPacket))
        SyncLock m_TargetList
            ' A target already in the list is logged and skipped, but the refresh still moves on
            ' to the next id.
            If (Not m_TargetList.Contains(targetInfoPacket.Target)) Then
                Trace.TraceInformation("Received info from target    {0}", targetInfoPacket.Target.ToString())
                m_TargetList.Add(targetInfoPacket.Target)
            Else
                Trace.TraceInformation("Not Valid? {0}", targetInfoPacket.Target.ToString())
            End If
        End SyncLock
        SelectNextTarget()
    End Sub

    Private Sub HandlePacketReceived(ByVal sender As Object, ByVal e As PacketReceivedEventArgs)
        If e.RxPacket Is Nothing Then
            Return
        End If

        SyncLock m_StateLock
            'If we are Idle, ignore this packet
            If State = StateEnum.Idle Then
                Return
            End If
        End SyncLock

        Try
            ' Other packet ids are ignored; only PacketFormatException is caught, so any other
            ' exception reaches the receiver's caller.
            Select Case e.RxPacket.PacketId
                Case ScanCompleteRxPacket.Id
                    HandleScanCompletePacketReceived(e.RxPacket)
                Case TargetListRxPacket.Id
                    HandleTargetListPacketReceived(e.RxPacket)
                Case TargetInfoRxPacket.Id
                    HandleTargetInfoPacketReceived(e.RxPacket)
            End Select
        Catch ex As PacketFormatException
            'Since the packet we got in was invalid, send an error packet and discard this packet
            Trace.TraceWarning("{0} contained invalid message data", e.RxPacket.ToString())
            m_PacketSender.SendPacket(New ErrorTxPacket(e.RxPacket, CommandResult.ResultEnum.Unspecified))
        End Try
    End Sub

    Private Sub HandlePacketSent(ByVal sender As Object, ByVal e As PacketSentEventArgs)
        SyncLock m_StateLock
            'If we are Idle, ignore this packet
            If State = StateEnum.Idle Then
                Return
            End If
        End SyncLock

        'Check to see if we should handle the "packet sent" event
        Select Case e.TxPacket.PacketId
            Case StartScanTxPacket.Id
                'Set a timer for the scan timeout
                If State = StateEnum.Scanning Then
                    ' The timeout counts from when the send completed, not from when
                    ' ScanForTargets was called.
                    m_ScanTimer.Change(m_ScanTimeout, Timeout.Infinite)
                End If
            ' VB cases do not fall through, so the target list and target info packets do nothing
            ' here; only select target requests target info.
            Case GetTargetListTxPacket.Id
            Case GetTargetInfoTxPacket.Id
            Case SelectTargetTxPacket.Id
                RequestTargetInfo()
        End Select
    End Sub

    Private Sub HandlePacketSendFailed(ByVal sender As Object, ByVal e As PacketSendFailedEventArgs)
        SyncLock m_StateLock
            'If we are Idle, ignore this packet
            If State = StateEnum.Idle Then
                Return
            End If
        End SyncLock

        Select Case e.TxPacket.PacketId
            Case StartScanTxPacket.Id
                SyncLock m_StateLock
                    If State = StateEnum.Scanning Then
                        Trace.TraceError("Failed to send start scan packet because {0}", e.ErrorCode.ToString())
                        m_State = StateEnum.Idle
                        m_ScanTimer.Change(Timeout.Infinite, Timeout.Infinite)
                        RaiseEvent ScanComplete(Me, New ScanCompleteEventArgs(e.ErrorCode))
                    End If
                End SyncLock
            Case SelectTargetTxPacket.Id
                ' The index guard avoids reading past the end of the id list; the refresh then
                ' moves on, so one failing target does not stall it.
                If m_IdListIndex < m_IdList.Count Then
                    Trace.TraceError("Failed to select target {0} because {1}", m_IdList(m_IdListIndex), e.ErrorCode.ToString())
                End If
                SelectNextTarget()
            ' This failure ends the whole refresh with RefreshInfoComplete, which carries no error
            ' code.
            Case GetTargetListTxPacket.Id
                SyncLock m_StateLock
                    If State = StateEnum.RefreshingInfo Then
                        Trace.TraceError("Failed to get target list because {0}", e.ErrorCode.ToString())
                        m_State = StateEnum.Idle
                        RaiseEvent RefreshInfoComplete(Me, EventArgs.Empty)
                    End If
                End SyncLock
            Case GetTargetInfoTxPacket.Id
                If m_IdListIndex < m_IdList.Count Then
                    Trace.TraceError("Failed to get target info for {0} because {1}", m_IdList(m_IdListIndex), e.ErrorCode.ToString())
                End If
                SelectNextTarget()
            Case Else
                Trace.WriteLine("unhandeled else @ HandlePacketSendFailed")
        End Select
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread; State is checked again under the lock, so a scan that already
    ''' completed is not reported a second time.
    ''' </summary>
    Private Sub ScanTimerExpired(ByVal o As Object)
        Dim timedOut As Boolean = False

        SyncLock m_StateLock
            If State = StateEnum.Scanning Then
                m_ScanTimer.Change(Timeout.Infinite, Timeout.Infinite)
                m_State = StateEnum.Idle
                timedOut = True
                Trace.TraceError("The scan started but then timed out")
            End If
        End SyncLock

        If timedOut Then
            RaiseEvent ScanComplete(Me, New ScanCompleteEventArgs(CommandResult.ResultEnum.TimedOut))
        End If
    End Sub

End Class
