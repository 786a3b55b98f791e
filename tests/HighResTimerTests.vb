Imports System.Threading
Imports System.Windows.Forms

Public Class HighResTimerTests

    <Fact>
    Public Sub TicksAtItsPeriodUntilStopped()
        ' Tick handlers run while this thread sleeps without pumping messages, so they run on
        ' another thread and the count is raised with Interlocked.
        Dim l_Ticks As Integer
        Using l_Timer As New ZenneRa.HighResTimer.Timer()
            AddHandler l_Timer.Tick, Sub(s, e) Interlocked.Increment(l_Ticks)
            l_Timer.Period = 20
            Dim l_Watch = Stopwatch.StartNew()
            l_Timer.Start()
            Thread.Sleep(500)
            l_Timer.Stop()
            Dim l_Count = l_Ticks
            ' At a 20 ms period, 500 ms gives about 25 ticks; the range from 5 to 30 leaves room
            ' for scheduling delays.
            Assert.InRange(l_Count, 5, 30)
            ' Waiting five more periods with an unchanged count shows that no tick arrives after
            ' Stop.
            Thread.Sleep(100)
            Assert.False(l_Timer.IsRunning)
            Assert.Equal(l_Count, l_Ticks)
        End Using
    End Sub

    <Fact>
    Public Sub TicksOnTheSynchronizingThreadAndTakesANewPeriodAtOnce()
        Dim l_Threads As New List(Of Integer)
        Using l_Control As New Control(), l_Timer As New ZenneRa.HighResTimer.Timer()
            ' Reading Handle creates the control's window, which the timer needs before it can
            ' hand ticks to this thread.
            Dim l_Handle = l_Control.Handle
            l_Timer.SynchronizingObject = l_Control
            AddHandler l_Timer.Tick, Sub(s, e) l_Threads.Add(Thread.CurrentThread.ManagedThreadId)
            ' If the 20 ms period set after Start only applied after the first 5000 ms wait, fewer
            ' than three ticks would arrive within the 2 s limit.
            l_Timer.Period = 5000
            l_Timer.Start()
            l_Timer.Period = 20
            Dim l_Watch = Stopwatch.StartNew()
            Do While l_Threads.Count < 3 AndAlso l_Watch.ElapsedMilliseconds < 2000
                Application.DoEvents()
                Thread.Sleep(1)
            Loop
            l_Timer.Stop()
        End Using
        Assert.Equal(Enumerable.Repeat(Thread.CurrentThread.ManagedThreadId, 3), l_Threads)
    End Sub

End Class
