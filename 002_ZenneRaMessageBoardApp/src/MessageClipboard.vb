' Keeps a pending cut or copy of the messages selected in one tab and pastes deep clones of them
' into another tab. Cut and Copy record the operation, the source tab and its selected list. Paste
' checks room and name clashes in the target before changing anything, then clones, renumbers and
' adds each message, deleting the original when cutting. After a cut is pasted the list is cleared
' so CanPaste turns false, while a copy can be pasted again and again.
Imports ZenneRa.Messages

Public Class MessageClipboard

#Region " Member Data "
    Public Enum OperationEnum
        Cut = 0
        Copy = 1
    End Enum
    ''' <summary>
    ''' Nothing until Cut or Copy is first called, and set back to Nothing once a cut is pasted;
    ''' CanPaste reads only this field.
    ''' </summary>
    Private m_SourceMessageList As List(Of Message)
    Private m_SourceTab As MessageSetTab = Nothing
    Private m_Operation As MessageClipboard.OperationEnum
#End Region

#Region " Public Interface "

    ''' <summary>
    ''' The list is whatever SelectedMessages returns at this moment; a Nothing tab gives an empty
    ''' list, which still counts as pasteable.
    ''' </summary>
    Public Sub Cut(ByVal TabSource As MessageSetTab)
        Me.m_Operation = OperationEnum.Cut
        Me.m_SourceTab = TabSource
        If m_SourceTab Is Nothing Then
            m_SourceMessageList = New List(Of Message)
        Else
            m_SourceMessageList = m_SourceTab.SelectedMessages
        End If
    End Sub

    Public Sub Copy(ByVal TabSource As MessageSetTab)
        Me.m_Operation = OperationEnum.Copy
        Me.m_SourceTab = TabSource
        If m_SourceTab Is Nothing Then
            m_SourceMessageList = New List(Of Message)
        Else
            m_SourceMessageList = m_SourceTab.SelectedMessages
        End If
    End Sub

    Public ReadOnly Property CanPaste() As Boolean
        Get
            ' True after any Cut or Copy, even with an empty list.
            Return (m_SourceMessageList Is Nothing) = False
        End Get
    End Property

    Public ReadOnly Property Operation() As OperationEnum
        Get
            Return Me.m_Operation
        End Get
    End Property

    Public ReadOnly Property Messages() As List(Of Message)
        Get
            Return Me.m_SourceMessageList
        End Get
    End Property

    Public Sub Paste(ByVal TargetTab As MessageSetTab)
        If Me.CanPaste = False Then
            Throw New InvalidOperationException("Cannot paste because source list is empty")
        End If
        ' The target needs room for every message pasted: 510 messages take two more, not three.
        If TargetTab.MsgSet.Count + m_SourceMessageList.Count > 512 Then
            MessageBox.Show("Unable to paste because this message file does not have enough room.", _
                            "Paste Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Check for unique names
        For Each msg As Message In m_SourceMessageList
            ' Every name is checked before any message is added, so a clash leaves the target
            ' unchanged.
            If TargetTab.MsgSet.IsMessageNameUnique(msg.Name) = False Then
                MessageBox.Show(String.Format("Unable to paste into this message file because a message named {0} already exists.", msg.Name), _
                                "Paste Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next

        Dim CloneOfMessage As Message = Nothing
        For Each msgOrig As Message In m_SourceMessageList
            Try
                ' The target gets a clone so the source message is left as it was, and the clone
                ' takes the target's lowest free number.
                CloneOfMessage = msgOrig.DeepClone()

                ' Locate a number that is available
                CloneOfMessage.Number = TargetTab.MsgSet.GetLowestUnassignedNumber(0)

                ' Add message to new message set.
                TargetTab.MsgSet.Add(CloneOfMessage)
            Catch ex As Exception
                MessageBox.Show(String.Format("The following error occurred while pasting: {0}.", ex.Message), _
                                "Paste Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Messages already pasted stay in the target, and the failing message is not
                ' deleted from its source.
                Exit For
            End Try

            ' If operation is cut, delete from source tab.
            If Me.m_Operation = OperationEnum.Cut Then
                ' Runs only after the clone was added, so a cut never loses a message.
                m_SourceTab.MsgSet.Delete(msgOrig, True)
            End If ' /end if source tab type is cut
        Next
        ' This also runs after a failed paste: if a cut of three fails on the third, two have
        ' moved and the third cannot be pasted again.
        If Me.m_Operation = OperationEnum.Cut Then
            ' Remove list of paste items so this instance cannot paste again
            m_SourceMessageList = Nothing
        End If ' \end if source tab type is cut
    End Sub

#End Region  ' /end public interface


End Class
