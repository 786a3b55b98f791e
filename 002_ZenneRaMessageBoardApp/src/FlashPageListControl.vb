' Hosts a scrolling list of FlashPageControl editors and turns them into a FlashPageList. Each
' page control calls back into it to add, insert or remove neighbouring pages. Both adding paths
' show an error message and add nothing once FlashPageList.MaxPageCount pages exist.
' CreatePageList first validates every page, then builds the pages in panel order.
Imports ZenneRa.Messages
Public Class FlashPageListControl
    Inherits PageListControl

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

#Region " Public Methods "
    Public Function CreatePageList() As FlashPageList
        ' Validating first means every CreatePage call below gets valid input, so no Nothing
        ' entries are added to the list.
        If Not ArePagesValid() Then Return Nothing

        Dim List As New FlashPageList
        For Each PageControl As Control In m_ListPanel.Controls
            List.Add(CType(PageControl, FlashPageControl).CreatePage())
        Next

        Return List
    End Function

    Public Sub AddPageControl(ByRef Page As FlashPageControl)
        If ListCount >= FlashPageList.MaxPageCount Then
            MessageBox.Show(Me, "Unable to add a new page because the maximum number of pages have been reached for this message.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ListAppend(Page)
        End If
    End Sub

    Public Sub InsertPageControl(ByRef Page As FlashPageControl, ByRef InsertTarget As FlashPageControl)
        If ListCount >= FlashPageList.MaxPageCount Then
            MessageBox.Show(Me, "Unable to add a new page because the maximum number of pages have been reached for this message.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Dim InsertAt As Integer = FindIndexOf(InsertTarget)
            ' The new control goes right after the target: a target at index 2 puts the new page
            ' at index 3, and the view then scrolls to it.
            ListAdd(Page, InsertAt + 1)
            ListScrollTo(Page)
        End If
    End Sub

    Public Sub RemovePage(ByRef Page As FlashPageControl)
        ListRemove(Page)
    End Sub

    Public Function PageCount() As Integer
        Return ListCount
    End Function

    Public Function ArePagesValid() As Boolean
        For Each PageControl As Control In m_ListPanel.Controls
            If Not CType(PageControl, FlashPageControl).IsInputValid() Then Return False
        Next
        Return True
    End Function
#End Region
End Class
