<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageEditForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MessageEditForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.m_Name = New System.Windows.Forms.TextBox()
        Me.m_SaveButton = New System.Windows.Forms.Button()
        Me.m_CancelButton = New System.Windows.Forms.Button()
        Me.m_PreviewButton = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.m_NameErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.m_ModuleIdBox = New System.Windows.Forms.ComboBox()
        Me.m_ModuleIdLabel = New System.Windows.Forms.Label()
        Me.m_PreviewDisabledToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.m_DateRestrictBox = New System.Windows.Forms.CheckBox()
        Me.m_DateRestrictGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.m_DateRestrictErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.m_DateRestrictEnd = New ZenneRa.MessageBoardApp.DateTimeControl()
        Me.m_DateRestrictStart = New ZenneRa.MessageBoardApp.DateTimeControl()
        Me.Panel1.SuspendLayout()
        CType(Me.m_NameErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.m_DateRestrictGroupBox.SuspendLayout()
        CType(Me.m_DateRestrictErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Message Name:"
        '
        'm_Name
        '
        Me.m_Name.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.m_Name.Location = New System.Drawing.Point(102, 15)
        Me.m_Name.MaxLength = 16
        Me.m_Name.Name = "m_Name"
        Me.m_Name.Size = New System.Drawing.Size(150, 20)
        Me.m_Name.TabIndex = 0
        '
        'm_SaveButton
        '
        Me.m_SaveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_SaveButton.AutoSize = True
        Me.m_SaveButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_SaveButton.Location = New System.Drawing.Point(487, 12)
        Me.m_SaveButton.Name = "m_SaveButton"
        Me.m_SaveButton.Size = New System.Drawing.Size(88, 23)
        Me.m_SaveButton.TabIndex = 99
        Me.m_SaveButton.Text = "Save Message"
        Me.m_SaveButton.UseVisualStyleBackColor = True
        '
        'm_CancelButton
        '
        Me.m_CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CancelButton.AutoSize = True
        Me.m_CancelButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.m_CancelButton.Location = New System.Drawing.Point(425, 12)
        Me.m_CancelButton.Name = "m_CancelButton"
        Me.m_CancelButton.Size = New System.Drawing.Size(50, 23)
        Me.m_CancelButton.TabIndex = 98
        Me.m_CancelButton.Text = "Cancel"
        Me.m_CancelButton.UseVisualStyleBackColor = True
        '
        'm_PreviewButton
        '
        Me.m_PreviewButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.m_PreviewButton.AutoSize = True
        Me.m_PreviewButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.m_PreviewButton.Location = New System.Drawing.Point(12, 12)
        Me.m_PreviewButton.Name = "m_PreviewButton"
        Me.m_PreviewButton.Size = New System.Drawing.Size(101, 23)
        Me.m_PreviewButton.TabIndex = 97
        Me.m_PreviewButton.Text = "Preview Message"
        Me.m_PreviewButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.m_PreviewButton)
        Me.Panel1.Controls.Add(Me.m_SaveButton)
        Me.Panel1.Controls.Add(Me.m_CancelButton)
        Me.Panel1.Location = New System.Drawing.Point(-2, 182)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(590, 54)
        Me.Panel1.TabIndex = 12
        '
        'm_NameErrorProvider
        '
        Me.m_NameErrorProvider.ContainerControl = Me
        '
        'm_ModuleIdBox
        '
        Me.m_ModuleIdBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.m_ModuleIdBox.FormattingEnabled = True
        Me.m_ModuleIdBox.Items.AddRange(New Object() {"Both", "Front", "Rear"})
        Me.m_ModuleIdBox.Location = New System.Drawing.Point(323, 15)
        Me.m_ModuleIdBox.Name = "m_ModuleIdBox"
        Me.m_ModuleIdBox.Size = New System.Drawing.Size(121, 21)
        Me.m_ModuleIdBox.TabIndex = 1
        Me.m_ModuleIdBox.Visible = False
        '
        'm_ModuleIdLabel
        '
        Me.m_ModuleIdLabel.Location = New System.Drawing.Point(0, 0)
        Me.m_ModuleIdLabel.Name = "m_ModuleIdLabel"
        Me.m_ModuleIdLabel.Size = New System.Drawing.Size(100, 23)
        Me.m_ModuleIdLabel.TabIndex = 3
        '
        'm_DateRestrictBox
        '
        Me.m_DateRestrictBox.Location = New System.Drawing.Point(6, 19)
        Me.m_DateRestrictBox.Name = "m_DateRestrictBox"
        Me.m_DateRestrictBox.Size = New System.Drawing.Size(68, 28)
        Me.m_DateRestrictBox.TabIndex = 2
        Me.m_DateRestrictBox.Text = "Enabled"
        Me.m_DateRestrictBox.UseVisualStyleBackColor = True
        '
        'm_DateRestrictGroupBox
        '
        Me.m_DateRestrictGroupBox.Controls.Add(Me.Label2)
        Me.m_DateRestrictGroupBox.Controls.Add(Me.m_DateRestrictBox)
        Me.m_DateRestrictGroupBox.Controls.Add(Me.m_DateRestrictEnd)
        Me.m_DateRestrictGroupBox.Controls.Add(Me.m_DateRestrictStart)
        Me.m_DateRestrictGroupBox.Location = New System.Drawing.Point(12, 42)
        Me.m_DateRestrictGroupBox.Name = "m_DateRestrictGroupBox"
        Me.m_DateRestrictGroupBox.Size = New System.Drawing.Size(502, 54)
        Me.m_DateRestrictGroupBox.TabIndex = 2
        Me.m_DateRestrictGroupBox.TabStop = False
        Me.m_DateRestrictGroupBox.Text = "Time Restriction"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(282, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "To"
        '
        'm_DateRestrictErrorProvider
        '
        Me.m_DateRestrictErrorProvider.ContainerControl = Me
        '
        'm_DateRestrictEnd
        '
        Me.m_DateRestrictEnd.Enabled = False
        Me.m_DateRestrictEnd.Location = New System.Drawing.Point(308, 19)
        Me.m_DateRestrictEnd.Name = "m_DateRestrictEnd"
        Me.m_DateRestrictEnd.Size = New System.Drawing.Size(189, 28)
        Me.m_DateRestrictEnd.TabIndex = 4
        Me.m_DateRestrictEnd.Value = New Date(2012, 6, 25, 17, 56, 7, 0)
        '
        'm_DateRestrictStart
        '
        Me.m_DateRestrictStart.Enabled = False
        Me.m_DateRestrictStart.Location = New System.Drawing.Point(87, 19)
        Me.m_DateRestrictStart.Name = "m_DateRestrictStart"
        Me.m_DateRestrictStart.Size = New System.Drawing.Size(189, 28)
        Me.m_DateRestrictStart.TabIndex = 3
        Me.m_DateRestrictStart.Value = New Date(2012, 6, 25, 17, 56, 7, 0)
        '
        'MessageEditForm
        '
        Me.AcceptButton = Me.m_SaveButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.m_CancelButton
        Me.ClientSize = New System.Drawing.Size(587, 231)
        Me.Controls.Add(Me.m_DateRestrictGroupBox)
        Me.Controls.Add(Me.m_ModuleIdLabel)
        Me.Controls.Add(Me.m_ModuleIdBox)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.m_Name)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "MessageEditForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit [type] Message"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.m_NameErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.m_DateRestrictGroupBox.ResumeLayout(False)
        Me.m_DateRestrictGroupBox.PerformLayout()
        CType(Me.m_DateRestrictErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents m_Name As System.Windows.Forms.TextBox
    Friend WithEvents m_SaveButton As System.Windows.Forms.Button
    Friend WithEvents m_CancelButton As System.Windows.Forms.Button
    Friend WithEvents m_PreviewButton As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents m_NameErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents m_ModuleIdBox As System.Windows.Forms.ComboBox
    Friend WithEvents m_ModuleIdLabel As System.Windows.Forms.Label
    Friend WithEvents m_PreviewDisabledToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents m_DateRestrictEnd As ZenneRa.MessageBoardApp.DateTimeControl
    Friend WithEvents m_DateRestrictBox As System.Windows.Forms.CheckBox
    Friend WithEvents m_DateRestrictStart As ZenneRa.MessageBoardApp.DateTimeControl
    Friend WithEvents m_DateRestrictGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents m_DateRestrictErrorProvider As System.Windows.Forms.ErrorProvider

End Class
