' Carries an exception, and optionally a message, to error event handlers. The one-argument
' constructor leaves Message as Nothing, and neither constructor checks the exception, so Cause
' may be Nothing.
Namespace Events
Public Class ErrorEventArgs
    Inherits EventArgs
#Region " Member Variables "
    Private m_Cause As Exception
    Private m_Message As String
#End Region

#Region " Constructors "
    Public Sub New(ByVal ex As Exception)
        m_Cause = ex
    End Sub
    Public Sub New(ByVal ex As Exception, ByVal msg As String)
        m_Cause = ex
        m_Message = msg
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property Cause() As Exception
        Get
            Return m_Cause
        End Get
    End Property
    Public ReadOnly Property Message() As String
        Get
            Return m_Message
        End Get
    End Property
#End Region

End Class
End Namespace
