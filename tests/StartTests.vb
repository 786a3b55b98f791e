Imports System.IO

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
        Dim l_Log = Path.Combine(l_Folder, "C:\Messages\Logs\CreationAppLog.txt"), l_Text = String.Empty
        Using l_Program = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(l_Bin, "ZenneRaMessageBoardApp.exe") & """") _
                                        With {.WorkingDirectory = l_Folder, .UseShellExecute = False})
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
        Assert.Contains("PROGRAM START", l_Text)
    End Sub

End Class
