<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedPageControl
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
        Me.m_Direction = New System.Windows.Forms.ComboBox
        Me.m_ScrollSpeed = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.m_TimeOn = New ZenneRa.MessageBoardApp.TextTrackbar
        Me.m_DeleteButton = New System.Windows.Forms.Button
        Me.m_CopyButton = New System.Windows.Forms.Button
        Me.m_AddButton = New System.Windows.Forms.Button
        Me.m_AddTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_DeleteTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_CopyTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_MirrorTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_MirrorCheck = New ZenneRa.MessageBoardApp.ToggleButton
        Me.m_BoldTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_BoldCheck = New ZenneRa.MessageBoardApp.ToggleButton
        Me.m_TextErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.m_Justification = New ZenneRa.MessageBoardApp.JustificationControl
        Me.m_TextBox = New ZenneRa.MessageBoardApp.SpecialInputTextBox
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.m_TextErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_Direction
        '
        Me.m_Direction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_Direction.FormattingEnabled = True
        Me.m_Direction.Items.AddRange(New Object() {"None", "Left", "Right", "Up", "Down", "In", "Out"})
        Me.m_Direction.Location = New System.Drawing.Point(6, 13)
        Me.m_Direction.Name = "m_Direction"
        Me.m_Direction.Size = New System.Drawing.Size(82, 21)
        Me.m_Direction.TabIndex = 0
        '
        'm_ScrollSpeed
        '
        Me.m_ScrollSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_ScrollSpeed.FormattingEnabled = True
        Me.m_ScrollSpeed.Items.AddRange(New Object() {"Very Fast", "Fast", "Slow", "Very Slow"})
        Me.m_ScrollSpeed.Location = New System.Drawing.Point(6, 13)
        Me.m_ScrollSpeed.Name = "m_ScrollSpeed"
        Me.m_ScrollSpeed.Size = New System.Drawing.Size(79, 21)
        Me.m_ScrollSpeed.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.m_ScrollSpeed)
        Me.GroupBox2.Location = New System.Drawing.Point(112, 45)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(92, 41)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Scroll Speed"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.m_Direction)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 45)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(94, 41)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Scroll Direction"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.m_TimeOn)
        Me.GroupBox4.Location = New System.Drawing.Point(210, 45)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(182, 41)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Delay Time (seconds)"
        '
        'm_TimeOn
        '
        Me.m_TimeOn.DisplayDivisor = 1000UI
        Me.m_TimeOn.Location = New System.Drawing.Point(6, 13)
        Me.m_TimeOn.Margin = New System.Windows.Forms.Padding(4)
        Me.m_TimeOn.Maximum = 10000
        Me.m_TimeOn.Minimum = 0
        Me.m_TimeOn.Name = "m_TimeOn"
        Me.m_TimeOn.Size = New System.Drawing.Size(175, 27)
        Me.m_TimeOn.TabIndex = 0
        Me.m_TimeOn.TextNumberFormat = "0.0#"
        Me.m_TimeOn.Value = 0
        Me.m_TimeOn.ValueMultiple = 100
        '
        'm_DeleteButton
        '
        Me.m_DeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DeleteButton.FlatAppearance.BorderSize = 0
        Me.m_DeleteButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.m_DeleteButton.Image = My.Resources.ImageResources.deleteIcon
        Me.m_DeleteButton.Location = New System.Drawing.Point(464, 13)
        Me.m_DeleteButton.Name = "m_DeleteButton"
        Me.m_DeleteButton.Size = New System.Drawing.Size(24, 24)
        Me.m_DeleteButton.TabIndex = 14
        Me.m_DeleteButton.TabStop = False
        Me.m_DeleteTooltip.SetToolTip(Me.m_DeleteButton, "Deletes this page")
        Me.m_DeleteButton.UseVisualStyleBackColor = True
        '
        'm_CopyButton
        '
        Me.m_CopyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CopyButton.FlatAppearance.BorderSize = 0
        Me.m_CopyButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.m_CopyButton.Image = My.Resources.ImageResources.copyIcon
        Me.m_CopyButton.Location = New System.Drawing.Point(434, 13)
        Me.m_CopyButton.Name = "m_CopyButton"
        Me.m_CopyButton.Size = New System.Drawing.Size(24, 24)
        Me.m_CopyButton.TabIndex = 14
        Me.m_CopyButton.TabStop = False
        Me.m_CopyTooltip.SetToolTip(Me.m_CopyButton, "Adds a copy of this page after this one")
        Me.m_CopyButton.UseVisualStyleBackColor = True
        '
        'm_AddButton
        '
        Me.m_AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_AddButton.FlatAppearance.BorderSize = 0
        Me.m_AddButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.m_AddButton.Image = My.Resources.ImageResources.addIcon
        Me.m_AddButton.Location = New System.Drawing.Point(494, 13)
        Me.m_AddButton.Name = "m_AddButton"
        Me.m_AddButton.Size = New System.Drawing.Size(24, 24)
        Me.m_AddButton.TabIndex = 15
        Me.m_AddButton.TabStop = False
        Me.m_AddTooltip.SetToolTip(Me.m_AddButton, "Adds another page after this one")
        Me.m_AddButton.UseVisualStyleBackColor = True
        '
        'm_AddTooltip
        '
        Me.m_AddTooltip.AutomaticDelay = 1000
        Me.m_AddTooltip.ToolTipTitle = "Add Page"
        '
        'm_DeleteTooltip
        '
        Me.m_DeleteTooltip.AutomaticDelay = 1000
        Me.m_DeleteTooltip.ToolTipTitle = "Delete Page"
        '
        'm_CopyTooltip
        '
        Me.m_CopyTooltip.AutomaticDelay = 1000
        Me.m_CopyTooltip.ToolTipTitle = "Copy Page"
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
        Me.m_MirrorCheck.Location = New System.Drawing.Point(12, 14)
        Me.m_MirrorCheck.Name = "m_MirrorCheck"
        Me.m_MirrorCheck.Size = New System.Drawing.Size(24, 22)
        Me.m_MirrorCheck.TabIndex = 0
        Me.m_MirrorTooltip.SetToolTip(Me.m_MirrorCheck, "Display text as if in a mirror")
        Me.m_MirrorCheck.UseVisualStyleBackColor = True
        Me.m_MirrorCheck.Visible = False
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
        Me.m_BoldCheck.Location = New System.Drawing.Point(42, 14)
        Me.m_BoldCheck.Name = "m_BoldCheck"
        Me.m_BoldCheck.Size = New System.Drawing.Size(24, 22)
        Me.m_BoldCheck.TabIndex = 1
        Me.m_BoldTooltip.SetToolTip(Me.m_BoldCheck, "Display text as bold")
        Me.m_BoldCheck.UseVisualStyleBackColor = True
        '
        'm_TextErrorProvider
        '
        Me.m_TextErrorProvider.ContainerControl = Me
        '
        'm_Justification
        '
        Me.m_Justification.Justification = ZenneRa.Messages.MessagePage.JustificationEnum.Left
        Me.m_Justification.Location = New System.Drawing.Point(70, 4)
        Me.m_Justification.Margin = New System.Windows.Forms.Padding(4)
        Me.m_Justification.Name = "m_Justification"
        Me.m_Justification.Size = New System.Drawing.Size(95, 35)
        Me.m_Justification.TabIndex = 2
        '
        'm_TextBox
        '
        Me.m_TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_TextBox.Location = New System.Drawing.Point(176, 12)
        Me.m_TextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.m_TextBox.Name = "m_TextBox"
        Me.m_TextBox.Size = New System.Drawing.Size(249, 26)
        Me.m_TextBox.TabIndex = 3
        '
        'AdvancedPageControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.m_Justification)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.m_DeleteButton)
        Me.Controls.Add(Me.m_CopyButton)
        Me.Controls.Add(Me.m_AddButton)
        Me.Controls.Add(Me.m_TextBox)
        Me.Controls.Add(Me.m_BoldCheck)
        Me.Controls.Add(Me.m_MirrorCheck)
        Me.Name = "AdvancedPageControl"
        Me.Size = New System.Drawing.Size(530, 93)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.m_TextErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_CopyButton As System.Windows.Forms.Button
    Friend WithEvents m_AddButton As System.Windows.Forms.Button
    Friend WithEvents m_TextBox As ZenneRa.MessageBoardApp.SpecialInputTextBox
    Friend WithEvents m_BoldCheck As ZenneRa.MessageBoardApp.ToggleButton
    Friend WithEvents m_MirrorCheck As ZenneRa.MessageBoardApp.ToggleButton
    Friend WithEvents m_Direction As System.Windows.Forms.ComboBox
    Friend WithEvents m_ScrollSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents m_DeleteButton As System.Windows.Forms.Button
    Friend WithEvents m_Justification As ZenneRa.MessageBoardApp.JustificationControl
    Friend WithEvents m_AddTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_DeleteTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_CopyTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_MirrorTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_BoldTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_TimeOn As ZenneRa.MessageBoardApp.TextTrackbar
    Friend WithEvents m_TextErrorProvider As System.Windows.Forms.ErrorProvider

End Class
