''' <summary>
''' Byte-backed codes for a command's outcome; Unspecified is 0, the default of an unset value.
''' </summary>
Public Module CommandResult
    Public Enum ResultEnum As Byte
        Unspecified
        InvalidTarget
        InvalidFleetPassword
        InvalidPayload
        TimedOut
        SendFailed
        InternalError
        IoError

        Success
    End Enum

End Module
