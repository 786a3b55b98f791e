Imports ZenneRa.Messages

Public Class AdvancedMessageControl
    Implements IMessageEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Msg must not be Nothing. Its pages load only after InitializeComponent has created
    ''' m_PageList.
    ''' </summary>
    Public Sub New(ByVal Msg As ZenneRa.Messages.AdvancedMessage)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        For Each Page As AdvancedPage In Msg.PageList
            Dim PageCtrl As New AdvancedPageControl(m_PageList, Page)
            m_PageList.AddPageControl(PageCtrl)
        Next

        ' if the message had no pages, add a blank one
        If (m_PageList.PageCount() = 0) Then
            ' The editor then always starts with at least one page to edit.
            m_PageList.AddPageControl(New AdvancedPageControl(m_PageList, New AdvancedPage))
        End If

    End Sub


#Region "IMessageEditor Members"

    Public Function CreateMessage() As ZenneRa.Messages.Message Implements IMessageEditor.CreateMessage

        ' A new message is built each time, and the message passed to the constructor is not
        ' reused.
        Dim Msg As New AdvancedMessage

        Msg.PageList = m_PageList.CreatePageList()
        Return Msg

    End Function
    Public Function IsInputValid() As Boolean Implements IMessageEditor.IsInputValid

        Return m_PageList.ArePagesValid()

    End Function
#End Region

End Class
