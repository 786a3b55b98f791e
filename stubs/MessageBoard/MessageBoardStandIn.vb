' Stand-in for the LED message boards at the far end of 001_ZenneRaMessageComm's serial line. It
' plays the boards named on its command line on one line (the board's end of a socat pseudo-terminal
' pair) and answers each packet as the library's packet classes define the protocol: it
' acknowledges every command, answers a scan, the target list and the selected target's info from
' those boards, and on an upload decrypts the set and its messages, checks the set's fleet password
' against the board's own, stores the set and prints what it received.

Imports ZenneRa.Messages
Imports ZenneRa.Messages.Serialization.Binary
Imports ZenneRa.Security

Module MessageBoardStandIn

    ''' <summary>
    ''' One board: its id, name, fleet password and the set loaded in it (Nothing for none).
    ''' </summary>
    Private Class Board
        Public Id As Byte()
        Public Name As String
        Public FleetPassword As String
        Public LoadedSet As MessageSet

        Public Overrides Function ToString() As String
            Return "board " & BitConverter.ToString(Id).Replace("-", "")
        End Function
    End Class

    ' Packet ids, as the library's *TxPacket and *RxPacket classes give them.
    Private Const MessageSetId As Byte = &H3
    Private Const StartScanId As Byte = &H4
    Private Const GetTargetListId As Byte = &H5
    Private Const GetTargetInfoId As Byte = &H6
    Private Const SelectTargetId As Byte = &H7
    Private Const ScanCompleteId As Byte = &H8
    Private Const TargetListId As Byte = &H9
    Private Const TargetInfoId As Byte = &HA
    Private Const AckId As Byte = &H55
    Private Const ErrorId As Byte = &HEE
    Private Const MessageId As Byte = &HFE
    ' Error codes, as CommandResult.ResultEnum numbers them.
    Private Const Unspecified As Byte = 0
    Private Const InvalidTarget As Byte = 1
    Private Const InvalidFleetPassword As Byte = 2
    Private Const InvalidPayload As Byte = 3
    ' A frame is FF FF FF, its length (2 bytes, low first), number, id, payload and CRC (2 bytes).
    Private Const FramingLength As Integer = 9
    Private Const MaxFrameLength As Integer = 800
    Private Const SetHeaderLength As Integer = 71

    Private ReadOnly m_Boards As New List(Of Board)
    Private m_Line As FileStream
    Private m_NextNumber As Byte
    Private m_Selected As Board
    Private m_Incoming As MessageSet
    Private m_IncomingCount As Integer

    Function Main(ByVal args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: MessageBoardStandIn LINE ID=NAME=FLEETPASSWORD[=SET.mgs] ID=NAME=FLEETPASSWORD[=SET.mgs]...")
            Return 2
        End If
        For Each l_Arg As String In args.Skip(1)
            Dim l_Fields As String() = l_Arg.Split("="c)
            Dim l_Board As New Board With {.Name = l_Fields(1), .FleetPassword = l_Fields(2)}
            l_Board.Id = Enumerable.Range(0, 4).Select(Function(i) Convert.ToByte(l_Fields(0).Substring(2 * i, 2), 16)).ToArray()
            If l_Fields.Length > 3 Then
                l_Board.LoadedSet = DirectCast(New Serializer(EncryptionManager.Primary).Deserialize(l_Fields(3)), MessageSet)
            End If
            m_Boards.Add(l_Board)
            Console.WriteLine("{0} ""{1}"", fleet password {2}, {3}", l_Board, l_Board.Name, l_Board.FleetPassword, _
                              If(l_Board.LoadedSet Is Nothing, "no set", "set """ & l_Board.LoadedSet.Name & """"))
        Next

        m_Line = New FileStream(args(0), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Console.WriteLine("on line {0}", args(0))
        Dim l_Buffer As New List(Of Byte)
        Dim l_Chunk(4095) As Byte
        Try
            Do
                Dim l_Count As Integer = m_Line.Read(l_Chunk, 0, l_Chunk.Length)
                If l_Count = 0 Then Exit Do
                l_Buffer.AddRange(l_Chunk.Take(l_Count))
                Dim l_Frame As Byte() = NextFrame(l_Buffer)
                While l_Frame IsNot Nothing
                    Handle(l_Frame)
                    l_Frame = NextFrame(l_Buffer)
                End While
            Loop
        Catch ex As IOException
        End Try
        Console.WriteLine("line closed")
        Return 0
    End Function

    ''' <summary>
    ''' Takes the next whole frame with a good CRC off the front of the buffer, dropping bytes that
    ''' start none; Nothing while the next frame has not all come yet.
    ''' </summary>
    Private Function NextFrame(ByVal buffer As List(Of Byte)) As Byte()
        While buffer.Count >= 5
            Dim l_Length As Integer = buffer(3) Or (CInt(buffer(4)) << 8)
            If buffer(0) <> &HFF OrElse buffer(1) <> &HFF OrElse buffer(2) <> &HFF OrElse _
               l_Length < FramingLength OrElse l_Length > MaxFrameLength Then
                buffer.RemoveAt(0)
            ElseIf buffer.Count < l_Length Then
                Return Nothing
            Else
                Dim l_Frame As Byte() = buffer.GetRange(0, l_Length).ToArray()
                If Crc(l_Frame) = (l_Frame(l_Length - 2) Or (CInt(l_Frame(l_Length - 1)) << 8)) Then
                    buffer.RemoveRange(0, l_Length)
                    Return l_Frame
                End If
                buffer.RemoveAt(0)
            End If
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' CRC-16 with polynomial 1021 from FFFF, bit by bit, over all but the last two bytes.
    ''' </summary>
    Private Function Crc(ByVal frame As Byte()) As Integer
        Dim l_Crc As Integer = &HFFFF
        For i As Integer = 0 To frame.Length - 3
            l_Crc = l_Crc Xor (CInt(frame(i)) << 8)
            For l_Bit As Integer = 1 To 8
                l_Crc = If((l_Crc And &H8000) <> 0, (l_Crc << 1) Xor &H1021, l_Crc << 1) And &HFFFF
            Next
        Next
        Return l_Crc
    End Function

    Private Sub Send(ByVal id As Byte, ByVal payload As Byte())
        Dim l_Frame(FramingLength + payload.Length - 1) As Byte
        l_Frame(0) = &HFF : l_Frame(1) = &HFF : l_Frame(2) = &HFF
        l_Frame(3) = CByte(l_Frame.Length And &HFF)
        l_Frame(4) = CByte(l_Frame.Length >> 8)
        l_Frame(5) = m_NextNumber
        l_Frame(6) = id
        m_NextNumber = CByte((m_NextNumber + 1) Mod 256)
        payload.CopyTo(l_Frame, 7)
        Dim l_Crc As Integer = Crc(l_Frame)
        l_Frame(l_Frame.Length - 2) = CByte(l_Crc And &HFF)
        l_Frame(l_Frame.Length - 1) = CByte(l_Crc >> 8)
        m_Line.Write(l_Frame, 0, l_Frame.Length)
        m_Line.Flush()
    End Sub

    Private Sub Acknowledge(ByVal frame As Byte())
        Send(AckId, {frame(6), frame(5)})
    End Sub

    Private Sub Refuse(ByVal frame As Byte(), ByVal code As Byte)
        Send(ErrorId, {frame(6), frame(5), code})
    End Sub

    Private Sub Handle(ByVal frame As Byte())
        Dim l_Payload As Byte() = frame.Skip(7).Take(frame.Length - FramingLength).ToArray()
        Select Case frame(6)
            Case AckId
            Case ErrorId
                Console.WriteLine("host reports error {0} for packet {1:X2} #{2}", l_Payload(2), l_Payload(0), l_Payload(1))
            Case StartScanId
                Acknowledge(frame)
                Send(ScanCompleteId, {})
            Case GetTargetListId
                Acknowledge(frame)
                Send(TargetListId, m_Boards.SelectMany(Function(b) b.Id).ToArray())
            Case SelectTargetId
                m_Selected = m_Boards.Find(Function(b) b.Id.SequenceEqual(l_Payload))
                If m_Selected Is Nothing Then Refuse(frame, InvalidTarget) Else Acknowledge(frame)
            Case GetTargetInfoId
                If m_Selected Is Nothing Then
                    Refuse(frame, InvalidTarget)
                Else
                    Acknowledge(frame)
                    Send(TargetInfoId, TargetInfo(m_Selected))
                End If
            Case MessageSetId
                ReceiveSet(frame, l_Payload)
            Case MessageId
                ReceiveMessage(frame, l_Payload)
            Case Else
                Refuse(frame, Unspecified)
        End Select
    End Sub

    ''' <summary>
    ''' Id 0-3, name 4-24, set loaded 25, set name 26-46, set date 47-54, the two firmware strings
    ''' 55-65 and 66-76; text is ASCII with zeros after it.
    ''' </summary>
    Private Function TargetInfo(ByVal board As Board) As Byte()
        Dim l_Info(76) As Byte
        Dim l_Version As String = GetType(Board).Assembly.GetName().Version.ToString(3)
        board.Id.CopyTo(l_Info, 0)
        Field(board.Name, 21).CopyTo(l_Info, 4)
        If board.LoadedSet IsNot Nothing Then
            l_Info(25) = 1
            Field(board.LoadedSet.Name, 21).CopyTo(l_Info, 26)
            BitConverter.GetBytes(BinarySerialization.DateTimeToUnixTime(board.LoadedSet.Time)).CopyTo(l_Info, 47)
        End If
        Field("HEAD " & l_Version, 11).CopyTo(l_Info, 55)
        Field("SIGN " & l_Version, 11).CopyTo(l_Info, 66)
        Return l_Info
    End Function

    Private Function Field(ByVal text As String, ByVal size As Integer) As Byte()
        Dim l_Bytes(size - 1) As Byte
        Dim l_Text As Byte() = Encoding.ASCII.GetBytes(text)
        Array.Copy(l_Text, l_Bytes, Math.Min(l_Text.Length, size - 1))
        Return l_Bytes
    End Function

    ''' <summary>
    ''' The set's header, its message count and the time of sending, encrypted; the set is taken
    ''' only by the selected board and only with that board's fleet password.
    ''' </summary>
    Private Sub ReceiveSet(ByVal frame As Byte(), ByVal payload As Byte())
        Dim l_Set As MessageSet
        Dim l_Count As Integer
        Try
            Dim l_Plain As Byte() = EncryptionManager.Primary.Decrypt(payload)
            l_Set = BinarySerialization.DeserializeSetHeader(l_Plain)
            l_Count = BitConverter.ToUInt16(l_Plain, SetHeaderLength)
        Catch ex As Exception
            Console.WriteLine("message set packet not readable: {0}", ex.Message)
            Refuse(frame, InvalidPayload)
            Return
        End Try
        If m_Selected Is Nothing Then
            Refuse(frame, InvalidTarget)
            Return
        End If
        Console.WriteLine("{0}: set ""{1}"", password {2}, fleet password {3}, {4} messages", _
                          m_Selected, l_Set.Name, l_Set.Password, l_Set.FleetPassword.Password, l_Count)
        If l_Set.FleetPassword.Password <> m_Selected.FleetPassword Then
            Console.WriteLine("{0}: refused, its fleet password is not {1}", m_Selected, l_Set.FleetPassword.Password)
            Refuse(frame, InvalidFleetPassword)
            Return
        End If
        Acknowledge(frame)
        m_Incoming = l_Set
        m_IncomingCount = l_Count
    End Sub

    Private Sub ReceiveMessage(ByVal frame As Byte(), ByVal payload As Byte())
        Dim l_Message As Message
        Try
            l_Message = BinarySerialization.DeserializeMessage(EncryptionManager.Primary.Decrypt(payload))
        Catch ex As Exception
            Console.WriteLine("message packet not readable: {0}", ex.Message)
            Refuse(frame, InvalidPayload)
            Return
        End Try
        If m_Incoming Is Nothing OrElse m_Selected Is Nothing Then
            Refuse(frame, InvalidPayload)
            Return
        End If
        Acknowledge(frame)
        m_Incoming(l_Message.Number) = l_Message
        Console.WriteLine("{0}: message {1} {2} ""{3}""", m_Selected, l_Message.Number, l_Message.Type, l_Message.Name)
        If m_Incoming.ToSparseList().Count = m_IncomingCount Then
            m_Selected.LoadedSet = m_Incoming
            m_Incoming = Nothing
            Console.WriteLine("{0}: stored set ""{1}"" with {2} messages", m_Selected, m_Selected.LoadedSet.Name, m_IncomingCount)
        End If
    End Sub

End Module
