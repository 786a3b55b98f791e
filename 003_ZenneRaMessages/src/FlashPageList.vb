Option Strict On
Imports System.Collections.ObjectModel

''' <summary>
''' A collection that contains Advanced Pages
''' 
''' Note: Max page size is 30 pages.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class FlashPageList
    Inherits ObservableCollection(Of FlashPage)


    ''' <summary>
    ''' The maximum page count
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MaxPageCount As Integer = 30


    ''' <summary>
    ''' Overrides the InsertItem method to keep collection within allowed size
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As FlashPage)

        ' Add and Insert both go through InsertItem, so the null check and the 30 page cap apply
        ' to both. Replacing an item by index does not pass through here and does not change the
        ' count.
        If (item Is Nothing) Then

            Throw New ArgumentNullException

        End If

        ' Checked before the base insert, so a rejected page raises no CollectionChanged event.
        If (Me.Count >= MaxPageCount) Then

            Throw New InvalidOperationException( _
                String.Format("Page count is limited to {0} pages", MaxPageCount))

        End If

        MyBase.InsertItem(index, item)

    End Sub

End Class
