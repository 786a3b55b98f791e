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

End Class
