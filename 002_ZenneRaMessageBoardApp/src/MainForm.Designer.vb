<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.m_NewButtonMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.m_OpenButtonMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.m_SaveButtonMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.m_SaveAsButtonMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.m_CloseButtonMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.m_CutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.m_CopyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.m_PasteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.m_SelectAllMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.m_NewButton = New System.Windows.Forms.ToolStripButton
        Me.m_OpenButton = New System.Windows.Forms.ToolStripButton
        Me.m_SaveButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.m_CutButton = New System.Windows.Forms.ToolStripButton
        Me.m_CopyButton = New System.Windows.Forms.ToolStripButton
        Me.m_PasteButton = New System.Windows.Forms.ToolStripButton
        Me.m_ConnectedLabel = New System.Windows.Forms.ToolStripLabel
        Me.TabImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.m_TabControl = New ZenneRa.MessageBoardApp.MessageTabControl
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.ViewToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(593, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.m_NewButtonMenu, Me.m_OpenButtonMenu, Me.m_SaveButtonMenu, Me.m_SaveAsButtonMenu, Me.ToolStripSeparator4, Me.m_CloseButtonMenu})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'm_NewButtonMenu
        '
        Me.m_NewButtonMenu.Name = "m_NewButtonMenu"
        Me.m_NewButtonMenu.Size = New System.Drawing.Size(186, 22)
        Me.m_NewButtonMenu.Text = "New"
        '
        'm_OpenButtonMenu
        '
        Me.m_OpenButtonMenu.Name = "m_OpenButtonMenu"
        Me.m_OpenButtonMenu.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.m_OpenButtonMenu.Size = New System.Drawing.Size(186, 22)
        Me.m_OpenButtonMenu.Text = "Open..."
        '
        'm_SaveButtonMenu
        '
        Me.m_SaveButtonMenu.Enabled = False
        Me.m_SaveButtonMenu.Name = "m_SaveButtonMenu"
        Me.m_SaveButtonMenu.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.m_SaveButtonMenu.Size = New System.Drawing.Size(186, 22)
        Me.m_SaveButtonMenu.Text = "Save"
        '
        'm_SaveAsButtonMenu
        '
        Me.m_SaveAsButtonMenu.Enabled = False
        Me.m_SaveAsButtonMenu.Name = "m_SaveAsButtonMenu"
        Me.m_SaveAsButtonMenu.ShortcutKeys = CType(((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Control) _
                    Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.m_SaveAsButtonMenu.Size = New System.Drawing.Size(186, 22)
        Me.m_SaveAsButtonMenu.Text = "Save As..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(183, 6)
        '
        'm_CloseButtonMenu
        '
        Me.m_CloseButtonMenu.Enabled = False
        Me.m_CloseButtonMenu.Name = "m_CloseButtonMenu"
        Me.m_CloseButtonMenu.Size = New System.Drawing.Size(186, 22)
        Me.m_CloseButtonMenu.Text = "Close Tab"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.m_CutMenuItem, Me.m_CopyMenuItem, Me.m_PasteMenuItem, Me.ToolStripSeparator3, Me.m_SelectAllMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'm_CutMenuItem
        '
        Me.m_CutMenuItem.Enabled = False
        Me.m_CutMenuItem.Name = "m_CutMenuItem"
        Me.m_CutMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.m_CutMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.m_CutMenuItem.Text = "Cut"
        '
        'm_CopyMenuItem
        '
        Me.m_CopyMenuItem.Enabled = False
        Me.m_CopyMenuItem.Name = "m_CopyMenuItem"
        Me.m_CopyMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.m_CopyMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.m_CopyMenuItem.Text = "Copy"
        '
        'm_PasteMenuItem
        '
        Me.m_PasteMenuItem.Enabled = False
        Me.m_PasteMenuItem.Name = "m_PasteMenuItem"
        Me.m_PasteMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.m_PasteMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.m_PasteMenuItem.Text = "Paste"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(161, 6)
        '
        'm_SelectAllMenuItem
        '
        Me.m_SelectAllMenuItem.Enabled = False
        Me.m_SelectAllMenuItem.Name = "m_SelectAllMenuItem"
        Me.m_SelectAllMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.m_SelectAllMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.m_SelectAllMenuItem.Text = "Select All"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        Me.ViewToolStripMenuItem.Visible = False
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.AboutToolStripMenuItem.Text = "About..."
        Me.AboutToolStripMenuItem.ToolTipText = "FS Version 1.0.0.13"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.m_NewButton, Me.m_OpenButton, Me.m_SaveButton, Me.ToolStripSeparator1, Me.m_CutButton, Me.m_CopyButton, Me.m_PasteButton, Me.m_ConnectedLabel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(593, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'm_NewButton
        '
        Me.m_NewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.m_NewButton.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.newIcon
        Me.m_NewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.m_NewButton.Margin = New System.Windows.Forms.Padding(9, 1, 5, 2)
        Me.m_NewButton.Name = "m_NewButton"
        Me.m_NewButton.Size = New System.Drawing.Size(23, 22)
        Me.m_NewButton.Text = "New Message Set"
        '
        'm_OpenButton
        '
        Me.m_OpenButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.m_OpenButton.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.openIcon
        Me.m_OpenButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.m_OpenButton.Margin = New System.Windows.Forms.Padding(0, 1, 5, 2)
        Me.m_OpenButton.Name = "m_OpenButton"
        Me.m_OpenButton.Size = New System.Drawing.Size(23, 22)
        Me.m_OpenButton.Text = "Open Message File..."
        '
        'm_SaveButton
        '
        Me.m_SaveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.m_SaveButton.Enabled = False
        Me.m_SaveButton.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.saveIcon
        Me.m_SaveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.m_SaveButton.Margin = New System.Windows.Forms.Padding(0, 1, 5, 2)
        Me.m_SaveButton.Name = "m_SaveButton"
        Me.m_SaveButton.Size = New System.Drawing.Size(23, 22)
        Me.m_SaveButton.Text = "Save Message File"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'm_CutButton
        '
        Me.m_CutButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.m_CutButton.Enabled = False
        Me.m_CutButton.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.cutIcon
        Me.m_CutButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.m_CutButton.Margin = New System.Windows.Forms.Padding(5, 1, 5, 2)
        Me.m_CutButton.Name = "m_CutButton"
        Me.m_CutButton.Size = New System.Drawing.Size(23, 22)
        Me.m_CutButton.Text = "Cut (Ctrl + X)"
        '
        'm_CopyButton
        '
        Me.m_CopyButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.m_CopyButton.Enabled = False
        Me.m_CopyButton.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.copyIcon
        Me.m_CopyButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.m_CopyButton.Margin = New System.Windows.Forms.Padding(0, 1, 5, 2)
        Me.m_CopyButton.Name = "m_CopyButton"
        Me.m_CopyButton.Size = New System.Drawing.Size(23, 22)
        Me.m_CopyButton.Text = "Copy (Ctrl + C)"
        '
        'm_PasteButton
        '
        Me.m_PasteButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.m_PasteButton.Enabled = False
        Me.m_PasteButton.Image = Global.ZenneRa.MessageBoardApp.My.Resources.ImageResources.pasteIcon
        Me.m_PasteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.m_PasteButton.Margin = New System.Windows.Forms.Padding(0, 1, 5, 2)
        Me.m_PasteButton.Name = "m_PasteButton"
        Me.m_PasteButton.Size = New System.Drawing.Size(23, 22)
        Me.m_PasteButton.Text = "Paste (Ctrl + V)"
        '
        'm_ConnectedLabel
        '
        Me.m_ConnectedLabel.Name = "m_ConnectedLabel"
        Me.m_ConnectedLabel.Size = New System.Drawing.Size(0, 22)
        '
        'TabImageList
        '
        Me.TabImageList.ImageStream = CType(resources.GetObject("TabImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TabImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TabImageList.Images.SetKeyName(0, "libraryFileIcon.png")
        Me.TabImageList.Images.SetKeyName(1, "messageFileIcon.png")
        '
        'm_TabControl
        '
        Me.m_TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_TabControl.ImageList = Me.TabImageList
        Me.m_TabControl.Location = New System.Drawing.Point(0, 49)
        Me.m_TabControl.Name = "m_TabControl"
        Me.m_TabControl.SelectedIndex = 0
        Me.m_TabControl.Size = New System.Drawing.Size(593, 410)
        Me.m_TabControl.TabIndex = 3
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(593, 459)
        Me.Controls.Add(Me.m_TabControl)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MainForm"
        Me.Text = "ZenneRa Message Board"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents m_OpenButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents m_SaveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents m_TabControl As MessageTabControl
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents m_CutButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents m_CopyButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents m_PasteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabImageList As System.Windows.Forms.ImageList
    Friend WithEvents m_NewButtonMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents m_OpenButtonMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents m_CloseButtonMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents m_SaveButtonMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents m_SaveAsButtonMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents m_CutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents m_CopyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents m_PasteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents m_SelectAllMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents m_NewButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents m_ConnectedLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
