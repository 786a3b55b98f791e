Imports System.IO

Namespace Packets

    ''' <summary>
    ''' An object representation of a packet for runtime portability
    ''' </summary>
    ''' <remarks>Writes packets that are ready to be transmitted on some interface,
    ''' and a packet parser may be implemented in or based off of this class</remarks>
    Public Class TransmitPacket
        Inherits Packet

        ''' <summary>
        ''' Numbers come from a counter shared by every packet type in the process. The sequence
        ''' runs 0, 1, ..., 255, then 1, 2, ..., so 0 is used only once.
        ''' </summary>
        Public Sub New(ByVal Id As Byte)

            Me.m_PacketId = Id
            Me.m_PacketNumber = NextPacketNumber

            Try
                ' Wrapping before the increment keeps the Byte from reaching 256, which would
                ' throw OverflowException.
                If (NextPacketNumber > &HFE) Then
                    NextPacketNumber = &H0
                End If

                NextPacketNumber += 1
            Catch ex As Exception
                Trace.TraceError("TransmitPacket : " & ex.ToString())
            End Try

        End Sub

#Region " Public Methods "

        ''' <summary>
        ''' Only the payload is encrypted. The delimiter, length, number and id stay as they are,
        ''' and the CRC covers the encrypted payload.
        ''' </summary>
        Public Function ToBytes() As Byte()

            Dim Payload As Byte()

            ' Encrypt the payload if necessary
            If (Me.PayloadEncryptor Is Nothing) Then

                ' If payload encryptor is not set then just get the raw bytes
                Payload = Me.GetPayloadAsBytes()

            Else
                Dim payloadBuffer As Byte() = Me.GetPayloadAsBytes()

                Using stream As New MemoryStream()
                    Using encryptor As New System.Security.Cryptography.CryptoStream(stream, _
                                        Me.PayloadEncryptor, System.Security.Cryptography.CryptoStreamMode.Write)
                        encryptor.Write(payloadBuffer, 0, payloadBuffer.Length)
                        ' FlushFinalBlock writes the last padded block, and the stream is read
                        ' only afterwards, so the padding is included.
                        encryptor.FlushFinalBlock()

                        Payload = stream.ToArray()

                    End Using
                End Using

            End If


            ' This handles only 1 byte. Therefore max one byte for number of parameters
            Dim packetBuffer(PacketFramingLength + (Payload.Length - 1)) As Byte

            ' Check to see if the data mode can handle the serialized message
            If (packetBuffer.Length > Packet.MaxPacketLength) Then
                ' The frame is 9 bytes plus the payload. Any payload over 791 bytes ends up here.
                Throw New InvalidOperationException( _
                    String.Format("Packet 0x{0} has too many bytes to be created ({1})", _
                    Me.m_PacketId.ToString("X"), packetBuffer.Length))
            End If

            Dim crc As UInt16

            ' Add the 3 0xFF bytes to the packet
            For i As Integer = 0 To StartDelimiterLength - 1
                packetBuffer(i) = StartDelimiterValue
            Next

            ' Add the packet length
            Dim packetLength As UInt16 = CUShort(packetBuffer.Length)
            ' Written low byte first, matching the parser and ReceivePacket.
            packetBuffer(PacketLengthIndex) = CByte(packetLength And &HFF)
            packetBuffer(PacketLengthIndex + 1) = CByte((packetLength >> 8) And &HFF)

            ' Add the packet number
            packetBuffer(PacketNumberIndex) = Me.PacketNumber

            ' Add the packet id fields
            packetBuffer(PacketIdIndex) = Me.PacketId

            ' Add the payload 
            Array.Copy(Payload, 0, packetBuffer, PayloadStartIndex, _
                       Payload.Length)

            ' Calculate and add the crc
            crc = ComputeCrc(packetBuffer)
            ' The CRC is computed while the last two bytes are still zero, and it excludes them.
            ' It is stored low byte first.
            packetBuffer(packetBuffer.Length - 2) = CByte(crc And &HFF)
            packetBuffer(packetBuffer.Length - 1) = CByte((crc >> 8) And &HFF)

            Return packetBuffer

        End Function
#End Region

#Region " Overridable Protected Methods "

        ''' <summary>
        ''' In a class that inherits from this one this
        '''   method is overriden to return the payload of the packet. By 
        '''   default the payload is nothing (empty array).
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>This code is protected and only intended to
        ''' be used internaly</remarks>
        Protected Overridable Function GetPayloadAsBytes() As Byte()
            ' An empty payload gives a 9-byte frame.
            Return New Byte() {}
        End Function

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' Gets/sets the cryptographic transform that will be used to
        ''' encrypt the payload.
        ''' </summary>
        ''' <value>Cryptographic transform used to encrypt packet, or nothing if no encryption is to take place</value>
        Public Property PayloadEncryptor() As System.Security.Cryptography.ICryptoTransform
            Get
                Return Me.m_PayloadEncryptor
            End Get
            Set(ByVal value As System.Security.Cryptography.ICryptoTransform)
                Me.m_PayloadEncryptor = value
            End Set
        End Property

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
            Return String.Format("TxPacket 0x{0} (#{1})", Me.m_PacketId.ToString("X"), Me.PacketNumber)
        End Function
#End Region

#Region " Private Instance Members "
        Private m_PacketNumber As Byte
        Private m_PacketId As Byte
        Private m_PayloadEncryptor As System.Security.Cryptography.ICryptoTransform
#End Region

#Region " Shared Members "
        ''' <summary>
        ''' Starts at 0 and is shared by all instances.
        ''' </summary>
        Private Shared NextPacketNumber As Byte = &H0
#End Region

    End Class
End Namespace
