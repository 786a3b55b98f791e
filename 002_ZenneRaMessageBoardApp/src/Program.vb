' Starts the application. It resolves the save and log folders from app settings with fallbacks
' and copies the default message sets when they are absent. It then routes tracing to the console
' and a size-rotated log file, and pushes UI settings into shared properties of the page controls.
' Finally it loads the fleet password and runs the main form. Main keeps this order because the
' later steps read the folder paths that InitializeDirectories sets. A missing password ends the
' program before any window opens, and any exception escaping the main form is traced and
' reported.
Imports System.IO
Imports System.Reflection
Imports System.Configuration
Imports System.Windows.Forms

Imports ZenneRa.Messages
Imports ZenneRa.Security
Imports ZenneRa.Messages.MessagePage

Module Program

    ''' <summary>
    ''' Holds a value only after InitializeDirectories has run at the start of Main.
    ''' </summary>
    Public ReadOnly Property DefaultSaveDirectory As String
        Get
            Return m_SavePath
        End Get
    End Property
    Public ReadOnly Property Version As String
        Get
            Return Assembly.GetExecutingAssembly().GetName().Version.ToString()
        End Get
    End Property

    <STAThread()> _
    Public Sub Main()
        ' The folders must be set first: InitializeMessageSet and GetLogFileName both read
        ' m_SavePath and m_LogPath.
        InitializeDirectories()
        InitializeMessageSet()
        Trace.Listeners.Clear() ' don't tolerate loading twice by means of a line in the .app.config file
        Trace.Listeners.Add(New ConsoleTraceListener())
        ' GetLogFileName rotates an oversized log before this listener is given the path.
        Trace.Listeners.Add(New TimestampFileTraceListener(GetLogFileName()))
        Trace.WriteLine(String.Format("PROGRAM START (version {0})" & vbNewLine & "========================================================", Version))

        InitializeUiSettings()

        Dim l_FleetPassword As FleetPassword = LoadFleetPassword(New Serializer(EncryptionManager.Primary))
        ' Nothing means the file could not be opened or deserialized; LoadFleetPassword has
        ' already traced why.
        If l_FleetPassword Is Nothing Then
            MessageBox.Show("The fleet password could not be loaded. " & _
                            "Please restore this file or reinstall this program.", _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' Visual styles only affect controls created after this call, so it comes before MainForm
        ' is built.
        Application.EnableVisualStyles()
        Try
            Dim l_MainForm As New MainForm(EncryptionManager.Primary, l_FleetPassword)

            ' The handler is attached before Run so that the exit line is traced when the message
            ' loop ends.
            AddHandler Application.ApplicationExit, AddressOf HandleApplicationExit
            Application.Run(l_MainForm)

        Catch ex As Exception
            ' Only exceptions thrown while building or running the main form reach here; the
            ' program then ends after the message.
            Trace.TraceError("Uncaught fatal exception: {0}", ex.ToString())
            MessageBox.Show("Sorry, a serious unhandled error occurred. " & _
                            "The program will now exit.", _
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' initialize savePath, logPath
    Private Sub InitializeDirectories()
        Try
            ' A missing key yields Nothing, and any configuration error is swallowed, so both
            ' cases fall through to the default below.
            m_SavePath = ConfigurationManager.AppSettings("SavePath")
        Catch ex As Exception
        End Try
        If m_SavePath Is Nothing Then
            m_SavePath = "C:\Messages"
        End If

        Try
            m_LogPath = ConfigurationManager.AppSettings("LogPath")
        Catch ex As Exception
        End Try
        If m_LogPath Is Nothing Then
            ' With the default save folder this gives C:\Messages\Logs.
            m_LogPath = m_SavePath & "\Logs"
        End If
        ' CreateDirectory also creates missing parent folders. A failure is written only to the
        ' console, because the trace listeners are added later, and start-up continues.
        Try
            If Directory.Exists(m_SavePath) = False Then
                Directory.CreateDirectory(m_SavePath)
            End If
            If Directory.Exists(m_LogPath) = False Then
                Directory.CreateDirectory(m_LogPath)
            End If
        Catch ex As Exception
            Console.WriteLine("ERROR: Failed to create initial directory." & vbNewLine & "{0}", ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' FleetPasswordPath is relative, so the file is looked up in the current working directory.
    ''' Any failure is traced and returns Nothing.
    ''' </summary>
    Private Function LoadFleetPassword(l_Serializer As Serializer) As FleetPassword
        Try
            Using l_FStream As New FileStream(FleetPasswordPath, FileMode.Open, FileAccess.Read)
                ' Returning inside Using still closes the stream once deserializing ends.
                Return l_Serializer.Deserialize(l_FStream)
            End Using

        Catch ex As Exception
            Trace.TraceError("Unable to load fleet password file: {0}", ex.ToString())
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies the default .mgs sets only when Federal.mgs is absent. The check and the copy
    ''' target use the configured SavePath.
    ''' </summary>
    Private Sub InitializeMessageSet()
        If Not File.Exists(Path.Combine(m_SavePath, "Federal.mgs")) Then
            Dim DefaultMessagePath As String = m_SavePath
            Try
                ' The x86 folder is chosen whenever it exists; otherwise the plain Program Files
                ' folder is used.
                If (Not Directory.Exists("C:\Program Files (x86)")) Then
                    m_SourcePath = "C:\Program Files\ZenneRa Corporation\Message Board Software"
                Else : m_SourcePath = "C:\Program Files (x86)\ZenneRa Corporation\Message Board Software"
                End If
            Catch ex As Exception
                Trace.TraceError("Default MessageSet not loaded {0}", ex.ToString())
            End Try
            Try
                Dim files() As String = Directory.GetFiles(m_SourcePath, "*.mgs")
                For Each FileStr As String In files
                    ' Strips the folder and its separator, so "...\Message Board
                    ' Software\Federal.mgs" becomes "Federal.mgs".
                    Dim FileName As String = FileStr.Substring(m_SourcePath.Length + 1)
                    ' Overwrite is True, so files of the same name are replaced. A missing
                    ' source folder or a failed copy ends the copying, and the start goes on.
                    File.Copy(Path.Combine(m_SourcePath, FileName), Path.Combine(DefaultMessagePath, FileName), True)
                Next
            Catch e As Exception
                Console.WriteLine(e.Message)
            End Try
        End If
    End Sub
    Private Sub InitializeUiSettings()
        Dim l_BoldAllowed, l_DefaultBold As Boolean
        Dim l_LowercaseAllowed As Boolean
        Dim l_MirrorAllowed, l_DefaultMirror As Boolean
        Dim l_DefaultJustification As JustificationEnum

        ' A missing key makes ToLower throw on Nothing, so the catch supplies the default. Any
        ' value other than "true" in some casing reads as False. The allowed flags default to True
        ' and the default flags to False.
        Try
            l_BoldAllowed = ConfigurationManager.AppSettings("BoldAllowed").ToLower.Equals("true")
        Catch ex As Exception
            l_BoldAllowed = True
        End Try
        Try
            l_MirrorAllowed = ConfigurationManager.AppSettings("MirrorAllowed").ToLower.Equals("true")
        Catch ex As Exception
            l_MirrorAllowed = True
        End Try
        Try
            l_LowercaseAllowed = ConfigurationManager.AppSettings("LowercaseMessageTextAllowed").ToLower.Equals("true")
        Catch ex As Exception
            l_LowercaseAllowed = True
        End Try
        Try
            l_DefaultBold = ConfigurationManager.AppSettings("DefaultBold").ToLower.Equals("true")
        Catch ex As Exception
            l_DefaultBold = False
        End Try
        Try
            l_DefaultMirror = ConfigurationManager.AppSettings("DefaultMirror").ToLower.Equals("true")
        Catch ex As Exception
            l_DefaultMirror = False
        End Try
        Try
            ' Parsing ignores case. A missing or unknown name falls back to Left.
            l_DefaultJustification = [Enum].Parse(l_DefaultJustification.GetType(), _
                                                  ConfigurationManager.AppSettings("DefaultJustification"), True)
        Catch ex As Exception
            ' A missing key also lands here, since Enum.Parse throws on Nothing.
            Trace.WriteLine(ex.ToString())
            l_DefaultJustification = JustificationEnum.Left
        End Try

        ' The same three flags go to all four control types as shared properties, set before
        ' MainForm creates any control.
        AdvancedPageControl.BoldAllowed = l_BoldAllowed
        AdvancedPageControl.MirrorAllowed = l_MirrorAllowed
        AdvancedPageControl.LowercaseTextAllowed = l_LowercaseAllowed

        FlashPageControl.BoldAllowed = l_BoldAllowed
        FlashPageControl.MirrorAllowed = l_MirrorAllowed
        FlashPageControl.LowercaseTextAllowed = l_LowercaseAllowed

        ScrollMessageControl.BoldAllowed = l_BoldAllowed
        ScrollMessageControl.MirrorAllowed = l_MirrorAllowed
        ScrollMessageControl.LowercaseTextAllowed = l_LowercaseAllowed

        SteadyMessageControl.BoldAllowed = l_BoldAllowed
        SteadyMessageControl.MirrorAllowed = l_MirrorAllowed
        SteadyMessageControl.LowercaseTextAllowed = l_LowercaseAllowed

        ZenneRa.Messages.FontStyle.DefaultBold = l_DefaultBold
        ZenneRa.Messages.FontStyle.DefaultMirrored = l_DefaultMirror
        ZenneRa.Messages.MessagePage.DefaultJustification = l_DefaultJustification
    End Sub

    ''' <summary>
    ''' Once the current log reaches MaxLoggingFileSize, it replaces the old log, so at most two log
    ''' files exist. Rotation errors are ignored, and the same current path is returned either way.
    ''' </summary>
    Private Function GetLogFileName() As String
        Dim CurrentLog As String = m_LogPath & "\CreationAppLog.txt"
        Dim OldLog As String = m_LogPath & "\CreationAppLog_old.txt"
        If File.Exists(CurrentLog) Then
            Try
                Dim CurrentLogInfo As New FileInfo(CurrentLog)
                If CurrentLogInfo.Length >= MaxLoggingFileSize Then
                    If File.Exists(OldLog) Then File.Delete(OldLog)
                    File.Move(CurrentLog, OldLog)
                End If
            Catch ex As Exception
            End Try
        End If
        Return CurrentLog
    End Function

    Private Sub HandleApplicationExit(ByVal sender As Object, ByVal e As EventArgs)
        Trace.WriteLine("PROGRAM EXIT" & vbNewLine & vbNewLine)
    End Sub
    ''' <summary>
    ''' 5,242,880 bytes.
    ''' </summary>
    Private Const MaxLoggingFileSize As Long = 5 * 1024 * 1024
    Private Const FleetPasswordPath As String = "fleet"
    Private m_SavePath As String
    Private m_LogPath As String
    Private m_SourcePath As String
End Module
