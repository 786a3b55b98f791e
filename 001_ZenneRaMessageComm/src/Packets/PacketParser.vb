Namespace Packets
    Public Class PacketParser

        ''' <summary>
        ''' Every delimiter byte has the same value, which the reset in SearchList depends on.
        ''' </summary>
        Private Shared StartDelimiterArray() As Byte = _
        {Packet.StartDelimiterValue, Packet.StartDelimiterValue, _
         Packet.StartDelimiterValue}

#Region " Public Methods "

        ''' <summary>
        ''' Returns the next packet in the specified buffer of available bytes
        ''' </summary>
        ''' <param name="buffer">List of Bytes that represent the input stream</param>
        ''' <returns>Packet if one is available, Nothing if not</returns>
        ''' <exception cref="PacketFormatException">This exception is thrown
        ''' if the contents of the input stream do not represent a well 
        ''' formed packet.</exception>
        ''' <remarks>Only removes a packet from the input stream if it is
        ''' fully formed and well formed.</remarks>
        Public Shared Function Parse(ByVal buffer As List(Of Byte)) As ReceivePacket

            If buffer.Count() = 0 Then
                Return Nothing
            End If

            ' Search for the three start delimiters
            Dim length0 As UInt16
            Dim length1 As UInt16
            Dim packetData() As Byte
            Dim packetEndIndex As Integer
            Dim declaredPacketLength As Integer

            ' Bytes before the first delimiter are removed. If there is no delimiter, the buffer
            ' is left untouched.
            Dim startIndex As Integer = _
                PacketParser.SearchList(buffer, StartDelimiterArray, 0)

            ' Return nothing if no packet start found
            If startIndex < 0 Then
                Return Nothing
            ElseIf startIndex Then
                ' Delete all preceeding garbage if it exists
                buffer.RemoveRange(0, startIndex)
                startIndex = 0
            End If

            ' Return nothing if there aren't enough bytes to determine the 
            '    overall packet length
            If buffer.Count() < Packet.MinPacketLength Then
                ' With fewer than 9 bytes the length field may not be complete yet, so nothing is
                ' consumed.
                Return Nothing
            End If

            ' Now, look for a second delimeter. If it exists this
            '   is a more reliable way to understand the packet length than  
            '   from the header packet length.
            packetEndIndex = _
                PacketParser.SearchList(buffer, StartDelimiterArray, startIndex + StartDelimiterArray.Length)

            ' Next, find the packet length
            length0 = CType(buffer.Item(Packet.PacketLengthIndex), UInt16)
            ' The length is stored low byte first. For example, 0x0C 0x00 gives 12.
            length1 = CType(buffer.Item(Packet.PacketLengthIndex + 1), UInt16) << 8
            declaredPacketLength = length0 Or length1

            ' If the declared packet length represents a packet that is too long then
            '   just take the bytes before the next delimiter. A delimiter right at the
            '   declared end shows the length is right, and the earlier match took in a
            '   last CRC byte of &HFF.
            If packetEndIndex > 0 AndAlso _
               declaredPacketLength > packetEndIndex AndAlso _
               PacketParser.SearchList(buffer, StartDelimiterArray, declaredPacketLength) <> declaredPacketLength Then
                declaredPacketLength = packetEndIndex
            End If

            ' if buffer does not contain enough bytes to make up a packet then
            '   return nothing
            If declaredPacketLength > buffer.Count() Then
                ' The frame is not all here yet. Nothing is removed, and the next call tries again
                ' with more bytes.
                Return Nothing
            End If

            ' Copy the packet from the available buffer of data
            packetData = buffer.GetRange(startIndex, declaredPacketLength).ToArray

            ' Remove the range from the incoming buffer
            buffer.RemoveRange(startIndex, declaredPacketLength)

            ' Succesfully created a packet from the input stream
            Return New ReceivePacket(packetData)

        End Function
#End Region

#Region " Private Shared Methods "
        ''' <summary>
        ''' Returns the starting position of an array of bytes within a list of bytes.
        ''' </summary>
        ''' <param name="searchingList">The list to be searched</param>
        ''' <param name="pattern">The pattern to look for</param>
        ''' <param name="index">Index to begin searching on</param>
        ''' <returns>The starting index at which the pattern occurs within the list,
        ''' or -1 if the pattern does not appear within the list.</returns>
        Private Shared Function SearchList(ByVal searchingList As List(Of Byte), _
                                           ByVal pattern() As Byte, _
                                           ByVal index As Integer) As Integer

            ' Start at the beginning and for the pattern
            Dim patternIndex As Integer = 0

            ' Go through the entire input array
            For i As Integer = index To searchingList.Count - 1

                ' If the patterns match increment the comparison index
                If (searchingList(i) = pattern(patternIndex)) Then
                    ' No byte that breaks the match can equal 0xFF, so a reset never skips the
                    ' start of a new delimiter.
                    patternIndex += 1

                    ' If we have found the pattern then return the index 
                    '   within the searchingArray
                    If (patternIndex >= pattern.Length) Then
                        ' Returns the index of the first pattern byte. For example, a match
                        ' completing at i = 5 with a 3-byte pattern returns 3.
                        Return (i - pattern.Length + 1)
                    End If
                Else
                    ' Reset the pattern match count if the pattern
                    '    does not match this position
                    patternIndex = 0
                End If

            Next

            ' Pattern was not found! Return -1
            Return -1

        End Function
#End Region

    End Class
End Namespace
