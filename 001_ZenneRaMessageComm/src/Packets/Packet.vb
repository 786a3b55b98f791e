Namespace Packets
    ''' <summary>
    ''' Frame layout: bytes 0-2 are 0xFF, 3-4 the total frame length low byte first, 5 the packet
    ''' number, 6 the id, 7 onward the payload, and the last two the CRC.
    ''' </summary>
    Public MustInherit Class Packet
        Public Const PacketLengthIndex As Integer = 3
        ''' <summary>
        ''' The frame length includes the framing, so 800 bytes leaves at most 791 payload bytes.
        ''' </summary>
        Public Const MaxPacketLength As Integer = 800
        ''' <summary>
        ''' An empty payload gives the shortest frame: 9 bytes.
        ''' </summary>
        Public Const MinPacketLength As Integer = PacketFramingLength
        Public Const StartDelimiterValue As Integer = &HFF

        ' A packet frame consists of a three byte start delimiter, a two byte
        '    length, a packet number, a packet id and a two byte crc
        Protected Const PacketFramingLength As Integer = 9

        ' Subtract the length of the start delimiter, packet length, packet id, 
        '   and checksum fields from the max packet length
        Protected Const MaxDataLength As Integer = MaxPacketLength - PacketFramingLength
        Protected Const StartDelimiterLength As Integer = 3
        Protected Const PacketNumberIndex As Integer = 5
        Protected Const PacketIdIndex As Integer = 6
        Protected Const PayloadStartIndex As Integer = 7
        Protected Const NullByte As Byte = &H0


        ''' <summary>
        ''' Returns the packet number for the packet, if available
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public MustOverride ReadOnly Property PacketNumber() As Byte

        ''' <summary>
        ''' Returns the packet id for the packet
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public MustOverride ReadOnly Property PacketId() As Byte

        ''' <summary>
        ''' Calculates a cyclic redundancy check (CRC) for the specified Bytes
        ''' from 0 thru (Length-3)
        ''' </summary>
        ''' <param name="PacketAsBytes">Array of Byte</param>
        ''' <returns></returns>
        ''' <remarks>This method assumes that the final two Bytes in PacketAsBytes
        ''' are reserved for the cyclic redundancy check. This method will
        ''' calculate a crc for all the bytes *before* and *excluding* those last
        ''' two.</remarks>
        Protected Function ComputeCrc(ByVal PacketAsBytes() As Byte) As UInt16

            ' Starts at 0xFFFF and covers every byte but the last two, including the delimiter and
            ' length. Sender and receiver must hash the same range.
            Dim crc As UInt16 = &HFFFF

            For byteIndex As Integer = 0 To PacketAsBytes.Length - 3
                ' Shifts on UInt16 drop the bits that move past 16 rather than overflowing, and
                ' each step relies on that.
                Dim x As UInt16 = CByte(crc >> 8) Or (crc << 8)

                x = x Xor PacketAsBytes(byteIndex)
                x = x Xor (CByte(x And &HFF) >> 4)
                x = x Xor ((x << 8) << 4)
                x = x Xor ((CUShort(x And &HFF) << 4) << 1)
                crc = x
            Next

            Return crc
        End Function

    End Class

End Namespace
