' Keeps a scrolling list of page editor controls, capped at AdvancedPageList.MaxPageCount, and
' turns them into an AdvancedPageList. CreatePageList first calls ArePagesValid, so it returns
' Nothing when any page control rejects its input; otherwise pages come out in panel order. Every
' child of m_ListPanel is cast to AdvancedPageControl, so any other control type placed there
' would throw InvalidCastException.
Imports ZenneRa.Messages
Public Class AdvancedPageListControl
    Inherits PageListControl
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Function CreatePageList() As AdvancedPageList
        If Not ArePagesValid() Then Return Nothing

        Dim pages As New AdvancedPageList
        For Each control In Me.m_ListPanel.Controls
            pages.Add(DirectCast(control, AdvancedPageControl).CreatePage)
        Next
        Return pages
    End Function

    Public Sub AddPageControl(ByRef Page As AdvancedPageControl)
        ' At the cap, the user sees an error and the page is not added.
        If Me.ListCount >= AdvancedPageList.MaxPageCount Then
            MessageBox.Show(Me, "Unable to add a new page because the maximum number of pages have been reached for this message.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ListAppend(Page)
    End Sub
    Public Sub InsertPageControl(ByRef Page As AdvancedPageControl, ByRef InsertTarget As AdvancedPageControl)
        If Me.ListCount >= AdvancedPageList.MaxPageCount Then
            MessageBox.Show(Me, "Unable to add a new page because the maximum number of pages have been reached for this message.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim InsertPoint As Integer = Me.FindIndexOf(InsertTarget)
        ' The new page goes right after the target: a target at index 2 puts it at index 3, and
        ' the list scrolls to it.
        Me.ListAdd(Page, InsertPoint + 1)
        Me.ListScrollTo(Page)
    End Sub
    Public Sub RemovePage(ByRef Page As AdvancedPageControl)
        Me.ListRemove(Page)
    End Sub

    Public Function PageCount() As Integer
        Return Me.ListCount
    End Function
    Public Function ArePagesValid() As Boolean
        For Each control In Me.m_ListPanel.Controls
            If Not DirectCast(control, AdvancedPageControl).IsInputValid Then
                Return False
            End If
        Next
        Return True
    End Function

End Class
