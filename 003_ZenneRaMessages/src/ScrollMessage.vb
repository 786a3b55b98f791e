''' <summary>
''' Defines a scroll-type message that carries one ScrollPage of up to 600 characters. The page is
''' created in the constructor and cannot be replaced with Nothing. DeepClone gives the clone its
''' own page copy, and equality and hashing combine the name, number, module id and page text.
''' </summary>
<Serializable()> _
Public Class ScrollMessage
    Inherits Message

    Private m_Page As ScrollPage

    Public Sub New()
        MyBase.New(TypeEnum.Scroll)
        m_Page = New ScrollPage()
    End Sub

    Property Page() As ScrollPage
        Get
            Return m_Page
        End Get
        Set(ByVal value As ScrollPage)
            If value Is Nothing Then Throw New ArgumentNullException()
            m_Page = value
        End Set
    End Property

    ''' <summary>
    ''' The clone gets a page object separate from the original's, so editing one page's text leaves
    ''' the other unchanged.
    ''' </summary>
    Public Overrides Function DeepClone() As Message
        Dim l_MsgClone As ScrollMessage
        l_MsgClone = DirectCast(MyBase.DeepClone(), ScrollMessage)
        l_MsgClone.Page = DirectCast(Page.DeepCopy(), ScrollPage)
        Return l_MsgClone
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("Scroll Message (msg #{0})", Number)
    End Function

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim l_ScrollMsg As ScrollMessage

        l_ScrollMsg = TryCast(obj, ScrollMessage)
        If l_ScrollMsg IsNot Nothing Then
            ' And does not short-circuit, so all four parts are evaluated; Owner is not compared.
            Return Name.Equals(l_ScrollMsg.Name) And _
             Number = l_ScrollMsg.Number And _
             ModuleId = l_ScrollMsg.ModuleId And _
             Page.Equals(l_ScrollMsg.Page)
        Else
            Return MyBase.Equals(obj)
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer

        ' The hash uses the same four parts that Equals compares, so equal scroll messages hash
        ' alike.
        Return Name.GetHashCode() Xor _
         Number Xor _
         CByte(ModuleId) Xor _
         Page.GetHashCode()
    End Function
End Class

<Serializable()> _
Public Class ScrollPage
    Inherits MessagePage

    Public Const TextMaximum As Integer = 600

    Public Sub New()
    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' Exactly 600 characters are accepted; 601 throws ArgumentException.
            If value.Length > TextMaximum Then Throw New ArgumentException( _
             String.Format("Text length is too long {0}", value.Length))
            MyBase.Text = value
        End Set
    End Property

    Public Overrides Function DeepCopy() As MessagePage
        Return MyBase.DeepCopy()
    End Function

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim l_Page As ScrollPage
        l_Page = TryCast(obj, ScrollPage)
        ' Two pages are equal when their text matches with letter case respected. Anything that is
        ' not a ScrollPage goes to the base comparison.
        If l_Page IsNot Nothing Then Return Text.Equals(l_Page.Text)
        Return MyBase.Equals(obj)
    End Function

    Public Overloads Overrides Function GetHashCode() As Integer
        Return Text.GetHashCode()
    End Function

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
