Option Strict On

''' <summary>
''' Exception that is thrown when the user attempts to add a message to a list that has
''' a message with the same name.
''' </summary>
''' <remarks></remarks>
Public Class MessageNameNotUniqueException
    Inherits Exception

    ''' <summary>
    ''' The name of the message that caused this exception
    ''' </summary>
    ''' <remarks></remarks>
    Private m_MessageName As String

    ''' <summary>
    ''' Constructor to create this exception
    ''' </summary>
    ''' <param name="Name">The name of the message causing this exception</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Name As String)

        ' The name is also kept on its own so callers can read it without parsing the message. A
        ' null name formats as an empty string.
        MyBase.New(String.Format("A message with the name {0} already exists", Name))

        m_MessageName = Name

    End Sub

    ''' <summary>
    ''' Gets the name of the message that caused this exception
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property MessageName() As String

        Get

            Return m_MessageName

        End Get

    End Property

End Class
