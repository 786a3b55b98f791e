Imports System.IO

Namespace Packets

    ''' <summary>
    ''' Packet received by the PC (host) application
    ''' </summary>
    Public Class ReceivePacket
        Inherits Packet

        ''' <summary>
        ''' Constructs the packet from an existing array of Bytes
        ''' </summary>
        ''' <param name="RawBytes">Array of Byte containingg raw packet data</param>
        Public Sub New(ByVal rawBytes As Byte())

            If (rawBytes Is Nothing) Then
                Throw New ArgumentNullException("rawBytes")
            End If

            ' The size checks come before any indexing, so the reads at offsets 3-6 and the CRC
            ' stay inside the array.
            If rawBytes.Length < MinPacketLength Then
                Throw New PacketNotWellFormedException( _
                    String.Format("{0} is too short for a packet length", rawBytes.Length))
            End If

            If rawBytes.Length > MaxPacketLength Then
                Throw New PacketNotWellFormedException( _
                    String.Format("{0} is too long for a packet length", rawBytes.Length))
            End If

            ' Extract the packet length
            Dim packetLength As UInt16 = BitConverter.ToUInt16(rawBytes, PacketLengthIndex)
            Me.m_PacketNumber = rawBytes(PacketNumberIndex)
            Me.m_PacketId = rawBytes(PacketIdIndex)

            ' Check to make sure the start delimiters are present for the packet
            For i As Integer = 0 To StartDelimiterLength - 1
                ' Each byte is widened and compared with 0xFF. All three delimiter bytes must
                ' match.
                If (rawBytes(i) <> StartDelimiterValue) Then
                    Throw New PacketNotWellFormedException("Start delimiter not found")
                End If
            Next

            ' If packet length doesn't match the actual length of the serial buffer
            '   then the packet is not well formed
            If packetLength <> rawBytes.Length Then
                Throw New PacketNotWellFormedException( _
                    "CRC failure for received packet (length field invalid)")
            End If

            ' Extract crc from within the byte array. The CRC is the last two
            '   bytes in the array
            Dim extractedCrc As UInt16 = BitConverter.ToUInt16(rawBytes, packetLength - 2)

            ' Perform the check
            Dim verificationCrc As UInt16 = ComputeCrc(rawBytes)

            ' The stored CRC is read low byte first, the same order TransmitPacket writes it in.
            If verificationCrc <> extractedCrc Then
                Throw New PacketNotWellFormedException("CRC failure for received packet")
            End If
            ' Subtract all the fields off of the packet data
            '   to calculate the payload length
            Dim payloadLength As Integer = rawBytes.Length - PacketFramingLength
            ' Extract the payload of the packet from the array; ignore any bytes
            '    after this
            Me.m_PayloadBuffer = New Byte(payloadLength - 1) {}
            ' The payload is the frame less 9 framing bytes. For example, a 12-byte frame gives 3
            ' bytes starting at offset 7. The reader wraps this array.
            Array.Copy(rawBytes, PayloadStartIndex, Me.m_PayloadBuffer, _
                       0, Me.m_PayloadBuffer.Length)

            ' Now create a memory stream and a binary reader to simplify
            '   reading of the packet payload
            Me.m_PayloadReader = New BinaryReader(New MemoryStream(Me.m_PayloadBuffer, 0, _
                                               Me.m_PayloadBuffer.Length, True))


        End Sub

        ''' <summary>
        ''' Copies a packet and allows for the payload to be decrypted
        ''' </summary>
        ''' <param name="rxPacket">Packet to copy</param>
        ''' <param name="decryptor">Cryptographic transform to use to decrypt the payload on the new copy, or null
        ''' if a copy with nondecrypted data is desired</param>
        ''' <remarks>This constructor creates a deep copy of the packet with decrypted data
        ''' in the new packet's payload</remarks>
        Public Sub New(ByVal rxPacket As ReceivePacket, _
                       ByVal decryptor As System.Security.Cryptography.ICryptoTransform)

            ' Only the number and id are copied from the header. The payload is shared or
            ' decrypted below.
            Me.m_PacketNumber = rxPacket.m_PacketNumber
            Me.m_PacketId = rxPacket.m_PacketId

            ' Without a decryptor, the new packet shares the source's payload array but gets its
            ' own reader and position.
            If (decryptor Is Nothing) Then

                ' Leave the buffer alone
                ' The BinaryReader field will have to be constructed
                Me.m_PayloadBuffer = rxPacket.m_PayloadBuffer

            Else


                ' The source payload is read through the decryptor, and the source packet's bytes
                ' are not changed.
                Dim payloadBytes() As Byte = rxPacket.m_PayloadBuffer

                Using raw As New MemoryStream(payloadBytes)
                    Using stream As New System.Security.Cryptography.CryptoStream(raw, _
                                              decryptor, Security.Cryptography.CryptoStreamMode.Read)


                        ' Read out the decrypted bytes. Allow the buffer to be bigger than
                        '   the data in case the encryption algorithm will want to 
                        '   pad the data and store it within the larger array
                        Dim decryptedBuffer As Byte() = New Byte((payloadBytes.Length)) {}
                        ' Read until the stream ends, as one Read may return only part of the
                        ' data. The total becomes the payload length, so later length checks
                        ' apply to the decrypted size.
                        Dim actualDataLength As Integer = 0
                        Dim readCount As Integer
                        Do
                            readCount = stream.Read(decryptedBuffer, actualDataLength, decryptedBuffer.Length - actualDataLength)
                            actualDataLength += readCount
                        Loop While readCount > 0

                        If (actualDataLength = decryptedBuffer.Length) Then

                            ' If the entire buffer was filled, then there is no need to create
                            '   a new buffer of exactly the right size.
                            Me.m_PayloadBuffer = decryptedBuffer
                        Else
                            ' Trimming makes BaseStream.Length equal the decrypted byte count,
                            ' which derived packets check against fixed sizes.
                            Me.m_PayloadBuffer = New Byte(actualDataLength - 1) {}
                            Array.Copy(decryptedBuffer, Me.m_PayloadBuffer, actualDataLength)
                        End If

                    End Using
                End Using

            End If

            ' Now create a memory stream and a binary reader to simplify
            '   reading of the packet payload
            Me.m_PayloadReader = New BinaryReader( _
                    New MemoryStream(Me.m_PayloadBuffer, 0, Me.m_PayloadBuffer.Length, True))

        End Sub

        Public Sub New(ByVal RxPacket As ReceivePacket)
            ' Used by derived packet types to reinterpret an already parsed packet. They share its
            ' payload bytes.
            Me.New(RxPacket, Nothing)
        End Sub

#Region " Public Properties "

        Public Overrides ReadOnly Property PacketNumber() As Byte
            Get
                Return Me.m_PacketNumber
            End Get
        End Property

        Public Overrides ReadOnly Property PacketId() As Byte
            Get
                Return Me.m_PacketId
            End Get
        End Property

#End Region

#Region " Overridden Public Methods "
        Public Overrides Function ToString() As String
            Return String.Format("RxPacket 0x{0}", Me.PacketId.ToString("X"))
        End Function
#End Region

#Region " Protected Properties "
        Protected ReadOnly Property PayloadReader() As BinaryReader
            Get
                ' One reader per packet, and its position persists between calls, so callers set
                ' BaseStream.Position before reading.
                Return Me.m_PayloadReader
            End Get
        End Property
#End Region

#Region " Private Instance Members "
        Private m_PayloadBuffer As Byte()
        Private m_PacketNumber As Byte
        Private m_PacketId As Byte
        Private m_Crc As UInt16
        Private m_PayloadReader As BinaryReader

#End Region

    End Class
End Namespace
