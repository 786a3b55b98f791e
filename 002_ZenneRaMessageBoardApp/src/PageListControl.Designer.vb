<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
   Partial Class PageListControl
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
        Me.m_ListPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.SuspendLayout()
        '
        'm_ListPanel
        '
        Me.m_ListPanel.AllowDrop = True
        Me.m_ListPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
                    Or System.Windows.Forms.AnchorStyles.Left)  _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_ListPanel.AutoScroll = True
        Me.m_ListPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.m_ListPanel.Location = New System.Drawing.Point(3, 3)
        Me.m_ListPanel.Name = "m_ListPanel"
        Me.m_ListPanel.Size = New System.Drawing.Size(502, 155)
        Me.m_ListPanel.TabIndex = 2
        Me.m_ListPanel.WrapContents = False
        '
        'PageListControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_ListPanel)
        Me.Name = "PageListControl"
        Me.Size = New System.Drawing.Size(508, 161)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_ListPanel As System.Windows.Forms.FlowLayoutPanel

End Class
