Imports System.IO
Imports ZenneRa.Security

Public Class StartTests

    <Fact>
    Public Sub MainFormStartsWithTheShippedFleetFileAndItsImages()
        Using l_Form = StartMainForm()
            For Each l_Button In {l_Form.m_NewButton, l_Form.m_OpenButton, l_Form.m_SaveButton, _
                                  l_Form.m_CutButton, l_Form.m_CopyButton, l_Form.m_PasteButton}
                Assert.NotNull(l_Button.Image)
            Next
            Assert.Equal({"libraryFileIcon.png", "messageFileIcon.png"}, l_Form.TabImageList.Images.Keys.Cast(Of String)())
            Assert.NotNull(l_Form.TabImageList.Images(1))
        End Using
    End Sub

    ''' <summary>
    ''' Starts the program as the README does, in a new working folder that holds the fleet file,
    ''' and reads the start line from the default log.
    ''' </summary>
    <Fact>
    Public Sub ProgramLogsItsStartUnderTheDefaultLogPath()
        Dim l_Bin = AppDomain.CurrentDomain.BaseDirectory
        Dim l_Folder = NewTempFolder()
        File.Copy(Path.Combine(l_Bin, "fleet"), Path.Combine(l_Folder, "fleet"))
        Assert.Contains("PROGRAM START", StartProgram(Path.Combine(l_Bin, "ZenneRaMessageBoardApp.exe"), l_Folder, "C:\Messages\Logs\CreationAppLog.txt"))
    End Sub

    <Fact>
    Public Sub DefaultSetsAreCopiedIntoTheConfiguredSavePath()
        Dim l_Folder = NewWorkingFolder("saved", Nothing)
        Assert.Contains("PROGRAM START", StartProgram(Path.Combine(l_Folder, "ZenneRaMessageBoardApp.exe"), l_Folder, "saved\Logs\CreationAppLog.txt"))
        Assert.True(File.Exists(Path.Combine(l_Folder, "saved", "Federal.mgs")))
    End Sub

    ''' <summary>
    ''' /sys takes no new file, not even from root, so copying a default set there is refused.
    ''' </summary>
    <Fact>
    Public Sub StartGoesOnWhenADefaultSetCannotBeCopied()
        Dim l_Folder = NewWorkingFolder("/sys", "Logs")
        Assert.Contains("PROGRAM START", StartProgram(Path.Combine(l_Folder, "ZenneRaMessageBoardApp.exe"), l_Folder, "Logs\CreationAppLog.txt"))
    End Sub

    ''' <summary>
    ''' A new working folder with the fleet file, a default set in the install folder the program
    ''' looks in (one literal name under Mono), and a copy of the program whose config sets SavePath
    ''' and, unless Nothing, LogPath.
    ''' </summary>
    Private Shared Function NewWorkingFolder(ByVal l_SavePath As String, ByVal l_LogPath As String) As String
        Dim l_Bin = AppDomain.CurrentDomain.BaseDirectory
        Dim l_Folder = NewTempFolder()
        File.Copy(Path.Combine(l_Bin, "fleet"), Path.Combine(l_Folder, "fleet"))
        File.Copy(Path.Combine(l_Bin, "ZenneRaMessageBoardApp.exe"), Path.Combine(l_Folder, "ZenneRaMessageBoardApp.exe"))
        Dim l_Sets = Directory.CreateDirectory(Path.Combine(l_Folder, "C:\Program Files\ZenneRa Corporation\Message Board Software"))
        Call New Serializer(EncryptionManager.Primary).Serialize(Path.Combine(l_Sets.FullName, "Federal.mgs"), CreateSetOfEachType())
        Dim l_Config = Xml.Linq.XDocument.Load(Path.Combine(l_Bin, "ZenneRaMessageBoardApp.exe.config"))
        l_Config.Root.Add(<appSettings>
                              <add key="SavePath" value=<%= l_SavePath %>/>
                              <%= If(l_LogPath Is Nothing, Nothing, <add key="LogPath" value=<%= l_LogPath %>/>) %>
                          </appSettings>)
        l_Config.Save(Path.Combine(l_Folder, "ZenneRaMessageBoardApp.exe.config"))
        Return l_Folder
    End Function

    ''' <summary>
    ''' Runs l_Exe with mono in l_Folder, its libraries taken from the test's folder, and returns the
    ''' log l_Log (relative to l_Folder) once it holds the start line, or as it is when the program
    ''' has ended or after 20 seconds.
    ''' </summary>
    Private Shared Function StartProgram(ByVal l_Exe As String, ByVal l_Folder As String, ByVal l_Log As String) As String
        Dim l_Text = String.Empty
        Dim l_Start As New ProcessStartInfo("mono", """" & l_Exe & """") With {.WorkingDirectory = l_Folder, .UseShellExecute = False}
        l_Start.EnvironmentVariables("MONO_PATH") = AppDomain.CurrentDomain.BaseDirectory
        l_Log = Path.Combine(l_Folder, l_Log)
        Using l_Program = Process.Start(l_Start)
            For i = 1 To 100
                If File.Exists(l_Log) Then
                    Using l_Reader As New StreamReader(New FileStream(l_Log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        l_Text = l_Reader.ReadToEnd()
                    End Using
                End If
                If l_Text.Contains("PROGRAM START") OrElse l_Program.HasExited Then Exit For
                Threading.Thread.Sleep(200)
            Next
            If Not l_Program.HasExited Then l_Program.Kill()
        End Using
        Return l_Text
    End Function

End Class
