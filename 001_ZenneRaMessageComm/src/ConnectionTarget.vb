' Describes one device reachable over a connection: its ID, name, control head and sign firmware
' versions, and, if one is loaded, the name and date of its message set. Identity rests only on
' the nested TargetId's 4 bytes. Equality, hashing and the string form all come from it, so two
' targets with the same ID but different names or sets compare equal. IsSetLoaded records which
' constructor built the instance, and DeepCopy uses it to pick the matching constructor again.
Option Strict On

Imports System.Text

Partial Public Class ConnectionTarget

    Public Const MaxNameLength As Integer = 20

    Private m_Id As TargetId
    Private m_Name As String
    Private m_SetName As String
    Private m_SetDate As DateTime
    Private m_ControlHeadVersion As String
    Private m_SignVersion As String
    Private m_IsSetLoaded As Boolean

    Public Sub New(ByVal id As TargetId, ByVal name As String, ByVal setName As String, _
                   ByVal setDate As DateTime, ByVal controlHeadVersion As String, _
                   ByVal signVersion As String)
        ' Only setName is checked. The name and version strings may be Nothing.
        If setName Is Nothing Then
            Throw New ArgumentNullException
        End If

        ' This constructor always marks a set as loaded, even when setName is an empty string.
        m_IsSetLoaded = True
        m_Id = id
        m_Name = name
        m_SetName = setName
        m_SetDate = setDate
        m_ControlHeadVersion = controlHeadVersion
        m_SignVersion = signVersion
    End Sub

    ''' <summary>
    ''' A target with no message set loaded: the set name is empty and the set date is MinValue.
    ''' </summary>
    Public Sub New(ByVal id As TargetId, ByVal name As String, _
                   ByVal controlHeadVersion As String, ByVal signVersion As String)
        m_IsSetLoaded = False
        m_Id = id
        m_Name = name
        m_SetName = String.Empty
        m_SetDate = DateTime.MinValue
        m_ControlHeadVersion = controlHeadVersion
        m_SignVersion = signVersion
    End Sub

    Public ReadOnly Property IsSetLoaded() As Boolean
        Get
            Return m_IsSetLoaded
        End Get
    End Property

    Public ReadOnly Property Id() As TargetId
        Get
            Return m_Id
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property SetName() As String
        Get
            Return m_SetName
        End Get
    End Property

    Public ReadOnly Property SetDate() As DateTime
        Get
            Return m_SetDate
        End Get
    End Property

    Public ReadOnly Property ControlHeadFirmware() As String
        Get
            Return m_ControlHeadVersion
        End Get
    End Property

    Public ReadOnly Property SignFirmware() As String
        Get
            Return m_SignVersion
        End Get
    End Property

    Public Function DeepCopy() As ConnectionTarget
        ' The copy gets the same loaded or unloaded state. It is passed the same TargetId object
        ' and strings rather than new ones.
        If IsSetLoaded Then
            Return New ConnectionTarget(Id, Name, SetName, SetDate, ControlHeadFirmware, SignFirmware)
        Else
            Return New ConnectionTarget(Id, Name, ControlHeadFirmware, SignFirmware)
        End If
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim target As ConnectionTarget

        target = TryCast(obj, ConnectionTarget)
        If target Is Nothing Then
            ' For any object that is not a ConnectionTarget, or Nothing, the Object reference
            ' comparison returns False.
            Return MyBase.Equals(obj)
        End If

        ' The name, set and firmware fields are ignored here. Only the ID bytes decide equality,
        ' which keeps it consistent with GetHashCode.
        Return target.Id.Equals(Id)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Id.GetHashCode
    End Function

    Public Overrides Function ToString() As String
        Return m_Id.ToString
    End Function

    Public Class TargetId
        Public Const ValidLength As Integer = &H4

        Private ReadOnly m_Id() As Byte

        Public Sub New(ByVal id() As Byte)
            If id Is Nothing Then
                Throw New ArgumentNullException("id")
            End If

            If id.Length <> ValidLength Then
                Throw New ArgumentException("ID is an invalid length")
            End If

            ' The caller's array is stored by reference. Changing that array afterwards changes
            ' this ID and its hash.
            m_Id = id
        End Sub

        Public ReadOnly Property Value() As Byte()
            Get
                Return m_Id
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim retval As New StringBuilder("")
            Dim b As Byte

            ' Each byte becomes two uppercase hex digits, so {&H0A, &H1B, &H2C, &H3D} gives
            ' "0A1B2C3D".
            For Each b In m_Id
                retval.Append(b.ToString("X2"))
            Next

            Return retval.ToString
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim id As TargetId

            id = TryCast(obj, TargetId)
            If id Is Nothing Then
                Return MyBase.Equals(obj)
            End If

            ' Indexing id.Value(i) needs no length check, because the constructor forces both
            ' arrays to exactly ValidLength bytes.
            For i As Integer = 0 To Value.Length - 1
                If Value(i) <> id.Value(i) Then Return False
            Next

            Return True
        End Function

        Public Overrides Function GetHashCode() As Integer
            Dim hash As Integer = 0

            For Each b As Byte In Value
                ' Shifting by 8 each step packs the four bytes into 32 bits, with the first byte
                ' highest. For example, {1, 2, 3, 4} gives &H01020304 = 16909060. A first byte of
                ' &H80 or more gives a negative hash.
                hash = (hash << 8) Or b
            Next

            Return hash
        End Function
    End Class

End Class
