Imports System.IO
Imports ZenneRa.Messages.Serialization.Binary

''' <summary>
''' Packet that is sent by the connected hardware to indicate the target 
''' connected.
''' </summary>
Public Class TargetInfoRxPacket
    Inherits Packets.ReceivePacket

    Public Sub New(ByVal rxPacket As MessageComm.Packets.ReceivePacket)
        MyBase.New(rxPacket)

        ' Fixed 77-byte layout: id 0-3, name 4-24, set flag 25, set name 26-46, set date 47-54,
        ' control head version 55-65, sign version 66-76.
        If (Me.PayloadReader.BaseStream.Length <> TargetInfoRxPacket.PayloadLength) Then
            Throw New PacketParameterInvalidException( _
                String.Format("TargetInfoRxPacket: invalid payload length of {0}", _
                Me.PayloadReader.BaseStream.Length))

        Else

            ' Any failure while decoding is rethrown as PacketParameterInvalidException, so
            ' callers only handle one exception type.
            Try
                Me.m_Target = Me.ParseTargetFromPayload()
            Catch ex As Exception
                Throw New PacketParameterInvalidException( _
                          String.Format("TargetInfoRxPacket: {0}",
                                        ex.Message))
            End Try

        End If

    End Sub

#Region " Public Properties "

    Public ReadOnly Property Target() As ConnectionTarget
        Get
            Return Me.m_Target
        End Get
    End Property

#End Region

#Region " Private Methods "
    Private Function ParseTargetFromPayload() As ConnectionTarget

        ' Every field seeks to an absolute offset, so no read depends on where the previous one
        ' stopped.
        Dim r As BinaryReader = Me.PayloadReader

        ' Read the complete ID
        r.BaseStream.Position = IdIndex
        Dim targetId As New ConnectionTarget.TargetId(r.ReadBytes(ConnectionTarget.TargetId.ValidLength))

        ' Lead the name
        r.BaseStream.Position = NameIndex
        Dim name As String = Text.Encoding.ASCII.GetString(r.ReadBytes(SetLoadedIndex - NameIndex))
        ' Null padding becomes spaces rather than being trimmed, so short names come back with
        ' trailing spaces.
        name = name.Replace(Chr(0), " "c)

        ' Read the set loaded bool
        r.BaseStream.Position = SetLoadedIndex
        Dim setDate As DateTime = Nothing
        ' Any nonzero byte counts as true. When it is zero, the set name and date bytes are
        ' ignored.
        Dim isSetLoaded As Boolean = (r.ReadByte() > 0)

        ' See if we have a set
        Dim setName As String = String.Empty

        If isSetLoaded Then
            r.BaseStream.Position = SetNameIndex
            setName = Text.Encoding.ASCII.GetString(r.ReadBytes(21))
            setName = setName.Replace(Chr(0), " "c)
        End If

        If isSetLoaded Then
            ' Read the target's datetime
            r.BaseStream.Position = SetDateIndex
            ' The date is an 8-byte unsigned Unix time, read in the machine's byte order.
            Dim unixDate As ULong = BitConverter.ToUInt64(r.ReadBytes(8), 0)
            setDate = BinarySerialization.UnixTimeToDateTime(unixDate)
        End If

        ' Lead the control head's version int
        r.BaseStream.Position = ControlHeadVersionIndex
        Dim controlHeadVersion As String = Text.Encoding.ASCII.GetString(r.ReadBytes(11))
        controlHeadVersion = controlHeadVersion.Replace(Chr(0), " "c)

        ' Lead the sign version int
        r.BaseStream.Position = SignVersionIndex
        Dim signVersion As String = Text.Encoding.ASCII.GetString(r.ReadBytes(11))
        signVersion = signVersion.Replace(Chr(0), " "c)

        ' Without a loaded set, the constructor that takes no set name or date is used.
        If isSetLoaded Then
            Return New ConnectionTarget(targetId, name, setName, _
                                        setDate, controlHeadVersion, signVersion)
        Else
            Return New ConnectionTarget(targetId, name, controlHeadVersion, signVersion)
        End If

    End Function

#End Region

#Region " Class Members "

    Private m_Target As ConnectionTarget

#End Region

#Region " Public Shared Members "

    Public Const [Id] As Byte = &HA

#End Region

#Region " Private Shared Members "

    ''' <summary>
    ''' Must equal where the last field ends: 66 + 11 = 77.
    ''' </summary>
    Private Const PayloadLength As Integer = 77

    Private Const VersionLength As Integer = 10

    Private Const IdIndex As Integer = 0
    Private Const NameIndex As Integer = 4
    Private Const SetLoadedIndex As Integer = 25
    Private Const SetNameIndex As Integer = 26
    Private Const SetDateIndex As Integer = 47
    Private Const ControlHeadVersionIndex As Integer = 55
    Private Const SignVersionIndex As Integer = 66

#End Region

End Class
