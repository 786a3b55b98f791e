Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading
Imports ZenneRa.MessageComm
Imports ZenneRa.MessageComm.Packets
Imports ZenneRa.Security

''' <summary>
''' 001's serial stack on a socat pseudo-terminal pair, against the stand-in boards or raw frames.
''' </summary>
Public Class SerialLineTests

    ''' <summary>
    ''' The sample set is serialized to a temp file and handed only to FRONT. REAR should report an
    ''' empty set name.
    ''' </summary>
    <Fact>
    Public Sub ScanListsEachBoardWithItsSet()
        Dim l_Set = CreateSetOfEachType()
        Dim l_File = Path.GetTempFileName()
        Call New Serializer(EncryptionManager.Primary).Serialize(l_File, l_Set)
        ' Each board is described as id=name=fleet password, with an optional set file as the
        ' fourth field.
        Using l_Line As New PtyLine("0A0B0C01=FRONT=9876=" & l_File, "0A0B0C02=REAR=9876")
            Dim l_Connection = Connect(l_Line)
            Assert.Equal(CommandResult.ResultEnum.Success, Scan(l_Connection))
            Dim l_Targets = l_Connection.TargetList
            ' Trailing padding is trimmed before the names are compared. The order of targets must
            ' follow the board order.
            Assert.Equal({"0A0B0C01 FRONT SAMPLE SET", "0A0B0C02 REAR "}, l_Targets.Select(Function(t) t.Id.ToString() & " " & t.Name.TrimEnd() & " " & t.SetName.TrimEnd()))
            ' The board's set date must lie within one second of the set's own Time.
            Assert.InRange((l_Targets(0).SetDate - l_Set.Time).TotalSeconds, -1, 1)
            ' Each target must report at least one non-blank firmware string.
            Assert.All(l_Targets, Sub(t) Assert.NotEmpty(t.ControlHeadFirmware.Trim() & t.SignFirmware.Trim()))
            l_Connection.Close()
        End Using
        File.Delete(l_File)
    End Sub

    <Fact>
    Public Sub UploadReachesOnlyABoardOfTheSetsFleet()
        ' REAR's fleet password differs from the set's "9876". So its upload must end in
        ' InvalidFleetPassword, while FRONT's upload must run to completion.
        Using l_Line As New PtyLine("0A0B0C01=FRONT=9876", "0A0B0C02=REAR=5555")
            Dim l_Connection = Connect(l_Line)
            Scan(l_Connection)
            Dim l_Set = CreateSetOfEachType()
            ' Events can arrive on the connection's threads, so concurrent collections are used.
            ' TryTake blocks for up to 10 seconds for the next end result.
            Dim l_Uploaded As New ConcurrentQueue(Of String), l_Ends As New BlockingCollection(Of String)
            AddHandler l_Connection.MessageSetUploadFail, Sub(s, e) l_Ends.Add(e.ErrorCode.ToString())
            AddHandler l_Connection.MessageSetUploadProgress, Sub(s, e) l_Uploaded.Enqueue(e.MessageUploaded.Name)
            ' A second handler on the progress event turns the final progress report into the
            ' "Complete" end marker.
            AddHandler l_Connection.MessageSetUploadProgress, Sub(s, e) If e.IsUploadComplete Then l_Ends.Add("Complete")
            Dim l_End As String = Nothing
            l_Connection.SendMessageSet(l_Set, l_Connection.TargetList(1))
            Assert.True(l_Ends.TryTake(l_End, 10000) AndAlso l_End = "InvalidFleetPassword", l_End)
            l_Connection.SendMessageSet(l_Set, l_Connection.TargetList(0))
            Assert.True(l_Ends.TryTake(l_End, 10000) AndAlso l_End = "Complete", l_End)
            ' Sorting both name lists makes the check independent of the order in which messages
            ' were uploaded.
            Assert.Equal(l_Set.ToSparseList().Select(Function(m) m.Name).OrderBy(Function(n) n), l_Uploaded.OrderBy(Function(n) n))
            Scan(l_Connection)
            ' A fresh scan shows the set only on FRONT, so the refused upload left REAR untouched.
            Assert.Equal({"SAMPLE SET", ""}, l_Connection.TargetList.Select(Function(t) t.SetName.TrimEnd()))
            l_Connection.Close()
        End Using
    End Sub

    <Fact>
    Public Sub PortReadsBytesAbove127Unchanged()
        Using l_Line As New PtyLine(), l_Port As New DisposableSerialPort(l_Line.Near)
            l_Port.Open()
            ' Sends every byte value from 0 to 255. iso-8859-1 maps each of them to the character
            ' with the same code and back, so any byte the port's decoding changes shows up.
            Dim l_Sent = Enumerable.Range(0, 256).Select(Function(i) CByte(i)).ToArray()
            l_Line.Write(l_Sent)
            ' Waits until all 256 bytes are buffered, so one ReadExisting call returns them all.
            WaitUntil(Function() l_Port.BytesToRead = l_Sent.Length)
            Assert.Equal(l_Sent, Text.Encoding.GetEncoding("iso-8859-1").GetBytes(l_Port.ReadExisting()))
        End Using
    End Sub

    <Fact>
    Public Sub ReceiverTakesFramesInPiecesAndBackToBack()
        Using l_Line As New PtyLine(), l_Port As New DisposableSerialPort(l_Line.Near)
            l_Port.Open()
            Dim l_Receiver As New SerialPacketReceiver(l_Port)
            Dim l_Ids As New ConcurrentQueue(Of Byte)
            AddHandler l_Receiver.PacketReceived, Sub(s, e) l_Ids.Enqueue(e.RxPacket.PacketId)
            Dim l_First = New StartScanTxPacket().ToBytes()
            ' The first frame is split after 4 bytes, with a 200 ms pause, so the receiver sees a
            ' partial frame. The rest arrives together with two whole frames back to back.
            l_Line.Write(l_First.Take(4).ToArray())
            Thread.Sleep(200)
            l_Line.Write(l_First.Skip(4).Concat(New GetTargetListTxPacket().ToBytes()).Concat(New GetTargetInfoTxPacket().ToBytes()).ToArray())
            WaitUntil(Function() l_Ids.Count = 3)
            ' The ids are sorted, so only the set of received packets is checked and not their
            ' arrival order.
            Assert.Equal(New Byte() {4, 5, 6}, l_Ids.OrderBy(Function(i) i))
            l_Receiver.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub ParserFindsEachFrameOfABuffer()
        Dim l_Cut = New StartScanTxPacket().ToBytes()
        ' Drops the last byte of the first frame and appends a whole frame. The first Parse must
        ' throw, and the next Parse on the same buffer must return the following frame.
        Dim l_Buffer As New List(Of Byte)(l_Cut.Take(l_Cut.Length - 1))
        l_Buffer.AddRange(New GetTargetListTxPacket().ToBytes())
        Assert.ThrowsAny(Of PacketFormatException)(Function() PacketParser.Parse(l_Buffer))
        Dim l_Next = PacketParser.Parse(l_Buffer)
        Assert.NotNull(l_Next)
        Assert.Equal(GetTargetListTxPacket.Id, l_Next.PacketId)

        ' A frame whose last CRC byte is &HFF, right before the next frame's delimiter, is whole.
        Dim l_Frame As Byte() = Nothing
        ' Tries payload bytes 0 to 255 until the frame ends in &HFF. If none does, the frame for
        ' 255 stays in l_Frame.
        For i = 0 To 255
            l_Frame = New FramedPacket(&H40, {CByte(i)}).ToBytes()
            If l_Frame.Last() = &HFF Then Exit For
        Next
        l_Buffer.AddRange(l_Frame)
        l_Buffer.AddRange(New GetTargetListTxPacket().ToBytes())
        ' Two calls on the same buffer must yield the frames one after the other.
        Assert.Equal(&H40, PacketParser.Parse(l_Buffer).PacketId)
        Assert.Equal(GetTargetListTxPacket.Id, PacketParser.Parse(l_Buffer).PacketId)
    End Sub

    <Fact>
    Public Sub LostLineClosesTheConnectionWithAnIoError()
        Using l_Line As New PtyLine()
            Dim l_Connection = Connect(l_Line)
            Dim l_IoError As New ManualResetEvent(False)
            AddHandler l_Connection.IoError, Sub(s, e) l_IoError.Set()
            ' Closing the far end ends the pseudo-terminal under the open port. The connection
            ' must raise IoError within 10 seconds and close itself.
            l_Line.Far.Dispose()
            Assert.True(l_IoError.WaitOne(10000))
            Assert.True(l_Connection.IsClosed)
        End Using
    End Sub

    <Fact>
    Public Sub TargetInfoKeepsATwentyCharacterName()
        ' The payload is 77 bytes long (indexes 0 to 76), with a 20-character name copied in at
        ' offset 4.
        Dim l_Payload(76) As Byte
        Text.Encoding.ASCII.GetBytes("FRONT DESTINATION 01").CopyTo(l_Payload, 4)
        Dim l_Info As New TargetInfoRxPacket(New ReceivePacket(New FramedPacket(TargetInfoRxPacket.Id, l_Payload).ToBytes()))
        Assert.Equal("FRONT DESTINATION 01", l_Info.Target.Name.TrimEnd())
    End Sub

    <Fact>
    Public Sub MalformedAckIsNotThrownBackAtTheReceiver()
        Using l_Line As New PtyLine(), l_Port As New DisposableSerialPort(l_Line.Near)
            l_Port.Open()
            Dim l_Receiver As New HandFedReceiver()
            ' The queue is given l_Receiver. Feed raises PacketReceived synchronously on this
            ' thread, so Record.Exception would catch anything a handler throws for the short ack
            ' payload {4, 0, 0}.
            Dim l_Queue As New OutgoingPacketQueue(New SerialPacketSender(l_Port), l_Receiver, 5000, 1)
            Assert.Null(Record.Exception(Sub() l_Receiver.Feed(New FramedPacket(AcknowledgementTxPacket.Id, {4, 0, 0}))))
        End Using
    End Sub

    <Fact>
    Public Sub MonitorReportsAPortThatComesAndGoes()
        Dim l_Added As SerialPortMonitor.SerialPortInfo = Nothing, l_Removed As Boolean
        Dim l_Line As New PtyLine()
        Dim l_Monitor As New SerialPortMonitor()
        ' Other ports may come and go during the test, so both handlers react only to this line's
        ' near name.
        AddHandler l_Monitor.SerialPortAdded, Sub(s, e) If e.PortInfo.Name = l_Line.Near Then l_Added = e.PortInfo
        ' OrElse keeps the flag true once the removal has been seen.
        AddHandler l_Monitor.SerialPortRemoved, Sub(s, e) l_Removed = l_Removed OrElse e.PortName = l_Line.Near
        l_Monitor.Monitoring = True
        Using l_Line
            WaitUntil(Function() l_Added IsNot Nothing)
            Assert.StartsWith("/DEV/PTS/", l_Added.SystemInfo)
        End Using
        ' Disposing the line removes its links, so the monitor must then report the near port as
        ' removed.
        WaitUntil(Function() l_Removed)
        l_Monitor.Monitoring = False
    End Sub

    Private Function Connect(ByVal l_Line As PtyLine) As Connection
        Dim l_Port As New DisposableSerialPort(l_Line.Near)
        l_Port.Open()
        Dim l_Receiver As New SerialPacketReceiver(l_Port)
        ' The sender and receiver share the one open port, and the connection's resource monitor
        ' watches the same port.
        Dim l_Queue As New OutgoingPacketQueue(New SerialPacketSender(l_Port), l_Receiver, 1000, 3)
        Dim l_Connection As New Connection(l_Receiver, l_Queue, New SerialConnectionResourceMonitor(l_Port), l_Line.Near)
        ' The encryptor is set before the connection is returned, because scans and uploads follow
        ' right away.
        l_Connection.MessageEncryptor = EncryptionManager.Primary.Encryptor
        Return l_Connection
    End Function

    Private Function Scan(ByVal l_Connection As Connection) As CommandResult.ResultEnum
        ' The nullable result stays empty until TargetScanComplete sets it, and the wait polls for
        ' that.
        Dim l_Result As CommandResult.ResultEnum?
        Dim l_Handler As EventHandler(Of ScanCompleteEventArgs) = Sub(s, e) l_Result = e.Result
        AddHandler l_Connection.TargetScanComplete, l_Handler
        l_Connection.ScanForTargets()
        WaitUntil(Function() l_Result.HasValue)
        ' The handler is removed, so a later scan on the same connection does not write into this
        ' call's local.
        RemoveHandler l_Connection.TargetScanComplete, l_Handler
        Return l_Result.Value
    End Function

    ''' <summary>
    ''' Polls every 20 ms and throws TimeoutException once more than 10 seconds have passed.
    ''' </summary>
    Friend Shared Sub WaitUntil(ByVal l_Condition As Func(Of Boolean))
        Dim l_Watch = Stopwatch.StartNew()
        While Not l_Condition()
            If l_Watch.ElapsedMilliseconds > 10000 Then Throw New TimeoutException()
            Thread.Sleep(20)
        End While
    End Sub

