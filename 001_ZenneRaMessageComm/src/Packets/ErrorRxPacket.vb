Namespace Packets

''' <summary>
''' Packet received by the PC to indicate an error was encounted by the
''' connected hardware.
''' </summary>
Public Class ErrorRxPacket
    Inherits ReceivePacket

    ''' <summary>
    ''' The payload is exactly 3 bytes: the id of the packet that failed, its packet number, and the
    ''' error code.
    ''' </summary>
    Public Sub New(ByVal RxPacket As ReceivePacket)
        MyBase.New(RxPacket)

        ' Checking the length here lets the getters read fixed offsets 0 to 2 without running past
        ' the stream.
        If (Me.PayloadReader.BaseStream.Length <> ErrorRxPacket.PayloadLength) Then

            Throw New PacketParameterInvalidException( _
                String.Format("ErrorRxPacket: invalid payload length " & _
                              "of {0}", Me.PayloadReader.BaseStream.Length))

        End If

    End Sub

#Region " Public Properties "

    ''' <summary>
    ''' Returns True if this error packet matches the specified packet, false if not
    ''' </summary>
    ''' <param name="txPacket">TransmitPacket to compare to</param>
    ''' <returns>True if this error packet matches the specified packet, false if not</returns>
    Public Function MatchesForError(ByVal txPacket As TransmitPacket) As Boolean

        ' And evaluates both sides, and both the id and the number must match. Matching only the
        ' id could tie this error to any earlier packet of the same type.
        Return (Me.ErrorPacketId = txPacket.PacketId) And _
               (Me.ErrorPacketNumber = txPacket.PacketNumber)

    End Function

    ''' <summary>
    ''' Gets the id of the packet that this error was encountered for.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorPacketId() As Byte
        Get
            ' Every getter sets the shared reader's position first, so results do not depend on
            ' the order of calls. Concurrent getters on one instance share that one position.
            Me.PayloadReader.BaseStream.Position = 0
            Return Me.PayloadReader.ReadByte()
        End Get
    End Property

    Public ReadOnly Property ErrorPacketNumber() As Byte
        Get
            Me.PayloadReader.BaseStream.Position = 1
            Return Me.PayloadReader.ReadByte()
        End Get
    End Property

    Public ReadOnly Property ErrorCode() As Byte
        Get
            Me.PayloadReader.BaseStream.Position = 2
            Return Me.PayloadReader.ReadByte()
        End Get
    End Property

    Public ReadOnly Property ErrorCodeAsEnum() As CommandResult.ResultEnum
        Get
            ' Codes outside ResultEnum become Unspecified rather than an undefined enum value.
            If ([Enum].IsDefined(GetType(CommandResult.ResultEnum), Me.ErrorCode)) Then
                Return CType(Me.ErrorCode, CommandResult.ResultEnum)
            Else
                Return CommandResult.ResultEnum.Unspecified
            End If
        End Get

    End Property
#End Region

#Region " Overridden Public Methods "

    Public Overrides Function ToString() As String
        Return String.Format("ErrorRxPacket (AckID: 0x{0}, AckNum: {1}, Err: {2})", _
                             ErrorPacketId.ToString("X"), ErrorPacketNumber, ErrorCode)
    End Function

#End Region

#Region " Private Shared Members "

    Private Const PayloadLength As Integer = 3

#End Region

#Region " Public Shared Members "

    ''' <summary>
    ''' The same id as ErrorTxPacket: errors use one id in both directions.
    ''' </summary>
    Public Const [Id] As Byte = &HEE

#End Region

End Class
End Namespace
