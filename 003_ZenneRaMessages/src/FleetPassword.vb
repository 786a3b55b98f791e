Option Strict On

''' <summary>
''' The setter is private, so the password is fixed once constructed. To change it, create a new
''' instance.
''' </summary>
<Serializable()> _
Public Class FleetPassword


    ''' <summary>
    ''' Minimum password length allowed
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MinLength As Integer = 0

    ''' <summary>
    ''' Maximum password length allowed
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MaxLength As Integer = 20

    ''' <summary>
    ''' A define to indicate that no password is in place
    ''' </summary>
    ''' <remarks></remarks>
    Public Const NoPassword As String = ""


    ''' <summary>
    ''' The current password
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Password As String

    ''' <summary>
    ''' Default constructor that will contain no password
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        Password = NoPassword

    End Sub

    ''' <summary>
    ''' Constructor to assign some values
    ''' </summary>
    ''' <param name="pass"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal pass As String)

        ' Null throws ArgumentNullException, and more than 20 characters throws
        ' ArgumentOutOfRangeException.
        Password = pass

    End Sub

    ''' <summary>
    ''' Gets or sets the password.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <exception cref="ArgumentNullException">If null is passed in</exception>
    ''' <exception cref="ArgumentOutOfRangeException">If string length is less then 
    ''' MinLength or greater then MaxLength</exception>
    ''' <remarks>Password length can be 0</remarks>
    Public Property Password() As String

        Get

            Return m_Password

        End Get

        Private Set(ByVal value As String)

            If (value Is Nothing) Then

                Throw New ArgumentNullException()

            End If

            ' MinLength is 0, so only the upper bound can reject a value.
            If (value.Length < MinLength Or value.Length > MaxLength) Then

                Throw New ArgumentOutOfRangeException("Password")

            End If

            m_Password = value

        End Set

    End Property

    ''' <summary>
    ''' Overrides equals comparison to compare print value
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks>Passwords are case sensitive</remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        Dim otherPass As FleetPassword = TryCast(obj, FleetPassword)

        If (otherPass Is Nothing) Then

            Return MyBase.Equals(obj)

        End If


        ' String.Equals compares ordinally, so case matters and culture plays no part.
        Return otherPass.Password.Equals(Password())

    End Function

    ''' <summary>
    ''' Overrides GetHashCode for this object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetHashCode() As Integer

        ' Hashes the same string that Equals compares, which keeps the two consistent.
        Return Password.GetHashCode


    End Function
End Class
