Option Strict On

''' <summary>
''' Abstract class which defines the messageing interface which all classes should implement.
''' All message classes should inherit from this base class.
''' </summary>
''' <remarks>
''' This class also provides a number of useful shared methods for working with messages
''' </remarks>
<Serializable()> _
Public MustInherit Class Message


    ''' <summary>
    ''' Maximum number of chars allowed in a messages name
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MaxNameLength As Integer = 20


    ''' <summary>
    ''' The name of this message
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Name As String

    ''' <summary>
    ''' Contains information regarding what type of message this is
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Type As TypeEnum

    ''' <summary>
    ''' Contains information on what device this message should be applied too
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ModuleId As ModuleIdEnum

    ''' <summary>
    ''' The message number which to assign to this message
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Number As Integer

    ''' <summary>
    ''' Defines the start and end date for this message
    ''' </summary>
    ''' <remarks>The message will only play on dates between these restrictions</remarks>
    Private m_DateRestriction As DateRestriction

    ''' <summary>
    ''' Defines the list which contains this message
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()> Private m_Owner As MessageSet


    ''' <summary>
    ''' The message type
    ''' </summary>
    ''' <remarks></remarks>
    Enum TypeEnum

        ''' <summary>
        ''' Explicit values. Equals picks the derived comparison by this value, and the constructor
        ''' stores it without checking it.
        ''' </summary>
        Steady = 0
        Scroll = 1
        Flash = 2
        Advanced = 3

    End Enum

    ''' <summary>
    ''' The module(s) this message can be applied too
    ''' </summary>
    ''' <remarks></remarks>
    Enum ModuleIdEnum As Byte

        ''' <summary>
        ''' Stored as one byte, and derived GetHashCode methods fold this byte into the hash. New
        ''' messages default to Both.
        ''' </summary>
        Front = &H9D
        Rear = &H9E
        Both = &H9F

    End Enum


    ''' <summary>
    ''' Default construct which will assign default/0 values to the object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef InType As TypeEnum)

        ' Type has no setter, so the value given here is fixed for the life of the message.
        m_Type = InType
        ' Assigned through the properties so the same checks apply as for callers. Owner is still
        ' Nothing here, so setting Number does not touch any MessageSet.
        Name = String.Empty
        ModuleId = ModuleIdEnum.Both
        Number = 0
        ' Nothing means no date restriction, so the message is not limited to a date range.
        m_DateRestriction = Nothing

    End Sub


    ''' <summary>
    ''' Gets or sets the name of this message
    ''' </summary>
    ''' <remarks>
    ''' The name must be less then or equal to MaxNameLength characters in length.  Throws
    ''' and Exception if it is of a length
    ''' 
    ''' Also this name will be upper cases automatically and after that will be trimmed of 
    ''' any trainling whitespace
    ''' </remarks>
    Public Property Name() As String

        Get

            Return m_Name

        End Get

        Set(ByVal value As String)

            ' Length is checked before upper casing and trimming, so trailing spaces count toward
            ' the 20 char limit. For example, 18 letters plus 3 spaces is rejected even though
            ' only 18 chars would be stored.
            If (value Is Nothing) Then

                Throw New ArgumentNullException("Name")

            End If

            If (value.Length > MaxNameLength) Then

                Throw New ArgumentException("Name is too long")

            End If

            ' Only spaces are removed, and only from the end. Tabs and leading spaces are kept.
            m_Name = value.ToUpper()

            'Trim excess white space
            m_Name = m_Name.TrimEnd(New Char() {" "c})

        End Set

    End Property

    ''' <summary>
    ''' Gets the Message type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property Type() As TypeEnum

        Get

            Return m_Type

        End Get

    End Property

    ''' <summary>
    ''' Gets or sets the HMN for this message.
    ''' </summary>
    ''' <remarks>
    ''' Valid values can be retrieved from FleetConfiguration.CurrentFleet
    ''' </remarks>
    Public Property Number() As Integer

        Get


            Return m_Number

        End Get

        Set(ByVal value As Integer)

            ' Valid range is 0 to 511 inclusive, 512 numbers in all.
            If (value < 0 Or value > MessageSet.MaxMessageNumber) Then

                Throw New ArgumentException( _
                    String.Format("A message number of {0} is not valid", value))

            End If

            ' Assigning the current number again does nothing, so the owning list is not told
            ' about it.
            If (value <> m_Number) Then

                m_Number = value

                ' The field is updated first, then the MessageSet indexer is called with the new
                ' number.
                If (Owner IsNot Nothing) Then

                    'We are already in a list so we need to update the index
                    Owner(value) = Me

                End If

            End If

        End Set

    End Property

    ''' <summary>
    ''' Gets or sets the Module Id for which Devices to apply this message
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ModuleId() As ModuleIdEnum

        Get

            Return m_ModuleId

        End Get

        Set(ByVal value As ModuleIdEnum)

            m_ModuleId = value

        End Set

    End Property

    ''' <summary>
    ''' Gets or sets the DateRestriction for this message
    ''' </summary>
    ''' <remarks>
    ''' Null indicates that there is no DateRestriction in place for this message.
    ''' </remarks>
    Public Property DateRestriction() As DateRestriction

        Get

            Return m_DateRestriction

        End Get

        Set(ByVal value As DateRestriction)

            m_DateRestriction = value

        End Set

    End Property

    ''' <summary>
    ''' Get or sets the list which contains which this message
    ''' </summary>
    ''' <remarks>
    ''' This property is restricted to internal because we do not want users of this object
    ''' set the message owner.  This is because they should not be intimate with how the 
    ''' work works.
    ''' 
    ''' A message can only be owned by one list.  Therefore you cannot add the same instance
    ''' of the message to multiple lists.  To work with multiple lists you need to create
    ''' a deep clone of the message for each list.
    '''  
    ''' </remarks>
    Public Property Owner() As MessageSet

        Get

            Return m_Owner

        End Get

        Friend Set(ByVal value As MessageSet)

            ' Setting Nothing always succeeds and releases the message. Setting the same owner
            ' again is allowed. A different owner while one is already set throws.
            If (value IsNot Nothing AndAlso m_Owner IsNot Nothing) Then

                If (Not Object.ReferenceEquals(m_Owner, value)) Then

                    Throw New InvalidOperationException( _
                        "Another message list already owns this message")

                End If

            End If

            m_Owner = value

        End Set

    End Property

    ''' <summary>
    ''' Creates a copy of this instance which is distinct from this object.
    ''' </summary>
    ''' <returns>A deep copy of this object.</returns>
    ''' <remarks>
    ''' This is similar to CLONE except that this method is intended to be overridden by 
    ''' derived classes.  After overriding this method all derived classes should call
    ''' it using conventually syntex.
    ''' </remarks>
    Public Overridable Function DeepClone() As Message

        'Make a copy of our self
        Dim copy As Message = CType(Me.MemberwiseClone, Message)

        'Remove our owner
        copy.Owner = Nothing

        ' MemberwiseClone is shallow, so the clone shares the DateRestriction and any page list
        ' until a derived override replaces it. Owner is cleared so the copy can join a different
        ' MessageSet without the owner check throwing.
        Return copy

    End Function

    ''' <summary>
    ''' Override equals to match for all values of the message
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        ' An object that is not a Message falls back to reference equality.
        Dim otherMessage As Message = TryCast(obj, Message)

        If (otherMessage Is Nothing) Then

            Return MyBase.Equals(obj)


        ElseIf (Type <> otherMessage.Type) Then

            Return False

        End If

        ' Dispatches to the other message's own Equals, passing this one, so the comparison rules
        ' live in each derived class.
        Select Case Type

            Case TypeEnum.Steady

                Dim otherSteady As SteadyMessage = CType(otherMessage, SteadyMessage)

                Return otherSteady.Equals(Me)

            Case TypeEnum.Scroll

                Dim otherScroll As ScrollMessage = CType(otherMessage, ScrollMessage)

                Return otherScroll.Equals(Me)

            Case TypeEnum.Flash

                Dim otherFlash As FlashMessage = CType(otherMessage, FlashMessage)

                Return otherFlash.Equals(Me)

            Case TypeEnum.Advanced

                Dim otherAdvanced As AdvancedMessage = CType(otherMessage, AdvancedMessage)

                Return otherAdvanced.Equals(Me)

            Case Else

                Return False

        End Select

    End Function


End Class
