Option Explicit On 
Option Strict On 

''' <summary>
''' Text input along with a trackbar for adjusting the setting
''' </summary>
Public Class TextTrackbar

    Private m_DisplayDivisor As UInt32
    Private m_ValueMultiple As Int32
    Private m_NumberFormat As String

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ValueMultiple = 1
        DisplayDivisor = 1
        TextNumberFormat = "0"

    End Sub


    ''' <summary>
    ''' The amount that we should divide the contained value by before we convert to a string
    ''' </summary>
    Public Property DisplayDivisor() As UInt32
        Get
            Return m_DisplayDivisor
        End Get
        Set(ByVal value As UInt32)
            ' Zero becomes 1 so the value conversions never divide by zero.
            If value = 0 Then
                value = 1
            ElseIf value < 0 Then
                Throw New ArgumentException
            End If

            m_DisplayDivisor = value
        End Set
    End Property

    ''' <summary>
    ''' Minimum value selectable
    ''' </summary>
    Public Property Minimum() As Int32
        Get
            Return m_TrackBar.Minimum
        End Get
        Set(ByVal value As Int32)
            m_TrackBar.Minimum = value
        End Set
    End Property

    ''' <summary>
    ''' Maximum value selectable
    ''' </summary>
    Public Property Maximum() As Int32
        Get
            Return m_TrackBar.Maximum
        End Get
        Set(ByVal value As Int32)
            m_TrackBar.Maximum = value
        End Set
    End Property

    ''' <summary>
    ''' Current value selected
    ''' </summary>
    Public Property Value() As Int32

        Get
            Dim ReturnValue As Int32 = 0

            ' Text that fails to parse, including empty text, reads as 0, and so does a value past
            ' Int32. With divisor 10, "2.5" gives 25.
            If DisplayDivisor = 1 Then
                Int32.TryParse(m_TextBox.Text, ReturnValue)
            Else
                Dim Decimal_value As Decimal

                Decimal.TryParse(m_TextBox.Text, Decimal_value)

                If Math.Abs(Decimal_value) <= Int32.MaxValue / CDec(m_DisplayDivisor) Then ReturnValue = CInt(Decimal_value * m_DisplayDivisor)
            End If

            Return ReturnValue
        End Get

        Set(ByVal value As Int32)

            ' This reverses the getter: 25 with divisor 10 and format "0.0" shows "2.5".
            If DisplayDivisor = 1 Then
                m_TextBox.Text = value.ToString(TextNumberFormat)
            Else
                Dim DivisionResult As Decimal = CDec(value) / CDec(Me.m_DisplayDivisor)
                m_TextBox.Text = DivisionResult.ToString(TextNumberFormat)
            End If

            CheckText()

        End Set

    End Property

    ''' <summary>
    ''' Cut down the visible increments of the value selected.  The value will still be a raw coordinate value
    ''' held in the message and flash definitions.
    ''' </summary>
    Public Property ValueMultiple() As Int32

        Get
            Return m_ValueMultiple
        End Get
        Set(ByVal value As Int32)
            If value = 0 Then
                value = 1
            ElseIf value < 0 Then
                Throw New ArgumentException
            End If

            m_ValueMultiple = value
        End Set

    End Property

    ''' <summary>
    ''' Number format string put through when the contained value is converted to text
    ''' </summary>
    Public Property TextNumberFormat() As String

        Get
            Return m_NumberFormat
        End Get
        Set(ByVal value As String)
            m_NumberFormat = value
        End Set

    End Property

    ''' <summary>
    ''' Checks that the current text value is in range.  If not it shows an error and returns fale
    ''' </summary>
    Public Function IsInRange() As Boolean
        Return CheckText()
    End Function

    ''' <summary>
    ''' Checks that the current text value is in range.  If not it shows an error and returns fale
    ''' </summary>
    Private Function CheckText() As Boolean
        ' Values off a multiple are cut down to one, e.g. multiple 5 turns 23 into 20. Mod keeps
        ' the sign, so -3 becomes 0. Writing Value back re-runs this check once with no remainder.
        Dim Val As Int32 = Value

        Dim OverBy As Int32 = (Val Mod ValueMultiple)

        'Check that the current Value is setting its rteturn value to the element being checked
        If OverBy <> 0 Then
            Val -= OverBy
            Value = Val
        End If

        If Val >= Minimum And Val <= Maximum Then
            'No errors
            m_ErrorProvider.SetError(m_TextBox, String.Empty)
            Return True
        Else
            ' Limits are shown in display units: 1 to 100 with divisor 10 reads "between 0.1 and
            ' 10".
            Me.m_ErrorProvider.SetError(m_TextBox, String.Format("Value must be between {0} and {1}", CDbl(Minimum) / CDbl(Me.DisplayDivisor), CDbl(Maximum) / CDbl(Me.DisplayDivisor)))
            Return False
        End If

    End Function

    Private Sub HandleKeyInput(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles m_TextBox.KeyPress

        'Only numeric values allowed. If decimals are allowed, I am allowing anything to be put into the field and  I will check it later
        If e.KeyChar = vbBack Then
            'Handle Backspace
            Return
        End If

        If Me.m_DisplayDivisor = 1 Then
            If Not Char.IsDigit(e.KeyChar) Then
                e.Handled = True
            End If
        Else
            Dim Value As Decimal
            ' The key is tested as if added at the end of the text, and keys that leave an
            ' unparseable number are dropped. Backspace always passes.
            Dim TestString As String = m_TextBox.Text & CStr(e.KeyChar)
            If Not Decimal.TryParse(TestString, Value) Then
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub HandleTextChange(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.TextChanged
        Dim Val As Int32 = Value

        ' TrackBar.Value throws outside Minimum..Maximum, so the slider is clamped while the text
        ' keeps what was typed.
        If Val < Minimum Then
            Val = Minimum
        ElseIf Val > Maximum Then
            Val = Maximum
        End If

        m_TrackBar.Value = Val
    End Sub

    Private Sub HandleTextFocusLost(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.LostFocus
        CheckText()
    End Sub

    ''' <summary>
    ''' This snaps to the nearest multiple. With multiple 10, half is 5, so 47 becomes 50 and 45
    ''' becomes 40. With multiple 5, CInt rounds 2.5 to 2, so a remainder of 3 rounds up.
    ''' </summary>
    Private Sub HandleTrackBarScroll(ByVal sender As Object, ByVal e As EventArgs) Handles m_TrackBar.Scroll

        Dim DivisorRemainder = (m_TrackBar.Value Mod ValueMultiple)
        Dim HalfDiv As Int32 = CInt(ValueMultiple / 2)

        Dim NewSelect As Int32 = 0

        If DivisorRemainder <= HalfDiv Then
            NewSelect = m_TrackBar.Value - DivisorRemainder
        ElseIf DivisorRemainder > HalfDiv Then
            NewSelect = m_TrackBar.Value + (ValueMultiple - DivisorRemainder)
        End If

        ' Rounding up can pass Maximum, so the result is clamped before the trackbar is set.
        If NewSelect < Minimum Then
            NewSelect = Minimum
        ElseIf NewSelect > Maximum Then
            NewSelect = Maximum
        End If

        m_TrackBar.Value = NewSelect
        Value = NewSelect

    End Sub

End Class
