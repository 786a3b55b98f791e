' Converts an AdvancedMessage to its display byte layout and back. GetDisplayData writes a type
' byte of 3 and then, for each page: a font and justification byte, an attribute byte with scroll
' direction and speed, a two-byte on-time with the high byte first, the text bytes and a
' terminating 0. CreateMessage checks the length and the type byte, then splits the remaining
' bytes into pages at those zeros. It decodes each page with matching helpers, so the attribute
' byte built by GetAdvancedAttributeFlags is read back by GetScrollDirection and GetScrollSpeed.
Imports System.IO

Namespace Serialization.Binary
Friend Class AdvancedBinaryFormat
    Inherits BinaryFormat

    ''' <summary>
    ''' Written as the first display byte, and CreateMessage requires this value there.
    ''' </summary>
    Public Const MessageType As Byte = &H3

    Private Const SteadyBit As Integer = 0
    Private Const ScrollLeftBit As Integer = 1
    Private Const ScrollRightBit As Integer = 2
    Private Const ScrollUpBit As Integer = 3
    Private Const ScrollDownBit As Integer = 4
    Private Const ScrollInBit As Integer = 5
    Private Const ScrollOutBit As Integer = 6

    Private Const VeryFastBit As Integer = 0
    Private Const FastBit As Integer = 8
    Private Const SlowBit As Integer = 16
    Private Const VerySlowBit As Integer = 24

    ''' <summary>
    ''' Direction values fill the low three bits and are recovered with ScrollDirectionMask, 7.
    ''' </summary>
    Private Const SteadyBitValue As Integer = 0
    Private Const ScrollLeftBitValue As Integer = 1
    Private Const ScrollRightBitValue As Integer = 2
    Private Const ScrollUpBitValue As Integer = 3
    Private Const ScrollDownBitValue As Integer = 4
    Private Const ScrollInBitValue As Integer = 5
    Private Const ScrollOutBitValue As Integer = 6
    Private Const ScrollDirectionMask As Integer = 7

    ''' <summary>
    ''' Speed values fill bits 3 and 4 and are recovered with ScrollSpeedMask &amp;H18. Example: Up
    ''' with Slow gives 3 Or &amp;H10 = &amp;H13.
    ''' </summary>
    Private Const VeryFastBitValue As Integer = &H0
    Private Const FastBitValue As Integer = &H8
    Private Const SlowBitValue As Integer = &H10
    Private Const VerySlowBitValue As Integer = &H18
    Private Const ScrollSpeedMask As Integer = &H18

    ''' <summary>
    ''' Byte 0 of the display data is the type byte; pages start at byte 1.
    ''' </summary>
    Private Const MessageTypeIndex As Integer = 0
    Private Const PageStartIndex As Integer = 1

    ''' <summary>
    ''' Offsets within one page: byte 0 is font and justification, byte 1 the attributes, bytes 2
    ''' and 3 the on-time, and text starts at byte 4.
    ''' </summary>
    Private Const FontPageOffsetIndex As Integer = 0
    Private Const ScrollPageOffsetIndex As Integer = 1
    Private Const OnTimePageOffsetIndex As Integer = 2
    Private Const TextPageOffsetIndex As Integer = 4

    ''' <summary>
    ''' The smallest page is four header bytes plus the terminating 0 of an empty text. The type
    ''' byte plus that page gives 6.
    ''' </summary>
    Private Const MinPageLength As Integer = 5
    Private Const MinDataLength As Integer = 1 + MinPageLength

    ''' <summary>
    ''' Both constructors only pass the message, or the raw bytes and their start index, to
    ''' BinaryFormat.
    ''' </summary>
    Public Sub New(ByVal l_Message As AdvancedMessage)
        MyBase.New(l_Message)
    End Sub

    Public Sub New(ByVal l_Bytes As Byte(), ByVal l_StartIndex As Integer)
        MyBase.New(l_Bytes, l_StartIndex)
    End Sub

    Protected Overrides Function GetDisplayData() As System.Collections.Generic.List(Of Byte)
        Dim l_DisplayData As New List(Of Byte)
        Dim l_Message As AdvancedMessage

        l_Message = DirectCast(Me.Message, AdvancedMessage)
        l_DisplayData.Add(MessageType)

        For Each Page As AdvancedPage In l_Message.PageList
            ' Combine the text style with the fonts
            l_DisplayData.Add(GetFontFlags(Page.Font) Or _
              GetJustificationFlags(Page.Justification))
            l_DisplayData.Add(GetAdvancedAttributeFlags(Page))
            ' The on-time is stored high byte first, and only its low 16 bits are kept: 300
            ' (&H012C) becomes &H01, &H2C.
            l_DisplayData.Add(CByte((Page.TimeOn >> 8) And &HFF))
            l_DisplayData.Add(CByte(Page.TimeOn And &HFF))

            Dim l_TextChars As Char() = Page.Text.ToCharArray()
            Dim l_TextIndex As Integer = 0
            ' Starts with one byte per character; only « and » need a second byte, and they grow
            ' the array.
            Dim l_TextBytes(0 To l_TextChars.Length - 1) As Byte

            For Each l_Char As Char In l_TextChars

                ' Characters below 127 are written as their own code. Asc gives "?" (63) for a
                ' character outside the current code page, so such characters land in this branch
                ' too. The four Greek letters below are caught here in that case and given their
                ' own bytes.
                If Asc(l_Char) < 127 Then
                    l_TextBytes(l_TextIndex) = CByte(Asc(l_Char))
                    If l_Char = "Σ" Then l_TextBytes(l_TextIndex) = CByte(&H1A)
                    If l_Char = "Ψ" Then l_TextBytes(l_TextIndex) = CByte(&H1D)
                    If l_Char = "Ω" Then l_TextBytes(l_TextIndex) = CByte(&H1E)
                    If l_Char = "Π" Then l_TextBytes(l_TextIndex) = CByte(&H19)
                Else
                    ' A character that no case matches is written as "?", as Asc gives for one
                    ' outside the code page, since a 0 would end the page there.
                    Select Case l_Char
                        ' Characters at 127 and above go through this fixed table, one byte each,
                        ' except « and ».
                        Case "¯"c : l_TextBytes(l_TextIndex) = CByte(&HFF)
                        Case "±"c : l_TextBytes(l_TextIndex) = CByte(&HA2)
                        Case "Ð"c : l_TextBytes(l_TextIndex) = CByte(&HA6)
                        Case "Þ"c : l_TextBytes(l_TextIndex) = CByte(&HAF)
                        Case "¦"c : l_TextBytes(l_TextIndex) = CByte(&HB8)
                        Case "½"c : l_TextBytes(l_TextIndex) = CByte(&HF5)
                        Case "¼"c : l_TextBytes(l_TextIndex) = CByte(&HF6)
                        Case "×"c : l_TextBytes(l_TextIndex) = CByte(&HF7)
                        Case "€"c : l_TextBytes(l_TextIndex) = CByte(&H14)
                        Case "Ƒ"c : l_TextBytes(l_TextIndex) = CByte(&HE8)
                        Case "Ç"c : l_TextBytes(l_TextIndex) = CByte(&H80)
                        Case "Š"c : l_TextBytes(l_TextIndex) = CByte(&HA3)
                        Case "Ž"c : l_TextBytes(l_TextIndex) = CByte(&HA1)
                        Case "†"c : l_TextBytes(l_TextIndex) = CByte(&H11)
                        Case "‡"c : l_TextBytes(l_TextIndex) = CByte(&HB7)
                        Case "£"c : l_TextBytes(l_TextIndex) = CByte(&HE5)
                        Case "¥"c : l_TextBytes(l_TextIndex) = CByte(&HE6)
                        Case "§"c : l_TextBytes(l_TextIndex) = CByte(&H12)
                        Case "µ"c : l_TextBytes(l_TextIndex) = CByte(&H18)
                        Case "Ø"c : l_TextBytes(l_TextIndex) = CByte(&HEE)
                        Case "¡"c : l_TextBytes(l_TextIndex) = CByte(&HE9)
                        Case "¢"c : l_TextBytes(l_TextIndex) = CByte(&HE4)
                        Case "À"c : l_TextBytes(l_TextIndex) = CByte(&HFC)
                        Case "Á"c : l_TextBytes(l_TextIndex) = CByte(&HFB)
                        Case "Â"c : l_TextBytes(l_TextIndex) = CByte(&H8F)
                        Case "Ã"c : l_TextBytes(l_TextIndex) = CByte(&HEA)
                        Case "Ä"c : l_TextBytes(l_TextIndex) = CByte(&H8E)
                        Case "Å"c : l_TextBytes(l_TextIndex) = CByte(&HFD)
                        Case "È"c : l_TextBytes(l_TextIndex) = CByte(&HB1)
                        Case "É"c : l_TextBytes(l_TextIndex) = CByte(&H90)
                        Case "Ê"c : l_TextBytes(l_TextIndex) = CByte(&HB2)
                        Case "Ë"c : l_TextBytes(l_TextIndex) = CByte(&H91)
                        Case "Ï"c : l_TextBytes(l_TextIndex) = CByte(&H8B)
                        Case "Î"c : l_TextBytes(l_TextIndex) = CByte(&H8C)
                        Case "Í"c : l_TextBytes(l_TextIndex) = CByte(&HE1)
                        Case "Ì"c : l_TextBytes(l_TextIndex) = CByte(&H8D)
                        Case "Ò"c : l_TextBytes(l_TextIndex) = CByte(&HDB)
                        Case "Ó"c : l_TextBytes(l_TextIndex) = CByte(&HDC)
                        Case "Ô"c : l_TextBytes(l_TextIndex) = CByte(&HDD)
                        Case "Õ"c : l_TextBytes(l_TextIndex) = CByte(&HEC)
                        Case "Ö"c : l_TextBytes(l_TextIndex) = CByte(&H99)
                        Case "Ù"c : l_TextBytes(l_TextIndex) = CByte(&H97)
                        Case "Ú"c : l_TextBytes(l_TextIndex) = CByte(&HE3)
                        Case "Û"c : l_TextBytes(l_TextIndex) = CByte(&H96)
                        Case "Ü"c : l_TextBytes(l_TextIndex) = CByte(&H9A)
                        Case "Ý"c : l_TextBytes(l_TextIndex) = CByte(&H87)
                        Case "Ÿ"c : l_TextBytes(l_TextIndex) = CByte(&H98)
                        Case "¿"c : l_TextBytes(l_TextIndex) = CByte(&H9F)
                        Case "Æ"c : l_TextBytes(l_TextIndex) = CByte(&H92)
                        Case "Œ"c : l_TextBytes(l_TextIndex) = CByte(&H93)
                        Case "Ñ"c : l_TextBytes(l_TextIndex) = CByte(&H9C)
                        Case "°"c : l_TextBytes(l_TextIndex) = CByte(&HDF)
                        Case "™"c : l_TextBytes(l_TextIndex) = CByte(&H10)
                        Case "¶"c : l_TextBytes(l_TextIndex) = CByte(&H13)
                        Case "÷"c : l_TextBytes(l_TextIndex) = CByte(&HF8)
                        Case "‹"c : l_TextBytes(l_TextIndex) = CByte(&HE)
                        Case "›"c : l_TextBytes(l_TextIndex) = CByte(&HF)
                        Case "«"c
                            l_TextBytes(l_TextIndex) = CByte(&HC2)
                            ' ReDim Preserve to upper bound Length grows the array by one.
                            ' Example: "a«b" starts with 3 bytes. « writes &HC2 at index 1, the
                            ' array grows to 4, &HAB goes to index 2, and b lands at index 3.
                            ReDim Preserve l_TextBytes(0 To l_TextBytes.Length)
                            l_TextIndex += 1
                            l_TextBytes(l_TextIndex) = CByte(&HAB)
                        Case "»"c
                            l_TextBytes(l_TextIndex) = CByte(&HC2)
                            ReDim Preserve l_TextBytes(0 To l_TextBytes.Length)
                            l_TextIndex += 1
                            l_TextBytes(l_TextIndex) = CByte(&HBB)
                        Case Else : l_TextBytes(l_TextIndex) = CByte(Asc("?"c))
                    End Select
                End If
                l_TextIndex += 1
            Next
            l_DisplayData.AddRange(l_TextBytes)
            ' SplitDataOnNullByte looks for this zero when decoding to find where the page ends.
            l_DisplayData.Add(CByte(0)) 'Terminating null
        Next
        Return l_DisplayData
    End Function

    Protected Overrides Function CreateMessage( _
     ByVal l_DisplayDataReader As System.IO.BinaryReader) As Message
        Dim l_Message As New AdvancedMessage
        Dim l_AllBytes As List(Of Byte())

        ' Fewer than 6 bytes cannot hold the type byte and one page.
        If l_DisplayDataReader.BaseStream.Length < MinDataLength Then _
            Throw New BinaryFormatException("Not enough display data")
        ' Offsets are absolute positions in the reader's stream, so the display data must begin at
        ' position 0.
        l_DisplayDataReader.BaseStream.Position = MessageTypeIndex
        If l_DisplayDataReader.ReadByte() <> MessageType Then _
         Throw New BinaryFormatException("Incorrect message type")

        ' The search covers indices 1 through Length - 2 of the stream. A page is returned only
        ' when its terminating 0 lies in that range.
        l_AllBytes = SplitDataOnNullByte( _
         l_DisplayDataReader, _
         PageStartIndex, _
         CInt(l_DisplayDataReader.BaseStream.Length - 1))

        For Each l_PageBytes As Byte() In l_AllBytes
            Dim l_Page As AdvancedPage
            Dim l_Time As Integer

            If l_PageBytes.Length < MinPageLength Then _
             Throw New BinaryFormatException("Advanced page data is too short")

            l_Page = New AdvancedPage()
            ' Font and justification are both decoded from byte 0.
            l_Page.Font = GetFontFromByte(l_PageBytes(FontPageOffsetIndex))
            l_Page.Justification = _
             GetJustificationFromByte(l_PageBytes(FontPageOffsetIndex))
            l_Page.ScrollOnDirection = GetScrollDirection(l_PageBytes(ScrollPageOffsetIndex))
            l_Page.ScrollOnSpeed = GetScrollSpeed(l_PageBytes(ScrollPageOffsetIndex))
            ' Rebuilds the on-time high byte first: &H01 and &H2C give 300.
            l_Time = CInt(l_PageBytes(OnTimePageOffsetIndex)) << 8
            l_Time = l_Time Or l_PageBytes(OnTimePageOffsetIndex + 1)
            l_Page.TimeOn = l_Time

            ' Text runs from offset 4 up to, but not including, the terminating 0. Example: an
            ' 8-byte chunk gives 3 text bytes.
            l_Page.Text = GetTextFromBytes( _
             l_PageBytes, _
             TextPageOffsetIndex, _
             l_PageBytes.Length - TextPageOffsetIndex - 1)

            l_Message.PageList.Add(l_Page)
        Next

        Return l_Message
    End Function

    ''' <summary>
    ''' Cuts the range into chunks that each end with, and include, a 0 byte. A 0 counts only at
    ''' least four bytes after the chunk start, so zeros in the header, such as an on-time of 0 or a
    ''' steady, very fast attribute byte, are not taken as the end. Example: a page starting at 1 is
    ''' first tested at index 5, where an empty text's terminator sits. Bytes after the last
    ''' terminator found are dropped.
    ''' </summary>
    Private Function SplitDataOnNullByte(ByVal l_Reader As BinaryReader, ByVal StartIndex As Integer, _
      ByVal EndIndex As Integer) As List(Of Byte())
        Dim l_ByteValue As Byte
        Dim l_AllData As New List(Of Byte())
        Dim l_StartByte As Integer
        Dim l_Index As Integer

        l_StartByte = StartIndex

        For l_Index = StartIndex To EndIndex - 1
            If l_Index - l_StartByte >= MinPageLength - 1 Then
                l_Reader.BaseStream.Position = l_Index
                l_ByteValue = l_Reader.ReadByte()
                If l_ByteValue = 0 Then
                    ' ReadBytes reads from the chunk start. The position is then set just past the
                    ' terminator, where the next chunk begins.
                    l_Reader.BaseStream.Position = l_StartByte
                    l_AllData.Add(l_Reader.ReadBytes(l_Index - l_StartByte + 1))
                    l_StartByte = l_Index + 1
                    l_Reader.BaseStream.Position = l_StartByte
                End If
            End If
        Next
        Return l_AllData
    End Function

    ''' <summary>
    ''' Direction fills bits 0 to 2 and speed fills bits 3 and 4; bits 5 to 7 stay 0.
    ''' </summary>
    Private Function GetAdvancedAttributeFlags(ByVal l_Page As AdvancedPage) As Byte
        Dim l_ByteValue As Byte

        Select Case l_Page.ScrollOnDirection
            Case AdvancedPage.DirectionEnum.None
                l_ByteValue = SteadyBitValue
            Case AdvancedPage.DirectionEnum.Left
                l_ByteValue = ScrollLeftBitValue
            Case AdvancedPage.DirectionEnum.Right
                l_ByteValue = ScrollRightBitValue
            Case AdvancedPage.DirectionEnum.Up
                l_ByteValue = ScrollUpBitValue
            Case AdvancedPage.DirectionEnum.Down
                l_ByteValue = ScrollDownBitValue
            Case AdvancedPage.DirectionEnum.InScroll
                l_ByteValue = ScrollInBitValue
            Case AdvancedPage.DirectionEnum.OutScroll
                l_ByteValue = ScrollOutBitValue
            ' An unknown direction is written as steady.
            Case Else
                l_ByteValue = SteadyBitValue
        End Select

        Select Case l_Page.ScrollOnSpeed
            Case AdvancedPage.ScrollSpeedEnum.VeryFast
                l_ByteValue = CByte(l_ByteValue Or VeryFastBitValue)
            Case AdvancedPage.ScrollSpeedEnum.Fast
                l_ByteValue = CByte(l_ByteValue Or FastBitValue)
            Case AdvancedPage.ScrollSpeedEnum.Slow
                l_ByteValue = CByte(l_ByteValue Or SlowBitValue)
            Case AdvancedPage.ScrollSpeedEnum.VerySlow
                l_ByteValue = CByte(l_ByteValue Or VerySlowBitValue)
            ' An unknown speed is written as very slow, which is also GetScrollSpeed's fallback.
            Case Else
                l_ByteValue = CByte(l_ByteValue Or VerySlowBitValue)
        End Select
        Return l_ByteValue
    End Function

    Private Function GetScrollDirection(ByVal ByteValue As Byte) As AdvancedPage.DirectionEnum
        ' Only the low three bits count; 7, which no direction uses, reads as None.
        Select Case ByteValue And ScrollDirectionMask
            Case SteadyBitValue
                Return AdvancedPage.DirectionEnum.None
            Case ScrollLeftBitValue
                Return AdvancedPage.DirectionEnum.Left
            Case ScrollRightBitValue
                Return AdvancedPage.DirectionEnum.Right
            Case ScrollUpBitValue
                Return AdvancedPage.DirectionEnum.Up
            Case ScrollDownBitValue
                Return AdvancedPage.DirectionEnum.Down
            Case ScrollInBitValue
                Return AdvancedPage.DirectionEnum.InScroll
            Case ScrollOutBitValue
                Return AdvancedPage.DirectionEnum.OutScroll
            Case Else
                Return AdvancedPage.DirectionEnum.None
        End Select
    End Function

    Private Function GetScrollSpeed(ByVal ByteValue As Byte) As AdvancedPage.ScrollSpeedEnum
        Dim l_ScrollSpeedValue As Integer

        ' Example: &H13 And &H18 = &H10, which reads as Slow.
        l_ScrollSpeedValue = ByteValue And ScrollSpeedMask
        If l_ScrollSpeedValue = VeryFastBitValue Then Return AdvancedPage.ScrollSpeedEnum.VeryFast
        If l_ScrollSpeedValue = VerySlowBitValue Then Return AdvancedPage.ScrollSpeedEnum.VerySlow
        If l_ScrollSpeedValue = SlowBitValue Then Return AdvancedPage.ScrollSpeedEnum.Slow
        If l_ScrollSpeedValue = FastBitValue Then Return AdvancedPage.ScrollSpeedEnum.Fast
        Return AdvancedPage.ScrollSpeedEnum.VerySlow

    End Function

End Class
End Namespace
