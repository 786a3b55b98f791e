Imports System.Threading

Public Class LoginForm1

    ''' <summary>
    ''' Tells the ShowDialog caller that the login succeeded. The expected user name and password
    ''' are the appSettings keys LoginUserName and LoginPassword, by default operator and CHANGE_ME.
    ''' </summary>
    Private Sub HandleLoginButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_LoginButton.Click
        Dim l_UserName As String = If(Configuration.ConfigurationManager.AppSettings("LoginUserName"), "operator")
        Dim l_Password As String = If(Configuration.ConfigurationManager.AppSettings("LoginPassword"), "CHANGE_ME")

        If (m_UsernameText.Text.Equals(l_UserName) And _
              m_PasswordText.Text.Equals(l_Password)) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            ' Each failed attempt blocks the UI thread for one second before the error shows.
            Thread.Sleep(1000)
            MessageBox.Show(Me, "The username and/or password was not valid.", "Log In Failure", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Keeps Log In, the AcceptButton, disabled until both boxes hold text.
    ''' </summary>
    Private Sub HandleTextChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_UsernameText.TextChanged, m_PasswordText.TextChanged
        m_LoginButton.Enabled = (m_UsernameText.Text.Length > 0 And _
                                 m_PasswordText.Text.Length > 0)
    End Sub

End Class
