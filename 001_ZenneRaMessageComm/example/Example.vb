''' <summary>
''' What a host program does with 001_ZenneRaMessageComm: it watches for serial ports, and when
''' the named one appears it connects, scans for boards and prints them, uploads the set saved in
''' a .mgs file (if one is named) to a board, and runs until the port goes away.
''' Usage: ZenneRaMessageCommExample PORT [SET.mgs [BOARD-ID]]
''' </summary>
Module Example

    ''' <summary>
    ''' Manual-reset, so once the port has come or gone the event stays signalled. A WaitOne after
    ''' the handler has already fired still returns at once.
    ''' </summary>
    Private ReadOnly m_PortAdded As New ManualResetEvent(False)
    Private ReadOnly m_PortRemoved As New ManualResetEvent(False)
    ''' <summary>
    ''' Auto-reset and shared by scan completion, upload completion, upload failure and connection
    ''' close. Each WaitOne consumes one Set, so a close during a step also ends that step's wait.
    ''' </summary>
    Private ReadOnly m_StepDone As New AutoResetEvent(False)
    ''' <summary>
    ''' Written by the scan result and by an upload failure, then read once at exit to choose return
    ''' code 1.
    ''' </summary>
    Private m_Failed As Boolean

    ''' <summary>
    ''' Returns 2 for a bad command line, 1 when no board matches, the upload doesn't start or a
    ''' step failed, and 0 otherwise.
    ''' </summary>
    Function Main(ByVal args As String()) As Integer
        If args.Length < 1 Then
            Console.WriteLine("usage: ZenneRaMessageCommExample PORT [SET.mgs [BOARD-ID]]")
            Return 2
        End If
        Dim l_PortName As String = args(0)

        Dim l_PortMonitor As New SerialPortMonitor()
        AddHandler l_PortMonitor.SerialPortAdded, _
            Sub(s, e)
                Console.WriteLine("Port added: {0} ({1})", e.PortInfo.Name, e.PortInfo.SystemInfo)
                ' An exact, case-sensitive match on the name given as the first argument.
                If e.PortInfo.Name = l_PortName Then m_PortAdded.Set()
            End Sub
        AddHandler l_PortMonitor.SerialPortRemoved, _
            Sub(s, e)
                Console.WriteLine("Port removed: {0}", e.PortName)
                If e.PortName = l_PortName Then m_PortRemoved.Set()
            End Sub
        l_PortMonitor.Monitoring = True
        Console.WriteLine("Waiting for {0}", l_PortName)
        m_PortAdded.WaitOne()

        Dim l_Port As New DisposableSerialPort(l_PortName)
        l_Port.Open()
        Dim l_Receiver As New SerialPacketReceiver(l_Port)
        Dim l_Sender As New SerialPacketSender(l_Port)
        Dim l_Queue As New OutgoingPacketQueue(l_Sender, l_Receiver, 1000, 3)
        Dim l_Monitor As New SerialConnectionResourceMonitor(l_Port)
        Dim l_Connection As New Connection(l_Receiver, l_Queue, l_Monitor, l_PortName)
        l_Monitor.Enabled = True
        l_Connection.MessageEncryptor = EncryptionManager.Primary.Encryptor
        AddHandler l_Connection.TargetScanComplete, AddressOf HandleScanComplete
        AddHandler l_Connection.MessageSetUploadProgress, AddressOf HandleUploadProgress
        AddHandler l_Connection.MessageSetUploadFail, AddressOf HandleUploadFail
        AddHandler l_Connection.IoError, Sub(s, e) Console.WriteLine("I/O error: {0}", e.Cause.Message)
        AddHandler l_Connection.ConnectionClosed, _
            Sub(s, e)
                Console.WriteLine("Connection closed")
                m_StepDone.Set()
            End Sub
        Console.WriteLine("Connected to {0}", l_PortName)

        Console.WriteLine("Scanning")
        l_Connection.ScanForTargets()
        ' Released by HandleScanComplete or by ConnectionClosed. The target list printed below may
        ' be empty if the connection closed first.
        m_StepDone.WaitOne()
        For Each l_Target As ConnectionTarget In l_Connection.TargetList
            Console.WriteLine("Board {0} ""{1}"": {2}; firmware {3} / {4}", l_Target.Id, l_Target.Name.TrimEnd(), _
                              If(l_Target.IsSetLoaded, String.Format("set ""{0}"" of {1:yyyy-MM-dd HH:mm:ss}", l_Target.SetName.TrimEnd(), l_Target.SetDate), "no set"), _
                              l_Target.ControlHeadFirmware.TrimEnd(), l_Target.SignFirmware.TrimEnd())
        Next

        ' IsClosed catches the case where the scan wait ended because the connection closed rather
        ' than because the scan finished.
        If args.Length > 1 AndAlso Not l_Connection.IsClosed Then
            Dim l_Set As MessageSet = DirectCast(New Serializer(EncryptionManager.Primary).Deserialize(args(1)), MessageSet)
            ' With only a set file given, the condition is true for every target, so Find returns
            ' the first one. With a board id, the target's Id.ToString() must equal it exactly.
            ' Nothing means no match.
            Dim l_Board As ConnectionTarget = l_Connection.TargetList.Find(Function(t) args.Length < 3 OrElse t.Id.ToString() = args(2))
            If l_Board Is Nothing Then
                Console.WriteLine("No board to upload to")
                Return 1
            End If
            Console.WriteLine("Uploading set ""{0}"" ({1} messages) to board {2}", l_Set.Name, l_Set.ToSparseList().Count, l_Board.Id)
            ' Returning here avoids waiting on m_StepDone for an upload that never began.
            If Not l_Connection.SendMessageSet(l_Set, l_Board) Then
                Console.WriteLine("Upload not started")
                Return 1
            End If
            m_StepDone.WaitOne()
        End If

        ' Keeps running after the steps are done until the named port is removed.
        m_PortRemoved.WaitOne()
        Return If(m_Failed, 1, 0)
    End Function

    Private Sub HandleScanComplete(ByVal sender As Object, ByVal e As ScanCompleteEventArgs)
        Console.WriteLine("Scan complete: {0}", e.Result)
        ' Plain assignment, so a successful scan leaves m_Failed False until an upload failure
        ' sets it.
        m_Failed = e.Result <> CommandResult.ResultEnum.Success
        m_StepDone.Set()
    End Sub

    Private Sub HandleUploadProgress(ByVal sender As Object, ByVal e As Events.MessageUploadedEventArgs)
        Console.WriteLine("Uploaded {0:P0}: message {1} ""{2}""", e.PercentageComplete, e.MessageUploaded.Number, e.MessageUploaded.Name)
        ' Only the final progress event releases the wait in Main. Earlier ones just print.
        If e.IsUploadComplete Then
            Console.WriteLine("Upload complete")
            m_StepDone.Set()
        End If
    End Sub

    Private Sub HandleUploadFail(ByVal sender As Object, ByVal e As Events.CommandFailureEventArgs)
        Console.WriteLine("Upload failed: {0}", e.ErrorCode)
        m_Failed = True
        m_StepDone.Set()
    End Sub

End Module
