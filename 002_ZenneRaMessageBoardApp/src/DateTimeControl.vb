''' <summary>
''' Combines a date picker and a time picker into one DateTime. Reading Value takes year, month and
''' day from the date picker and hour, minute and second from the time picker, dropping
''' milliseconds. Setting Value assigns the same value to both pickers. Focus leaving either picker
''' raises this control's Leave event.
''' </summary>
Public Class DateTimeControl
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property Value() As DateTime
        Get
            Return New Date(
                DatePart(DateInterval.Year, m_DatePicker.Value), _
                DatePart(DateInterval.Month, m_DatePicker.Value), _
                DatePart(DateInterval.Day, m_DatePicker.Value), _
                DatePart(DateInterval.Hour, m_TimePicker.Value), _
                DatePart(DateInterval.Minute, m_TimePicker.Value), _
                DatePart(DateInterval.Second, m_TimePicker.Value) _
            )
        End Get
        Set(ByVal NewValue As DateTime)
            m_DatePicker.Value = NewValue
            m_TimePicker.Value = NewValue
        End Set
    End Property

    Private Sub HandleFocusLost(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DatePicker.LostFocus, m_TimePicker.LostFocus
        Me.OnLeave(e)
    End Sub
End Class
