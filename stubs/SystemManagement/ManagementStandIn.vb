' Stand-in for the part of System.Management (WMI) that 001's SerialPortMonitor calls, for machines
' without WMI (Mono throws NotImplementedException there). It answers the two serial port queries
' from this machine's own state: the ports SerialPort.GetPortNames lists or whose device node
' exists, and, as their Plug and Play id, the device /sys/class/tty names for the node, else the
' node the name resolves to.

Imports System.Collections.ObjectModel
Imports System.IO.Ports
Imports System.Text.RegularExpressions

''' <summary>
''' Runs a query of the form SELECT * FROM class [WHERE property = 'value'] in a scope.
''' Win32_SerialPort (root\CIMV2) and MSSerial_PortName (root\WMI) give one object per serial
''' port; any other class or scope gives none.
''' </summary>
Public Class ManagementObjectSearcher
    Private Shared ReadOnly QueryPattern As New Regex( _
        "^\s*SELECT\s+\*\s+FROM\s+(\w+)(?:\s+WHERE\s+(\w+)\s*=\s*'([^']*)')?\s*$", RegexOptions.IgnoreCase)

    Private ReadOnly m_Scope As String
    Private ReadOnly m_Query As String

    Public Sub New(ByVal scope As String, ByVal queryString As String)
        m_Scope = scope
        m_Query = queryString
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        Dim l_Match As Match = QueryPattern.Match(m_Query)
        If Not l_Match.Success Then Throw New ManagementException("Invalid query")

        Dim l_Class As String = l_Match.Groups(1).Value.ToUpperInvariant() & "@" & m_Scope.ToUpperInvariant()
        Dim l_NameProperty, l_IdProperty As String
        Select Case l_Class
            Case "WIN32_SERIALPORT@ROOT\CIMV2" : l_NameProperty = "DeviceID" : l_IdProperty = "PNPDeviceID"
            Case "MSSERIAL_PORTNAME@ROOT\WMI" : l_NameProperty = "PortName" : l_IdProperty = "InstanceName"
            Case Else : Return New ManagementObjectCollection(New List(Of ManagementObject)())
        End Select

        Dim l_Property As String = l_Match.Groups(2).Value
        Dim l_Value As String = l_Match.Groups(3).Value
        Dim l_Ports As New List(Of String)(SerialPort.GetPortNames())
        ' A port asked for by name is there as long as its device node is.
        If String.Equals(l_Property, l_NameProperty, StringComparison.OrdinalIgnoreCase) AndAlso _
           Not l_Ports.Contains(l_Value) AndAlso File.Exists(l_Value) Then l_Ports.Add(l_Value)

        Dim l_Objects As New List(Of ManagementObject)()
        For Each l_Port As String In l_Ports
            Dim l_Object As New ManagementObject(l_NameProperty, l_Port, l_IdProperty, PlugAndPlayId(l_Port))
            If Not l_Match.Groups(2).Success OrElse _
               String.Equals(CStr(l_Object(l_Property)), l_Value, StringComparison.OrdinalIgnoreCase) Then
                l_Objects.Add(l_Object)
            End If
        Next
        Return New ManagementObjectCollection(l_Objects)
    End Function

    ''' <summary>
    ''' The device behind the port's node, as its path under /sys/devices (from
    ''' /sys/class/tty/NODE/device); a node with no device there, such as a pseudo-terminal, is
    ''' named by the path it resolves to.
    ''' </summary>
    Private Shared Function PlugAndPlayId(ByVal portName As String) As String
        Dim l_Node As String = ResolvePath(portName)
        If l_Node Is Nothing Then Return portName
        Dim l_Device As String = ResolvePath("/sys/class/tty/" & Path.GetFileName(l_Node) & "/device")
        If l_Device IsNot Nothing AndAlso l_Device.StartsWith("/sys/devices/") Then
            Return l_Device.Substring("/sys/devices/".Length)
        End If
        Return l_Node
    End Function

    Private Shared Function ResolvePath(ByVal pathName As String) As String
        Dim l_Resolved As New StringBuilder(4096)
        If realpath(pathName, l_Resolved) = IntPtr.Zero Then Return Nothing
        Return l_Resolved.ToString()
    End Function

    Private Declare Ansi Function realpath Lib "libc" (ByVal pathName As String, ByVal resolved As StringBuilder) As IntPtr
End Class

''' <summary>
''' The objects a query found.
''' </summary>
Public Class ManagementObjectCollection
    Inherits ReadOnlyCollection(Of ManagementObject)

    Friend Sub New(ByVal objects As IList(Of ManagementObject))
        MyBase.New(objects)
    End Sub
End Class

''' <summary>
''' One object found by a query: its properties by name.
''' </summary>
Public Class ManagementObject
    Private ReadOnly m_Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(ByVal nameProperty As String, ByVal name As String, ByVal idProperty As String, ByVal id As String)
        m_Properties(nameProperty) = name
        m_Properties(idProperty) = id
    End Sub

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            Dim l_Value As Object = Nothing
            If Not m_Properties.TryGetValue(propertyName, l_Value) Then Throw New ManagementException("Not found")
            Return l_Value
        End Get
    End Property
End Class

''' <summary>
''' Thrown for a query that cannot be run or a property an object does not have.
''' </summary>
Public Class ManagementException
    Inherits SystemException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
