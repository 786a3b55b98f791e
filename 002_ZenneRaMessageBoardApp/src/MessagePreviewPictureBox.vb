''' <summary>
''' Picture box preview that hosts start with Display and end with StopDisplaying.
''' </summary>
Public MustInherit Class MessagePreviewPictureBox
    Inherits PictureBox

    Public MustOverride Sub Display()
    Public MustOverride Sub StopDisplaying()

    Public Sub New()
        Me.Margin = New Padding(0)
    End Sub
End Class
