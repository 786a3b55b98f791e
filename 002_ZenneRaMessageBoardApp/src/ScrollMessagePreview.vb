''' <summary>
''' Not a MessagePreviewPictureBox, so PreviewForm cannot host it.
''' </summary>
Public Class ScrollMessagePreview
    Public Sub New()

    End Sub
End Class
