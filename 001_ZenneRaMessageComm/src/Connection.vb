Option Strict On

Imports ZenneRa.MessageComm.Events
Imports ZenneRa.Messages
Imports ZenneRa.MessageComm.Packets
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.Diagnostics

Public Class Connection

    ''' <summary>
    ''' Event which is used to signal that the given message set has been uploaded
    ''' </summary>
    ''' <remarks></remarks>
    Public Event MessageSetUploadProgress As EventHandler(Of MessageUploadedEventArgs)

    ''' <summary>
    ''' Event which is used to singal that the given device has failed upload
    ''' </summary>
    ''' <remarks></remarks>
    Public Event MessageSetUploadFail As EventHandler(Of CommandFailureEventArgs)

    ''' <summary>
    ''' Event which is used to signal that some kind of I/O error has occurred
    ''' </summary>
    ''' <remarks></remarks>
    Public Event IoError As EventHandler(Of ErrorEventArgs)

    ''' <summary>
    ''' Event which is used to signal that a communications connection has been closed
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ConnectionClosed As EventHandler(Of ConnectionClosedEventArgs)

    ''' <summary>
    ''' Event which is used to signal that the system is done scanning for targets
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TargetScanComplete As EventHandler(Of ScanCompleteEventArgs)

    Private m_PacketReceiver As IPacketReceiver
    Private m_PacketSender As IPacketSender
    Private m_IsRunning As Boolean
    Private m_IsClosed As Boolean
    Private m_MessageEncryptor As ICryptoTransform
    Private m_MessageDecryptor As ICryptoTransform
    Private ReadOnly m_SetUploadManager As MessageSetUploadManager
    Private ReadOnly m_TargetManager As ConnectionTargetManager
    Private ReadOnly m_Name As String
    Private ReadOnly m_Monitor As ConnectionResourceMonitor

    ''' <summary>
    ''' Creates a new connection which monitors the given stream
    ''' </summary>
    ''' <param name="PacketReceiver">stream to monitor</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal PacketReceiver As IPacketReceiver, ByVal PacketSender As IPacketSender, _
                   ByVal monitor As ConnectionResourceMonitor, ByVal Name As String)

        ' Or evaluates both operands; monitor and name may be Nothing.
        If PacketReceiver Is Nothing Or PacketSender Is Nothing Then
            Throw New ArgumentNullException
        End If

        m_PacketReceiver = PacketReceiver
        m_PacketSender = PacketSender
        m_Name = Name

        m_IsRunning = False
        m_IsClosed = False

        ' The upload manager holds this connection, so it is created before the handlers are
        ' wired.
        m_SetUploadManager = New MessageSetUploadManager(Me)

        m_TargetManager = New ConnectionTargetManager(m_PacketSender, m_PacketReceiver)

        m_Monitor = monitor

        m_MessageEncryptor = Nothing
        m_MessageDecryptor = Nothing

        ' ScanTimeout is optional. A missing or non-numeric setting throws inside Parse, is
        ' ignored, and the manager keeps its own timeout.
        Try
            m_TargetManager.ScanTimeout = Integer.Parse(ConfigurationManager.AppSettings("ScanTimeout"))
        Catch ex As Exception

        End Try

        ' Handlers are attached only after every field they use is assigned.
        AddHandler m_PacketReceiver.PacketReceived, AddressOf Me.HandlePacketReceived
        AddHandler m_PacketReceiver.IoError, AddressOf Me.HandleIoError
        AddHandler m_PacketSender.IoError, AddressOf Me.HandleIoError
        AddHandler m_TargetManager.ScanComplete, AddressOf Me.HandleTargetScanComplete
        AddHandler m_TargetManager.RefreshInfoComplete, AddressOf Me.HandleTargetInfoRefreshComplete
        AddHandler m_SetUploadManager.UploadProgress, AddressOf Me.HandleUploadProgress
        AddHandler m_SetUploadManager.UploadFail, AddressOf Me.HandleUploadFailed

        ' A monitor accepts only one connection; passing one already assigned throws
        ' InvalidOperationException after the handlers above are attached.
        If Not (m_Monitor Is Nothing) Then
            m_Monitor.Conn = Me
        End If

    End Sub

    Public ReadOnly Property IsClosed() As Boolean
        Get
            Return m_IsClosed
        End Get
    End Property

    Public ReadOnly Property IsUploading() As Boolean
        Get
            ' True until the upload manager reports it is done.
            Return Not (m_SetUploadManager.IsDone)
        End Get
    End Property

    Public ReadOnly Property IsScanning() As Boolean
        Get
            ' Any state other than Idle counts as scanning.
            Return Not (m_TargetManager.State = ConnectionTargetManager.StateEnum.Idle)
        End Get
    End Property

    ''' <summary>
    ''' The message encryptor for this connection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MessageEncryptor() As ICryptoTransform
        Get
            Return m_MessageEncryptor
        End Get
        Set(ByVal value As ICryptoTransform)
            m_MessageEncryptor = value
        End Set
    End Property

    ''' <summary>
    ''' Message message decryptor used to decrypt 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MessageDecryptor() As ICryptoTransform
        Get
            Return m_MessageDecryptor
        End Get
        Set(ByVal value As ICryptoTransform)
            m_MessageDecryptor = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the resource monitor for this connection, which 
    ''' should be overloaded and used by host applications
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ResourceMonitor() As ConnectionResourceMonitor
        Get
            Return m_Monitor
        End Get
    End Property

    ''' <summary>
    ''' Returns a list of all targets the connection is currently aware of.
    ''' Calling ScanForTargets() before to accessing this property is recommended.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TargetList() As List(Of ConnectionTarget)
        Get
            Return m_TargetManager.TargetList
        End Get
    End Property

    ''' <summary>
    ''' Gets the sender used to relay packets to the other end of the connection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Sender() As IPacketSender
        Get
            Return m_PacketSender
        End Get
    End Property

    ''' <summary>
    ''' Gets the receiver used to retrieve packets from the other end of the connection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Receiver() As IPacketReceiver
        Get
            Return m_PacketReceiver
        End Get
    End Property

    ''' <summary>
    ''' Closes the connection
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Close()
        ' The flag is set before anything is disposed, so a second call, including one made
        ' while disposing, returns at once and ConnectionClosed is raised only once.
        If IsClosed Then Exit Sub

        m_IsClosed = True

        m_PacketReceiver.Dispose()
        m_PacketSender.Dispose()

        If Not (ResourceMonitor Is Nothing) Then
            ResourceMonitor.CloseResources()
        End If

        ' Raised last, after the receiver, sender and monitor resources are released. If any
        ' Dispose throws, this event is not raised.
        RaiseEvent ConnectionClosed(Me, New ConnectionClosedEventArgs(Me))
    End Sub

    ''' <summary>
    ''' Scans for devices
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ScanForTargets() As Boolean
        Return m_TargetManager.ScanForTargets()
    End Function

    ''' <summary>
    ''' Refreshes connection target info
    ''' </summary>
    ''' <remarks></remarks>
    Public Function RefreshTargets() As Boolean
        Return (m_TargetManager.RefreshTargets)
    End Function

    ''' <summary>
    ''' Sends the given message to the given target
    ''' </summary>
    ''' <param name="msgSet">Message to send</param>
    ''' <param name="target">Target to send to</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SendMessageSet(ByVal msgSet As MessageSet, ByVal target As ConnectionTarget) As Boolean
        If msgSet Is Nothing Or target Is Nothing Then
            Throw New ArgumentNullException()
        End If

        ' Returns whatever StartUpload reports; a false result means the upload was not
        ' started.
        Return m_SetUploadManager.StartUpload(msgSet, target)

    End Function

    ''' <summary>
    ''' Cancels the sending of the current message set
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CancelSendMessageSet()
        m_SetUploadManager.StopUpload()
    End Sub

    Public Sub SendPacket(ByVal txPacket As TransmitPacket)
        If txPacket Is Nothing Then
            Throw New ArgumentNullException("txPacket")
        End If

        m_PacketSender.SendPacket(txPacket)
    End Sub

    Public Overrides Function ToString() As String
        Return m_Name
    End Function

    ''' <summary>
    ''' Sends an ack for the given packet
    ''' </summary>
    ''' <param name="rxPacket"></param>
    ''' <remarks></remarks>
    Protected Sub SendAck(ByVal rxPacket As ReceivePacket)
        Dim response As AcknowledgementTxPacket

        ' The ack echoes the packet id and number so the other end can match it to the packet.
        response = New AcknowledgementTxPacket(rxPacket.PacketId, rxPacket.PacketNumber)
        SendPacket(response)
    End Sub

    ''' <summary>
    ''' Sends an error for the given packet
    ''' </summary>
    ''' <param name="rxPacket"></param>
    ''' <remarks></remarks>
    Protected Sub SendError(ByVal rxPacket As ReceivePacket, ByVal errorCode As Byte)
        Dim response As TransmitPacket

        Trace.TraceWarning("Sending error packet for {0}", rxPacket.ToString)
        ' The error echoes the packet id and number with the given code.
        response = New ErrorTxPacket(rxPacket.PacketId, rxPacket.PacketNumber, errorCode)
        SendPacket(response)
    End Sub

#Region "Event handlers"

    ''' <summary>
    ''' A successful scan is followed by an info refresh, and TargetScanComplete is raised only
    ''' when that refresh completes, so subscribers see names, sets and firmware. A failed scan
    ''' is reported at once with its own result.
    ''' </summary>
    Private Sub HandleTargetScanComplete(ByVal sender As Object, ByVal e As ScanCompleteEventArgs)
        If e.Result = CommandResult.ResultEnum.Success Then
            RefreshTargets()
        Else
            RaiseEvent TargetScanComplete(Me, e)
        End If
    End Sub

    Private Sub HandleTargetInfoRefreshComplete(ByVal sender As Object, ByVal e As EventArgs)
        ' Always reports Success, since only a successful scan leads to a refresh.
        RaiseEvent TargetScanComplete(Me, New ScanCompleteEventArgs(CommandResult.ResultEnum.Success))
    End Sub

    Private Sub HandleUploadProgress(ByVal sender As Object, ByVal e As MessageUploadedEventArgs)
        ' The sender passed on is the upload manager, not this connection.
        RaiseEvent MessageSetUploadProgress(sender, e)
    End Sub

    Private Sub HandleUploadFailed(ByVal sender As Object, ByVal e As CommandFailureEventArgs)
        RaiseEvent MessageSetUploadFail(sender, e)
    End Sub

    Private Sub HandleIoError(ByVal sender As Object, ByVal e As ErrorEventArgs)
        ' Closing first means a second error after close is not reported again.
        If m_IsClosed Then Exit Sub

        Close()
        RaiseEvent IoError(Me, New ErrorEventArgs(e.Cause))
    End Sub

    ''' <summary>
    ''' Reading PacketId is what checks the packet format. A PacketFormatException is answered
    ''' with error code 0; any other exception propagates to the receiver.
    ''' </summary>
    Private Sub HandlePacketReceived(ByVal sender As Object, ByVal e As PacketReceivedEventArgs)
        If e.RxPacket Is Nothing Then Throw New ArgumentNullException

        Try
            Dim packetId As Byte = e.RxPacket.PacketId
        Catch ex As PacketFormatException
            Trace.TraceWarning("{0} contained invalid message data", e.RxPacket.ToString)
            SendError(e.RxPacket, CommandResult.ResultEnum.Unspecified)
        End Try
    End Sub

#End Region

End Class
