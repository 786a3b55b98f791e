' Converts one message to and from its binary record. A record holds 21 header bytes: module id,
' one-based number, data length and two 8-byte time limits. These are followed by a 20-byte name,
' a zero byte, the type-specific display data and a closing zero. Subclasses write and read the
' display data through GetDisplayData and CreateMessage, while this base handles the shared header
' and supplies the flag and text helpers they use. Both constructors end by building Bytes with
' GetBytes, so after reading, Bytes is the re-encoded record rather than a slice of the input.
' LookupMessageType reads the type byte that opens the display data, so a caller can choose the
' subclass before constructing it.
Imports System.IO

Namespace Serialization.Binary
Friend MustInherit Class BinaryFormat
    Protected Const NullByte As Byte = &H0
    ''' <summary>
    ''' Written for both time limits when a message has no date restriction. GetMessage treats a
    ''' pair of zeros as no restriction, so a restriction whose two limits both convert to 0 also
    ''' reads back as none.
    ''' </summary>
    Protected Const EmptyDateRestrictionValue As ULong = 0
    'Offsets for the common message attributes
    Private Const ModuleIdIndex As Integer = &H0
    Private Const MessageNumberIndex As Integer = &H1
    Private Const MessageLengthIndex As Integer = &H3
    Private Const TimeRestrictStartIndex As Integer = &H5
    Private Const TimeRestrictEndIndex As Integer = &HD
    Private Const MessageNameIndex As Integer = &H15
    Private Const MessageNameLength As Integer = 20
    'Offsets for the display data in the message
    Private Const DisplayDataIndex As Integer = &H2A
    ''' <summary>
    ''' Display data begins at 42 = 21 + 20 + 1, and its first byte is the type code, so these two
    ''' offsets are the same.
    ''' </summary>
    Private Const MessageTypeIndex As Integer = &H2A
    'Sizes
    Private Const MinMessageLength As Integer = &H2A
    'Justification/Font Bits
    Private Const FontBoldBit As Integer = 1
    Private Const FontMirrorBit As Integer = 2
    Private Const FontLeftJustifyBit As Integer = 0
    Private Const FontCenterJustifyBit As Integer = 4
    Private Const FontRightJustifyBit As Integer = 8
    ''' <summary>
    ''' Every flag byte built here starts from this bit, so a page's flag byte is never 0, even for
    ''' a plain, left-justified page, and FlashBinaryFormat cannot mistake it for a page terminator.
    ''' Left adds no bit of its own, which makes it the reading default.
    ''' </summary>
    Private Const FontIndicatorBit As Integer = &H80
    ''' <summary>
    ''' The characters that the subclasses write as the display unit's own codes, and those codes in
    ''' the same order, for reading the text back.
    ''' </summary>
    Private Const SpecialCharacters As String = "¯±ÐÞ¦½¼×€ƑÇŠŽ†‡£¥§µØ¡¢ÀÁÂÃÄÅÈÉÊËÏÎÍÌÒÓÔÕÖÙÚÛÜÝŸ¿ÆŒÑ°™¶÷‹›ΣΨΩΠ"
    ''' <summary>
    ''' Must keep exactly the length and order of SpecialCharacters: GetTextFromBytes takes the
    ''' index found in this array and picks the character at that same index in the string.
    ''' </summary>
    Private Shared ReadOnly SpecialCodes() As Byte = {&HFF, &HA2, &HA6, &HAF, &HB8, &HF5, &HF6, &HF7, &H14, &HE8, _
        &H80, &HA3, &HA1, &H11, &HB7, &HE5, &HE6, &H12, &H18, &HEE, &HE9, &HE4, &HFC, &HFB, &H8F, &HEA, &H8E, _
        &HFD, &HB1, &H90, &HB2, &H91, &H8B, &H8C, &HE1, &H8D, &HDB, &HDC, &HDD, &HEC, &H99, &H97, &HE3, &H96, _
        &H9A, &H87, &H98, &H9F, &H92, &H93, &H9C, &HDF, &H10, &H13, &HF8, &HE, &HF, &H1A, &H1D, &H1E, &H19}
    ''' <summary>
    ''' One byte per character, so a name of at most 20 characters fills the 20-byte field exactly.
    ''' A character outside ISO-8859-1 is written as "?".
    ''' </summary>
    Private Shared ReadOnly NameEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
    'Fields
    Private m_Message As Message
    ''' <summary>
    ''' Built once in the constructor. Later changes to the object returned by Message are not
    ''' reflected here.
    ''' </summary>
    Private m_BinaryFormat As List(Of Byte)

    'Properties
    Public ReadOnly Property Message() As Message
        Get
            Return m_Message
        End Get
    End Property
    ''' <summary>
    ''' Callers use Count as the record's length, and BinarySerialization steps from one record to
    ''' the next by it. Re-encoding a record that was read must therefore give as many bytes as the
    ''' record had.
    ''' </summary>
    Public ReadOnly Property Bytes() As List(Of Byte)
        Get
            Return m_BinaryFormat
        End Get
    End Property

    'Methods
    Public Shared Function LookupMessageType(ByVal l_Reader As BinaryReader) As Integer
        ' Positions the reader at 42 on its whole stream, so the record must begin at stream
        ' position 0.
        If l_Reader.BaseStream.Length < MinMessageLength Then
            Throw New Serialization.Binary.BinaryFormatException("Not enough bytes")
        Else
            l_Reader.BaseStream.Position = MessageTypeIndex
            Return l_Reader.ReadByte()
        End If
    End Function
    Public Shared Function LookupMessageType(ByVal l_Bytes() As Byte, ByVal l_StartIndex As Integer) As Integer
        ' Example: a record starting at index 71 has its type byte at 113. The check only ensures
        ' that this one byte exists, not the rest of the record.
        Dim Index As Integer = l_StartIndex + MessageTypeIndex
        If Index >= l_Bytes.Length Then
            Throw New Serialization.Binary.BinaryFormatException("Not enough bytes")
        Else
            Return l_Bytes(Index)
        End If
    End Function
    Public Sub New(ByVal l_Message As Message)
        If l_Message Is Nothing Then
            Throw New ArgumentNullException("l_Message")
        Else
            m_Message = l_Message.DeepClone()
            ' m_Message must be set before this call, because the subclass's GetDisplayData reads
            ' it through Message.
            m_BinaryFormat = GetBytes(m_Message)
        End If
    End Sub
    Public Sub New(ByVal l_Bytes() As Byte, ByVal l_StartIndex As Integer)
        If l_Bytes Is Nothing Then
            Throw New ArgumentNullException("l_Bytes")
        Else
            ' Parses the record and then re-encodes the result. For example, an undefined module
            ' id is read as Both and then written as Both.
            m_Message = GetMessage(l_Bytes, l_StartIndex)
            m_BinaryFormat = GetBytes(m_Message)
        End If
    End Sub
    ''' <summary>
    ''' Both overrides are called from within the base constructor, before a subclass constructor
    ''' body runs, so they may rely only on Message and constants.
    ''' </summary>
    Protected MustOverride Function GetDisplayData() As List(Of Byte)
    Protected MustOverride Function CreateMessage(ByVal l_DisplayDataReader As BinaryReader) As Message
    ''' <summary>
    ''' Example: bold and mirrored gives &amp;H80 Or 1 Or 2 = &amp;H83.
    ''' </summary>
    Protected Function GetFontFlags(ByRef Font As FontStyle) As Byte
        Dim Flags As Byte = FontIndicatorBit
        If Font.IsBold Then Flags = Flags Or FontBoldBit
        If Font.IsMirrored Then Flags = Flags Or FontMirrorBit
        Return Flags
    End Function
    ''' <summary>
    ''' Example: Center gives &amp;H84, and Or with a bold font's flags makes &amp;H85. A value not
    ''' listed gives &amp;H80 alone, which reads back as Left.
    ''' </summary>
    Protected Function GetJustificationFlags(ByRef Justification As MessagePage.JustificationEnum) As Byte
        Dim Flags As Byte = FontIndicatorBit
        Select Case Justification
            Case MessagePage.JustificationEnum.Center
                Flags = Flags Or FontCenterJustifyBit
            Case MessagePage.JustificationEnum.Left
                Flags = Flags Or FontLeftJustifyBit
            Case MessagePage.JustificationEnum.Right
                Flags = Flags Or FontRightJustifyBit
        End Select
        Return Flags
    End Function
    Protected Function GetFontFromByte(ByRef RawByte As Byte) As FontStyle
        Dim Font As New FontStyle
        ' Only bits 1 and 2 are tested, so the justification bits sharing the byte do not affect
        ' the font.
        Font.IsBold = (RawByte And FontBoldBit) <> 0
        Font.IsMirrored = (RawByte And FontMirrorBit) <> 0
        Return Font
    End Function
    Protected Function GetJustificationFromByte(ByRef RawByte As Byte) As MessagePage.JustificationEnum
        ' Right is tested first, so a byte with both &H4 and &H8 set reads as Right. With neither
        ' set, including &H80 alone, the result is Left.
        If (RawByte And FontRightJustifyBit) <> 0 Then
            Return MessagePage.JustificationEnum.Right
        ElseIf (RawByte And FontCenterJustifyBit) <> 0 Then
            Return MessagePage.JustificationEnum.Center
        Else
            Return MessagePage.JustificationEnum.Left
        End If
    End Function
    ''' <summary>
    ''' Reads text as the subclasses write it: a code of SpecialCodes gives its character, the pairs
    ''' &amp;HC2 &amp;HAB and &amp;HC2 &amp;HBB give « and », and any other byte the character of that value.
    ''' </summary>
    Protected Shared Function GetTextFromBytes(ByVal l_Bytes() As Byte, ByVal l_Index As Integer, ByVal l_Count As Integer) As String
        Dim l_Text As New System.Text.StringBuilder
        Dim l_End As Integer = l_Index + l_Count
        ' Decodes the l_Count bytes starting at l_Index. The caller must keep that range inside
        ' l_Bytes.
        While l_Index < l_End
            Dim l_Code As Integer = Array.IndexOf(SpecialCodes, l_Bytes(l_Index))
            ' The pair test runs before the table lookup and needs its second byte inside the
            ' range, so a lone &HC2 at the end gives Â. Example: &H48 &HC2 &HAB decodes to "H«",
            ' with the pair consumed as one character.
            If l_Bytes(l_Index) = &HC2 AndAlso l_Index + 1 < l_End AndAlso _
             (l_Bytes(l_Index + 1) = &HAB OrElse l_Bytes(l_Index + 1) = &HBB) Then
                l_Index += 1
                l_Text.Append(ChrW(l_Bytes(l_Index)))
            ElseIf l_Code >= 0 Then
                l_Text.Append(SpecialCharacters(l_Code))
            Else
                ' A byte that is not in the table gives the Unicode character of the same number,
                ' for example &H41 gives "A".
                l_Text.Append(ChrW(l_Bytes(l_Index)))
            End If
            l_Index += 1
        End While
        Return l_Text.ToString()
    End Function
    ''' <summary>
    ''' Reads the header at fixed offsets through a reader whose position 0 is l_StartIndex, hands
    ''' the display data to the subclass's CreateMessage, then fills the shared fields on the
    ''' result.
    ''' </summary>
    Private Function GetMessage(ByVal l_Bytes() As Byte, ByVal l_StartIndex As Integer) As Message
        If l_Bytes.Length - l_StartIndex < MinMessageLength Then
            Throw New Serialization.Binary.BinaryFormatException("Not enough bytes")
        End If

        Dim l_Reader As BinaryReader = Nothing
        Try
            l_Reader = New BinaryReader(New MemoryStream(l_Bytes, l_StartIndex, l_Bytes.Length - l_StartIndex))

            Dim ModuleId As Message.ModuleIdEnum
            Dim DisplayDataLength As Integer
            Dim MessageNumber As Integer
            Dim TimeRestrictStart As ULong
            Dim TimeRestrictEnd As ULong
            Dim MessageName As String

            'Grab common fields
            l_Reader.BaseStream.Position = ModuleIdIndex
            Dim RawModuleId As Byte = l_Reader.ReadByte
            ' An undefined module id falls back to Both instead of failing.
            ModuleId = Message.ModuleIdEnum.Both
            If System.Enum.IsDefined(GetType(Message.ModuleIdEnum), RawModuleId) Then
                ModuleId = RawModuleId
            End If

            'Lookup Message Length
            l_Reader.BaseStream.Position = MessageLengthIndex
            DisplayDataLength = l_Reader.ReadUInt16()
            ' The stored length covers the name, its zero, the display data and the closing zero,
            ' so subtracting 21 leaves the display data plus that closing zero. Example: a stored
            ' 32 gives 11, which covers 10 data bytes and the terminator.
            DisplayDataLength = DisplayDataLength - MessageNameLength - 1

            'Lookup the message number
            l_Reader.BaseStream.Position = MessageNumberIndex
            ' The number is stored one-based. Values 1 to 512 are accepted and become Number 0 to
            ' 511 below.
            MessageNumber = l_Reader.ReadUInt16()
            If MessageNumber < 1 Or MessageNumber > MessageSet.MaxMessageNumber + 1 Then
                Throw New BinaryFormatException(String.Format("Invalid message number of {0}", MessageNumber))
            End If

            'Lookup rest of common message fields
            l_Reader.BaseStream.Position = TimeRestrictStartIndex
            TimeRestrictStart = l_Reader.ReadUInt64
            l_Reader.BaseStream.Position = TimeRestrictEndIndex
            TimeRestrictEnd = l_Reader.ReadUInt64
            l_Reader.BaseStream.Position = MessageNameIndex
            MessageName = NameEncoding.GetString(l_Reader.ReadBytes(MessageNameLength))
            ' Removes the padding added by GetBytes; a name that really ended in spaces loses them
            ' too.
            MessageName = MessageName.TrimEnd(" "c)

            'Get the display data
            Dim DisplayDataStartIndex As Integer = l_StartIndex + DisplayDataIndex
            ' Rejects a stored length below 21 and display data that would run past the array.
            If DisplayDataLength < 0 OrElse DisplayDataStartIndex + DisplayDataLength > l_Bytes.Length Then
                Throw New BinaryFormatException("Invalid display data length")
            End If
            Dim DisplayReader As New IO.BinaryReader(New IO.MemoryStream(l_Bytes, DisplayDataStartIndex, DisplayDataLength))
            Dim NewMessage As Message = CreateMessage(DisplayReader)

            NewMessage.Number = MessageNumber - 1
            NewMessage.Name = MessageName
            NewMessage.ModuleId = ModuleId
            ' Only both zero means no restriction. A single zero limit still builds a restriction
            ' that uses the epoch.
            If TimeRestrictStart = 0 And TimeRestrictEnd = 0 Then
                'no restrictions
                NewMessage.DateRestriction = Nothing
            Else
                NewMessage.DateRestriction = New DateRestriction(BinarySerialization.UnixTimeToDateTime(TimeRestrictStart), _
                                                           BinarySerialization.UnixTimeToDateTime(TimeRestrictEnd))
            End If
            Return NewMessage

        Finally
            ' Closing the reader also closes its MemoryStream over l_Bytes.
            If Not l_Reader Is Nothing Then l_Reader.Close()
        End Try
    End Function
    ''' <summary>
    ''' Appends fields in record order with two placeholder bytes for the length. The length is
    ''' known only once the display data is built, and it is patched in at the end.
    ''' </summary>
    Private Function GetBytes(ByVal l_Message As Message) As List(Of Byte)
        Dim ByteList As New List(Of Byte)
        Dim MessageDataList As List(Of Byte) = Nothing
        Dim MessageDataLength As Integer = 0
        Dim TimeStart, TimeEnd As ULong
        Dim NameString As String
        'Setup the time restriction
        If l_Message.DateRestriction Is Nothing Then
            TimeStart = EmptyDateRestrictionValue
            TimeEnd = EmptyDateRestrictionValue
        Else
            TimeStart = BinarySerialization.DateTimeToUnixTime(l_Message.DateRestriction.StartDate)
            TimeEnd = BinarySerialization.DateTimeToUnixTime(l_Message.DateRestriction.EndDate)
        End If
        'Module Id(1 byte)
        ByteList.Add(l_Message.ModuleId)
        'Message Number (2 bytes)
        ByteList.AddRange(System.BitConverter.GetBytes(CType(l_Message.Number + 1, UInt16)))
        'Message Length (2 bytes)
        ByteList.Add(NullByte)
        ByteList.Add(NullByte)
        'Time Restriction (16 bytes)
        ByteList.AddRange(System.BitConverter.GetBytes(TimeStart))
        ByteList.AddRange(System.BitConverter.GetBytes(TimeEnd))
        'Message Name(20 bytes)
        NameString = l_Message.Name
        ' PadRight pads to 20 characters and never truncates. A name has at most 20 characters,
        ' each written as one byte, so the name takes exactly 20 bytes.
        NameString = NameString.PadRight(MessageNameLength)
        Dim NameBytes() As Byte = NameEncoding.GetBytes(NameString)
        ByteList.AddRange(NameBytes)
        ' The length counts everything from the name onward: 20 name bytes, one zero, the display
        ' data and one closing zero.
        MessageDataLength += NameBytes.Count
        ByteList.Add(NullByte)
        MessageDataLength += 1
        'Display Data
        MessageDataList = GetDisplayData()
        ByteList.AddRange(MessageDataList)
        MessageDataLength += MessageDataList.Count
        'One byte to mark end of display data
        ByteList.Add(NullByte)
        MessageDataLength += 1

        'Add in the message length
        ByteList.Item(MessageLengthIndex) = MessageDataLength And &HFF
        ByteList.Item(MessageLengthIndex + 1) = MessageDataLength >> 8

        'Return the message
        Return ByteList
    End Function
End Class
' Class BinaryFormatException
'
' Thrown for any errors when loading a file.
Public Class BinaryFormatException
    Inherits System.Exception

    Public Sub New(ByVal l_Message As String)
        MyBase.New(l_Message)
    End Sub
    ''' <summary>
    ''' DeserializeSetHeader uses this overload to wrap a range error, keeping it as the inner
    ''' exception.
    ''' </summary>
    Public Sub New(ByVal l_Message As String, ByVal l_InnerException As Exception)
        MyBase.New(l_Message, l_InnerException)
    End Sub
End Class
End Namespace
