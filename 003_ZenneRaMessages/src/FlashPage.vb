Option Strict On

''' <summary>
''' Defines a message page for a flash message
''' 
''' Note: A flash message is either on or off at any given point in time.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class FlashPage
    Inherits MessagePage


    ''' <summary>
    ''' The justification of this page
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Justification As JustificationEnum


    ''' <summary>
    ''' Maximum number of text for normal font
    ''' </summary>
    ''' <remarks></remarks>
    Public Const NormalTextMaximum As Integer = 16

    ''' <summary>
    ''' Maximum number of text for bold font
    ''' </summary>
    ''' <remarks></remarks>
    Public Const BoldTextMaximum As Integer = 8


    ''' <summary>
    ''' Default constructor that will set class to default values
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' The base constructor has already set Font and an empty Text before this runs.
        Justification = DefaultJustification
    End Sub


    ''' <summary>
    ''' Gets or sets the justification of this page
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Justification() As JustificationEnum

        Get

            Return m_Justification

        End Get

        Set(ByVal value As JustificationEnum)

            m_Justification = value

        End Set

    End Property

    ''' <summary>
    ''' Gets and sets the Advanced message Text
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Overrides Property Text() As String
        Get

            Return MyBase.Text

        End Get
        Set(ByVal value As String)

            ' The limit depends on the font at the moment of assignment: 8 chars when bold, 16
            ' otherwise. For example, a 12 char text is accepted only while the font is not bold.
            If (Font.IsBold) Then

                If (value.Length > BoldTextMaximum) Then

                    Throw New ArgumentException( _
                                        String.Format("Text length is too long {0}", value.Length))

                End If

            Else

                If (value.Length > NormalTextMaximum) Then

                    Throw New ArgumentException( _
                                        String.Format("Text length is too long {0}", value.Length))
                End If

            End If

            MyBase.Text = value

        End Set
    End Property

    ''' <summary>
    ''' Creates a new instance of this object which is a copy of this instance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DeepCopy() As MessagePage

        ' Justification is a value field already copied by MemberwiseClone, so the base copy is
        ' complete.
        Return MyBase.DeepCopy()

    End Function

    ''' <summary>
    ''' Overrides equal to compare all values
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        Dim otherPage As FlashPage = TryCast(obj, FlashPage)

        If (otherPage Is Nothing) Then

            Return MyBase.Equals(obj)

        End If

        ' Font is not compared, so pages that differ only in bold or mirroring are equal.
        Dim sameVal As Boolean = _
            (Justification = otherPage.Justification And _
            Text.Equals(otherPage.Text))

        Return sameVal


    End Function

    ''' <summary>
    ''' Override GetHashCode 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetHashCode() As Integer

        ' Example: Center (1) flips the low bit of the text hash, while Left (0) leaves the text
        ' hash unchanged.
        Return CInt(Justification) Xor _
                Text.GetHashCode

    End Function
    ''' <summary>
    ''' String representation of the object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String

        Return Text

    End Function
End Class
