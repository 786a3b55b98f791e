Imports ZenneRa.MessageComm.Events
Imports System.Threading
Imports ZenneRa.MessageComm.Packets
Imports ZenneRa.Messages
Imports ZenneRa.Messages.Serialization.Binary

''' <summary>
''' Drives one upload at a time. It sends a target select packet, then one message packet per item
''' of the sparse list. Each step is started by the send-complete callback of the step before, and
''' progress is reported per message.
''' </summary>
Public Class MessageSetUploadManager

  Public Event UploadProgress As EventHandler(Of MessageUploadedEventArgs)
  Public Event UploadFail As EventHandler(Of CommandFailureEventArgs)

  Private ReadOnly m_WorkLock As Object

  Private m_Connection As Connection
  Private m_MessageSet As MessageSet
  Private m_SparseMessageList As List(Of Message)
  Private m_Target As ConnectionTarget
  Private m_SetIndex As Integer

  Public Sub New(conn As Connection)
    If conn Is Nothing Then Throw New ArgumentNullException("conn")
    m_Connection = conn

    m_WorkLock = New Object()

    ' These callbacks are the only thing that moves an upload forward. StartUpload only sends the
    ' first packet.
    AddHandler m_Connection.Sender.PacketSendComplete, AddressOf Me.HandlePacketSent
    AddHandler m_Connection.Sender.PacketSendFailed, AddressOf Me.HandlePacketSendError
  End Sub

  '****************************************************************************************
  '   Public methods
  '****************************************************************************************

  ''' <summary>
  ''' Starts a non-blocking upload of the specified MessageSet. This object's IsDone flag
  ''' is cleared until the operation completes.
  ''' </summary>
  ''' <param name="msgSet">MessageSet to upload.</param>
  ''' <param name="target">ConnectionTarget to upload to.</param>
  ''' <returns>True if operation started successfully, false if this object is still busy
  ''' with a previous Upload operation when this method is called, or if the set has no
  ''' messages.</returns>
  ''' <remarks>Caller should populate the timestamp field of all messages prior to calling
  ''' this method if desired.</remarks>
  Public Function StartUpload(msgSet As MessageSet, target As ConnectionTarget) As Boolean
    If msgSet Is Nothing Or target Is Nothing Then Throw New ArgumentNullException
    SyncLock m_WorkLock
      ' A second call returns False while the previous list still has unsent items. The state is
      ' replaced only under the lock.
      If Not IsDone Then Return False

      m_MessageSet = msgSet
      m_Target = target
      ' An empty list makes IsDone true at once, so no progress or success would ever be
      ' reported. Such a set is not started, and no packet goes out.
      m_SparseMessageList = msgSet.ToSparseList()
      m_SetIndex = 0
      If IsDone Then
        StopUpload()
        Return False
      End If
    End SyncLock

    ' The arguments, not the fields, which another thread may already have cleared.
    Trace.TraceInformation("Started upload of message set ({0}) to {1}", msgSet.ToString, target.ToString)

    ' Sent outside the lock. Its completion (in HandlePacketSent) sends the message set.
    m_Connection.SendPacket(New SelectTargetTxPacket(target))
    Return True
  End Function

  ''' <summary>
  ''' Stops processing the current upload (if any) and resets the internal state of this
  ''' object. This is typically done in response to a failure or timeout.
  ''' </summary>
  Public Sub StopUpload()
    SyncLock m_WorkLock
      ' Clearing the list makes IsDone true, so any later send results for this upload are
      ' ignored. m_SetIndex is left as is, and StartUpload resets it.
      m_MessageSet = Nothing
      m_SparseMessageList = Nothing
      m_Target = Nothing
    End SyncLock
  End Sub

  '****************************************************************************************
  '   Public properties
  '****************************************************************************************

  ''' <summary>
  ''' Returns true if the last started Upload operation completed or if no Upload operation
  ''' is in progress, false otherwise.
  ''' </summary>
  Public ReadOnly Property IsDone() As Boolean
    Get
      ' This is true both after a stop (list is Nothing) and after the last item is sent.
      Return (m_SparseMessageList Is Nothing OrElse m_SetIndex >= m_SparseMessageList.Count)
    End Get
  End Property
  Public ReadOnly Property MsgSet() As MessageSet
    Get
      Return m_MessageSet
    End Get
  End Property
  Public ReadOnly Property Target() As ConnectionTarget
    Get
      Return m_Target
    End Get
  End Property

  '****************************************************************************************
  '   Private methods
  '****************************************************************************************

  ''' <summary>
  ''' Returns the packet to send for the current message set item, or Nothing if none
  ''' </summary>
  Private Function GetPacket() As MessageTxPacket
    If IsDone Then Return Nothing
    ' Callers check IsDone under m_WorkLock first, so the index is in range here.
    Return New MessageTxPacket(m_SparseMessageList(m_SetIndex))
  End Function
  ''' <summary>
  ''' Moves to the next packet in the message set.
  ''' </summary>
  ''' <returns>True if there are no further packets (operation complete), false otherwise</returns>
  Private Function MoveToNextPacket() As Boolean
    If Not IsDone Then m_SetIndex += 1
    Return IsDone
  End Function
  ''' <summary>
  ''' Returns the current progress of the upload operation or Nothing if none in progress
  ''' </summary>
  Private Function GetProgressEventArgs() As MessageUploadedEventArgs
    If IsDone Then Return Nothing

    ' VB "/" divides as floating point, so this does not truncate. It counts the item just sent:
    ' index 1 of 4 gives 0.5, and the last item gives 1.
    Dim pctComplete As Decimal = (m_SetIndex + 1) / m_SparseMessageList.Count
    Dim isComplete As Boolean = (m_SetIndex + 1 >= m_SparseMessageList.Count)
    Return New MessageUploadedEventArgs(pctComplete, m_SparseMessageList(m_SetIndex), m_Target, isComplete)
  End Function


  ''' <summary>
  ''' Creates and uploads a MessageSetTx packet from our MessageSet.
  ''' </summary>
  Private Sub UploadMessageSet()
    Dim failure As Boolean = False

    Try
      Dim setPacket As MessageSetTxPacket
      SyncLock m_WorkLock
        If IsDone Then Return
        setPacket = New MessageSetTxPacket(m_MessageSet)
      End SyncLock
      setPacket.PayloadEncryptor = m_Connection.MessageEncryptor
      m_Connection.SendPacket(setPacket)

    Catch e As BinaryFormatException
      failure = True
      Trace.TraceError("({0}) While creating TransmitPacket: {1}", Me.ToString, e.ToString)
    End Try

    If failure Then HandleUploadFailed(New CommandFailureEventArgs(CommandResult.ResultEnum.InternalError))
  End Sub

  ''' <summary>
  ''' Creates and uploads a Message Tx packet from our Message
  ''' </summary>
  Private Sub UploadNextMessage()
    Try
      Dim txPacket As MessageTxPacket
      SyncLock m_WorkLock
        If IsDone Then Return
        txPacket = GetPacket()
      End SyncLock
      If txPacket IsNot Nothing Then
        txPacket.PayloadEncryptor = m_Connection.MessageEncryptor
        m_Connection.SendPacket(txPacket)
      End If

    Catch e As BinaryFormatException
      Trace.TraceError("({0}) While creating TransmitPacket: {1}", Me.ToString, e.ToString)
      HandleUploadFailed(New CommandFailureEventArgs(CommandResult.ResultEnum.InternalError))
    End Try
  End Sub

  ''' <summary>
  ''' Called to visit and send the next message in our MessageSet.
  ''' </summary>
  Private Sub HandleMessageSent()
    Dim progressArgs As MessageUploadedEventArgs
    Dim isUploadDone As Boolean
    SyncLock m_WorkLock
      ' This must run before MoveToNextPacket. After the last item, IsDone is true and StopUpload
      ' clears the list, so the args could no longer be built.
      progressArgs = GetProgressEventArgs()                                ' Pre-get the event args
      ' Nothing means another thread stopped the upload after HandlePacketSent checked IsDone.
      If progressArgs Is Nothing Then Return
      isUploadDone = MoveToNextPacket()                                    ' Increments m_SetIndex

      If isUploadDone Then
        ' We're done with this MessageSet. Success.
        Trace.TraceInformation("Upload successful for message set ({0}) to {1}", m_MessageSet.ToString, m_Target.ToString)
        StopUpload()
      End If
    End SyncLock

    ' More to do.. (sent outside the lock, as UploadNextMessage checks IsDone under it again)
    If Not isUploadDone Then UploadNextMessage()

    ' Raised after the next send is queued. On the last item it is raised after StopUpload, so
    ' MsgSet and Target are Nothing by then, and listeners must read the target from the args.
    If progressArgs IsNot Nothing Then RaiseEvent UploadProgress(Me, progressArgs)
  End Sub

  '****************************************************************************************
  ' Handlers
  '****************************************************************************************

  Private Sub HandlePacketSent(sender As Object, e As PacketSentEventArgs)
    If IsDone Then Return                                     ' Do nothing if no upload in progress

    Select Case e.TxPacket.PacketId
      Case MessageTxPacket.Id : HandleMessageSent()             ' Last message has been sent; send another
      Case MessageSetTxPacket.Id : UploadNextMessage()          ' Message set has been sent; advance to the first message
      Case SelectTargetTxPacket.Id : UploadMessageSet()         ' Target has been selected; send the message set
    End Select
  End Sub

  Private Sub HandlePacketSendError(sender As Object, e As PacketSendFailedEventArgs)
    If IsDone Then Return                                         ' Do nothing if no upload in progress

    ' Packet ids not listed leave this as Nothing. Failures of other packets on the shared sender
    ' then do not abort the upload.
    Dim failEvent As CommandFailureEventArgs = Nothing
    Select Case e.TxPacket.PacketId
      Case SelectTargetTxPacket.Id : failEvent = New CommandFailureEventArgs(e.ErrorCode)   ' Failed to send the Target select packet
      Case MessageSetTxPacket.Id : failEvent = New CommandFailureEventArgs(e.ErrorCode)     ' Failed to send the Message set packet
      Case MessageTxPacket.Id : failEvent = New CommandFailureEventArgs(e.ErrorCode)        ' Failed to send a Message packet
    End Select
    If failEvent IsNot Nothing Then HandleUploadFailed(failEvent)
  End Sub

  Private Sub HandleUploadFailed(args As CommandFailureEventArgs)
    ' Logged before StopUpload so the set and target are still available to print.
    Trace.TraceError("Failed to upload message set ({0}) to {1}: {2}", m_MessageSet, m_Target, args.ErrorCode.ToString)
    ' State is cleared before raising, so a listener can call StartUpload from its UploadFail
    ' handler.
    StopUpload()
    RaiseEvent UploadFail(Me, args)
  End Sub

End Class
