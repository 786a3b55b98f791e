<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecialCharactersForm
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
        Me.m_Layout = New System.Windows.Forms.FlowLayoutPanel
        Me.SuspendLayout()
        '
        'm_Layout
        '
        Me.m_Layout.AutoScroll = True
        Me.m_Layout.AutoSize = True
        Me.m_Layout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_Layout.Location = New System.Drawing.Point(0, 0)
        Me.m_Layout.Name = "m_Layout"
        Me.m_Layout.Size = New System.Drawing.Size(269, 342)
        Me.m_Layout.TabIndex = 0
        '
        'SpecialCharactersForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(269, 342)
        Me.Controls.Add(Me.m_Layout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpecialCharactersForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Special Character"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents m_Layout As System.Windows.Forms.FlowLayoutPanel
End Class
