' Represents a steady message whose content is one SteadyPage, with deep cloning, equality and
' hashing over the name, number, module id and page. The constructor creates the page, and the
' Page setter rejects Nothing.
Imports ZenneRa.Messages.Serialization

<Serializable()> _
Partial Public Class SteadyMessage
    Inherits Message

    Private m_Page As SteadyPage

    Public Sub New()
        MyBase.New(TypeEnum.Steady)
        m_Page = New SteadyPage()
    End Sub

    Public Property Page As SteadyPage
        Get
            Return m_Page
        End Get
        Set(ByVal value As SteadyPage)
            If value Is Nothing Then
                Throw New ArgumentNullException()
            End If
            m_Page = value
        End Set
    End Property

    ''' <summary>
    ''' Both DirectCasts throw InvalidCastException unless the base clone is a SteadyMessage and
    ''' DeepCopy returns a SteadyPage.
    ''' </summary>
    Public Overrides Function DeepClone() As Message
        Dim l_NewMessage As SteadyMessage = DirectCast(MyBase.DeepClone, SteadyMessage)
        l_NewMessage.Page = DirectCast(Page.DeepCopy, SteadyPage)
        Return l_NewMessage
    End Function

    Public Overrides Function ToString() As String
        ' For Number 3 this gives "Steady Message (msg #3)".
        Return String.Format("Steady Message (msg #{0})", Me.Number)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim l_Return As Boolean

        Dim l_SteadyMsg As SteadyMessage = TryCast(obj, SteadyMessage)
        If l_SteadyMsg Is Nothing Then
            l_Return = MyBase.Equals(obj)
        Else
            ' Because this uses And, not AndAlso, every comparison runs even after an earlier one
            ' is False.
            l_Return = (Name.Equals(l_SteadyMsg.Name) And Number = l_SteadyMsg.Number And ModuleId = l_SteadyMsg.ModuleId And Page.Equals(l_SteadyMsg.Page))
        End If

        Return l_Return
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' This XORs the same four values that Equals compares, so equal messages hash alike. Equal
        ' Number and ModuleId values cancel each other out, for example 7 Xor 7 = 0.
        Return Name.GetHashCode Xor Number Xor ModuleId Xor Page.GetHashCode
    End Function

End Class
