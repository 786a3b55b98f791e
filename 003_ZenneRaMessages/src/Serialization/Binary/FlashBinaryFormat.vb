' Encodes and decodes the display data of flash messages for BinaryFormat. The data holds the type
' byte 2, the flash rate in tens and the on-time percentage, then one entry per page. Each page
' entry is a flag byte for font and justification, the text in the display's one-byte codes, and a
' zero. GetDisplayData writes that layout through a fixed character table, and CreateMessage reads
' it back with SplitDataOnNullByte and the base class's GetTextFromBytes, which holds the reverse
' table. The zero ending each page is why the flag byte always carries &H80.
Imports System
Imports System.IO

Namespace Serialization.Binary
Friend Class FlashBinaryFormat
    Inherits BinaryFormat

    Public Const MessageType As Byte = &H2
    'Flash Message Indexes
    Private Const MessageTypeIndex As Integer = &H0
    Private Const FlashRateIndex As Integer = &H1
    Private Const OnTimeIndex As Integer = &H2
    Private Const PageStartIndex As Integer = &H3
    'Flash minimum lengths
    Private Const MinPageLength As Integer = &H2
    ''' <summary>
    ''' Three fixed bytes plus the shortest page, a flag byte and its zero. The reader given to
    ''' CreateMessage also holds the record's closing zero.
    ''' </summary>
    Private Const MinDataLength = &H5


    'Methods
    Public Sub New(ByVal l_Message As FlashMessage)
        MyBase.new(l_Message)
    End Sub
    Public Sub New(ByVal l_Bytes() As Byte, ByVal l_StartIndex As Integer)
        MyBase.new(l_Bytes, l_StartIndex)
    End Sub
    Protected Overrides Function GetDisplayData() As System.Collections.Generic.List(Of Byte)
        Dim DisplayData As New List(Of Byte)
        Dim l_Message As FlashMessage = DirectCast(Message, FlashMessage)

        DisplayData.Add(MessageType)
        ' The rate is stored in tens, and the result is rounded on conversion to Byte. For
        ' example, 250 becomes 25 and reads back as 250, while 255 becomes 26, since halves round
        ' to even, and reads back as 260. The rate must still fit a byte after dividing by 10.
        DisplayData.Add(l_Message.FlashRate / 10)
        ' One byte, read back unchanged from OnTimeIndex.
        DisplayData.Add(l_Message.TimeOnPercent)

        For Each Page As FlashPage In l_Message.PageList
            ' Because both helpers start from &H80, the flag byte is never 0 and cannot end the
            ' page early. Example: mirrored and right-justified gives &H8A.
            DisplayData.Add(GetFontFlags(Page.Font) Or GetJustificationFlags(Page.Justification))

            Dim l_Characters() As Char = Page.Text
            Dim l_NumBytes As Integer = 0
            ' Starts at one byte per character; only « and » need a second byte, and they grow the
            ' array by one. Empty text gives an empty array, so the page is just its flag byte and
            ' zero.
            Dim PageBytes() As Byte = CType(Array.CreateInstance(GetType(Byte), (l_Characters.Length - 1 + 1)), Byte())

            For Each l_Character As Char In l_Characters
                ' Characters below 127 are written as their own code. Asc uses the ANSI code page,
                ' and where that page lacks Σ, Ψ, Ω or Π it gives 63, so those letters land in
                ' this branch and receive their display codes.
                If Asc(l_Character) < 127 Then
                    PageBytes(l_NumBytes) = Asc(l_Character)
                    If l_Character = "Σ" Then
                        PageBytes(l_NumBytes) = 26
                    End If
                    If l_Character = "Ψ" Then
                        PageBytes(l_NumBytes) = 29
                    End If
                    If l_Character = "Ω" Then
                        PageBytes(l_NumBytes) = 30
                    End If
                    If l_Character = "Π" Then
                        PageBytes(l_NumBytes) = 25
                    End If
                Else
                    ' A character not listed here is written as "?", as Asc gives for one outside
                    ' the code page, since a 0 would end the page there.
                    Select Case l_Character
                        ' Each case writes the display's code for one character, and
                        ' GetTextFromBytes maps the same codes back through SpecialCodes and
                        ' SpecialCharacters. A new case here therefore needs a matching entry
                        ' there, at the same position in both lists.
                        Case "¯"
                            'Macron
                            PageBytes(l_NumBytes) = 255
                            Exit Select
                        Case "±"
                            'Plus Minus
                            PageBytes(l_NumBytes) = 162
                            Exit Select
                        Case "Ð"
                            'ETH
                            PageBytes(l_NumBytes) = 166
                            Exit Select
                        Case "Þ"
                            'THORN
                            PageBytes(l_NumBytes) = 175
                            Exit Select
                        Case "¦"
                            'brokenbar
                            PageBytes(l_NumBytes) = 184
                            Exit Select
                        Case "½"
                            'half
                            PageBytes(l_NumBytes) = 245
                            Exit Select
                        Case "¼"
                            'quarter
                            PageBytes(l_NumBytes) = 246
                            Exit Select
                        Case "×"
                            'multiply
                            PageBytes(l_NumBytes) = 247
                            Exit Select
                        Case "€"
                            'Euro Symbol
                            PageBytes(l_NumBytes) = 20
                            Exit Select
                        Case "Ƒ"
                            'Capital F with hook
                            PageBytes(l_NumBytes) = 232
                            Exit Select
                        Case "Ç"
                            'C cedilla
                            PageBytes(l_NumBytes) = 128
                            Exit Select
                        Case "Š"
                            'Caron S
                            PageBytes(l_NumBytes) = 163
                            Exit Select
                        Case "Ž"
                            'Caron Z
                            PageBytes(l_NumBytes) = 161
                            Exit Select
                        Case "†"
                            'dagger symbol
                            PageBytes(l_NumBytes) = 17
                            Exit Select
                        Case "‡"
                            'double dagger symbol
                            PageBytes(l_NumBytes) = 183
                            Exit Select
                        Case "£"
                            'pound symbol
                            PageBytes(l_NumBytes) = 229
                            Exit Select
                        Case "¥"
                            'yen symbol
                            PageBytes(l_NumBytes) = 230
                            Exit Select
                        Case "§"
                            'section symbol
                            PageBytes(l_NumBytes) = 18
                            Exit Select
                        Case "µ"
                            'Mu lower greek case symbol
                            PageBytes(l_NumBytes) = 24
                            Exit Select
                        Case "Ø"
                            'Capital O with slash
                            PageBytes(l_NumBytes) = 238
                            Exit Select
                        Case "¡"
                            'inverted exclamation mark
                            PageBytes(l_NumBytes) = 233
                            Exit Select
                        Case "¢"
                            'Cent symbol
                            PageBytes(l_NumBytes) = 228
                            Exit Select
                        Case "À"
                            'Capital A with grave
                            PageBytes(l_NumBytes) = 252
                            Exit Select
                        Case "Á"
                            'Capital A with acute
                            PageBytes(l_NumBytes) = 251
                            Exit Select
                        Case "Â"
                            'Capital A with circumflex
                            PageBytes(l_NumBytes) = 143
                            Exit Select
                        Case "Ã"
                            'Capital A with tilde
                            PageBytes(l_NumBytes) = 234
                            Exit Select
                        Case "Ä"
                            'Capital A with diaeresis
                            PageBytes(l_NumBytes) = 142
                            Exit Select
                        Case "Å"
                            'Capital A with ring above 
                            PageBytes(l_NumBytes) = 253
                            Exit Select
                        Case "È"
                            'Capital E with grave
                            PageBytes(l_NumBytes) = 177
                            Exit Select
                        Case "É"
                            'Capital E with acute
                            PageBytes(l_NumBytes) = 144
                            Exit Select
                        Case "Ê"
                            'Capital E with circumflex
                            PageBytes(l_NumBytes) = 178
                            Exit Select
                        Case "Ë"
                            'Capital E with diaeresis
                            PageBytes(l_NumBytes) = 145
                            Exit Select
                        Case "Ï"
                            'Capital I with diaeresis
                            PageBytes(l_NumBytes) = 139
                            Exit Select
                        Case "Î"
                            'Capital I with circumflex
                            PageBytes(l_NumBytes) = 140
                            Exit Select
                        Case "Í"
                            'Capital I with acute
                            PageBytes(l_NumBytes) = 225
                            Exit Select
                        Case "Ì"
                            'Capital I with grave
                            PageBytes(l_NumBytes) = 141
                            Exit Select
                        Case "Ò"
                            'Capital O with grave
                            PageBytes(l_NumBytes) = 219
                            Exit Select
                        Case "Ó"
                            'Capital O with acute
                            PageBytes(l_NumBytes) = 220
                            Exit Select
                        Case "Ô"
                            'Capital O with circumflex
                            PageBytes(l_NumBytes) = 221
                            Exit Select
                        Case "Õ"
                            'Capital O with tilde
                            PageBytes(l_NumBytes) = 236
                            Exit Select
                        Case "Ö"
                            'Capital O with diaeresis
                            PageBytes(l_NumBytes) = 153
                            Exit Select
                        Case "Ù"
                            'Capital U with grave
                            PageBytes(l_NumBytes) = 151
                            Exit Select
                        Case "Ú"
                            'Capital U with acute
                            PageBytes(l_NumBytes) = 227
                            Exit Select
                        Case "Û"
                            'Capital U with circumflex
                            PageBytes(l_NumBytes) = 150
                            Exit Select
                        Case "Ü"
                            'Capital U with diaeresis
                            PageBytes(l_NumBytes) = 154
                            Exit Select
                        Case "Ý"
                            'Capital Y with acute
                            PageBytes(l_NumBytes) = 135
                            Exit Select
                        Case "Ÿ"
                            'Capital Y with diaeresis
                            PageBytes(l_NumBytes) = 152
                            Exit Select
                        Case "¿"
                            'inverted question mark
                            PageBytes(l_NumBytes) = 159
                            Exit Select
                        Case "Æ"
                            'capital ligature Ae 
                            PageBytes(l_NumBytes) = 146
                            Exit Select
                        Case "Œ"
                            'capital ligature OE
                            PageBytes(l_NumBytes) = 147
                            Exit Select
                        Case "Ñ"
                            'Capital Ntilde
                            PageBytes(l_NumBytes) = 156
                            Exit Select
                        Case "°"
                            'degree symbol
                            PageBytes(l_NumBytes) = 223
                            Exit Select
                        Case "™"
                            'Trademark
                            PageBytes(l_NumBytes) = 16
                            Exit Select
                        Case "¶"
                            'paragraph sign
                            PageBytes(l_NumBytes) = 19
                            Exit Select
                        Case "÷"
                            'division symbol
                            PageBytes(l_NumBytes) = 248
                            Exit Select
                        Case "‹"
                            'smaller than
                            PageBytes(l_NumBytes) = 14
                            Exit Select
                        Case "›"
                            'Larger than
                            PageBytes(l_NumBytes) = 15
                            Exit Select
                        ' « becomes two bytes, &HC2 then &HAB. ReDim Preserve with the old length
                        ' as the new upper bound adds one slot, and the extra step of l_NumBytes
                        ' places the following characters after both bytes. Example: "a«" becomes
                        ' &H61, &HC2, &HAB.
                        Case "«"
                            '<<
                            PageBytes(l_NumBytes) = 194
                            ReDim Preserve PageBytes(PageBytes.Length)
                            l_NumBytes = l_NumBytes + 1
                            PageBytes(l_NumBytes) = 171
                            Exit Select
                        ' Likewise written as &HC2 &HBB, which the pair test in GetTextFromBytes
                        ' reads back as ».
                        Case "»"
                            '>>
                            PageBytes(l_NumBytes) = 194
                            ReDim Preserve PageBytes(PageBytes.Length)
                            l_NumBytes = l_NumBytes + 1
                            PageBytes(l_NumBytes) = 187
                            Exit Select
                        ' Also catches code 127, which does not pass the test for the first
                        ' branch.
                        Case Else
                            PageBytes(l_NumBytes) = Asc("?")
                    End Select
                End If
                ' Advances once per character; the « and » cases have already advanced once more.
                l_NumBytes = l_NumBytes + 1
            Next
            ' The array's size equals the number of bytes written, so no unused slots are added.
            DisplayData.AddRange(PageBytes)
            ' Ends the page; CreateMessage splits pages on this byte.
            DisplayData.Add(NullByte)
        Next
        ' BinaryFormat appends one more zero after this data to close the record.
        Return DisplayData
    End Function
    ''' <summary>
    ''' The reader covers the display data plus the record's closing zero, with the type byte at
    ''' position 0.
    ''' </summary>
    Protected Overrides Function CreateMessage(ByVal l_DisplayDataReader As System.IO.BinaryReader) As Message
        Dim newMsg As New FlashMessage
        If l_DisplayDataReader.BaseStream.Length < MinDataLength Then
            Throw New BinaryFormatException("Not enough display data")
        End If

        l_DisplayDataReader.BaseStream.Position = MessageTypeIndex
        If l_DisplayDataReader.ReadByte() <> MessageType Then
            Throw New BinaryFormatException("Incorrect message type")
        End If
        l_DisplayDataReader.BaseStream.Position = FlashRateIndex
        ' Read back in tens, so a stored 25 gives 250.
        newMsg.FlashRate = l_DisplayDataReader.ReadByte * 10
        l_DisplayDataReader.BaseStream.Position = OnTimeIndex
        newMsg.TimeOnPercent = l_DisplayDataReader.ReadByte

        'Get the pages
        Dim PageDataArray As List(Of Byte()) = SplitDataOnNullByte(l_DisplayDataReader, PageStartIndex, l_DisplayDataReader.BaseStream.Length - 1)
        For Each PageData As Byte() In PageDataArray
            ' A page needs at least its flag byte and its zero. Two zeros in a row give a one-byte
            ' chunk, which fails here.
            If PageData.Length < MinPageLength Then
                Throw New BinaryFormatException("Flash page data is too short")
            End If
            Dim page As New FlashPage
            ' Font and justification are both read from the same flag byte.
            page.Font = GetFontFromByte(PageData(0))
            page.Justification = GetJustificationFromByte(PageData(0))
            ' Skips the flag byte and drops the terminator before decoding the rest. For example,
            ' bytes &H80, "H", "I", 0 give GetTextFromBytes(data, 1, 2) = "HI".
            page.Text = GetTextFromBytes(PageData, MinPageLength - 1, PageData.Length - MinPageLength)
            newMsg.PageList.Add(page)
        Next
        Return newMsg
    End Function
    ''' <summary>
    ''' Scans from StartIndex up to, but not including, EndIndex. At each zero it rereads the page
    ''' from its start, zero included, and continues past it, so bytes after the last zero in the
    ''' range are not returned. Example: &amp;H02 &amp;H19 &amp;H32 &amp;H85 &amp;H48 &amp;H49
    ''' &amp;H00 &amp;H00 with start 3 and end 7 gives one chunk, &amp;H85 &amp;H48 &amp;H49
    ''' &amp;H00.
    ''' </summary>
    Private Function SplitDataOnNullByte(ByVal l_Reader As BinaryReader, ByVal StartIndex As Integer, ByVal EndIndex As Integer) As List(Of Byte())
        Dim AllPagesData As New List(Of Byte())
        Dim ValueRead As Byte
        Dim Index As Integer
        Dim StartOfPage As Integer

        StartOfPage = StartIndex
        Index = StartIndex
        l_Reader.BaseStream.Position = StartIndex
        While Index < EndIndex
            ValueRead = l_Reader.ReadByte()
            If ValueRead = NullByte Then
                l_Reader.BaseStream.Position = StartOfPage
                ' The length Index - StartOfPage + 1 keeps the zero, which CreateMessage then
                ' leaves out of the text.
                AllPagesData.Add(l_Reader.ReadBytes(Index - StartOfPage + 1))
                StartOfPage = Index + 1
                ' ReadBytes has already left the stream at Index + 1; the assignment keeps the
                ' stream position and Index in step.
                l_Reader.BaseStream.Position = StartOfPage
            End If
            Index += 1
        End While
        Return AllPagesData
    End Function
End Class
End Namespace
