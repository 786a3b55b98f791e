Imports System.ComponentModel
Imports System.Threading

Namespace Global.ZenneRa.HighResTimer

    ''' <summary>
    ''' A periodic timer for the previews. Each interval is scheduled when the previous one ends,
    ''' and a Period set while running restarts the current interval with it. When
    ''' SynchronizingObject is set, Tick is raised through it, so handlers run on its thread.
    ''' </summary>
    Public Class Timer
        Implements IDisposable

        Public Event Tick As EventHandler

        Private ReadOnly m_Lock As New Object()
        Private ReadOnly m_Timer As System.Threading.Timer
        Private m_Period As Integer
        Private m_Resolution As Integer
        Private m_IsRunning As Boolean
        Private m_SynchronizingObject As ISynchronizeInvoke

        Public Sub New()
            m_Timer = New System.Threading.Timer(AddressOf HandleElapsed)
        End Sub

        ''' <summary>
        ''' The interval in milliseconds. 0 ticks as often as the handlers allow.
        ''' </summary>
        Public Property Period As Integer
            Get
                Return m_Period
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then Throw New ArgumentOutOfRangeException("Period")
                SyncLock m_Lock
                    m_Period = value
                    If m_IsRunning Then m_Timer.Change(Math.Max(m_Period, 1), Timeout.Infinite)
                End SyncLock
            End Set
        End Property

        ''' <summary>
        ''' The accuracy asked for, in milliseconds; 0 asks for the best the system gives.
        ''' </summary>
        Public Property Resolution As Integer
            Get
                Return m_Resolution
            End Get
            Set(ByVal value As Integer)
                m_Resolution = value
            End Set
        End Property

        Public Property SynchronizingObject As ISynchronizeInvoke
            Get
                Return m_SynchronizingObject
            End Get
            Set(ByVal value As ISynchronizeInvoke)
                m_SynchronizingObject = value
            End Set
        End Property

        Public ReadOnly Property IsRunning As Boolean
            Get
                Return m_IsRunning
            End Get
        End Property

        Public Sub Start()
            SyncLock m_Lock
                m_IsRunning = True
                m_Timer.Change(m_Period, Timeout.Infinite)
            End SyncLock
        End Sub

        Public Sub [Stop]()
            SyncLock m_Lock
                m_IsRunning = False
                m_Timer.Change(Timeout.Infinite, Timeout.Infinite)
            End SyncLock
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
            m_Timer.Dispose()
        End Sub

        Private Sub HandleElapsed(ByVal state As Object)
            If Not m_IsRunning Then Return
            Dim l_Sync As ISynchronizeInvoke = m_SynchronizingObject
            Try
                If l_Sync IsNot Nothing AndAlso l_Sync.InvokeRequired Then
                    l_Sync.Invoke(New EventHandler(AddressOf RaiseTick), New Object() {Me, EventArgs.Empty})
                Else
                    RaiseTick(Me, EventArgs.Empty)
                End If
            Catch ex As InvalidOperationException
                ' The synchronizing control is gone, so nothing is left to tick for.
                [Stop]()
            End Try
            SyncLock m_Lock
                ' A 1 ms floor keeps a zero period from spinning a pool thread.
                If m_IsRunning Then m_Timer.Change(Math.Max(m_Period, 1), Timeout.Infinite)
            End SyncLock
        End Sub

        Private Sub RaiseTick(ByVal sender As Object, ByVal e As EventArgs)
            If m_IsRunning Then RaiseEvent Tick(sender, e)
        End Sub

    End Class

End Namespace
