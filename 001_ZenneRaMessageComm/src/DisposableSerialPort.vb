' Wraps a serial port so strings map byte for byte to characters, and when the LogAllSerial app
' setting is "true" it logs every written and read byte as hex to a per-port text file. Open reads
' the settings, opens that log for append and keeps the port's base stream. The public Dispose
' later closes the port, the base object and that stream, each in its own try block. Write and
' ReadExisting shadow the base members, so they log only when called through this type.
Imports System.Globalization
Imports System.IO
Imports System.Text

Public Class DisposableSerialPort
    Inherits IO.Ports.SerialPort

#Region " Member Variables "
    ''' <summary>
    ''' Latin-1 maps each byte 0-255 to the character with the same code, so strings carry raw bytes
    ''' one to one and ReadExisting can turn its string back into the received bytes.
    ''' </summary>
    Private Shared ByteEncoding As Encoding = Encoding.GetEncoding("iso-8859-1")
    Private m_SerialStream As Stream
    Private m_IsLoggingEnabled As Boolean
    Private m_LogStream As StreamWriter
#End Region

    Public Shared Overloads Function GetPortNames() As String()
        Return IO.Ports.SerialPort.GetPortNames()
    End Function

    Public Sub New(ByVal name As String)
        MyBase.New(name)
        Me.Encoding = ByteEncoding
    End Sub

    Public Overloads Sub Open()
        MyBase.Open()

        m_SerialStream = MyBase.BaseStream
        ' The base stream is kept so Dispose can close it after the port; its finalizer is
        ' suppressed here and re-registered in Dispose.
        GC.SuppressFinalize(m_SerialStream)


        Try
            ' A missing setting yields Nothing, so ToLower throws and the catch leaves logging
            ' off; the comparison ignores case, so "True" also enables it.
            m_IsLoggingEnabled = Configuration.ConfigurationManager.AppSettings("LogAllSerial").ToLower().Equals("true")
        Catch ex As Exception
            'discard this exception, not a problem
            m_IsLoggingEnabled = False
        End Try

        'Open a logging stream if we are logging all serial traffic
        If m_IsLoggingEnabled Then
            Dim logPath As String = Nothing
            Try
                logPath = Configuration.ConfigurationManager.AppSettings("LogPath")
            Catch ex As Exception
            End Try
            If logPath Is Nothing Then
                logPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            End If

            Try
                ' For example, a LogPath of C:\Logs on COM3 gives C:\Logs\COM3_Log.txt, opened for
                ' append so earlier sessions stay in the file.
                logPath = String.Format("{0}\{1}_Log.txt", logPath, Me.PortName)
                Dim fileStream As New FileStream(logPath, FileMode.Append, FileAccess.Write)
                m_LogStream = New StreamWriter(fileStream)
            Catch ex As Exception
                ' If opening fails, logging stays enabled with no writer, and each later WriteLog
                ' call ends in its catch without writing.
                Trace.TraceError("Unable to open serial port log file: {0}", ex.ToString())
            End Try

            WriteLog(vbNewLine + "PORT OPENED" + vbNewLine + "=============================================================================" + vbNewLine)
            Trace.TraceInformation("Logging all serial port activity on {0}", Me.PortName)
        End If
    End Sub

    Private Sub WriteLog(ByVal text As String)
        If Not m_IsLoggingEnabled Then
            Exit Sub
        End If

        Try
            Dim now As DateTime = DateTime.Now
            ' Each line starts with the invariant general date and time, then a colon and
            ' zero-padded milliseconds (7 ms gives ":007 "), then the text.
            m_LogStream.WriteLine(String.Format("{0}{1} {2}", now.ToString("G", DateTimeFormatInfo.InvariantInfo), now.Millisecond.ToString(":000 "), text))
        Catch ex As Exception
            'Discard this exception, if logging fails try again with the next data
        End Try
    End Sub

    Public Overloads Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
        If m_IsLoggingEnabled Then
            Dim loggingOut As New StringBuilder()
            loggingOut.Append("[WRITE] { ")
            ' Only the count bytes from offset are logged, two hex digits each, so bytes 10 and
            ' 255 give "[WRITE] { 0x0A 0xFF }", and this happens before sending.
            For i As Integer = 0 To count - 1
                loggingOut.Append(String.Format("0x{0} ", buffer(i + offset).ToString("X2")))
            Next i
            loggingOut.Append("}")
            WriteLog(loggingOut.ToString())
        End If
        MyBase.Write(buffer, offset, count)
    End Sub

    Public Overloads Function ReadExisting() As String
        Dim str As String = MyBase.ReadExisting()
        If m_IsLoggingEnabled Then
            Dim loggingOut As New StringBuilder()
            Dim ascii As Byte() = ByteEncoding.GetBytes(str)
            loggingOut.Append("[READ] { ")
            For Each b As Byte In ascii
                ' Format "X" has no padding, so a read byte 10 logs as 0xA, while the same byte
                ' written logs as 0x0A.
                loggingOut.Append(String.Format("0x{0} ", b.ToString("X")))
            Next b
            loggingOut.Append("}")
            WriteLog(loggingOut.ToString())
        End If
        Return str
    End Function

    ''' <summary>
    ''' Close and Dispose both end here, so the log is flushed and let go whenever the port closes,
    ''' and a later Open can open it again.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso m_LogStream IsNot Nothing Then m_LogStream.Close()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Set at the end of the public Dispose so a second call does nothing.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

#Region " IDisposable Support "

    Public Overloads Sub Dispose()
        If Not Me.disposedValue Then
            Trace.TraceInformation("Disposing connection to " + Me.PortName)
            ' Each cleanup step has its own empty catch, so one failure does not stop the later
            ' steps.
            Try
                Me.Close()
            Catch ex As Exception
            End Try

            Try
                MyBase.Dispose()
            Catch ex As Exception
            End Try

            Try
                If m_SerialStream IsNot Nothing Then m_SerialStream.Close()
            Catch ex As Exception
            End Try
            Try
                If m_SerialStream IsNot Nothing Then m_SerialStream.Dispose()
            Catch ex As Exception
            End Try
            Try
                If m_SerialStream IsNot Nothing Then GC.ReRegisterForFinalize(m_SerialStream)
            Catch ex As Exception
            End Try


            If m_LogStream IsNot Nothing Then m_LogStream.Close()
            Me.disposedValue = True
        End If
    End Sub

#End Region

End Class
