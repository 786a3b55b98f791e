' Shows a MessageSet as list rows, one per message, ordered by message number. Setting MsgSet
' rebuilds the rows, detaches from any earlier set and subscribes to the new set's ListChanged
' event. Each change event then adds, updates or removes only the rows for the numbers it reports,
' and re-sorts. The sorter casts every row to MessageSetViewItem, so rows of any other type would
' fail when sorted.
Imports ZenneRa.Messages

Public Class MessageSetListView
    Inherits ListView

    Public Sub New()
        Me.DoubleBuffered = True
        Me.ListViewItemSorter = New MessageListViewSorter
    End Sub


    Private m_MessageSet As MessageSet
    Public Property MsgSet() As MessageSet
        Get
            Return m_MessageSet
        End Get
        Set(ByVal value As MessageSet)
            ' Detaching first stops a replaced set from still changing this view.
            If (Me.m_MessageSet IsNot Nothing) Then RemoveHandler Me.m_MessageSet.ListChanged, AddressOf Me.HandleMessageListChange 'reset old message set handler
            If value Is Nothing Then
                Me.Items.Clear()
            Else
                ' Clears the rows of an earlier set, so the list shows only this one.
                Me.Items.Clear()
                For Each i As Message In value
                    Me.Items.Add(New MessageSetViewItem(i))
                Next
                AddHandler value.ListChanged, AddressOf Me.HandleMessageListChange 'add handler for message list changed
            End If
            Me.m_MessageSet = value
        End Set
    End Property

    Private Sub HandleMessageListChange(ByVal sender As Object, _
                                        ByVal e As MessageSet.MessageListChangeEventArgs)
        Dim msg As Message = Nothing
        Dim li As MessageSetViewItem = Nothing
        Me.SuspendLayout()
        For Each i As Integer In e.ChangedNumbers
            ' Indexing the set by number; this handler treats a Nothing result as a message that
            ' is gone.
            msg = Me.m_MessageSet(i)
            li = Nothing
            ' Linear search, so k changed numbers over n rows cost about k·n comparisons.
            For Each item In Me.Items
                If DirectCast(item, MessageSetViewItem).MessageNumber = i Then
                    li = DirectCast(item, MessageSetViewItem)
                    Exit For
                End If
            Next
            ' No row plus a message adds a row; a row with no message is removed; both present
            ' refreshes the row in place; neither present does nothing.
            If li Is Nothing Then
                If msg IsNot Nothing Then
                    li = New MessageSetViewItem
                    li.Update(msg)
                    Me.Items.Add(li)
                End If
            ElseIf msg Is Nothing Then
                Me.Items.Remove(li)
            Else
                li.Update(msg)
            End If
        Next
        ' New rows are appended at the end, so re-sorting puts them back in number order.
        Me.Sort()
        Me.ResumeLayout()
    End Sub

    Private Function GetMessageForListItem(ByVal Item As ListViewItem) As Message
        Dim msgitem As MessageSetViewItem = DirectCast(Item, MessageSetViewItem)
        Return Me.MsgSet(msgitem.MessageNumber)
    End Function

    Public Class MessageListViewSorter
        Implements System.Collections.IComparer


        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim itemx As MessageSetViewItem = DirectCast(x, MessageSetViewItem)
            Dim itemy As MessageSetViewItem = DirectCast(y, MessageSetViewItem)

            ' For example, numbers 3 and 7 give -1, placing 3 first.
            If itemx.MessageNumber > itemy.MessageNumber Then
                Return 1
            ElseIf itemx.MessageNumber < itemy.MessageNumber Then
                Return -1
            Else
                Return 0
            End If

        End Function
    End Class

End Class
