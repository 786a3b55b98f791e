' Renders message text as LED pixels. Characters are drawn at the base resolution of 96x7 into a
' transparent trial bitmap. That bitmap is then stretched by the resize ratios onto a final bitmap
' cleared to the back colour. Call Reset before each rendering to get a fresh final bitmap, then
' read it through Image. DrawText places one view's worth of text by justification, while
' DrawScrollText widens the trial bitmap so that longer text fits. A mirrored style flips the
' whole final bitmap at the end.
Imports System.Drawing.Drawing2D

Imports ZenneRa.Messages
Imports ZenneRa.Messages.MessagePage

Public Class PreviewImageCreator

    ''' <summary>
    ''' l_FinalImageSize is a whole multiple of the base size, so the resize ratios are whole
    ''' numbers: 576x42 is six times 96x7.
    ''' </summary>
    Public Sub New(l_FinalImageSize As Size, l_TextColor As Color, l_BackColor As Color)
        m_FinalImageSize = l_FinalImageSize
        m_TextColor = l_TextColor
        m_TextBrush = New SolidBrush(l_TextColor)
        m_BackColor = l_BackColor
        m_BaseImageSize = New Size(BaseImageWidth, BaseImageHeight)
        Reset()
    End Sub

    Public Sub Reset()
        m_FinalBitmap = New Bitmap(m_FinalImageSize.Width, m_FinalImageSize.Height)
        ' The previous bitmap lives on in its holders; only its graphics object is released.
        If Not m_FinalImageGraphics Is Nothing Then m_FinalImageGraphics.Dispose()
        m_FinalImageGraphics = Graphics.FromImage(m_FinalBitmap)

        ' Nearest-neighbour scaling with half-pixel offset turns each base pixel into a sharp
        ' block, 6x6 for a 576x42 final size, with no blended edges.
        m_FinalImageGraphics.SmoothingMode = SmoothingMode.None
        m_FinalImageGraphics.InterpolationMode = InterpolationMode.NearestNeighbor
        m_FinalImageGraphics.PixelOffsetMode = PixelOffsetMode.Half

        ' Trial bitmaps stay transparent where no LED is lit, so this colour shows through around
        ' the text.
        m_FinalImageGraphics.Clear(m_BackColor)
    End Sub
    Public Sub DrawScrollText(l_Text As String, l_Style As FontStyle)
        If l_Text Is Nothing Then
            Throw New ArgumentNullException()
        End If
        Dim l_RunningX As Integer = 0
        Dim l_TotalImageWidth As Integer
        Dim l_ImageLeft As Integer
        Dim i As Integer
        ' Each character takes 6 columns, or 12 when bold. The 96-column base fits 16 plain or 8
        ' bold characters, so longer text widens the trial image, and the final image shows the
        ' part that fits.
        Dim l_TrialImage As New Bitmap(Math.Max(m_BaseImageSize.Width, l_Text.Length * If(l_Style.IsBold, 12, 6)), m_BaseImageSize.Height)

        For i = 0 To l_Text.Length - 1
            ' DrawCharacter returns the column after the character it drew, so the running X
            ' chains the characters: 6 columns each plain, 12 bold.
            l_RunningX = DrawCharacter(l_TrialImage, l_Text(i), l_RunningX, l_Style)
        Next
        l_TotalImageWidth = l_RunningX
        ' Mirrored text is placed at the right of the trial bitmap so that the flip at the end
        ' brings it to the left.
        If l_Style.IsMirrored Then
            l_ImageLeft = l_TrialImage.Width - l_TotalImageWidth
        Else
            l_ImageLeft = 0
        End If
        ' The ratio is a Double, so the product is rounded back to Integer: a left of 36 becomes
        ' 216 at ratio 6.
        l_ImageLeft = l_ImageLeft * HorizontalResizeRatio

        ' The destination is as tall as the final bitmap, which supplies the vertical scale. Its
        ' width scales the trial width, so 20 plain characters give 120 columns and 720 pixels,
        ' and whatever lies past the final width of 576 is clipped.
        m_FinalImageGraphics.DrawImage(l_TrialImage, _
                                       New Rectangle(l_ImageLeft, 0, CInt(l_TrialImage.Width * HorizontalResizeRatio), m_FinalBitmap.Height), _
                                       New Rectangle(New Point(0, 0), l_TrialImage.Size), _
                                       GraphicsUnit.Pixel)
        l_TrialImage.Dispose()
        If l_Style.IsMirrored Then
            ' The flip applies to the whole final bitmap, including anything drawn on it since the
            ' last Reset.
            Image.RotateFlip(RotateFlipType.RotateNoneFlipX)
        End If
    End Sub
    Public Sub DrawText(l_Text As String, l_Just As JustificationEnum, l_Style As FontStyle)
        If l_Text Is Nothing Then
            Throw New ArgumentNullException()
        End If
        Dim l_RunningX As Integer = 0
        Dim l_TotalImageWidth As Integer
        Dim l_ImageLeft As Integer
        Dim i As Integer
        Dim l_TrialImage As New Bitmap(m_BaseImageSize.Width, m_BaseImageSize.Height)

        For i = 0 To l_Text.Length - 1
            l_RunningX = DrawCharacter(l_TrialImage, l_Text(i), l_RunningX, l_Style)
        Next
        l_TotalImageWidth = l_RunningX

        ' With mirroring, left and right swap their placement because the final flip swaps them
        ' back. Ten plain characters fill 60 of 96 columns, so Right gives 36, Left gives 0 and
        ' Center gives 18.
        Select Case l_Just
            Case JustificationEnum.Left
                If l_Style.IsMirrored Then
                    l_ImageLeft = l_TrialImage.Width - l_TotalImageWidth
                Else
                    l_ImageLeft = 0
                End If
            Case JustificationEnum.Center
                l_ImageLeft = CInt((l_TrialImage.Width - l_TotalImageWidth) / 2)
            Case JustificationEnum.Right
                If l_Style.IsMirrored Then
                    l_ImageLeft = 0
                Else
                    l_ImageLeft = l_TrialImage.Width - l_TotalImageWidth
                End If
        End Select
        l_ImageLeft = l_ImageLeft * HorizontalResizeRatio

        ' The destination starts at the justified offset and keeps the final size, so the 96x7
        ' trial bitmap is stretched to fill it.
        m_FinalImageGraphics.DrawImage(l_TrialImage, _
                                       New Rectangle(New Point(l_ImageLeft, 0), m_FinalBitmap.Size), _
                                       New Rectangle(New Point(0, 0), l_TrialImage.Size), _
                                       GraphicsUnit.Pixel)
        l_TrialImage.Dispose()
        If l_Style.IsMirrored Then
            Me.Image.RotateFlip(RotateFlipType.RotateNoneFlipX)
        End If
    End Sub

    Public ReadOnly Property Image As Bitmap
        Get
            Return m_FinalBitmap
        End Get
    End Property
    Public ReadOnly Property BackColor As Color
        Get
            Return m_BackColor
        End Get
    End Property
    Public ReadOnly Property VerticalResizeRatio As Double
        Get
            Return m_FinalImageSize.Height / m_BaseImageSize.Height
        End Get
    End Property
    Public ReadOnly Property HorizontalResizeRatio As Double
        Get
            Return m_FinalImageSize.Width / m_BaseImageSize.Width
        End Get
    End Property

    ''' <summary>
    ''' Draws the 6 font columns of one character at column l_X. Bit i of a column byte lights row i
    ''' from the top, so a value of 5 lights rows 0 and 2. Bold draws each column twice, side by
    ''' side. The result is the next free column.
    ''' </summary>
    Private Function DrawCharacter(l_Image As Bitmap, l_Char As Char, l_X As Integer, l_Style As FontStyle) As Integer
        For t = 0 To 5
            Dim l_Column As Byte = FontTable.Column(l_Char, t)
            For i = 0 To 6
                If l_Column And (2 ^ i) Then
                    l_Image.SetPixel(l_X, i, m_TextColor)
                End If
            Next
            If l_Style.IsBold Then
                l_X += 1
                For i = 0 To 7
                    If l_Column And (2 ^ i) Then
                        l_Image.SetPixel(l_X, i, m_TextColor)
                    End If
                Next
            End If
            l_X += 1
        Next
        Return l_X
    End Function
    Public Const BaseImageWidth As Integer = 96
    Public Const BaseImageHeight As Integer = 7
    Private ReadOnly m_TextColor As Color
    Private ReadOnly m_TextBrush As Brush
    Private ReadOnly m_BackColor As Color
    Private ReadOnly m_BaseImageSize As Size
    Private ReadOnly m_FinalImageSize As Size
    Private m_FinalBitmap As Bitmap
    Private m_FinalImageGraphics As Graphics
End Class
