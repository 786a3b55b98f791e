' A CheckBox drawn as a push button whose background darkens while it is checked, so the pressed
' state stays visible.
Option Explicit On 
Option Strict On 

''' <summary>
''' Derived type to show the button itself being pressed
''' </summary>
Public Class ToggleButton
    Inherits CheckBox

    Public Sub New()
        MyBase.New()

        Appearance = Windows.Forms.Appearance.Button

        UseVisualStyleBackColor = True

    End Sub

    ''' <summary>
    ''' Runs on every change of Checked, including changes set from code.
    ''' </summary>
    Private Sub HandleUnpress(ByVal Sender As Object, ByVal e As EventArgs) Handles Me.CheckedChanged
        If Checked Then
            BackColor = System.Drawing.SystemColors.ControlDarkDark
        Else
            BackColor = System.Drawing.SystemColors.Control
        End If
    End Sub

End Class
