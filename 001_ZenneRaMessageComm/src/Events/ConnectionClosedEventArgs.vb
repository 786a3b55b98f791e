' Passes the Connection that closed to event handlers; the constructor stores it unchecked, so the
' Connection property may be Nothing.
Namespace Events
Public Class ConnectionClosedEventArgs
    Inherits EventArgs
#Region " Member Variables "
    Private m_Connection As Connection
#End Region

#Region " Constructors "
    Public Sub New(ByVal C As Connection)
        m_Connection = C
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property Connection() As Connection
        Get
            Return m_Connection
        End Get
    End Property
#End Region

End Class
End Namespace
