<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JustificationControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JustificationControl))
        Me.m_GroupBox = New System.Windows.Forms.GroupBox
        Me.m_RightButton = New ZenneRa.MessageBoardApp.JustificationControl.ToggleButton
        Me.m_CenterButton = New ZenneRa.MessageBoardApp.JustificationControl.ToggleButton
        Me.m_LeftButton = New ZenneRa.MessageBoardApp.JustificationControl.ToggleButton
        Me.m_LeftTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_RightTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_CenterTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_GroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_GroupBox
        '
        Me.m_GroupBox.Controls.Add(Me.m_RightButton)
        Me.m_GroupBox.Controls.Add(Me.m_CenterButton)
        Me.m_GroupBox.Controls.Add(Me.m_LeftButton)
        Me.m_GroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_GroupBox.Location = New System.Drawing.Point(0, 0)
        Me.m_GroupBox.Margin = New System.Windows.Forms.Padding(0)
        Me.m_GroupBox.Name = "m_GroupBox"
        Me.m_GroupBox.Size = New System.Drawing.Size(98, 38)
        Me.m_GroupBox.TabIndex = 13
        Me.m_GroupBox.TabStop = False
        '
        'm_RightButton
        '
        Me.m_RightButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.m_RightButton.Appearance = System.Windows.Forms.Appearance.Button
        Me.m_RightButton.AutoSize = True
        Me.m_RightButton.Image = CType(resources.GetObject("m_RightButton.Image"), System.Drawing.Image)
        Me.m_RightButton.Location = New System.Drawing.Point(66, 10)
        Me.m_RightButton.Name = "m_RightButton"
        Me.m_RightButton.Size = New System.Drawing.Size(24, 22)
        Me.m_RightButton.TabIndex = 3
        Me.m_RightButton.TabStop = True
        Me.m_RightTooltip.SetToolTip(Me.m_RightButton, "Justify text to the right")
        Me.m_RightButton.UseVisualStyleBackColor = True
        '
        'm_CenterButton
        '
        Me.m_CenterButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.m_CenterButton.Appearance = System.Windows.Forms.Appearance.Button
        Me.m_CenterButton.AutoSize = True
        Me.m_CenterButton.FlatAppearance.BorderSize = 2
        Me.m_CenterButton.Image = CType(resources.GetObject("m_CenterButton.Image"), System.Drawing.Image)
        Me.m_CenterButton.Location = New System.Drawing.Point(36, 10)
        Me.m_CenterButton.Name = "m_CenterButton"
        Me.m_CenterButton.Size = New System.Drawing.Size(24, 22)
        Me.m_CenterButton.TabIndex = 2
        Me.m_CenterButton.TabStop = True
        Me.m_CenterTooltip.SetToolTip(Me.m_CenterButton, "Justify text to the center")
        Me.m_CenterButton.UseVisualStyleBackColor = True
        '
        'm_LeftButton
        '
        Me.m_LeftButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.m_LeftButton.Appearance = System.Windows.Forms.Appearance.Button
        Me.m_LeftButton.AutoSize = True
        Me.m_LeftButton.BackColor = System.Drawing.SystemColors.Control
        Me.m_LeftButton.FlatAppearance.CheckedBackColor = System.Drawing.Color.White
        Me.m_LeftButton.Image = CType(resources.GetObject("m_LeftButton.Image"), System.Drawing.Image)
        Me.m_LeftButton.Location = New System.Drawing.Point(6, 10)
        Me.m_LeftButton.Name = "m_LeftButton"
        Me.m_LeftButton.Size = New System.Drawing.Size(24, 22)
        Me.m_LeftButton.TabIndex = 4
        Me.m_LeftButton.TabStop = True
        Me.m_LeftTooltip.SetToolTip(Me.m_LeftButton, "Justify text to the left")
        Me.m_LeftButton.UseVisualStyleBackColor = False
        '
        'm_LeftTooltip
        '
        Me.m_LeftTooltip.AutomaticDelay = 1000
        Me.m_LeftTooltip.ToolTipTitle = "Left Justify"
        '
        'm_RightTooltip
        '
        Me.m_RightTooltip.AutomaticDelay = 1000
        Me.m_RightTooltip.ToolTipTitle = "Right Justify"
        '
        'm_CenterTooltip
        '
        Me.m_CenterTooltip.AutomaticDelay = 1000
        Me.m_CenterTooltip.ToolTipTitle = "Center Justify"
        '
        'JustificationControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_GroupBox)
        Me.Name = "JustificationControl"
        Me.Size = New System.Drawing.Size(98, 38)
        Me.m_GroupBox.ResumeLayout(False)
        Me.m_GroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents m_RightButton As ToggleButton
    Friend WithEvents m_CenterButton As ToggleButton
    Friend WithEvents m_LeftButton As ToggleButton
    Friend WithEvents m_LeftTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_RightTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_CenterTooltip As System.Windows.Forms.ToolTip

End Class
