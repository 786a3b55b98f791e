<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextTrackbar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.m_TextBox = New System.Windows.Forms.TextBox
        Me.m_TrackBar = New System.Windows.Forms.TrackBar
        Me.m_ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.m_TrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.m_ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_TextBox
        '
        Me.m_TextBox.Location = New System.Drawing.Point(3, 3)
        Me.m_TextBox.Name = "m_TextBox"
        Me.m_TextBox.Size = New System.Drawing.Size(40, 20)
        Me.m_TextBox.TabIndex = 1001
        '
        'm_TrackBar
        '
        Me.m_TrackBar.AutoSize = False
        Me.m_TrackBar.Location = New System.Drawing.Point(43, 2)
        Me.m_TrackBar.Maximum = 100
        Me.m_TrackBar.Minimum = 1
        Me.m_TrackBar.Name = "m_TrackBar"
        Me.m_TrackBar.Size = New System.Drawing.Size(129, 27)
        Me.m_TrackBar.TabIndex = 1000
        Me.m_TrackBar.TabStop = False
        Me.m_TrackBar.TickStyle = System.Windows.Forms.TickStyle.None
        Me.m_TrackBar.Value = 1
        '
        'm_ErrorProvider
        '
        Me.m_ErrorProvider.ContainerControl = Me
        '
        'TextTrackbar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_TextBox)
        Me.Controls.Add(Me.m_TrackBar)
        Me.Name = "TextTrackbar"
        Me.Size = New System.Drawing.Size(175, 27)
        CType(Me.m_TrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.m_ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents m_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_TrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents m_ErrorProvider As System.Windows.Forms.ErrorProvider

End Class
