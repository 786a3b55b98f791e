' Entry points that turn messages and message sets into bytes and back. A set is a 71-byte header
' followed by message records laid end to end. The BinaryFormat subclass matching each record's
' type writes or parses it; it is chosen by the message's Type when writing and by the type byte
' at record offset 42 when reading. Reading a set walks the records, advancing by each record's
' re-encoded length until the array ends. Times are stored as whole seconds since 1970-01-01
' through DateTimeToUnixTime and UnixTimeToDateTime, which the formats also use.
Imports System
Imports System.Math
Imports System.Text
Imports System.BitConverter


Namespace Serialization.Binary
Public Class BinarySerialization
    'Constants
    Public Const FileExtension As String = ".bin"
    Private Const NullByte As Byte = &H0
    'Message Set Header Indexes
    Private Const SetNameIndex As Integer = &H0
    Private Const SetTimeIndex As Integer = &H15
    Private Const SetPasswordIndex As Integer = &H1D
    Private Const FleetPasswordIndex As Integer = &H32
    Private Const SetHeaderLength As Integer = &H47
    'Fields
    Private Shared Epoch As DateTime
    ''' <summary>
    ''' The type byte that each BinaryFormat writes first in its record.
    ''' </summary>
    Private Enum FormatNumberEnum As Byte
        ''' <summary>
        ''' CreateMessage compares a record's type byte against these values; Flash, for example, is
        ''' 2.
        ''' </summary>
        Steady = SteadyBinaryFormat.MessageType
        Scroll = ScrollBinaryFormat.MessageType
        Flash = FlashBinaryFormat.MessageType
        Advanced = AdvancedBinaryFormat.MessageType
    End Enum

    'Methods
    Public Shared Function Serialize(ByVal l_Message As Message) As List(Of Byte)
        If l_Message Is Nothing Then
            Throw New ArgumentNullException("l_Message")
        End If

        Dim BinaryFormat As BinaryFormat = Nothing
        ' The cast must match Type. A message whose Type is none of these four gives Nothing.
        Select Case l_Message.Type
            Case Message.TypeEnum.Steady
                BinaryFormat = New SteadyBinaryFormat(CType(l_Message, SteadyMessage))
            Case Message.TypeEnum.Scroll
                BinaryFormat = New ScrollBinaryFormat(CType(l_Message, ScrollMessage))
            Case Message.TypeEnum.Flash
                BinaryFormat = New FlashBinaryFormat(CType(l_Message, FlashMessage))
            Case Message.TypeEnum.Advanced
                BinaryFormat = New AdvancedBinaryFormat(CType(l_Message, AdvancedMessage))
        End Select
        If Not BinaryFormat Is Nothing Then
            Return BinaryFormat.Bytes
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function Serialize(ByVal msgSet As MessageSet) As List(Of Byte)
        If msgSet Is Nothing Then
            Throw New ArgumentNullException("msgSet")
        End If

        ' Writes the header first, then each message's record in the order the set enumerates
        ' them, with no separator or count; DeserializeSet finds the record boundaries from the
        ' record lengths.
        Dim result As List(Of Byte) = SerializeHeader(msgSet)
        For Each msg As Message In msgSet
            result.AddRange(Serialize(msg))
        Next
        Return result
    End Function
    Public Shared Function SerializeHeader(ByVal msgSet As MessageSet) As List(Of Byte)
        If msgSet Is Nothing Then
            Throw New ArgumentNullException("msgSet")
        End If

        Dim bytes As New List(Of Byte)
        Dim s As String

        'Set Name
        s = msgSet.Name.PadRight(20, " "c)
        bytes.AddRange(System.Text.Encoding.ASCII.GetBytes(s))
        bytes.Add(NullByte)

        'Set Time
        bytes.AddRange(System.BitConverter.GetBytes(DateTimeToUnixTime(msgSet.Time)))

        'Set Password
        s = msgSet.Password.PadRight(20, ControlChars.NullChar)
        bytes.AddRange(System.Text.Encoding.ASCII.GetBytes(s))
        bytes.Add(NullByte)

        'Fleet Password
        s = msgSet.FleetPassword.Password.PadRight(20, ControlChars.NullChar)
        bytes.AddRange(System.Text.Encoding.ASCII.GetBytes(s))
        bytes.Add(NullByte)
        Return bytes
    End Function
    Public Shared Function DeserializeMessage(ByVal l_Bytes() As Byte) As Message
        If l_Bytes Is Nothing Then
            Throw New ArgumentNullException("l_Bytes")
        End If

        Dim StartIndex As Integer = 0
        Dim BytesRead As Integer = 0
        ' The record's byte count is computed but not returned here.
        Return CreateMessage(l_Bytes, StartIndex, BytesRead)
    End Function
    Public Shared Function DeserializeMessage(ByVal l_Bytes() As Byte, ByVal l_StartIndex As Integer, ByRef l_LengthInBytes As Integer) As Message
        If l_Bytes Is Nothing Then
            Throw New ArgumentNullException("l_Bytes")
        End If

        ' A start equal to the length passes this check and then fails in LookupMessageType with
        ' BinaryFormatException.
        If l_StartIndex < 0 Or l_StartIndex > l_Bytes.Length Then
            Throw New ArgumentOutOfRangeException("l_StartIndex")
        End If

        Return CreateMessage(l_Bytes, l_StartIndex, l_LengthInBytes)
    End Function
    Public Shared Function DeserializeSetHeader(ByVal l_bytes() As Byte) As MessageSet
        If l_bytes Is Nothing Then
            Throw New ArgumentNullException("l_Bytes")
        End If

        ' Only the length is checked, since every header field sits at a fixed offset within the
        ' first 71 bytes.
        If l_bytes.Length < SetHeaderLength Then
            Throw New BinaryFormatException("Not enough bytes for a message set")
        End If

        Dim result As New MessageSet
        Dim l_Index As Integer = 0
        Dim l_SetName, l_SetPassword, l_FPassword As String
        Dim l_SetTime As ULong
        Dim l_ASCII As Text.Encoding = Text.Encoding.ASCII

        Try
            l_Index = SetNameIndex
            l_SetName = l_ASCII.GetString(l_bytes, l_Index, 20)
            result.Name = l_SetName.TrimEnd(" "c)
            l_Index = SetTimeIndex
            l_SetTime = BitConverter.ToUInt64(l_bytes, l_Index)
            result.Time = UnixTimeToDateTime(l_SetTime)
            l_Index = SetPasswordIndex
            l_SetPassword = l_ASCII.GetString(l_bytes, l_Index, 20)
            result.Password = l_SetPassword.TrimEnd(ControlChars.NullChar)
            l_Index = FleetPasswordIndex
            l_FPassword = l_ASCII.GetString(l_bytes, l_Index, 20)
            result.FleetPassword = New FleetPassword(l_FPassword.TrimEnd(ControlChars.NullChar))
        Catch ex As ArgumentOutOfRangeException
            Throw New BinaryFormatException(ex.Message, ex)
        End Try

        Return result
    End Function
    Public Shared Function DeserializeSet(ByVal l_Bytes() As Byte) As MessageSet
        If l_Bytes Is Nothing Then
            Throw New ArgumentNullException("l_Bytes")
        End If

        Dim StartIndex As Integer = 0
        Dim LengthInBytes As Integer = 0

        Dim result As MessageSet = DeserializeSetHeader(l_Bytes)
        Dim msg As Message

        StartIndex = SetHeaderLength
        ' The loop ends only when StartIndex reaches the array's end, so any trailing bytes are
        ' parsed as one more record.
        While (StartIndex < l_Bytes.Length)
            msg = DeserializeMessage(l_Bytes, StartIndex, LengthInBytes)
            result.Add(msg)
            StartIndex += LengthInBytes
        End While

        Return result
    End Function
    Public Shared Function DateTimeToUnixTime(ByVal time As DateTime) As ULong
        Try
            ' Rounds to whole seconds; for example, 1970-01-02 00:00:00 gives 86400. A time before
            ' the epoch gives a negative value whose conversion to ULong fails, and the catch
            ' returns 0. No time zone conversion is made.
            Return (CType(Round((time - BinarySerialization.Epoch).TotalSeconds), ULong))
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Shared Function UnixTimeToDateTime(ByVal unixSeconds As ULong) As DateTime
        Try
            ' A value too large for DateTime makes AddSeconds throw, and the epoch is returned
            ' instead.
            Return Epoch.AddSeconds(unixSeconds)
        Catch ex As Exception
            Return Epoch
        End Try
    End Function
    Private Shared Function CreateMessage(ByVal l_Bytes() As Byte, ByVal l_StartIndex As Integer, ByRef l_LengthInBytes As Integer) As Message
        'Create the type specific binary format
        Dim msgType As Integer = BinaryFormat.LookupMessageType(l_Bytes, l_StartIndex)
        Dim MsgFormat As BinaryFormat = Nothing
        Select Case msgType
            Case FormatNumberEnum.Steady
                MsgFormat = New SteadyBinaryFormat(l_Bytes, l_StartIndex)
            Case FormatNumberEnum.Scroll
                MsgFormat = New ScrollBinaryFormat(l_Bytes, l_StartIndex)
            Case FormatNumberEnum.Flash
                MsgFormat = New FlashBinaryFormat(l_Bytes, l_StartIndex)
            Case FormatNumberEnum.Advanced
                MsgFormat = New AdvancedBinaryFormat(l_Bytes, l_StartIndex)
            Case Else
                Throw New BinaryFormatException("Invalid message type")
        End Select
        l_LengthInBytes = MsgFormat.Bytes.Count
        Return MsgFormat.Message
    End Function

    'Constructors
    Shared Sub New()
        Epoch = New DateTime(1970, 1, 1)
    End Sub
End Class
End Namespace
