Option Strict On

''' <summary>
''' Allows one to setup a date restriction for one or more messages
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class DateRestriction


    ''' <summary>
    ''' Start date of this restriction
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Start As Date

    ''' <summary>
    ''' End date of this restriction
    ''' </summary>
    ''' <remarks></remarks>
    Private m_End As Date

    ''' <summary>
    ''' Constructor which sets the restriction values.  The end date must occur after
    ''' the start date
    ''' </summary>
    ''' <param name="startDate">Start date of this restriction</param>
    ''' <param name="endDate">End date of this restriction</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal startDate As Date, _
                              ByVal endDate As Date)

        ' Start must be strictly earlier than end, so equal values throw. The comparison uses the
        ' full date and time, so two different times on the same day are accepted.
        If (startDate >= endDate) Then

            Throw New ArgumentException("Start date must be later than end date")

        End If

        ' There are no setters, so the range cannot change after construction. Cloned messages
        ' that share this instance see the same dates.
        m_Start = startDate
        m_End = endDate


    End Sub

    ''' <summary>
    ''' Gets the start date for this restriction
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property StartDate() As Date

        Get

            Return m_Start

        End Get

    End Property


    ''' <summary>
    ''' Gets the end date of this restriction
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property EndDate() As Date

        Get

            Return m_End

        End Get

    End Property

End Class
