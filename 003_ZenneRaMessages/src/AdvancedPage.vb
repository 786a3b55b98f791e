Option Strict On

''' <summary>
''' Defines an advanced message.
''' 
''' Note: Advanced messages are meant to be turned off and on in barium file.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class AdvancedPage
    Inherits MessagePage


    ''' <summary>
    ''' Scroll one direction
    ''' </summary>
    ''' <remarks></remarks>
    Enum DirectionEnum

        ''' <summary>
        ''' Implicit values 0 to 6 in declaration order. Inserting a member shifts every later
        ''' value, which changes hashes and any stored numbers.
        ''' </summary>
        None
        Left
        Right
        Up
        Down
        InScroll
        OutScroll

    End Enum


    ''' <summary>
    ''' Range of possible values of the speed
    ''' </summary>
    ''' <remarks></remarks>
    Enum ScrollSpeedEnum

        ''' <summary>
        ''' Explicit values 0 to 3. The constructor default is VerySlow (3).
        ''' </summary>
        VeryFast = 0
        Fast = 1
        Slow = 2
        VerySlow = 3

    End Enum


    ''' <summary>
    ''' The Scroll on direction of this page
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ScrollOnDirection As DirectionEnum

    ''' <summary>
    ''' How fast the message should scroll on
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ScrollOnSpeed As ScrollSpeedEnum

    ''' <summary>
    ''' How long the message should be turned on between cycles
    ''' </summary>
    ''' <remarks></remarks>
    Private m_TimeOn As Integer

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
    ''' Minimum value of time on
    ''' </summary>
    ''' <remarks></remarks>
    Public Const TimeOnMinimum As Integer = 100

    ''' <summary>
    ''' Maximum value of time on
    ''' </summary>
    ''' <remarks></remarks>
    Public Const TimeOnMaximum As Integer = 5000

    ''' <summary>
    ''' Default constructor for the Class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' The base constructor has already set Font and an empty Text. These go through the
        ' properties, so the TimeOn of 1000 is checked against 100 to 5000.
        Justification = DefaultJustification
        ScrollOnDirection = DirectionEnum.None
        ScrollOnSpeed = ScrollSpeedEnum.VerySlow
        TimeOn = 1000

    End Sub

    ''' <summary>
    ''' Gets or sets the scroll direction
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ScrollOnDirection() As DirectionEnum

        Get

            Return m_ScrollOnDirection

        End Get

        Set(ByVal value As DirectionEnum)

            m_ScrollOnDirection = value

        End Set

    End Property

    ''' <summary>
    ''' Gets or sets the scroll on speed
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ScrollOnSpeed() As ScrollSpeedEnum

        Get

            Return m_ScrollOnSpeed

        End Get

        Set(ByVal value As ScrollSpeedEnum)

            m_ScrollOnSpeed = value

        End Set

    End Property


    ''' <summary>
    ''' Gets or sets time on between advanced page cycles
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TimeOn() As Integer

        Get

            Return m_TimeOn

        End Get


        Set(ByVal value As Integer)

            ' 100 to 5000 inclusive. The constructor default of 1000 lies inside this range.
            If (value < TimeOnMinimum Or value > TimeOnMaximum) Then

                Throw New ArgumentException( _
                    String.Format("A value of {0} is not valid for TimeOn", value))

            End If

            m_TimeOn = value

        End Set
    End Property

    ''' <summary>
    ''' Gets or sets justification of this page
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

        ' Every added field is a value already copied by MemberwiseClone, so only the base font
        ' copy is needed.
        Return MyBase.DeepCopy()

    End Function

    ''' <summary>
    ''' Overrides equal to compare all values
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        Dim otherPage As AdvancedPage = TryCast(obj, AdvancedPage)

        If (otherPage Is Nothing) Then

            Return MyBase.Equals(obj)

        End If

        ' Font is not compared, so pages that differ only in bold or mirroring are equal.
        Dim sameVal As Boolean = _
            (Justification = otherPage.Justification And _
            ScrollOnDirection() = otherPage.ScrollOnDirection() And _
           ScrollOnSpeed() = otherPage.ScrollOnSpeed() And _
           TimeOn() = otherPage.TimeOn() And _
           Text.Equals(otherPage.Text))

        Return sameVal


    End Function

    ''' <summary>
    ''' Override GetHashCode 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetHashCode() As Integer

        ' Example: Center (1), Left (1), Fast (1) and TimeOn 1000 give 1 Xor 1 Xor 1 Xor 1000 =
        ' 1001, which is then combined with the text hash. The small enum values can cancel each
        ' other, so TimeOn and the text do most of the spreading.
        Return CInt(Justification) Xor _
            CInt(ScrollOnDirection()) Xor _
            CInt(ScrollOnSpeed()) Xor _
            TimeOn() Xor _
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
