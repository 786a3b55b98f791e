' Encodes a ScrollMessage into the display bytes of a scroll record and decodes such bytes back
' into a ScrollMessage, on top of the BinaryFormat base class. GetDisplayData writes a type byte
' of &H1, a font byte from GetFontFlags, the converted text and a 0 terminator. CreateMessage
' reads the same layout by seeking to fixed indexes. It first checks the length and the type byte
' and throws BinaryFormatException if either is wrong. A fixed table turns each text character
' into one display byte, except « and », which take two bytes each.
Imports System.IO

Namespace Serialization.Binary
    Friend Class ScrollBinaryFormat
        Inherits BinaryFormat

        ''' <summary>
        ''' GetDisplayData writes this value first, and CreateMessage requires it at index 0.
        ''' </summary>
        Public Const MessageType As Byte = &H1

        Private Const MessageTypeIndex As Integer = 0
        Private Const FontIndex As Integer = 1
        Private Const TextIndex As Integer = 2

        ''' <summary>
        ''' This is the type byte and the font byte plus at least one more byte; CreateMessage
        ''' rejects shorter data before reading anything.
        ''' </summary>
        Private Const MinDataLength As Integer = 3

        ''' <summary>
        ''' Because this constructor takes a ScrollMessage, the DirectCast of Me.Message in
        ''' GetDisplayData succeeds for objects built here.
        ''' </summary>
        Public Sub New(ByVal l_Message As ScrollMessage)
            MyBase.New(l_Message)
        End Sub

        ''' <summary>
        ''' Nothing is checked in this constructor; CreateMessage checks the length and the type
        ''' byte.
        ''' </summary>
        Public Sub New(ByVal l_Bytes As Byte(), ByVal l_StartIndex As Integer)
            MyBase.New(l_Bytes, l_StartIndex)
        End Sub

        ''' <summary>
        ''' For a page text of "Hi" the result is five bytes: &amp;H1, the font byte, the codes of H
        ''' and i, then 0.
        ''' </summary>
        Protected Overrides Function GetDisplayData() As List(Of Byte)
            Dim l_Data As New List(Of Byte)
            Dim l_Message As ScrollMessage = DirectCast(Me.Message, ScrollMessage)

            'message type
            l_Data.Add(MessageType)
            l_Data.Add(Me.GetFontFlags(l_Message.Page.Font))

            ' The counter i tracks the write position apart from the loop, because « and » write
            ' two bytes and push i ahead of the character position.
            Dim l_MessageText As Char() = CType(l_Message.Page.Text, Char())
            Dim i As Integer = 0
            ' The array starts at one byte per character, and only « and » make it longer.
            Dim l_ConvertedMessageText As Byte() = New Byte(l_MessageText.Length - 1) {}
            For Each l_Character As Char In l_MessageText
                ' If Asc gives a code-page value below &H7F, that value is copied as it is, apart
                ' from the four Greek letters below. Every other character goes through the table
                ' in the Else branch.
                If (Asc(l_Character) < &H7F) Then
                    l_ConvertedMessageText(i) = Asc(l_Character)

                    ' These letters get their own codes only when Asc has given them a value below
                    ' &H7F, as it does for a character outside the current code page. Otherwise
                    ' they reach the Select Case, which has no case for them, and they become "?".
                    If (l_Character = "Σ"c) Then l_ConvertedMessageText(i) = &H1A
                    If (l_Character = "Ψ"c) Then l_ConvertedMessageText(i) = &H1D
                    If (l_Character = "Ω"c) Then l_ConvertedMessageText(i) = &H1E
                    If (l_Character = "Π"c) Then l_ConvertedMessageText(i) = &H19
                Else
                    ' Each listed character is written as its own fixed display byte instead of
                    ' its code-page value. SteadyBinaryFormat holds the same table, so a change
                    ' here must be made there too if both formats are to encode text alike.
                    Select Case l_Character
                        Case "¯"c
                            l_ConvertedMessageText(i) = &HFF
                        Case "±"c
                            l_ConvertedMessageText(i) = &HA2
                        Case "Ð"c
                            l_ConvertedMessageText(i) = &HA6
                        Case "Þ"c
                            l_ConvertedMessageText(i) = &HAF
                        Case "¦"c
                            l_ConvertedMessageText(i) = &HB8
                        Case "½"c
                            l_ConvertedMessageText(i) = &HF5
                        Case "¼"c
                            l_ConvertedMessageText(i) = &HF6
                        Case "×"c
                            l_ConvertedMessageText(i) = &HF7
                        Case "€"c
                            l_ConvertedMessageText(i) = &H14
                        Case "Ƒ"c
                            l_ConvertedMessageText(i) = &HE8
                        Case "Ç"c
                            l_ConvertedMessageText(i) = &H80
                        Case "Š"c
                            l_ConvertedMessageText(i) = &HA3
                        Case "Ž"c
                            l_ConvertedMessageText(i) = &HA1
                        Case "†"c
                            l_ConvertedMessageText(i) = &H11
                        Case "‡"c
                            l_ConvertedMessageText(i) = &HB7
                        Case "£"c
                            l_ConvertedMessageText(i) = &HE5
                        Case "¥"c
                            l_ConvertedMessageText(i) = &HE6
                        Case "§"c
                            l_ConvertedMessageText(i) = &H12
                        Case "µ"c
                            l_ConvertedMessageText(i) = &H18
                        Case "Ø"c
                            l_ConvertedMessageText(i) = &HEE
                        Case "¡"c
                            l_ConvertedMessageText(i) = &HE9
                        Case "¢"c
                            l_ConvertedMessageText(i) = &HE4
                        Case "À"c
                            l_ConvertedMessageText(i) = &HFC
                        Case "Á"c
                            l_ConvertedMessageText(i) = &HFB
                        Case "Â"c
                            l_ConvertedMessageText(i) = &H8F
                        Case "Ã"c
                            l_ConvertedMessageText(i) = &HEA
                        Case "Ä"c
                            l_ConvertedMessageText(i) = &H8E
                        Case "Å"c
                            l_ConvertedMessageText(i) = &HFD
                        Case "È"c
                            l_ConvertedMessageText(i) = &HB1
                        Case "É"c
                            l_ConvertedMessageText(i) = &H90
                        Case "Ê"c
                            l_ConvertedMessageText(i) = &HB2
                        Case "Ë"c
                            l_ConvertedMessageText(i) = &H91
                        Case "Ï"c
                            l_ConvertedMessageText(i) = &H8B
                        Case "Î"c
                            l_ConvertedMessageText(i) = &H8C
                        Case "Í"c
                            l_ConvertedMessageText(i) = &HE1
                        Case "Ì"c
                            l_ConvertedMessageText(i) = &H8D
                        Case "Ò"c
                            l_ConvertedMessageText(i) = &HDB
                        Case "Ó"c
                            l_ConvertedMessageText(i) = &HDC
                        Case "Ô"c
                            l_ConvertedMessageText(i) = &HDD
                        Case "Õ"c
                            l_ConvertedMessageText(i) = &HEC
                        Case "Ö"c
                            l_ConvertedMessageText(i) = &H99
                        Case "Ù"c
                            l_ConvertedMessageText(i) = &H97
                        Case "Ú"c
                            l_ConvertedMessageText(i) = &HE3
                        Case "Û"c
                            l_ConvertedMessageText(i) = &H96
                        Case "Ü"c
                            l_ConvertedMessageText(i) = &H9A
                        Case "Ý"c
                            l_ConvertedMessageText(i) = &H87
                        Case "Ÿ"c
                            l_ConvertedMessageText(i) = &H98
                        Case "¿"c
                            l_ConvertedMessageText(i) = &H9F
                        Case "Æ"c
                            l_ConvertedMessageText(i) = &H92
                        Case "Œ"c
                            l_ConvertedMessageText(i) = &H93
                        Case "Ñ"c
                            l_ConvertedMessageText(i) = &H9C
                        Case "°"c
                            l_ConvertedMessageText(i) = &HDF
                        Case "™"c
                            l_ConvertedMessageText(i) = &H10
                        Case "¶"c
                            l_ConvertedMessageText(i) = &H13
                        Case "÷"c
                            l_ConvertedMessageText(i) = &HF8
                        Case "‹"c
                            l_ConvertedMessageText(i) = &HE
                        Case "›"c
                            l_ConvertedMessageText(i) = &HF
                        ' These are the UTF-8 pairs C2 AB and C2 BB, which GetTextFromBytes on read
                        ' turns back into the same character.
                        Case "«"c
                            l_ConvertedMessageText(i) = &HC2
                            ' Using the current Length as the new upper bound adds exactly one
                            ' slot. For "a«b" the array grows from 3 to 4 bytes and holds a, C2,
                            ' AB, b, with b at index 3 because i was advanced here.
                            ReDim Preserve l_ConvertedMessageText(l_ConvertedMessageText.Length)
                            i += 1
                            l_ConvertedMessageText(i) = &HAB
                        Case "»"c
                            l_ConvertedMessageText(i) = &HC2
                            ReDim Preserve l_ConvertedMessageText(l_ConvertedMessageText.Length)
                            i += 1
                            l_ConvertedMessageText(i) = &HBB
                        ' Any other character is written as "?", as Asc gives for one outside the
                        ' code page, since a 0 would end the text there.
                        Case Else
                            l_ConvertedMessageText(i) = Asc("?"c)
                    End Select
                End If
                ' This steps past the byte just written, or past the second byte of a « or » pair.
                i += 1
            Next

            ' At this point every slot has been written, because each character fills one slot and
            ' each two-byte character added exactly one slot.
            l_Data.AddRange(l_ConvertedMessageText)

            'message terminator
            l_Data.Add(0)

            Return l_Data
        End Function

        ''' <summary>
        ''' Each field is read after seeking to its fixed index, so the reader's position on entry
        ''' has no effect on the result.
        ''' </summary>
        Protected Overrides Function CreateMessage(ByVal l_DisplayDataReader As BinaryReader) As Message
            Dim l_Message As New ScrollMessage

            ' Below MinDataLength there is not even one byte after the type byte and the font
            ' byte.
            If (l_DisplayDataReader.BaseStream.Length < MinDataLength) Then
                Throw New BinaryFormatException("Not enough display data")
            End If

            l_DisplayDataReader.BaseStream.Position = MessageTypeIndex
            If (l_DisplayDataReader.ReadByte <> MessageType) Then
                Throw New BinaryFormatException("Incorrect message type")
            End If

            l_DisplayDataReader.BaseStream.Position = FontIndex
            Dim l_FontByte As Byte = l_DisplayDataReader.ReadByte
            ' Only the font is taken from this byte, whereas SteadyBinaryFormat also reads the
            ' justification from it.
            l_Message.Page.Font = Me.GetFontFromByte(l_FontByte)

            l_DisplayDataReader.BaseStream.Position = TextIndex
            ' The text runs from index 2 up to, but not including, the last two bytes of the
            ' stream. A 10-byte stream gives 10 - 2 - 2 = 6 text bytes at positions 2 to 7.
            Dim l_TextLength As Integer = CInt(l_DisplayDataReader.BaseStream.Length - TextIndex - 2)
            l_Message.Page.Text = GetTextFromBytes(l_DisplayDataReader.ReadBytes(l_TextLength), 0, l_TextLength)

            Return l_Message
        End Function
    End Class
End Namespace
