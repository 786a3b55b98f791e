' A user control that offers left, center or right justification through three toggle-style radio
' buttons. Reading Justification reports whichever button is checked, and setting it checks the
' matching button.
Imports ZenneRa.Messages.MessagePage

Public Class JustificationControl

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Justification = JustificationEnum.Left
    End Sub

    Public Property Justification() As Messages.MessagePage.JustificationEnum
        Get
            ' Right is tested before Center, so Right wins if both were checked. With neither
            ' checked, the result falls back to Left.
            If m_RightButton.Checked Then
                Return JustificationEnum.Right
            ElseIf m_CenterButton.Checked Then
                Return JustificationEnum.Center
            Else
                Return JustificationEnum.Left
            End If
        End Get
        Set(ByVal value As Messages.MessagePage.JustificationEnum)
            ' A value other than these three leaves every button as it was.
            Select Case value
                Case JustificationEnum.Left
                    m_LeftButton.Checked = True
                Case JustificationEnum.Center
                    m_CenterButton.Checked = True
                Case JustificationEnum.Right
                    m_RightButton.Checked = True
            End Select
        End Set
    End Property


    Public Class ToggleButton
        Inherits RadioButton

        Public Sub New()
            Me.Appearance = Appearance.Button
            Me.UseVisualStyleBackColor = True
        End Sub

        ''' <summary>
        ''' Runs on both checking and unchecking, so the button is darkened only while it is
        ''' checked.
        ''' </summary>
        Private Sub HandleUnpress(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.CheckedChanged
            If (Me.Checked) Then
                Me.BackColor = SystemColors.ControlDarkDark
            Else
                Me.BackColor = SystemColors.Control
            End If
        End Sub

    End Class
End Class
