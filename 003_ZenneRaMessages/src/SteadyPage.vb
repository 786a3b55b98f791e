''' <summary>
''' Holds the justification and text of one steady-message page and limits the text by font: at most
''' 16 characters normally and 8 when Font.IsBold is true, with longer text rejected by
''' ArgumentException. The limit is checked against the font in effect when Text is set, so the font
''' has to be set first, and switching to bold later does not recheck stored text. New pages start
''' with DefaultJustification. Comparing with another SteadyPage looks at justification and text
''' only. DeepCopy defers to the base class, and ToString returns the text.
''' </summary>
<Serializable()> _
Public Class SteadyPage
    Inherits MessagePage

#Region " Constructors "
    Public Sub New()
        Me.Justification = DefaultJustification
    End Sub
#End Region

#Region " Constants "
    Public Const NormalTextMaximum As Integer = 16
    Public Const BoldTextMaximum As Integer = 8
#End Region

#Region " Variables "
    Private m_Justification As JustificationEnum
#End Region

#Region " Properties "
    Public Property Justification As JustificationEnum
        Get
            Return m_Justification
        End Get
        Set(ByVal value As JustificationEnum)
            m_Justification = value
        End Set
    End Property

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            If (Me.Font.IsBold) Then
                If (value.Length > BoldTextMaximum) Then
                    Throw New ArgumentException(String.Format("Text length is too long {0}", value.Length))
                End If
            Else
                If (value.Length > NormalTextMaximum) Then
                    Throw New ArgumentException(String.Format("Text length is too long {0}", value.Length))
                End If
            End If

            MyBase.Text = value
        End Set
    End Property
#End Region

#Region " Methods "
    Public Overrides Function DeepCopy() As MessagePage
        Return MyBase.DeepCopy
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim l_Return As Boolean

        Dim l_Page As SteadyPage = TryCast(obj, SteadyPage)
        If (l_Page Is Nothing) Then
            l_Return = MyBase.Equals(obj)
        Else
            l_Return = (Me.Justification = l_Page.Justification And Me.Text.Equals(l_Page.Text))
        End If

        Return l_Return
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.Justification Xor Me.Text.GetHashCode
    End Function

    Public Overrides Function ToString() As String
        Return Me.Text
    End Function
#End Region

End Class
