Public Class ProgressDialog

    ''' <summary>
    ''' A close by the user or by a call to Close is cancelled and the form only hidden, so the same
    ''' instance can be shown again. Other closes, such as the application's exit or a shutdown,
    ''' go through.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        'HACK: Only close this window from within the code.  Just hide it instead when the user tries to close it.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
        MyBase.OnFormClosing(e)
    End Sub

    Public ReadOnly Property ProgressBar() As ProgressBar
        Get
            Return m_ProgressBar
        End Get
    End Property

    Public Property Description() As String
        Get
            Return m_TextLabel.Text
        End Get
        Set(ByVal value As String)
            m_TextLabel.Text = value
        End Set
    End Property


End Class
