' Edits a flash message: its flash rate, time-on percent and pages. The loading constructor fills
' the controls from an existing FlashMessage and adds one blank page when it has none.
' CreateMessage builds a new FlashMessage from the current input, and IsInputValid checks the
' pages and both numeric ranges.
Imports ZenneRa.Messages
Public Class FlashMessageControl
    Implements IMessageEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal Msg As FlashMessage)
        InitializeComponent()

        m_FlashRate.Value = Msg.FlashRate
        m_FlashRate.Minimum = FlashMessage.FlashRateMinimum
        m_FlashRate.Maximum = FlashMessage.FlashRateMaximum
        m_TimeOn.Value = Msg.TimeOnPercent
        m_TimeOn.Minimum = FlashMessage.TimeOnMinimum
        m_TimeOn.Maximum = FlashMessage.TimeOnMaximum

        For Each page As FlashPage In Msg.PageList
            Dim NewPage As New FlashPageControl(Me.m_PageList, page)
            Me.m_PageList.AddPageControl(NewPage)
        Next

        If m_PageList.PageCount = 0 Then
            Dim NewPage As New FlashPageControl(Me.m_PageList, New FlashPage)
            Me.m_PageList.AddPageControl(NewPage)
        End If
    End Sub

    Public Function CreateMessage() As Message Implements IMessageEditor.CreateMessage
        Dim NewMessage As New FlashMessage
        NewMessage.FlashRate = m_FlashRate.Value
        NewMessage.TimeOnPercent = m_TimeOn.Value
        ' CreatePageList returns Nothing if any page is invalid, so check IsInputValid first.
        NewMessage.PageList = m_PageList.CreatePageList
        Return NewMessage
    End Function

    Public Function IsInputValid() As Boolean Implements IMessageEditor.IsInputValid
        ' And (not AndAlso) evaluates all three checks every time.
        Return (Me.m_PageList.ArePagesValid And Me.m_FlashRate.IsInRange And Me.m_TimeOn.IsInRange)
    End Function
End Class
