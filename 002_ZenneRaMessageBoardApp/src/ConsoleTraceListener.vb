''' <summary>
''' Sends trace output to the console. Both TraceEvent overloads ignore the cache, source and id,
''' prefix the message with the event type in brackets, such as "[Warning] disk low", and route it
''' through WriteLine. The second overload applies String.Format to format and args first. Write and
''' WriteLine pass text straight to Console.
''' </summary>
Public Class ConsoleTraceListener
    Inherits Diagnostics.TraceListener

    Public Overrides Sub TraceEvent(ByVal eventCache As Diagnostics.TraceEventCache, ByVal source As String, ByVal eventType As Diagnostics.TraceEventType, ByVal id As Integer, ByVal message As String)
        Me.WriteLine(String.Format("[{0}] {1}", eventType.ToString(), message))
    End Sub
    Public Overrides Sub TraceEvent(ByVal eventCache As Diagnostics.TraceEventCache, ByVal source As String, ByVal eventType As Diagnostics.TraceEventType, ByVal id As Integer, ByVal format As String, ByVal ParamArray args() As Object)
        Dim Message As String = String.Format(format, args)
        Me.WriteLine(String.Format("[{0}] {1}", eventType.ToString(), Message))
    End Sub

    ' Behavior of this console tracing class
    Public Overrides Sub WriteLine(ByVal message As String)
        Console.WriteLine(message)
    End Sub

    Public Overrides Sub Write(ByVal message As String)
        Console.Write(message)

    End Sub

End Class
