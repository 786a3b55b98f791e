Imports System.Threading

Public Class HighResTimerTests

    <Fact>
    Public Sub TicksAtItsPeriodUntilStopped()
        Dim l_Ticks As Integer
        Using l_Timer As New ZenneRa.HighResTimer.Timer()
            AddHandler l_Timer.Tick, Sub(s, e) Interlocked.Increment(l_Ticks)
            l_Timer.Period = 20
            Dim l_Watch = Stopwatch.StartNew()
            l_Timer.Start()
            Thread.Sleep(500)
            l_Timer.Stop()
            Dim l_Count = l_Ticks
            Assert.InRange(l_Count, 5, 30)
            Thread.Sleep(100)
            Assert.False(l_Timer.IsRunning)
            Assert.Equal(l_Count, l_Ticks)
        End Using
    End Sub

End Class
