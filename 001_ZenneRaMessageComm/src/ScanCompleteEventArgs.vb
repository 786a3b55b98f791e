''' <summary>
''' Carries the outcome of a target scan, such as success, timeout or a send error code, to
''' ScanComplete handlers.
''' </summary>
Public Class ScanCompleteEventArgs
    Inherits EventArgs
    Public m_Result As CommandResult.ResultEnum
    Public Sub New(ByVal result As CommandResult.ResultEnum)
        m_Result = result
    End Sub
    Public ReadOnly Property Result() As CommandResult.ResultEnum
        Get
            Return m_Result
        End Get
    End Property
End Class
