Imports ZenneRa.Messages
Public Class FlashPageControl
    ''' <summary>
    ''' These shared flags are read only when a control is constructed, so changing them affects
    ''' controls created afterwards, not ones already on screen.
    ''' </summary>
    Public Shared BoldAllowed As Boolean = True
    Public Shared MirrorAllowed As Boolean = True
    Public Shared LowercaseTextAllowed As Boolean = True

    Private m_ListControl As FlashPageListControl

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Loads the editor from Page and ties it to the owning list, which the add, copy and delete
    ''' buttons call back into; a missing list throws before any controls are built.
    ''' </summary>
    Public Sub New(ByRef ListControl As FlashPageListControl, ByRef Page As FlashPage)
        If ListControl Is Nothing Then
            Throw New ArgumentException()
        End If

        ' This call is required by the designer.
        InitializeComponent()

        ' Typing is capped at the normal limit; the tighter bold limit is not enforced here but
        ' reported by CheckTextLength.
        m_TextBox.TextBox.MaxLength = FlashPage.NormalTextMaximum

        m_ListControl = ListControl

        m_TextBox.Text = Page.Text
        m_Justification.Justification = Page.Justification
        If LowercaseTextAllowed Then m_TextBox.TextBox.CharacterCasing = CharacterCasing.Normal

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
        ' The handler is attached after the initial text is set, so loading the page does not run
        ' validation through it.
        AddHandler m_TextBox.TextBox.TextChanged, AddressOf HandleTextChange
    End Sub

#Region " Public Methods "
    Public Function CreatePage() As FlashPage
        ' Returns Nothing when the text is too long for bold, so callers must check the result
        ' before using the page.
        If Not IsInputValid() Then Return Nothing

        Dim Page As New FlashPage

        Page.Font.IsBold = m_BoldCheck.Checked
        Page.Text = m_TextBox.Text
        Page.Justification = m_Justification.Justification
        Page.Font.IsMirrored = m_MirrorCheck.Checked

        Return Page
    End Function

    Public Function IsInputValid() As Boolean
        Return CheckTextLength()
    End Function
#End Region

#Region " Private Methods "
    Private Function CheckTextLength() As Boolean
        ' The limit depends on two inputs: text longer than BoldTextMaximum is an error only while
        ' bold is checked, which is why both a text change and a bold click recheck it.
        If m_BoldCheck.Checked AndAlso m_TextBox.Text.Length > FlashPage.BoldTextMaximum Then
            m_TextErrorProvider.SetError(m_TextBox, String.Format("Too many characters (bold text is limited to {0})", FlashPage.BoldTextMaximum))
            Return False
        Else
            ' An empty message clears any earlier error icon once the text is valid again.
            m_TextErrorProvider.SetError(m_TextBox, String.Empty)
        End If
        Return True
    End Function
#End Region

#Region " Event Handlers "
    Private Sub HandleAddButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_AddButton.Click
        If m_ListControl Is Nothing Then Exit Sub

        m_ListControl.InsertPageControl(New FlashPageControl(m_ListControl, New FlashPage), Me)
    End Sub

    Private Sub HandleDeleteButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_DeleteButton.Click
        If m_ListControl Is Nothing Then Exit Sub

        m_ListControl.RemovePage(Me)

        ' Deleting the last page immediately adds a blank one, so the list is not left empty.
        If m_ListControl.PageCount = 0 Then
            m_ListControl.AddPageControl(New FlashPageControl(m_ListControl, New FlashPage))
        End If
    End Sub

    Private Sub HandleCopyButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_CopyButton.Click
        If m_ListControl Is Nothing Then Exit Sub

        Dim Source As FlashPage = CreatePage()
        If Source Is Nothing Then Exit Sub

        m_ListControl.InsertPageControl(New FlashPageControl(m_ListControl, CType(Source.DeepCopy, FlashPage)), Me)
    End Sub

    Private Sub HandleTextChange(ByVal sender As Object, ByVal e As EventArgs)
        CheckTextLength()
    End Sub

    Private Sub HandleBoldClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_BoldCheck.Click
        CheckTextLength()
    End Sub
#End Region

End Class
