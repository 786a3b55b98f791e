Imports System.IO
Imports ZenneRa.MessageBoardApp
Imports ZenneRa.Security

''' <summary>
''' Starts the main window as Program.Main does and answers the modal windows a job opens.
''' </summary>
Public Module FormDriver

    ''' <summary>
    ''' Builds and shows MainForm as Program.Main does, with the shipped fleet file.
    ''' </summary>
    Public Function StartMainForm() As MainForm
        Dim l_Fleet As FleetPassword = New Serializer(EncryptionManager.Primary).Deserialize( _
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fleet"))
        Dim l_Form As New MainForm(EncryptionManager.Primary, l_Fleet)
        l_Form.Show()
        Return l_Form
    End Function

    ''' <summary>
    ''' Runs l_Job and hands each modal window it opens (message box, file dialog or one of the
    ''' program's dialogs) to the next step, from a timer on this thread. A window past the steps
    ''' is cancelled and fails the test, as does an exception in a step.
    ''' </summary>
    Public Sub Answer(ByVal l_Job As Action, ParamArray l_Steps As Action(Of Form)())
        Dim l_Count = 0, l_Busy As Form = Nothing, l_Error As Exception = Nothing
        Using l_Timer As New Timer With {.Interval = 50}
            AddHandler l_Timer.Tick,
                Sub()
                    Dim l_Top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                    If l_Top Is Nothing OrElse l_Top Is l_Busy Then Return
                    l_Busy = l_Top
                    l_Count += 1
                    Dim l_Step = If(l_Count <= l_Steps.Length, l_Steps(l_Count - 1), Reply(DialogResult.Cancel))
                    l_Top.BeginInvoke(Sub()
                                          Try
                                              l_Step(l_Top)
                                          Catch ex As Exception
                                              l_Error = If(l_Error, ex)
                                              l_Top.DialogResult = DialogResult.Cancel
                                          End Try
                                          l_Busy = Nothing
                                      End Sub)
                End Sub
            l_Timer.Start()
            l_Job()
        End Using
        If l_Error IsNot Nothing Then Throw New Exception("A step failed", l_Error)
        Assert.Equal(l_Steps.Length, l_Count)
    End Sub

    Public Function NewTempFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    Public Function Reply(ByVal l_Result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = l_Result
    End Function

    ''' <summary>
    ''' Types the path into a file dialog's name box and clicks its Open or Save button.
    ''' Mono's dialog starts in the Desktop folder and refuses any name while that folder is missing.
    ''' </summary>
    Public Function ChooseFile(ByVal l_Path As String) As Action(Of Form)
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        Return Sub(f)
                   f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = l_Path
                   DirectCast(f.AcceptButton, Button).PerformClick()
               End Sub
    End Function

End Module
