<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressDialog
    Inherits System.Windows.Forms.Form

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
        Me.m_ProgressBar = New System.Windows.Forms.ProgressBar
        Me.m_TextLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'm_ProgressBar
        '
        Me.m_ProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_ProgressBar.Location = New System.Drawing.Point(12, 72)
        Me.m_ProgressBar.Name = "m_ProgressBar"
        Me.m_ProgressBar.Size = New System.Drawing.Size(268, 23)
        Me.m_ProgressBar.TabIndex = 1
        '
        'm_TextLabel
        '
        Me.m_TextLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_TextLabel.Location = New System.Drawing.Point(12, 9)
        Me.m_TextLabel.Name = "m_TextLabel"
        Me.m_TextLabel.Size = New System.Drawing.Size(268, 60)
        Me.m_TextLabel.TabIndex = 2
        Me.m_TextLabel.Text = "Description of work goes here"
        '
        'ProgressDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 107)
        Me.Controls.Add(Me.m_TextLabel)
        Me.Controls.Add(Me.m_ProgressBar)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProgressDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Progress"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents m_TextLabel As System.Windows.Forms.Label
End Class
