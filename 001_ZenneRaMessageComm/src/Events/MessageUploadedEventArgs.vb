Namespace Events
''' <summary>
''' Carries upload progress for one message to one target; all values are fixed in the constructor
''' and exposed only through read-only properties.
''' </summary>
Public Class MessageUploadedEventArgs
    Inherits EventArgs
#Region " Member Variables "
    Private m_PercentComplete As Decimal
    Private m_Message As Messages.Message
    Private m_Target As ConnectionTarget
    ''' <summary>
    ''' Set by the caller independently of the percentage, so a fraction of 1 with this flag False
    ''' is possible.
    ''' </summary>
    Private m_IsComplete As Boolean
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Both target and message are required; percentComplete is a fraction where 1 is the maximum.
    ''' </summary>
    Public Sub New(ByVal percentComplete As Decimal, ByVal message As Messages.Message, ByVal target As ConnectionTarget, ByVal isComplete As Boolean)
        ' Either missing argument throws before any field is assigned.
        If target Is Nothing Or message Is Nothing Then Throw New ArgumentNullException()
        ' Values above 1 are clamped, so 1.25 becomes 1; values below 0 pass through unchanged.
        If percentComplete > 1 Then
            percentComplete = 1D
        End If

        m_PercentComplete = percentComplete
        m_Message = message
        m_Target = target
        m_IsComplete = isComplete
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Returns the stored fraction unscaled, so 40 percent reads as 0.4, never above 1, though
    ''' possibly negative.
    ''' </summary>
    Public ReadOnly Property PercentageComplete() As Decimal
        Get
            Return m_PercentComplete
        End Get
    End Property
    Public ReadOnly Property MessageUploaded() As Messages.Message
        Get
            Return m_Message
        End Get
    End Property
    Public ReadOnly Property Target() As ConnectionTarget
        Get
            Return m_Target
        End Get
    End Property
    Public ReadOnly Property IsUploadComplete() As Boolean
        Get
            Return m_IsComplete
        End Get
    End Property
#End Region

End Class
End Namespace
