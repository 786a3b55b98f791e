Imports System.Windows.Forms

''' <summary>
''' This class provides a user control which allows for easy creation of drag and
''' drop lists.  The derived classes simply have to register additional mouse
''' event handlers to handle individual click events in the list.  
''' </summary>
Public Class PageListControl

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_DropIndicator = New Panel
        m_DropIndicator.Size = New Size(m_ListPanel.Width, 3)
        m_DropIndicator.BackColor = Color.Red
        m_DropIndicator.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        ' -1 means the indicator is not in the panel; StopDragging and DragLeave restore this
        ' value.
        m_DropIndicatorIndex = -1
    End Sub

    Const RIGHT_MARGIN As Integer = 10
    Private m_DraggedControl As Control
    Private m_DropIndicator As Panel
    Private m_DropIndicatorIndex As Integer
    Public Property DraggedControl() As Control
        Get
            Return m_DraggedControl
        End Get
        Set(ByVal value As Control)
            m_DraggedControl = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the index of the TargetCtrl in the child list
    ''' </summary>
    ''' <param name="TargetCtrl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function FindIndexOf(ByVal TargetCtrl As Control) As Integer
        For Index As Integer = 0 To m_ListPanel.Controls.Count - 1
            If Object.ReferenceEquals(TargetCtrl, m_ListPanel.Controls.Item(Index)) Then
                Return Index
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Adds a new control to the child controls list pushing other controls to 
    ''' the left.
    ''' </summary>
    ''' <param name="NewCtrl"></param>
    ''' <remarks></remarks>
    Protected Sub ListAdd(ByVal NewCtrl As Control, ByVal Index As Integer)
        m_ListPanel.Controls.Add(NewCtrl)
        ' Add appends at the end; SetChildIndex then moves the control to Index, and the controls
        ' from Index on shift one place down the flow.
        m_ListPanel.Controls.SetChildIndex(NewCtrl, Index)
        RegisterMouseEvents(NewCtrl)
    End Sub
    ''' <summary>
    ''' Appends the C control to the list of child controls
    ''' </summary>
    ''' <param name="C"></param>
    ''' <remarks></remarks>
    Protected Sub ListAppend(ByVal C As Control)
        m_ListPanel.Controls.Add(C)
        RegisterMouseEvents(C)
    End Sub
    ''' <summary>
    ''' Removes control C from the list of child controls
    ''' </summary>
    ''' <param name="C"></param>
    ''' <remarks></remarks>
    Protected Sub ListRemove(ByVal C As Control)
        m_ListPanel.Controls.Remove(C)
        ' Handlers are detached so a removed control no longer starts drags or accepts drops for
        ' this list.
        UnregisterMouseEvents(C)
    End Sub
    ''' <summary>
    ''' Removes the control at index Index from the list of child controls
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <remarks></remarks>
    Protected Sub ListRemove(ByVal Index As Integer)
        ListRemove(m_ListPanel.Controls.Item(Index))
    End Sub
    Protected Sub ListScrollTo(ByVal C As Control)
        m_ListPanel.ScrollControlIntoView(C)
    End Sub
    ''' <summary>
    ''' Returns the number of child controls in the list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property ListCount() As Integer
        Get
            ' During a drag the drop indicator is one of these children, so it is counted here and
            ' can be returned by ListGet.
            Return m_ListPanel.Controls.Count
        End Get
    End Property
    ''' <summary>
    ''' Gets the child control at the index Index
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ListGet(ByVal Index As Integer) As Control
        Return m_ListPanel.Controls.Item(Index)
    End Function
    ''' <summary>
    ''' Determines whether to put the drop indicator above or below the child
    ''' control under the mouse and moves the drop indicator.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateDropIndicator()
        Dim MousePos As Point = m_ListPanel.PointToClient(Cursor.Position)
        ' Over a gap between children nothing is found and the indicator stays where it was.
        Dim UnderCsr As Control = m_ListPanel.GetChildAtPoint(MousePos)
        If Not UnderCsr Is Nothing Then
            ' The indicator counts in the indices, so a child after it moves back one place.
            Dim UnderIndex As Integer = FindIndexOf(UnderCsr)
            If m_DropIndicatorIndex >= 0 And m_DropIndicatorIndex < UnderIndex Then UnderIndex -= 1
            If MousePos.Y > UnderCsr.Top + UnderCsr.DisplayRectangle.Height / 2 Then
                MoveDropIndicator(UnderIndex + 1)
            Else
                MoveDropIndicator(UnderIndex)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves the drop indicator control to before the specified index.  This will
    ''' rearrange the actual drop indicator control in the child collection so that
    ''' the drop indicator is before the control in the "Newindex".
    ''' </summary>
    ''' <param name="NewIndex"></param>
    ''' <remarks></remarks>
    Private Sub MoveDropIndicator(ByVal NewIndex As Integer)

        'Bounds the index to the limits of the count of child controls
        If NewIndex < 0 Then
            NewIndex = 0
        ElseIf NewIndex >= m_ListPanel.Controls.Count Then
            NewIndex = m_ListPanel.Controls.Count - 1
        End If

        'Verify we aren't just trying to move the indicator the same place it already is
        If NewIndex <> m_DropIndicatorIndex Then
            m_DropIndicatorIndex = NewIndex
            ' The indicator is added on its first move and removed when the drag leaves or stops,
            ' so it is a child of the panel only during a drag.
            If Not m_ListPanel.Controls.Contains(m_DropIndicator) Then
                m_ListPanel.Controls.Add(m_DropIndicator)
            End If
            m_ListPanel.Controls.SetChildIndex(m_DropIndicator, m_DropIndicatorIndex)
        End If
    End Sub
    Private Sub HandleListItemMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim MousePos As Point = m_ListPanel.PointToClient(Cursor.Position)
        DraggedControl = m_ListPanel.GetChildAtPoint(MousePos)
        ' The string payload is never read; the drop handlers act only while DraggedControl is
        ' set. DoDragDrop returns None when the drag is cancelled or dropped outside the list, and
        ' the drag stops here; a drop on the list stops it in HandleDragDrop.
        If DraggedControl.DoDragDrop("unused", DragDropEffects.Move Or DragDropEffects.Scroll) = DragDropEffects.None Then StopDragging(False)
    End Sub
    Private Sub HandleListItemDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If Not DraggedControl Is Nothing Then
            e.Effect = DragDropEffects.Move Or DragDropEffects.Scroll
        End If
    End Sub
    Private Sub HandlePanelDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles m_ListPanel.DragEnter
        If Not DraggedControl Is Nothing Then
            e.Effect = DragDropEffects.Move Or DragDropEffects.Scroll
            ' Only the first entry positions the indicator; later moves come from DragOver on the
            ' items.
            If m_DropIndicatorIndex < 0 Then UpdateDropIndicator()
        End If
    End Sub
    Private Sub HandleListItemDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If Not DraggedControl Is Nothing Then
            UpdateDropIndicator()
        End If
    End Sub
    Private Sub HandlePanelDragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ListPanel.DragLeave
        ' The panel also raises DragLeave when the cursor passes onto one of its children, so the
        ' indicator is removed only when no child is under the cursor.
        If Not DraggedControl Is Nothing AndAlso m_ListPanel.GetChildAtPoint(m_ListPanel.PointToClient(Cursor.Position)) Is Nothing Then
            m_ListPanel.Controls.Remove(m_DropIndicator)
            m_DropIndicatorIndex = -1
        End If
    End Sub
    Private Sub HandleDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles m_ListPanel.DragDrop
        If Not DraggedControl Is Nothing Then
            StopDragging(True)
        End If
    End Sub
    ''' <summary>
    ''' Stops or aborts the drag operation.  Move the dragged control to the drop location
    ''' if the PerformDrop is true.
    ''' </summary>
    ''' <param name="PerformDrop"></param>
    ''' <remarks></remarks>
    Private Sub StopDragging(ByVal PerformDrop As Boolean)
        ' The indicator index counts the indicator itself, so the dragged control must move before
        ' the indicator is removed. With A, indicator, B, C, dropping C at index 1 gives A, C,
        ' indicator, B, and removing the indicator leaves A, C, B.
        If PerformDrop And (m_DropIndicatorIndex >= 0) And (Not m_DraggedControl Is Nothing) Then m_ListPanel.Controls.SetChildIndex(m_DraggedControl, m_DropIndicatorIndex)
        m_DraggedControl = Nothing
        m_DropIndicatorIndex = -1
        m_ListPanel.Controls.Remove(m_DropIndicator)
    End Sub
    Private Sub RegisterMouseEvents(ByVal C As Control)
        ' AllowDrop on each item lets drag events fire over the items and not only over gaps in
        ' the panel.
        C.AllowDrop = True
        AddHandler C.MouseDown, AddressOf HandleListItemMouseDown
        AddHandler C.DragEnter, AddressOf HandleListItemDragEnter
        AddHandler C.DragOver, AddressOf HandleListItemDragOver
        AddHandler C.DragDrop, AddressOf HandleDragDrop
    End Sub
    Private Sub UnregisterMouseEvents(ByVal C As Control)
        RemoveHandler C.MouseDown, AddressOf HandleListItemMouseDown
        RemoveHandler C.DragEnter, AddressOf HandleListItemDragEnter
        RemoveHandler C.DragOver, AddressOf HandleListItemDragOver
        RemoveHandler C.DragDrop, AddressOf HandleDragDrop
    End Sub

End Class
