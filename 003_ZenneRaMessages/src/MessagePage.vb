Option Strict On

''' <summary>
''' Defines the base class for all message pages
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public MustInherit Class MessagePage


    ''' <summary>
    ''' The text of this page
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Text As String

    ''' <summary>
    ''' The font to apply to this page
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Font As FontStyle


    ''' <summary>
    ''' The default justification to assign to all MessagePages instances
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared DefaultJustification As JustificationEnum = JustificationEnum.Left

    ''' <summary>
    ''' Default text justification for this message.
    ''' </summary>
    ''' <remarks></remarks>
    Enum JustificationEnum
        ''' <summary>
        ''' Explicit values 0 to 2. Page hash codes fold these numbers in.
        ''' </summary>
        Left = 0
        Center = 1
        Right = 2
    End Enum


    ''' <summary>
    ''' Default constructor which will assign default values to the object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' Font must be set before Text, because derived Text setters read Font.IsBold. This
        ' constructor runs before the derived constructor body, so swapping these lines would fail
        ' on a null Font.
        Font = New FontStyle()
        Text = String.Empty

    End Sub

    ''' <summary>
    ''' Gets or sets the text to display with this page.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property Text() As String

        Get

            Return m_Text

        End Get

        Set(ByVal value As String)

            ' Null text is rejected. An empty string is accepted and is the default.
            If (value Is Nothing) Then

                Throw New ArgumentNullException("Text cannot be null")

            End If

            m_Text = value


        End Set

    End Property

    ''' <summary>
    ''' Gets or set the font style to use when displaying this Page.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Font() As FontStyle

        Get

            Return m_Font

        End Get

        Set(ByVal value As FontStyle)

            If (value Is Nothing) Then

                Throw New ArgumentNullException("Font")

            End If

            m_Font = value

        End Set

    End Property

    ''' <summary>
    ''' Creates a new instance of this object which is a copy of this instance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function DeepCopy() As MessagePage

        ' MemberwiseClone would share the FontStyle, so the font is copied. Changing bold on the
        ' copy then leaves the original untouched.
        Dim copy As MessagePage = CType(Me.MemberwiseClone(), MessagePage)
        copy.Font = New FontStyle(Font)

        Return copy

    End Function


End Class
