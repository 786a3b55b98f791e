' Abstract base class that holds an optional array of disposables and the one Connection it
' belongs to. The Connection constructor assigns Conn, and Connection.Close calls CloseResources,
' so disposing these resources follows the connection's closing. Subclasses must supply Enabled
' and may override CloseResources.
Option Strict On

Public MustInherit Class ConnectionResourceMonitor
    Private m_Disposables As IDisposable() = Nothing
    Private m_Connection As Connection

    Public Sub New()

    End Sub

    Public Sub New(disposables As IDisposable())

        m_Disposables = disposables

    End Sub

    Public Property Conn() As Connection
        Get
            Return m_Connection
        End Get
        Set(value As Connection)
            ' Once a connection is assigned, any later assignment throws, even of the same
            ' instance. Assigning Nothing while unset is allowed and leaves the monitor
            ' unassigned.
            If Not (m_Connection Is Nothing) Then
                Throw New InvalidOperationException("Connection is already assigned")
            End If

            m_Connection = value
        End Set
    End Property

    ''' <summary>
    ''' This should indicates whether or not the monitor is still enabled
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Property Enabled() As Boolean

    Public Overridable Sub CloseResources()
        ' A monitor built with the parameterless constructor has no array, so this does nothing.
        If Not (m_Disposables Is Nothing) Then
            For Each d In m_Disposables
                d.Dispose()
            Next
        End If
    End Sub

End Class
