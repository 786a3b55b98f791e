Imports System.Threading
Imports ZenneRa.MessageComm.Events
Imports ZenneRa.MessageComm.Packets
Imports System.Configuration
Imports ZenneRa.Messages.Serialization.Binary

''' <summary>
''' Stop-and-wait sender. Only the head packet is in flight. It stays queued until an ACK, a
''' matching error packet, a send failure or the last timeout, and then the next one is sent.
''' Results are raised on pool threads after m_Queue is released, so listeners never run under the
''' lock.
''' </summary>
Public Class OutgoingPacketQueue
  Implements IDisposable
  Implements IPacketSender

  Public Event PacketSendComplete As EventHandler(Of PacketSentEventArgs) Implements IPacketSender.PacketSendComplete
  ''' <summary>
  ''' Private, but it implements IPacketSender.PacketSendFailed, so listeners subscribe through the
  ''' interface.
  ''' </summary>
  Private Event PacketSendError As EventHandler(Of PacketSendFailedEventArgs) Implements IPacketSender.PacketSendFailed
  Public Event IoError As EventHandler(Of ErrorEventArgs) Implements IPacketSender.IoError


  '********************************************************************************************************
  ' Members
  '********************************************************************************************************

  Private ReadOnly m_RetryTimeoutMs As Integer
  Private ReadOnly m_RetryLimit As Integer

  Private ReadOnly m_Timer As Timer
  Private ReadOnly m_Queue As New Queue(Of TransmitPacket)

  Private ReadOnly m_PacketReceiver As IPacketReceiver
  Private ReadOnly m_PacketSender As IPacketSender
  Private m_IsTimeoutRunning As Boolean
  Private m_RetryCount As Integer = 0

  Private m_IsDisposed As Boolean

  Private ReadOnly m_IsLoggingEnabled As Boolean


  '********************************************************************************************************
  ' C'tor, d'tor
  '********************************************************************************************************

  Public Sub New(packetSender As IPacketSender, packetReceiver As IPacketReceiver, retryTimeoutMs As Integer, retryLimit As Integer)
    If packetSender Is Nothing Or packetReceiver Is Nothing Then Throw New ArgumentNullException

    ' Created stopped. It is only armed by ResetTimer once the head packet has actually been
    ' written.
    m_Timer = New Timer(AddressOf HandleTimeoutExpire, Nothing, Timeout.Infinite, Timeout.Infinite)

    ' Simple assignments
    m_PacketSender = packetSender                                                ' The 'real' packet sender - all outgoing packets go here when no errors are expected
    m_PacketReceiver = packetReceiver                                            ' The real receiver - for intercepting ACK/NAK packets in response to sent Packets
    m_RetryTimeoutMs = retryTimeoutMs                                            ' How long to wait before assuming a lost packet and re-sending
    m_RetryLimit = retryLimit                                                    ' How many times to re-send before assuming lost connection

    ' Add event handlers
    AddHandler m_PacketSender.PacketSendComplete, AddressOf Me.HandlePacketSendComplete
    AddHandler m_PacketSender.PacketSendFailed, AddressOf Me.HandlePacketSendError
    AddHandler m_PacketSender.IoError, AddressOf Me.HandleIoError
    AddHandler m_PacketReceiver.PacketReceived, AddressOf Me.HandlePacketReceived

    ' Get logging enable flag from config
    Try
      ' A missing key makes ToLower throw, and the Catch turns logging off. Logging is on only
      ' when the value is "true" in any letter case.
      m_IsLoggingEnabled = ConfigurationManager.AppSettings("VerboseCommLogging").ToLower.Equals("true")
    Catch e As Exception
      m_IsLoggingEnabled = False
    End Try
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Set first so SendPacket rejects new packets while the handlers are being detached.
    m_IsDisposed = True
    StopTimer()

    RemoveHandler m_PacketReceiver.PacketReceived, AddressOf Me.HandlePacketReceived
    RemoveHandler m_PacketSender.PacketSendComplete, AddressOf Me.HandlePacketSendComplete
    RemoveHandler m_PacketSender.PacketSendFailed, AddressOf Me.HandlePacketSendError
    RemoveHandler m_PacketSender.IoError, AddressOf Me.HandleIoError
    m_Timer.Dispose()
  End Sub


  '********************************************************************************************************
  ' Public methods
  '********************************************************************************************************

  ''' <summary>
  ''' Initiates the sending of the specified TransmitPacket. This method is non-blocking.
  ''' </summary>
  Public Sub SendPacket(ByVal txPacket As TransmitPacket) Implements IPacketSender.SendPacket
    If m_IsDisposed Then Throw New InvalidOperationException("Object is disposed")

    ' Defer the blocking Add() call to a threadpool worker thread so we don't have to call the caller back later
    ThreadPool.QueueUserWorkItem(AddressOf SendPacketWorker, txPacket)
  End Sub


  '********************************************************************************************************
  ' Private Send methods - never call these directly.
  '********************************************************************************************************

  ''' <summary>
  ''' Called by SendPacket(). Do not call directly.
  ''' </summary>
  Private Sub SendPacketWorker(ByVal o As Object)
    Dim txPacket As TransmitPacket = DirectCast(o, TransmitPacket)

    ' Enqueue the packet, and send it now if no other packets waiting
    LogVerbose(String.Format("External add of packet {0}", txPacket.ToString))
    SyncLock m_Queue
      m_Queue.Enqueue(txPacket)
      ' A count of 1 means the queue was empty. Otherwise the packet waits until a handler
      ' resolves the head and calls SendTopPacket.
      If m_Queue.Count = 1 Then
        ' This is the only packet; send immediately!
        LogVerbose(String.Format("Sending newly-added packet {0} immediately", txPacket.ToString))
        ' The retry count belongs to the head packet, so it starts again for each new head.
        m_RetryCount = 0
        SendTopPacket()
      End If
    End SyncLock
  End Sub

  ''' <summary>
  ''' Sends the packet on top of the queue to the underlying packet sender.
  ''' </summary>
  ''' <returns>True if a packet was sent, false if the queue was empty</returns>
  Private Function SendTopPacket() As Boolean
    SyncLock m_Queue
      If m_Queue.Count = 0 Then Return False

      ' Peek, not Dequeue: the packet must stay at the head so a timeout can resend it. Monitor
      ' locks are reentrant, so callers that already hold m_Queue can call this.
      m_PacketSender.SendPacket(m_Queue.Peek)
      Return True
    End SyncLock
  End Function

  ''' <summary>
  ''' Removes and returns the packet on top of the queue, or Nothing if the queue is empty.
  ''' </summary>
  Private Function RemoveTopPacket() As TransmitPacket
    SyncLock m_Queue
      If m_Queue.Count = 0 Then Return Nothing
      Return m_Queue.Dequeue
    End SyncLock
  End Function

  ''' <summary>
  ''' Stop the retry timer, and flag it as not-running
  ''' </summary>
  Private Sub StopTimer()
    ' The flag is cleared so a timer callback that was already queued when the timer stopped does
    ' nothing in HandleTimeoutExpire.
    m_IsTimeoutRunning = False
    m_Timer.Change(Timeout.Infinite, Timeout.Infinite)
  End Sub
  ''' <summary>
  ''' Start the retry timer, and flag it as running
  ''' </summary>
  Private Sub ResetTimer()
    ' Started only when the underlying sender reports the write (HandlePacketSendComplete), so the
    ' timeout measures the wait for an ACK, not time spent in the queue.
    m_Timer.Change(m_RetryTimeoutMs, m_RetryTimeoutMs)
    m_IsTimeoutRunning = True
  End Sub

  '********************************************************************************************************
  ' Event handlers
  '********************************************************************************************************

  Private Sub HandlePacketReceived(ByVal sender As Object, ByVal e As PacketReceivedEventArgs)
    Try
      Select Case e.RxPacket.PacketId
        Case ErrorRxPacket.Id : HandleErrorPacketReceived(New ErrorRxPacket(e.RxPacket))
        Case AcknowledgementRxPacket.Id : HandleAckPacketReceived(New AcknowledgementRxPacket(e.RxPacket))
        Case Else
          ' Not an ACK/ERR packet, just log for verbose
          LogVerbose(String.Format("Received packet {0}", e.RxPacket.ToString))
      End Select
    Catch ex As PacketFormatException
      Trace.TraceError("Error parsing received packet {0}: {1}", e.RxPacket.ToString, ex.ToString)
    End Try

  End Sub

  Private Sub HandleErrorPacketReceived(ByVal errorPacket As ErrorRxPacket)
    Dim txPacket As TransmitPacket = Nothing

    SyncLock m_Queue
      If m_Queue.Count > 0 Then
        ' Only the head packet can be failed this way. An error for any other packet is logged and
        ' dropped.
        If errorPacket.MatchesForError(m_Queue.Peek) Then
          StopTimer()
          txPacket = RemoveTopPacket()
          m_RetryCount = 0
          SendTopPacket()
          LogVerbose(String.Format("ErrorRxPacket received for {0}", txPacket.ToString))
        Else
          Trace.TraceWarning("Unmatched error packet [{0}] received; ignoring", errorPacket.ToString)
        End If
      Else
        Trace.TraceWarning("Error packet received [{0}] with no outstanding packets; ignoring", errorPacket.ToString)
      End If
    End SyncLock

    ' Queued to the pool outside the lock so listeners can call SendPacket without running under
    ' m_Queue.
    If txPacket IsNot Nothing Then ThreadPool.QueueUserWorkItem(AddressOf RaisePacketSendError, New PacketSendFailedEventArgs(txPacket, errorPacket.ErrorCodeAsEnum))
  End Sub

  Private Sub HandleAckPacketReceived(ByVal ackPacket As AcknowledgementRxPacket)
    Dim txPacket As TransmitPacket = Nothing

    SyncLock m_Queue
      If m_Queue.Count > 0 Then
        If ackPacket.MatchesForAck(m_Queue.Peek) Then
          StopTimer()
          txPacket = RemoveTopPacket()
          m_RetryCount = 0
          SendTopPacket()
          LogVerbose(String.Format("AcknowledgementRxPacket received for {0}", txPacket.ToString))
        Else
          Trace.TraceWarning("Unmatched ACK packet [{0}] received; ignoring", ackPacket.ToString)
        End If
      Else
        Trace.TraceWarning("ACK packet received [{0}] with no outstanding packets; ignoring", ackPacket.ToString)
      End If
    End SyncLock

    If txPacket IsNot Nothing Then ThreadPool.QueueUserWorkItem(AddressOf RaisePacketSendComplete, txPacket)
  End Sub

  Private Sub HandleTimeoutExpire(ByVal state As Object)
    Dim txPacket As TransmitPacket = Nothing

    SyncLock m_Queue
      ' With m_RetryLimit = 3, the packet is sent, resent after the 1st and 2nd timeouts, and
      ' dropped on the 3rd, for 3 sends in all. A limit of 1 or less drops it at the first timeout
      ' with no resend.
      If m_IsTimeoutRunning AndAlso (m_Queue.Count > 0) Then
        StopTimer()
        m_RetryCount += 1
        If m_RetryCount < m_RetryLimit Then
          Trace.TraceWarning("Sub-timeout expired for packet {0}", m_Queue.Peek.ToString)
          ' The timer is not restarted here. It restarts when the sender reports this resend as
          ' written.
          SendTopPacket()
        Else
          Trace.TraceError("Final timeout expired for packet {0}", m_Queue.Peek.ToString)
          m_RetryCount = 0
          txPacket = RemoveTopPacket()
          ' Sent under the lock, as the other handlers do, so a packet enqueued meanwhile is not
          ' sent twice. The retry count was already reset for the new head.
          SendTopPacket()
        End If
      End If
    End SyncLock

    ' Fire a PacketSendFailed event if we had to give up on re-tries
    If txPacket IsNot Nothing Then
      ThreadPool.QueueUserWorkItem(AddressOf RaisePacketSendError, New PacketSendFailedEventArgs(txPacket, CommandResult.ResultEnum.TimedOut))
    End If
  End Sub

  Private Sub HandlePacketSendComplete(ByVal sender As Object, ByVal e As PacketSentEventArgs)
    Dim txPacket As TransmitPacket = Nothing

    SyncLock m_Queue
      If m_Queue.Count > 0 Then
        ' Only the head's write matters. Writes of anything else are not forwarded.
        If m_Queue.Peek.Equals(e.TxPacket) Then
          ' Don't forward the ErrorRxPacket's SendComplete event, instead promote the send end event
          ' of the top of our queue (ie the packet to which the ErrorRxPacket is referring)
          Select Case e.TxPacket.PacketId
            ' ACK and error packets sent through this queue expect no ACK back, so they are
            ' complete once written and the next packet goes out at once. All other packets start
            ' the retry timer instead.
            Case AcknowledgementTxPacket.Id
              txPacket = RemoveTopPacket()
              SendTopPacket()
            Case ErrorTxPacket.Id
              txPacket = RemoveTopPacket()
              SendTopPacket()
            Case Else : ResetTimer()
          End Select
        End If
      End If
    End SyncLock

    If txPacket IsNot Nothing Then ThreadPool.QueueUserWorkItem(AddressOf RaisePacketSendComplete, txPacket)
  End Sub

  Private Sub HandlePacketSendError(ByVal sender As Object, ByVal e As PacketSendFailedEventArgs)
    Dim txPacket As TransmitPacket = Nothing

    SyncLock m_Queue
      If m_Queue.Count > 0 Then
        ' A failed write is not retried. The head is dropped and reported as SendFailed, not with
        ' the underlying error code.
        If m_Queue.Peek.Equals(e.TxPacket) Then
          StopTimer()
          txPacket = RemoveTopPacket()
          m_RetryCount = 0
          SendTopPacket()
          LogVerbose(String.Format("Packet send failed for {0}", txPacket.ToString))
        End If
      End If
    End SyncLock

    If txPacket IsNot Nothing Then
      ThreadPool.QueueUserWorkItem(AddressOf RaisePacketSendError, New PacketSendFailedEventArgs(txPacket, CommandResult.ResultEnum.SendFailed))
    End If
  End Sub

  Private Sub HandleIoError(ByVal sender As Object, ByVal e As ErrorEventArgs)
    ' Forwarded with the original sender, not this queue.
    RaiseEvent IoError(sender, e)
  End Sub


  '********************************************************************************************************
  ' Event raisers
  '********************************************************************************************************

  Private Sub RaisePacketSendComplete(ByVal o As Object)
    RaiseEvent PacketSendComplete(Me, New PacketSentEventArgs(DirectCast(o, TransmitPacket)))
  End Sub

  Private Sub RaisePacketSendError(ByVal o As Object)
    RaiseEvent PacketSendError(Me, DirectCast(o, PacketSendFailedEventArgs))
  End Sub

  Private Sub LogVerbose(ByVal str As String)
    If m_IsLoggingEnabled Then Trace.WriteLine(str)
  End Sub

End Class
