' Carries the CommandResult.ResultEnum code of a failed command to event handlers; the code is set
' at construction and exposed read-only as ErrorCode.
Namespace Events
Public Class CommandFailureEventArgs
    Inherits EventArgs
#Region " Member Variables "
    Private m_Error As CommandResult.ResultEnum
#End Region

#Region " Constructors "
    Public Sub New(ByVal err As CommandResult.ResultEnum)
        m_Error = err
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property ErrorCode() As CommandResult.ResultEnum
        Get
            Return m_Error
        End Get
    End Property
#End Region

End Class
End Namespace
