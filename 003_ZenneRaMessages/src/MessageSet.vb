''' <summary>
''' Holds up to 512 messages in fixed slots numbered 0 to 511, together with the set's name, numeric
''' password, fleet password and timestamp. A message's slot index is its number. The indexer, Add,
''' Delete and Swap move messages between slots and keep each stored message's Number and Owner
''' matched to its slot. Each change to the slots is reported through a single ListChanged event
''' that lists the affected numbers. Enumeration walks the slots in ascending order and skips empty
''' ones, and Equals and GetHashCode compare sets by their contents.
''' </summary>
<Serializable()> _
Public Class MessageSet
    Implements IEnumerable(Of Message)

    ''' <summary>
    ''' Slots run from 0 to this value inclusive, which gives 512 of them; the indexer rejects
    ''' higher numbers.
    ''' </summary>
    Public Const MaxMessageNumber As Integer = 511
    Public Const MaxNameLength As Integer = 20
    ''' <summary>
    ''' Zero means an empty password is accepted.
    ''' </summary>
    Public Const MinPasswordLength As Integer = 0
    Public Const MaxPasswordLength As Integer = 20
    ''' <summary>
    ''' Indexed by message number, with Nothing marking a free slot. The constructor fills all 512
    ''' entries and every later write here assigns by index, so the list keeps that length and
    ''' IndexOf on it gives a message's number.
    ''' </summary>
    Private ReadOnly m_MessageLookup As List(Of Message)
    Private m_Name As String = String.Empty
    Private m_Time As Date
    Private m_Password As String = String.Empty
    Private m_FleetPassword As New FleetPassword()

    ''' <summary>
    ''' Handlers are left out when the set is serialized, so a deserialized set starts with no
    ''' subscribers.
    ''' </summary>
    <NonSerialized()> _
    Public Event ListChanged As EventHandler(Of MessageListChangeEventArgs)

    Public Sub New()
        m_MessageLookup = New List(Of Message)

        m_Time = Date.Now
        For l_Counter As Integer = 0 To MaxMessageNumber
            m_MessageLookup.Add(Nothing)
        Next
    End Sub

    Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            ' An empty name is allowed; only null and names over 20 characters are rejected.
            If value Is Nothing Then Throw New ArgumentNullException("Name")
            If value.Length > MaxNameLength Then Throw New ArgumentOutOfRangeException("Name")
            m_Name = value
        End Set
    End Property

    Property Time() As Date
        Get
            Return m_Time
        End Get
        Set(ByVal value As Date)
            m_Time = value
        End Set
    End Property

    Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("Password")
            If value.Length() < MinPasswordLength Or _
             value.Length() > MaxPasswordLength Then _
              Throw New ArgumentOutOfRangeException("Password")
            ' Only digits are accepted, so "0042" passes and "12a" throws ArgumentException.
            ' Char.IsDigit also accepts decimal digits from other scripts.
            For Each l_Char As Char In value
                If Not Char.IsDigit(l_Char) Then _
                 Throw New ArgumentException("Password contains non-numeric character")
            Next
            m_Password = value
        End Set
    End Property

    Property FleetPassword() As FleetPassword
        Get
            Return m_FleetPassword
        End Get
        Set(ByVal value As FleetPassword)
            If value Is Nothing Then Throw New ArgumentNullException("FleetPassword")
            m_FleetPassword = value
        End Set
    End Property

    Default Public Property Item(ByVal Number As Integer) As Message
        Get
            ' Numbers above 511 throw InvalidOperationException here; negative numbers reach the
            ' List indexer, which throws ArgumentOutOfRangeException.
            If Number > MaxMessageNumber Then Throw New InvalidOperationException( _
             String.Format("Number {0} is out of range (maximum is {1})", _
             Number, MaxMessageNumber))
            Return m_MessageLookup.Item(Number)
        End Get
        Set(ByVal value As Message)
            Dim l_ChangedNumbers As New List(Of Integer)
            Dim l_OldMessageNum As Integer

            If Number > MaxMessageNumber Then Throw New InvalidOperationException( _
             String.Format("Number {0} is out of range (maximum is {1})", _
             Number, MaxMessageNumber))
            ' Storing the message that already sits in the slot changes nothing and raises no
            ' event. It also means that when value is Nothing below, the slot is known to be
            ' occupied.
            If ReferenceEquals(Item(Number), value) Then Exit Property
            If value Is Nothing Then
                ' The removed message is detached by clearing its Owner before the slot is
                ' emptied.
                Item(Number).Owner = Nothing
                m_MessageLookup.Item(Number) = value
                l_ChangedNumbers.Add(Number)
            Else
                ' GetNumber relies on List.IndexOf, which compares with Equals, so a message equal
                ' in value to a stored one counts as already present and is moved out of that
                ' slot. Example: a message in slot 3 stored into slot 7 empties slot 3, and the
                ' event lists 3 and 7.
                l_OldMessageNum = GetNumber(value)
                ' Only a message new to the set has its name checked. A stored message that holds
                ' the newcomer's current Number is ignored in that check.
                If l_OldMessageNum >= 0 Then
                    m_MessageLookup.Item(l_OldMessageNum) = Nothing
                    l_ChangedNumbers.Add(l_OldMessageNum)
                ElseIf Not IsMessageNameUnique(value.Name, value.Number) Then
                    Throw New MessageNameNotUniqueException(value.Name)
                End If

                ' A different message in this slot is replaced and leaves the set.
                If m_MessageLookup.Item(Number) IsNot Nothing Then m_MessageLookup.Item(Number).Owner = Nothing
                value.Owner = Me
                m_MessageLookup.Item(Number) = value
                value.Number = Number

                l_ChangedNumbers.Add(Number)
            End If

            ' The list holds the vacated number first, when there is one, and then the filled or
            ' cleared number.
            RaiseEvent ListChanged(Me, New MessageListChangeEventArgs(l_ChangedNumbers))
        End Set
    End Property

    ''' <summary>
    ''' Scans upward from StartNumber and returns the first free slot. It returns -1 when every slot
    ''' from there to 511 is taken, and also when StartNumber is above 511.
    ''' </summary>
    Public Function GetLowestUnassignedNumber(ByVal StartNumber As Integer) As Integer
        For l_Counter As Integer = StartNumber To MaxMessageNumber
            If Item(l_Counter) Is Nothing Then Return l_Counter
        Next
        Return -1
    End Function

    Public Function GetLowestUnassignedNumber() As Integer
        Return GetLowestUnassignedNumber(0)
    End Function

    Public Sub Add(ByVal Msg As Message)
        If Msg Is Nothing Then Throw New ArgumentNullException()
        ' The message's own Number picks the slot, and an occupied slot is refused rather than
        ' replaced. The store goes through the indexer, so the name check, ownership and
        ' ListChanged all apply.
        If Item(Msg.Number) IsNot Nothing Then Throw New ArgumentException(String.Format( _
         "A message with number {0} already exists", _
         Msg.Number))
        Item(Msg.Number) = Msg
    End Sub

    Public Function Delete(ByVal Msg As Message, ByVal ShiftAdjacentNumbers As Boolean) As Boolean
        Dim l_Number As Integer

        If Msg Is Nothing Then Return False
        l_Number = GetNumber(Msg)
        If l_Number >= 0 Then
            ' With shifting, each following message is pulled down one number until the first
            ' empty slot or the end, which closes the gap. Example: with messages in 4, 5 and 6
            ' and slot 7 empty, deleting 4 moves 5 to 4 and 6 to 5, then empties 6. One event
            ' lists 4, 5 and 6.
            If ShiftAdjacentNumbers Then
                Dim l_Index As Integer
                Dim l_ChangedNumbers As New List(Of Integer)

                l_Index = l_Number
                m_MessageLookup.Item(l_Index).Owner = Nothing
                m_MessageLookup.Item(l_Index) = Nothing
                While l_Index < MaxMessageNumber
                    If m_MessageLookup.Item(l_Index + 1) Is Nothing Then Exit While
                    m_MessageLookup.Item(l_Index) = m_MessageLookup.Item(l_Index + 1)
                    ' The message is detached while its Number is decremented and re-attached
                    ' afterwards. Swap uses the same pattern when it renumbers.
                    m_MessageLookup.Item(l_Index).Owner = Nothing
                    m_MessageLookup.Item(l_Index).Number -= 1
                    m_MessageLookup.Item(l_Index).Owner = Me
                    l_ChangedNumbers.Add(l_Index)
                    l_Index += 1
                End While
                ' This slot still holds the last message moved down, or is already empty if none
                ' followed, so it is cleared and reported.
                m_MessageLookup.Item(l_Index) = Nothing
                l_ChangedNumbers.Add(l_Index)
                RaiseEvent ListChanged(Me, New MessageListChangeEventArgs(l_ChangedNumbers))
            Else
                ' Without shifting, the indexer clears the slot, detaches the message and raises
                ' the event.
                Item(l_Number) = Nothing
            End If
        End If
        Return l_Number >= 0
    End Function

    ''' <summary>
    ''' Returns the stored messages in ascending number order with empty slots dropped, so a list
    ''' position does not equal a message number.
    ''' </summary>
    Public Function ToSparseList() As List(Of Message)
        Dim l_List As New List(Of Message)
        For Each Msg As Message In m_MessageLookup
            If Msg IsNot Nothing Then l_List.Add(Msg)
        Next
        Return l_List
    End Function

    Public Function Swap(ByVal Msg1 As Message, ByVal Msg2 As Message)
        Dim l_Number1 As Integer
        Dim l_Number2 As Integer

        l_Number1 = GetNumber(Msg1)
        l_Number2 = GetNumber(Msg2)
        ' Both messages must be in the set; otherwise nothing changes and False is returned.
        If l_Number1 >= 0 AndAlso l_Number2 >= 0 Then
            Msg1.Owner = Nothing
            Msg2.Owner = Nothing
            Msg1.Number = l_Number2
            Msg2.Number = l_Number1
            m_MessageLookup.Item(l_Number1) = Msg2
            m_MessageLookup.Item(l_Number2) = Msg1
            Msg1.Owner = Me
            Msg2.Owner = Me
            ' A single event reports both slots.
            Dim l_ChangedNumbers As New List(Of Integer)
            l_ChangedNumbers.Add(l_Number1)
            l_ChangedNumbers.Add(l_Number2)
            RaiseEvent ListChanged(Me, New MessageListChangeEventArgs(l_ChangedNumbers))
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The message whose Number equals NumberToIgnore is skipped, so a message can check its own
    ''' name without matching itself.
    ''' </summary>
    Public Function IsMessageNameUnique(ByVal Name As String, _
     ByVal NumberToIgnore As Integer) As Boolean
        ' String.Equals compares names ordinally, so letter case matters.
        For Each Msg As Message In Me
            If Msg IsNot Nothing AndAlso _
             Msg.Name.Equals(Name) AndAlso _
             Msg.Number <> NumberToIgnore _
             Then Return False
        Next
        Return True
    End Function

    Public Function IsMessageNameUnique(ByVal Name As String) As Boolean
        For Each Msg As Message In Me
            If Msg IsNot Nothing AndAlso _
             Msg.Name.Equals(Name) Then Return False
        Next
        Return True
    End Function

    Public Function GetEnumeratorForMsg() As IEnumerator(Of Message) _
     Implements IEnumerable(Of Message).GetEnumerator
        ' Both enumerators read slots through the live indexer, so slot changes made during
        ' enumeration are seen by it.
        Return New MessageListEnumerator(Me)
    End Function

    Public Function GetEnumerator() As IEnumerator _
     Implements IEnumerable.GetEnumerator
        Return New MessageListEnumerator(Me)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim l_MsgSet As MessageSet

        l_MsgSet = TryCast(obj, MessageSet)
        ' Anything that is not a MessageSet falls back to Object.Equals, which compares
        ' references.
        If l_MsgSet Is Nothing Then Return MyBase.Equals(obj)

        If Count() <> l_MsgSet.Count() Then Return False
        If Not Name.Equals(l_MsgSet.Name) Or _
         Not Password.Equals(l_MsgSet.Password) Or _
         Not FleetPassword.Equals(l_MsgSet.FleetPassword) Then Return False

        ' Times up to 5 seconds apart still count as equal: 10:00:00 matches 10:00:04 but not
        ' 10:00:06.
        If Math.Abs((l_MsgSet.Time - Time).TotalSeconds) > 5 Then Return False

        For Number As Integer = 0 To MaxMessageNumber
            ' Each slot occupied here must hold an equal message at the same number in the other
            ' set.
            If Item(Number) IsNot Nothing AndAlso Not Item(Number).Equals(l_MsgSet.Item(Number)) Then Return False
        Next

        Return True
    End Function

    Public Overrides Function GetHashCode() As Integer
        Dim Total As Integer = 0

        For Each Msg In Me
            ' Only the messages feed the hash. Time is left out, so sets that Equals accepts
            ' despite a few seconds' difference still hash alike.
            Total = Total Xor Msg.GetHashCode()
        Next

        Return Total
    End Function

    Public Overrides Function ToString() As String
        ' "d" gives the current culture's short date pattern, so the time of day is not shown.
        Return String.Format("{0}, {1}, count: {2}", _
         Name, _
         Time.ToString("d"), _
         Count())
    End Function

    Private Function GetNumber(ByVal Msg As Message) As Integer
        Return m_MessageLookup.IndexOf(Msg)
    End Function

    ''' <summary>
    ''' The list of changed numbers is kept exactly as it was passed in, so a handler reads the same
    ''' list object that the raising code built.
    ''' </summary>
    Public Class MessageListChangeEventArgs
        Inherits EventArgs

        Private m_ChangedNumbers As List(Of Integer)

        Public Sub New(ByVal Numbers As List(Of Integer))
            m_ChangedNumbers = Numbers
        End Sub

        ReadOnly Property ChangedNumbers() As List(Of Integer)
            Get
                Return m_ChangedNumbers
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Moves a cursor over slot numbers and yields only the occupied ones, in ascending order.
    ''' </summary>
    Private Class MessageListEnumerator
        Implements IEnumerator(Of Message)

        Private m_MessageList As MessageSet
        Private m_Number As Integer

        Public Sub New(ByVal L As MessageSet)
            m_MessageList = L
            ' A cursor of -1 sits before slot 0, so the first MoveNext examines slot 0.
            m_Number = -1
        End Sub

        ReadOnly Property Current() As Message _
         Implements IEnumerator(Of Message).Current
            Get
                ' The message is read from its slot at the time of the call, not when MoveNext
                ' ran.
                Return m_MessageList(m_Number)
            End Get
        End Property

        Private ReadOnly Property IEnumerator_Current() As Object _
         Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean _
         Implements IEnumerator.MoveNext
            ' Skips empty slots. Once the cursor reaches 511 it stays there, and every further
            ' call returns False.
            While m_Number < MaxMessageNumber
                m_Number += 1
                If m_MessageList.Item(m_Number) IsNot Nothing Then Return True
            End While
            Return False
        End Function

        Public Sub Reset() _
         Implements IEnumerator.Reset
            m_Number = -1
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean = False


        ''' <summary>
        ''' Disposal only sets the flag; nothing else is released.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

End Class
