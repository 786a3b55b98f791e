<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScrollMessageControl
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
        Me.m_BoldTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_BoldCheck = New ToggleButton
        Me.m_MirrorTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_MirrorCheck = New ToggleButton
        Me.m_TextErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.m_TextBox = New SpecialInputTextBox
        CType(Me.m_TextErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_BoldTooltip
        '
        Me.m_BoldTooltip.AutomaticDelay = 1000
        Me.m_BoldTooltip.ToolTipTitle = "Bold Text"
        '
        'm_BoldCheck
        '
        Me.m_BoldCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me.m_BoldCheck.Image = My.Resources.ImageResources.boldIcon
        Me.m_BoldCheck.Location = New System.Drawing.Point(36, 14)
        Me.m_BoldCheck.Name = "m_BoldCheck"
        Me.m_BoldCheck.Size = New System.Drawing.Size(24, 22)
        Me.m_BoldCheck.TabIndex = 1
        Me.m_BoldTooltip.SetToolTip(Me.m_BoldCheck, "Display text as bold")
        Me.m_BoldCheck.UseVisualStyleBackColor = True
        '
        'm_MirrorTooltip
        '
        Me.m_MirrorTooltip.AutomaticDelay = 1000
        Me.m_MirrorTooltip.ToolTipTitle = "Mirror Text"
        '
        'm_MirrorCheck
        '
        Me.m_MirrorCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me.m_MirrorCheck.Enabled = False
        Me.m_MirrorCheck.Image = My.Resources.ImageResources.mirrorIcon
        Me.m_MirrorCheck.Location = New System.Drawing.Point(8, 14)
        Me.m_MirrorCheck.Name = "m_MirrorCheck"
        Me.m_MirrorCheck.Size = New System.Drawing.Size(24, 22)
        Me.m_MirrorCheck.TabIndex = 0
        Me.m_MirrorTooltip.SetToolTip(Me.m_MirrorCheck, "Display text as if in a mirror")
        Me.m_MirrorCheck.UseVisualStyleBackColor = True
        Me.m_MirrorCheck.Visible = False
        '
        'm_TextErrorProvider
        '
        Me.m_TextErrorProvider.ContainerControl = Me
        '
        'm_TextBox
        '
        Me.m_TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_TextBox.Location = New System.Drawing.Point(66, 13)
        Me.m_TextBox.Name = "m_TextBox"
        Me.m_TextBox.Size = New System.Drawing.Size(449, 26)
        Me.m_TextBox.TabIndex = 2
        '
        'ScrollMessageControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.m_TextBox)
        Me.Controls.Add(Me.m_BoldCheck)
        Me.Controls.Add(Me.m_MirrorCheck)
        Me.Name = "ScrollMessageControl"
        Me.Size = New System.Drawing.Size(525, 44)
        CType(Me.m_TextErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_TextBox As SpecialInputTextBox
    Friend WithEvents m_BoldCheck As ToggleButton
    Friend WithEvents m_MirrorCheck As ToggleButton
    Friend WithEvents m_BoldTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_MirrorTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_TextErrorProvider As System.Windows.Forms.ErrorProvider

End Class
