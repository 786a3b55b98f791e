Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlashPageControl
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
        Me.components = New System.ComponentModel.Container()
        Me.m_DeleteButton = New System.Windows.Forms.Button()
        Me.m_AddButton = New System.Windows.Forms.Button()
        Me.m_CopyButton = New System.Windows.Forms.Button()
        Me.m_AddTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_DeleteTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_CopyTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_BoldTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_BoldCheck = New ZenneRa.MessageBoardApp.ToggleButton()
        Me.m_MirrorTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_MirrorCheck = New ZenneRa.MessageBoardApp.ToggleButton()
        Me.m_TextErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.m_Justification = New ZenneRa.MessageBoardApp.JustificationControl()
        Me.m_TextBox = New ZenneRa.MessageBoardApp.SpecialInputTextBox()
        CType(Me.m_TextErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_DeleteButton
        '
        Me.m_DeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_DeleteButton.FlatAppearance.BorderSize = 0
        Me.m_DeleteButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.m_DeleteButton.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.deleteIcon
        Me.m_DeleteButton.Location = New System.Drawing.Point(458, 13)
        Me.m_DeleteButton.Name = "m_DeleteButton"
        Me.m_DeleteButton.Size = New System.Drawing.Size(24, 24)
        Me.m_DeleteButton.TabIndex = 9
        Me.m_DeleteButton.TabStop = False
        Me.m_DeleteTooltip.SetToolTip(Me.m_DeleteButton, "Deletes this page")
        Me.m_DeleteButton.UseVisualStyleBackColor = True
        '
        'm_AddButton
        '
        Me.m_AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_AddButton.FlatAppearance.BorderSize = 0
        Me.m_AddButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.m_AddButton.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.addIcon
        Me.m_AddButton.Location = New System.Drawing.Point(488, 13)
        Me.m_AddButton.Name = "m_AddButton"
        Me.m_AddButton.Size = New System.Drawing.Size(24, 24)
        Me.m_AddButton.TabIndex = 9
        Me.m_AddButton.TabStop = False
        Me.m_AddTooltip.SetToolTip(Me.m_AddButton, "Adds another page after this one")
        Me.m_AddButton.UseVisualStyleBackColor = True
        '
        'm_CopyButton
        '
        Me.m_CopyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CopyButton.FlatAppearance.BorderSize = 0
        Me.m_CopyButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.m_CopyButton.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.copyIcon
        Me.m_CopyButton.Location = New System.Drawing.Point(428, 13)
        Me.m_CopyButton.Name = "m_CopyButton"
        Me.m_CopyButton.Size = New System.Drawing.Size(24, 24)
        Me.m_CopyButton.TabIndex = 15
        Me.m_CopyButton.TabStop = False
        Me.m_CopyTooltip.SetToolTip(Me.m_CopyButton, "Adds a copy of this page after this one")
        Me.m_CopyButton.UseVisualStyleBackColor = True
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
        'm_BoldTooltip
        '
        Me.m_BoldTooltip.AutomaticDelay = 1000
        Me.m_BoldTooltip.ToolTipTitle = "Bold Text"
        '
        'm_BoldCheck
        '
        Me.m_BoldCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me.m_BoldCheck.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.boldIcon
        Me.m_BoldCheck.Location = New System.Drawing.Point(41, 13)
        Me.m_BoldCheck.Name = "m_BoldCheck"
        Me.m_BoldCheck.Size = New System.Drawing.Size(24, 22)
        Me.m_BoldCheck.TabIndex = 1
        Me.m_BoldTooltip.SetToolTip(Me.m_BoldCheck, "Display text as bold")
        Me.m_BoldCheck.UseVisualStyleBackColor = False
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
        Me.m_MirrorCheck.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.mirrorIcon
        Me.m_MirrorCheck.Location = New System.Drawing.Point(11, 13)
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
        'm_Justification
        '
        Me.m_Justification.Justification = ZenneRa.Messages.MessagePage.JustificationEnum.Left
        Me.m_Justification.Location = New System.Drawing.Point(71, 3)
        Me.m_Justification.Name = "m_Justification"
        Me.m_Justification.Size = New System.Drawing.Size(95, 35)
        Me.m_Justification.TabIndex = 2
        '
        'm_TextBox
        '
        Me.m_TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_TextBox.Location = New System.Drawing.Point(175, 12)
        Me.m_TextBox.Name = "m_TextBox"
        Me.m_TextBox.Size = New System.Drawing.Size(247, 26)
        Me.m_TextBox.TabIndex = 3
        '
        'FlashPageControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.m_Justification)
        Me.Controls.Add(Me.m_CopyButton)
        Me.Controls.Add(Me.m_DeleteButton)
        Me.Controls.Add(Me.m_AddButton)
        Me.Controls.Add(Me.m_TextBox)
        Me.Controls.Add(Me.m_BoldCheck)
        Me.Controls.Add(Me.m_MirrorCheck)
        Me.Name = "FlashPageControl"
        Me.Size = New System.Drawing.Size(525, 48)
        CType(Me.m_TextErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_BoldCheck As ZenneRa.MessageBoardApp.ToggleButton
    Friend WithEvents m_MirrorCheck As ZenneRa.MessageBoardApp.ToggleButton
    Friend WithEvents m_TextBox As ZenneRa.MessageBoardApp.SpecialInputTextBox
    Friend WithEvents m_AddButton As System.Windows.Forms.Button
    Friend WithEvents m_DeleteButton As System.Windows.Forms.Button
    Friend WithEvents m_CopyButton As System.Windows.Forms.Button
    Friend WithEvents m_AddTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_DeleteTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_CopyTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_Justification As ZenneRa.MessageBoardApp.JustificationControl
    Friend WithEvents m_BoldTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_MirrorTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents m_TextErrorProvider As System.Windows.Forms.ErrorProvider

End Class
