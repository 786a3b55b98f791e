Option Strict On

''' <summary>
''' No Equals override, so two FontStyle instances compare by reference. Page Equals does not look
''' at the font.
''' </summary>
<Serializable()> _
Public Class FontStyle

    ''' <summary>
    ''' Default font style property: False for normal.  True will make the font bold
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared DefaultBold As Boolean = False


    ''' <summary>
    ''' Default mirror style property: True is mirror style of FontStyle.  Default is false.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared DefaultMirrored As Boolean = False

    ''' <summary>
    ''' Denotes whether the font will be bold.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_IsBold As Boolean

    ''' <summary>
    ''' Denotes whether the font is mirrored.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_IsMirrored As Boolean

    ''' <summary>
    ''' Default constructor which will assign default values to the object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' The shared defaults are read at construction time. Changing them affects only fonts
        ' created afterwards.
        IsBold = DefaultBold
        IsMirrored = DefaultMirrored

    End Sub

    ''' <summary>
    ''' Constructor to assign values
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal l_IsBold As Boolean, ByVal l_IsMirrored As Boolean)

        IsBold = l_IsBold
        IsMirrored = l_IsMirrored

    End Sub


    ''' <summary>
    ''' ' Copy Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal CopySource As FontStyle)

        ' A null source throws NullReferenceException when its members are read.
        IsBold = CopySource.IsBold
        IsMirrored = CopySource.IsMirrored

    End Sub

    ''' <summary>
    ''' Defines whether the font is bold.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsBold() As Boolean

        Get

            Return m_IsBold

        End Get

        Set(ByVal value As Boolean)

            m_IsBold = value

        End Set

    End Property

    ''' <summary>
    ''' Defines whether the font is mirrored
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsMirrored() As Boolean

        Get

            Return m_IsMirrored

        End Get

        Set(ByVal value As Boolean)

            m_IsMirrored = value

        End Set

    End Property

    ''' <summary>
    ''' Overwrites toString of this object
    ''' </summary>
    ''' <returns>string equivalent</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String

        ' Results: bold only gives "Bold " with a trailing space, both gives "Bold Mirror",
        ' mirrored only gives "Mirror", and neither gives "Normal".
        Dim fontString As String = String.Empty

        If (IsBold) Then

            fontString += "Bold "

        End If

        If (IsMirrored) Then

            fontString += "Mirror"

        End If

        If (fontString.Length = 0) Then

            fontString = "Normal"

        End If


        Return fontString

    End Function


End Class
