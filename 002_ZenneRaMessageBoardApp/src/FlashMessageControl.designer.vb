<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlashMessageControl
    Inherits System.Windows.Forms.UserControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.m_TimeOn = New ZenneRa.MessageBoardApp.TextTrackbar
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.m_FlashRate = New ZenneRa.MessageBoardApp.TextTrackbar
        Me.m_TimeOnErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.m_FlashRateErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.m_PageList = New ZenneRa.MessageBoardApp.FlashPageListControl
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.m_TimeOnErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.m_FlashRateErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.m_TimeOn)
        Me.GroupBox1.Location = New System.Drawing.Point(200, 171)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(182, 52)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Time On %"
        '
        'm_TimeOn
        '
        Me.m_TimeOn.DisplayDivisor = CType(1, UInteger)
        Me.m_TimeOn.Location = New System.Drawing.Point(6, 19)
        Me.m_TimeOn.Margin = New System.Windows.Forms.Padding(4)
        Me.m_TimeOn.Maximum = 100
        Me.m_TimeOn.Minimum = 1
        Me.m_TimeOn.Name = "m_TimeOn"
        Me.m_TimeOn.Size = New System.Drawing.Size(175, 27)
        Me.m_TimeOn.TabIndex = 0
        Me.m_TimeOn.TextNumberFormat = "0"
        Me.m_TimeOn.Value = 100
        Me.m_TimeOn.ValueMultiple = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.m_FlashRate)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 171)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(182, 52)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Flashes Per Minute"
        '
        'm_FlashRate
        '
        Me.m_FlashRate.DisplayDivisor = CType(1, UInteger)
        Me.m_FlashRate.Location = New System.Drawing.Point(6, 19)
        Me.m_FlashRate.Margin = New System.Windows.Forms.Padding(4)
        Me.m_FlashRate.Maximum = 300
        Me.m_FlashRate.Minimum = 20
        Me.m_FlashRate.Name = "m_FlashRate"
        Me.m_FlashRate.Size = New System.Drawing.Size(175, 27)
        Me.m_FlashRate.TabIndex = 0
        Me.m_FlashRate.TextNumberFormat = "0"
        Me.m_FlashRate.Value = 100
        Me.m_FlashRate.ValueMultiple = 10
        '
        'm_TimeOnErrorProvider
        '
        Me.m_TimeOnErrorProvider.ContainerControl = Me
        '
        'm_FlashRateErrorProvider
        '
        Me.m_FlashRateErrorProvider.ContainerControl = Me
        '
        'm_PageList
        '
        Me.m_PageList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.m_PageList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.m_PageList.DraggedControl = Nothing
        Me.m_PageList.Location = New System.Drawing.Point(3, 3)
        Me.m_PageList.Margin = New System.Windows.Forms.Padding(4)
        Me.m_PageList.Name = "m_PageList"
        Me.m_PageList.Size = New System.Drawing.Size(529, 161)
        Me.m_PageList.TabIndex = 0
        '
        'FlashMessageControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_PageList)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "FlashMessageControl"
        Me.Size = New System.Drawing.Size(532, 226)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.m_TimeOnErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.m_FlashRateErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents m_PageList As ZenneRa.MessageBoardApp.FlashPageListControl
    Friend WithEvents m_TimeOnErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents m_FlashRateErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents m_TimeOn As ZenneRa.MessageBoardApp.TextTrackbar
    Friend WithEvents m_FlashRate As ZenneRa.MessageBoardApp.TextTrackbar
End Class
