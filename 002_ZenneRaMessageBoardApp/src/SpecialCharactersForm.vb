''' <summary>
''' Modal picker of single-character buttons. A click stores the button's text in SelectedString and
''' closes the dialog with OK.
''' </summary>
Public Class SpecialCharactersForm
    Dim NewButton As Button
    Dim ButtonSize As Size
    Dim ButtonFont As Font

    ''' <summary>
    ''' Sets the button size and font, then adds every button once.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ButtonSize = New Size(30, 30)
        ButtonFont = New Font(Me.Font.FontFamily, 12.0!)
        AddHtmlCodes()
        AddMathCodes()
    End Sub

    ''' <summary>
    ''' These codes go through Chr, so the current ANSI code page decides each character. Buttons
    ''' appear in the order listed.
    ''' </summary>
    Private Sub AddHtmlCodes()
        ' Add the non-standard ASCII characters http://www.w3schools.com/html/html_urlencode.asp
        Dim i As Integer = 128
        UpdateButtons(i)
        i = 131
        UpdateButtons(i)
        i = 134
        UpdateButtons(i)
        i = 135
        UpdateButtons(i)
        i = 138
        UpdateButtons(i)
        i = 139
        UpdateButtons(i)
        i = 140
        UpdateButtons(i)
        i = 155
        UpdateButtons(i)
        i = 159
        UpdateButtons(i)
        i = 161
        UpdateButtons(i)
        i = 162
        UpdateButtons(i)
        i = 163
        UpdateButtons(i)
        i = 165
        UpdateButtons(i)
        i = 166
        UpdateButtons(i)
        i = 167
        UpdateButtons(i)
        i = 171
        UpdateButtons(i)
        i = 175
        UpdateButtons(i)
        i = 176
        UpdateButtons(i)
        i = 177
        UpdateButtons(i)
        i = 181
        UpdateButtons(i)
        i = 182
        UpdateButtons(i)
        i = 187
        UpdateButtons(i)
        i = 188
        UpdateButtons(i)
        i = 189
        UpdateButtons(i)

        ' Both bounds are inclusive, adding 31 buttons.
        For i = 191 To 221
            UpdateButtons(i)
        Next

        i = 222
        UpdateButtons(i)
        i = 247
        UpdateButtons(i)
    End Sub

    ''' <summary>
    ''' ButtonSize and ButtonFont must be set before any button is added. Otherwise buttons get a
    ''' zero size and no explicit font.
    ''' </summary>
    Private Sub UpdateButtons(ByVal i As Integer)
        ' Add a new button to the list
        NewButton = New Button
        NewButton.AutoSize = False
        NewButton.Size = ButtonSize
        NewButton.Font = ButtonFont
        NewButton.Text = Chr(i)
        NewButton.Margin = New Padding(1)
        NewButton.FlatAppearance.BorderColor = Color.Black
        NewButton.FlatStyle = FlatStyle.Popup
        AddHandler NewButton.Click, AddressOf HandleButtonClick

        m_Layout.Controls.Add(NewButton)
    End Sub

    ''' <summary>
    ''' ChrW maps these codes straight to UTF-16 characters without a code page, so values above 255
    ''' are accepted.
    ''' </summary>
    Private Sub AddMathCodes()
        ' Add the math ASCII characters http://www.w3schools.com/html/html_symbols.asp
        Dim i As Integer = 931
        UpdateMathButtons(i)
        i = 937
        UpdateMathButtons(i)
        i = 936
        UpdateMathButtons(i)
        i = 960
        UpdateMathButtons(i)
        i = 8482
        UpdateMathButtons(i)
    End Sub

    Private Sub UpdateMathButtons(ByVal i As Integer)
        ' Add a new button to the list
        NewButton = New Button
        NewButton.AutoSize = False
        NewButton.Size = ButtonSize
        NewButton.Font = ButtonFont
        NewButton.Text = ChrW(i)
        NewButton.Margin = New Padding(1)
        NewButton.FlatAppearance.BorderColor = Color.Black
        NewButton.FlatStyle = FlatStyle.Popup
        AddHandler NewButton.Click, AddressOf HandleButtonClick

        m_Layout.Controls.Add(NewButton)
    End Sub

    Private m_SelectedString As String
    ''' <summary>
    ''' This value is not cleared on cancel, so read it only after an OK result.
    ''' </summary>
    Public Property SelectedString() As String
        Get
            Return m_SelectedString
        End Get
        Private Set(ByVal value As String)
            m_SelectedString = value
        End Set
    End Property

    Private Sub HandleButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        ' A sender that is not a Button is ignored and the dialog stays open.
        Dim sndr As Button = TryCast(sender, Button)
        If sndr IsNot Nothing Then
            SelectedString = sndr.Text
            ' Setting DialogResult on a form shown with ShowDialog closes it.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
