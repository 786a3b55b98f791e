' Writes trace output to a file, with each line prefixed by the local time and milliseconds. Both
' TraceEvent overloads turn the event type and message into one line and pass it to WriteLine.
' WriteLine adds the timestamp and flushes straight away.
Imports System
Imports System.Diagnostics
Imports System.Globalization

''' <summary>
''' Create a file of trace
''' </summary>
Public Class TimestampFileTraceListener
    Inherits TextWriterTraceListener

    Public Sub New(ByVal FileName As String)
        MyBase.New(FileName)
    End Sub

    Public Overrides Sub TraceEvent(ByVal eventCache As System.Diagnostics.TraceEventCache, ByVal source As String, ByVal eventType As System.Diagnostics.TraceEventType, ByVal id As Integer, ByVal message As String)
        WriteLine(String.Format("[{0}] {1}", eventType.ToString, message))
    End Sub

    Public Overrides Sub TraceEvent(ByVal eventCache As System.Diagnostics.TraceEventCache, ByVal source As String, ByVal eventType As System.Diagnostics.TraceEventType, ByVal id As Integer, ByVal format As String, ByVal ParamArray args() As Object)
        Dim Message = String.Format(format, args)

        WriteLine(String.Format("[{0}] {1}", eventType.ToString, Message))
    End Sub

    Public Overrides Sub WriteLine(ByVal message As String)
        Dim NowTime = Date.Now
        Write(NowTime.ToString("G", DateTimeFormatInfo.InvariantInfo))
        ' The invariant "G" pattern stops at seconds, so milliseconds are added separately; 3 ms
        ' becomes ":003 ".
        Write(NowTime.Millisecond.ToString(":000 "))
        MyBase.WriteLine(message)
        Flush()
    End Sub

End Class
