' Provides an editor panel for one AdvancedPage: the full constructor copies a page's text,
' justification, time on, scroll direction, scroll speed and font flags into the child controls,
' and CreatePage builds a fresh page back from them. The owning AdvancedPageListControl holds the
' sequence of these panels, and the Add, Delete and Copy buttons ask it to insert or remove
' panels. The shared flags are read only while a panel is built. Callers are expected to check
' IsInputValid before CreatePage, as the Copy handler does.
Imports ZenneRa.Messages

Public Class AdvancedPageControl
    Inherits UserControl

    ''' <summary>
    ''' Changing these flags affects only panels constructed afterwards; existing panels keep the
    ''' state set in their constructor.
    ''' </summary>
    Public Shared BoldAllowed As Boolean = True
    Public Shared MirrorAllowed As Boolean = True
    Public Shared LowercaseTextAllowed As Boolean = True

    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used, and then the Add, Delete and Copy
    ''' buttons do nothing.
    ''' </summary>
    Private m_ListControl As AdvancedPageListControl

    Public Sub New()
        MyBase.New()

        'Required by the Windows Form Designer
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' ListControl must not be Nothing or an ArgumentException is thrown; Page is dereferenced
    ''' unchecked, so it must not be Nothing either.
    ''' </summary>
    Public Sub New(ByRef ListControl As AdvancedPageListControl, ByRef Page As AdvancedPage)
        Me.New()

        If ListControl Is Nothing Then
            Throw New ArgumentException()
        End If

        ' The time range is configured before the page's TimeOn is assigned below, so the value is
        ' applied against the page's limits rather than the designer's.
        m_TextBox.TextBox.MaxLength = AdvancedPage.NormalTextMaximum
        m_TimeOn.Minimum = AdvancedPage.TimeOnMinimum
        m_TimeOn.Maximum = AdvancedPage.TimeOnMaximum
        m_TimeOn.ValueMultiple = 100
        m_TimeOn.DisplayDivisor = 1000UI

        m_ListControl = ListControl
        m_TextBox.Text = Page.Text
        m_Justification.Justification = Page.Justification
        m_TimeOn.Value = Page.TimeOn
        m_Direction.Text = DirectionToString(Page.ScrollOnDirection)
        m_ScrollSpeed.Text = SpeedToString(Page.ScrollOnSpeed)

        ' When lowercase is not allowed, the casing configured in the designer is left in place.
        If LowercaseTextAllowed Then
            m_TextBox.TextBox.CharacterCasing = CharacterCasing.Normal
        End If

        ' With bold disallowed the box is forced off and disabled, so CreatePage yields non-bold
        ' pages and the bold length limit never applies.
        If BoldAllowed Then
            m_BoldCheck.Checked = Page.Font.IsBold
        Else
            m_BoldCheck.Checked = False
            m_BoldCheck.Enabled = False
        End If

        If MirrorAllowed Then
            m_MirrorCheck.Checked = Page.Font.IsMirrored
        Else
            m_MirrorCheck.Checked = False
            m_MirrorCheck.Enabled = False
        End If

        ' Attached only after the text is loaded, so filling the box here does not trigger
        ' validation.
        AddHandler m_TextBox.TextBox.TextChanged, AddressOf HandleTextChange
    End Sub

    ''' <summary>
    ''' Returns a new page each call; direction and speed are parsed back from the combo text, so
    ''' that text must match the strings used by DirectionToString and SpeedToString.
    ''' </summary>
    Public Function CreatePage() As AdvancedPage
        Dim NewPage As New AdvancedPage()
        NewPage.Font.IsBold = m_BoldCheck.Checked
        NewPage.Text = m_TextBox.Text
        NewPage.Justification = m_Justification.Justification
        NewPage.Font.IsMirrored = m_MirrorCheck.Checked
        NewPage.TimeOn = m_TimeOn.Value
        NewPage.ScrollOnDirection = StringToDirection(m_Direction.Text)
        NewPage.ScrollOnSpeed = StringToSpeed(m_ScrollSpeed.Text)
        Return NewPage
    End Function

    Public Function IsInputValid() As Boolean
        ' Non-short-circuit And makes CheckTextLength run even when the time is out of range, so
        ' the text error indicator is always refreshed.
        Return m_TimeOn.IsInRange() And CheckTextLength()
    End Function

    ''' <summary>
    ''' Only the bold limit is checked here, because the normal limit is already enforced by
    ''' MaxLength. Setting an empty error string clears the indicator.
    ''' </summary>
    Private Function CheckTextLength() As Boolean
        Const BoldMax As Integer = AdvancedPage.BoldTextMaximum

        If m_BoldCheck.Checked AndAlso m_TextBox.Text.Length > BoldMax Then
            m_TextErrorProvider.SetError(m_TextBox, String.Format("Too many characters (bold text is limited to {0})", BoldMax))
            Return False
        Else
            m_TextErrorProvider.SetError(m_TextBox, String.Empty)
            Return True
        End If
    End Function

    Private Sub HandleAddButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_AddButton.Click
        If m_ListControl IsNot Nothing Then
            ' The blank page is placed relative to this panel, which is passed as the reference
            ' position.
            Dim NewControl As New AdvancedPageControl(m_ListControl, New AdvancedPage())
            m_ListControl.InsertPageControl(NewControl, Me)
        End If
    End Sub

    Private Sub HandleDeleteButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_DeleteButton.Click
        If m_ListControl IsNot Nothing Then
            m_ListControl.RemovePage(Me)
            ' Recreates a blank page when the last one is deleted, so this handler never leaves
            ' the list empty.
            If m_ListControl.PageCount() = 0 Then
                m_ListControl.AddPageControl(New AdvancedPageControl(m_ListControl, New AdvancedPage()))
            End If
        End If
    End Sub

    Private Sub HandleCopyButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CopyButton.Click
        ' Invalid input blocks the copy. DeepCopy is applied to the page from CreatePage so the
        ' copy shares no nested objects with it.
        If m_ListControl IsNot Nothing AndAlso IsInputValid() Then
            Dim NewPage As AdvancedPage = CType(CreatePage.DeepCopy, AdvancedPage)
            Dim NewControl As New AdvancedPageControl(m_ListControl, NewPage)
            m_ListControl.InsertPageControl(NewControl, Me)
        End If
    End Sub

    Private Sub HandleTextChange(ByVal sender As Object, ByVal e As EventArgs)
        CheckTextLength()
    End Sub

    ''' <summary>
    ''' Toggling bold changes which limit applies, so the text is rechecked.
    ''' </summary>
    Private Sub HandleBoldClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_BoldCheck.Click
        CheckTextLength()
    End Sub

    ''' <summary>
    ''' For example, InScroll maps to "In", and StringToDirection maps "In" back to InScroll.
    ''' Unknown values assert in debug builds and yield an empty string.
    ''' </summary>
    Private Function DirectionToString(ByVal Direction As AdvancedPage.DirectionEnum) As String
        Select Case Direction
            Case AdvancedPage.DirectionEnum.Down
                Return "Down"
            Case AdvancedPage.DirectionEnum.InScroll
                Return "In"
            Case AdvancedPage.DirectionEnum.Left
                Return "Left"
            Case AdvancedPage.DirectionEnum.None
                Return "None"
            Case AdvancedPage.DirectionEnum.OutScroll
                Return "Out"
            Case AdvancedPage.DirectionEnum.Right
                Return "Right"
            Case AdvancedPage.DirectionEnum.Up
                Return "Up"
            Case Else
                Debug.Assert(False)
                Return String.Empty
        End Select
    End Function

    Private Function SpeedToString(ByVal Speed As AdvancedPage.ScrollSpeedEnum) As String
        Select Case Speed
            Case AdvancedPage.ScrollSpeedEnum.Fast
                Return "Fast"
            Case AdvancedPage.ScrollSpeedEnum.Slow
                Return "Slow"
            Case AdvancedPage.ScrollSpeedEnum.VeryFast
                Return "Very Fast"
            Case AdvancedPage.ScrollSpeedEnum.VerySlow
                Return "Very Slow"
            Case Else
                Debug.Assert(False)
                Return String.Empty
        End Select
    End Function

    Private Function StringToDirection(ByVal Text As String) As AdvancedPage.DirectionEnum
        Select Case Text
            Case "Down"
                Return AdvancedPage.DirectionEnum.Down
            Case "In"
                Return AdvancedPage.DirectionEnum.InScroll
            Case "Left"
                Return AdvancedPage.DirectionEnum.Left
            Case "None"
                Return AdvancedPage.DirectionEnum.None
            Case "Out"
                Return AdvancedPage.DirectionEnum.OutScroll
            Case "Right"
                Return AdvancedPage.DirectionEnum.Right
            Case "Up"
                Return AdvancedPage.DirectionEnum.Up
            Case Else
                Debug.Assert(False)
                Return AdvancedPage.DirectionEnum.None
        End Select
    End Function

    ''' <summary>
    ''' Unrecognised text asserts in debug builds and falls back to Fast, so a mismatched combo item
    ''' silently becomes Fast in release builds.
    ''' </summary>
    Private Function StringToSpeed(ByVal Text As String) As AdvancedPage.ScrollSpeedEnum
        Select Case Text
            Case "Fast"
                Return AdvancedPage.ScrollSpeedEnum.Fast
            Case "Slow"
                Return AdvancedPage.ScrollSpeedEnum.Slow
            Case "Very Fast"
                Return AdvancedPage.ScrollSpeedEnum.VeryFast
            Case "Very Slow"
                Return AdvancedPage.ScrollSpeedEnum.VerySlow
            Case Else
                Debug.Assert(False)
                Return AdvancedPage.ScrollSpeedEnum.Fast
        End Select
    End Function

    Private Sub AdvancedPageControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
