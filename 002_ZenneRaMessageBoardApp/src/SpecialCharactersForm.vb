''' <summary>
''' Shows a grid of one-character buttons. Clicking one stores its text in SelectedString and sets
''' DialogResult to OK, which ends a modal ShowDialog. The constructor must set ButtonSize and
''' ButtonFont before the Add routines run, because each button copies them. NewButton only holds
''' the button being built.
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

    Private Sub AddHtmlCodes()
        ' Add the non-standard ASCII characters http://www.w3schools.com/html/html_urlencode.asp
        Dim i As Integer = 128
        AddButton(i)
        i = 131
        AddButton(i)
        i = 134
        AddButton(i)
        i = 135
        AddButton(i)
        i = 138
        AddButton(i)
        i = 139
        AddButton(i)
        i = 140
        AddButton(i)
        i = 155
        AddButton(i)
        i = 159
        AddButton(i)
        i = 161
        AddButton(i)
        i = 162
        AddButton(i)
        i = 163
        AddButton(i)
        i = 165
        AddButton(i)
        i = 166
        AddButton(i)
        i = 167
        AddButton(i)
        i = 171
        AddButton(i)
        i = 175
        AddButton(i)
        i = 176
        AddButton(i)
        i = 177
        AddButton(i)
        i = 181
        AddButton(i)
        i = 182
        AddButton(i)
        i = 187
        AddButton(i)
        i = 188
        AddButton(i)
        i = 189
        AddButton(i)

        ' Adds every code from 191 to 221 inclusive, 31 buttons, and buttons sit in the layout in
        ' the order they are added.
        For i = 191 To 221
            AddButton(i)
        Next

        i = 222
        AddButton(i)
        i = 247
        AddButton(i)
    End Sub

    Private Sub AddButton(ByVal i As Integer)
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

    Private Sub AddMathCodes()
        ' Add the math ASCII characters http://www.w3schools.com/html/html_symbols.asp
        Dim i As Integer = 931
        AddMathButton(i)
        i = 937
        AddMathButton(i)
        i = 936
        AddMathButton(i)
        i = 960
        AddMathButton(i)
        i = 8482
        AddMathButton(i)
    End Sub

    ''' <summary>
    ''' Same as AddButton except for ChrW, so a change to button style has to be made in both.
    ''' </summary>
    Private Sub AddMathButton(ByVal i As Integer)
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
    Public Property SelectedString() As String
        Get
            Return m_SelectedString
        End Get
        Private Set(ByVal value As String)
            m_SelectedString = value
        End Set
    End Property

    ''' <summary>
    ''' Ignores senders that are not buttons. For a button, SelectedString is set before
    ''' DialogResult so the caller reads the new value once ShowDialog returns.
    ''' </summary>
    Private Sub HandleButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim sndr As Button = TryCast(sender, Button)
        If sndr IsNot Nothing Then
            SelectedString = sndr.Text
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