End Class

''' <summary>
''' A serial line: a socat pseudo-terminal pair whose near end is linked under /dev as a ttyUSB
''' port, and whose far end the test holds (Far) or the stand-in boards named play. Disposing
''' lets go of the far end, and socat ends with it, taking its links along.
''' </summary>
Friend Class PtyLine
    Implements IDisposable

    ''' <summary>
    ''' The first 8 hex digits of a new GUID make each line's near name unique.
    ''' </summary>
    Public ReadOnly Near As String = "/dev/ttyUSB-zr" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Public Far As FileStream
    Private ReadOnly m_FarName As String = Path.Combine(Path.GetTempPath(), "zr-line-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Socat As Process
    Private ReadOnly m_Board As Process

    Public Sub New(ByVal ParamArray l_Boards As String())
        ' raw,echo=0 passes bytes unchanged and without echo. wait-slave makes socat wait until
        ' the far end is opened.
        m_Socat = Process.Start(New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,wait-slave,link={0} pty,raw,echo=0,link={1}", m_FarName, Near)) With {.UseShellExecute = False})
        ' The far link must exist before the test or a board can open it.
        SerialLineTests.WaitUntil(Function() File.Exists(m_FarName))
        If l_Boards.Length = 0 Then
            ' A buffer size of 1 makes Write send its bytes straight on, and Flush pushes out
            ' whatever remains.
            Far = New FileStream(m_FarName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Else
            Dim l_Board = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MessageBoardStandIn.exe")
            ' Each board spec is quoted separately: the outer quotes come from the format and the
            ' inner ones from the join, giving "a" "b".
            m_Board = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", l_Board, m_FarName, String.Join(""" """, l_Boards))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        End If
        SerialLineTests.WaitUntil(Function() File.Exists(Near))
    End Sub

    Public Sub Write(ByVal l_Bytes As Byte())
        Far.Write(l_Bytes, 0, l_Bytes.Length)
        Far.Flush()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Killing the board or closing Far lets socat end. If it has not exited after 5 seconds,
        ' it is killed and both links are deleted here.
        If m_Board IsNot Nothing AndAlso Not m_Board.HasExited Then m_Board.Kill()
        If Far IsNot Nothing Then Far.Dispose()
        If Not m_Socat.WaitForExit(5000) Then
            m_Socat.Kill()
            File.Delete(Near)
            File.Delete(m_FarName)
        End If
    End Sub
End Class

''' <summary>
''' A packet of any id and payload, for frames the library itself never builds.
''' </summary>
Friend Class FramedPacket
    Inherits TransmitPacket

    Private ReadOnly m_Payload As Byte()

    Public Sub New(ByVal l_Id As Byte, ByVal l_Payload As Byte())
        MyBase.New(l_Id)
        ' The payload is kept as given and returned unchanged when the packet is built.
        m_Payload = l_Payload
    End Sub

    Protected Overrides Function GetPayloadAsBytes() As Byte()
        Return m_Payload
    End Function
End Class

''' <summary>
''' A receiver the test hands packets to; it raises PacketReceived on the test's own thread.
''' </summary>
Friend Class HandFedReceiver
    Implements IPacketReceiver

    Public Event PacketReceived As EventHandler(Of Events.PacketReceivedEventArgs) Implements IPacketReceiver.PacketReceived
    Public Event IoError As EventHandler(Of Events.ErrorEventArgs) Implements IPacketReceiver.IoError

    Public Sub Feed(ByVal l_Packet As TransmitPacket)
        ' The packet goes through ToBytes and ReceivePacket, so handlers see it as if it had
        ' arrived over the line.
        RaiseEvent PacketReceived(Me, New Events.PacketReceivedEventArgs(New ReceivePacket(l_Packet.ToBytes())))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
