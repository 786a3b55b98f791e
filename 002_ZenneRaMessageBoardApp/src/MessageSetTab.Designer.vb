<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageSetTab
    Inherits System.Windows.Forms.TabPage

    'TabPage overrides dispose to clean up the component list.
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

    'Required by the TabPage Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MessageSetTab))
        Me.m_PreviewButton = New System.Windows.Forms.Button
        Me.m_DeleteButton = New System.Windows.Forms.Button
        Me.m_EditButton = New System.Windows.Forms.Button
        Me.m_NewButton = New System.Windows.Forms.Button
        Me.m_moveDownButton = New System.Windows.Forms.Button
        Me.m_MoveUpButton = New System.Windows.Forms.Button
        Me.m_FileInfoLabel = New System.Windows.Forms.Label
        Me.m_PasswordBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.m_NameBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.m_DateTimeLabel = New System.Windows.Forms.Label
        Me.m_FleetPasswordButton = New System.Windows.Forms.Button
        Me.m_ListView = New ZenneRa.MessageBoardApp.MessageSetListView
        Me.m_ColumnNumber = New System.Windows.Forms.ColumnHeader
        Me.m_ColumnName = New System.Windows.Forms.ColumnHeader
        Me.m_ColumnType = New System.Windows.Forms.ColumnHeader
        Me.m_ColumnModuleId = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'm_PreviewButton
        '
        Me.m_PreviewButton.Enabled = False
        Me.m_PreviewButton.Location = New System.Drawing.Point(6, 117)
        Me.m_PreviewButton.Name = "m_PreviewButton"
        Me.m_PreviewButton.Size = New System.Drawing.Size(75, 23)
        Me.m_PreviewButton.TabIndex = 10
        Me.m_PreviewButton.Text = "Preview"
        Me.m_PreviewButton.UseVisualStyleBackColor = True
        Me.m_PreviewButton.Visible = False
        '
        'm_DeleteButton
        '
        Me.m_DeleteButton.Enabled = False
        Me.m_DeleteButton.Location = New System.Drawing.Point(6, 88)
        Me.m_DeleteButton.Name = "m_DeleteButton"
        Me.m_DeleteButton.Size = New System.Drawing.Size(75, 23)
        Me.m_DeleteButton.TabIndex = 11
        Me.m_DeleteButton.Text = "Delete..."
        Me.m_DeleteButton.UseVisualStyleBackColor = True
        '
        'm_EditButton
        '
        Me.m_EditButton.Enabled = False
        Me.m_EditButton.Location = New System.Drawing.Point(6, 59)
        Me.m_EditButton.Name = "m_EditButton"
        Me.m_EditButton.Size = New System.Drawing.Size(75, 23)
        Me.m_EditButton.TabIndex = 9
        Me.m_EditButton.Text = "Edit..."
        Me.m_EditButton.UseVisualStyleBackColor = True
        '
        'm_NewButton
        '
        Me.m_NewButton.Location = New System.Drawing.Point(6, 30)
        Me.m_NewButton.Name = "m_NewButton"
        Me.m_NewButton.Size = New System.Drawing.Size(75, 23)
        Me.m_NewButton.TabIndex = 8
        Me.m_NewButton.Text = "New..."
        Me.m_NewButton.UseVisualStyleBackColor = True
        '
        'm_moveDownButton
        '
        Me.m_moveDownButton.Image = CType(resources.GetObject("m_moveDownButton.Image"), System.Drawing.Image)
        Me.m_moveDownButton.Location = New System.Drawing.Point(98, 58)
        Me.m_moveDownButton.Name = "m_moveDownButton"
        Me.m_moveDownButton.Size = New System.Drawing.Size(21, 28)
        Me.m_moveDownButton.TabIndex = 12
        Me.m_moveDownButton.UseVisualStyleBackColor = True
        '
        'm_MoveUpButton
        '
        Me.m_MoveUpButton.Image = CType(resources.GetObject("m_MoveUpButton.Image"), System.Drawing.Image)
        Me.m_MoveUpButton.Location = New System.Drawing.Point(98, 30)
        Me.m_MoveUpButton.Name = "m_MoveUpButton"
        Me.m_MoveUpButton.Size = New System.Drawing.Size(21, 28)
        Me.m_MoveUpButton.TabIndex = 12
        Me.m_MoveUpButton.UseVisualStyleBackColor = True
        '
        'm_FileInfoLabel
        '
        Me.m_FileInfoLabel.AutoSize = True
        Me.m_FileInfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_FileInfoLabel.Location = New System.Drawing.Point(122, 9)
        Me.m_FileInfoLabel.Name = "m_FileInfoLabel"
        Me.m_FileInfoLabel.Size = New System.Drawing.Size(73, 13)
        Me.m_FileInfoLabel.TabIndex = 13
        Me.m_FileInfoLabel.Text = "0 messages"
        '
        'm_PasswordBox
        '
        Me.m_PasswordBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.m_PasswordBox.Location = New System.Drawing.Point(189, 343)
        Me.m_PasswordBox.Name = "m_PasswordBox"
        Me.m_PasswordBox.Size = New System.Drawing.Size(189, 20)
        Me.m_PasswordBox.TabIndex = 14
        Me.m_PasswordBox.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(122, 320)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Name:"
        Me.Label1.Visible = False
        '
        'm_NameBox
        '
        Me.m_NameBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.m_NameBox.Location = New System.Drawing.Point(189, 317)
        Me.m_NameBox.Name = "m_NameBox"
        Me.m_NameBox.Size = New System.Drawing.Size(189, 20)
        Me.m_NameBox.TabIndex = 14
        Me.m_NameBox.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(122, 346)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Password:"
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(122, 372)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Date/Time:"
        Me.Label3.Visible = False
        '
        'm_DateTimeLabel
        '
        Me.m_DateTimeLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.m_DateTimeLabel.AutoSize = True
        Me.m_DateTimeLabel.Location = New System.Drawing.Point(186, 372)
        Me.m_DateTimeLabel.Name = "m_DateTimeLabel"
        Me.m_DateTimeLabel.Size = New System.Drawing.Size(147, 13)
        Me.m_DateTimeLabel.TabIndex = 15
        Me.m_DateTimeLabel.Text = "January 1, 1970 12:00:00 AM"
        Me.m_DateTimeLabel.Visible = False
        '
        'm_FleetPasswordButton
        '
        Me.m_FleetPasswordButton.Location = New System.Drawing.Point(6, 320)
        Me.m_FleetPasswordButton.Name = "m_FleetPasswordButton"
        Me.m_FleetPasswordButton.Size = New System.Drawing.Size(75, 23)
        Me.m_FleetPasswordButton.TabIndex = 16
        Me.m_FleetPasswordButton.Text = "Fleet Pass..."
        Me.m_FleetPasswordButton.UseVisualStyleBackColor = True
        Me.m_FleetPasswordButton.Visible = False
        '
        'm_ListView
        '
        Me.m_ListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.m_ColumnNumber, Me.m_ColumnName, Me.m_ColumnType})
        Me.m_ListView.FullRowSelect = True
        Me.m_ListView.Location = New System.Drawing.Point(125, 30)
        Me.m_ListView.MsgSet = Nothing
        Me.m_ListView.Name = "m_ListView"
        Me.m_ListView.Size = New System.Drawing.Size(394, 278)
        Me.m_ListView.TabIndex = 7
        Me.m_ListView.UseCompatibleStateImageBehavior = False
        Me.m_ListView.View = System.Windows.Forms.View.Details
        '
        'm_ColumnNumber
        '
        Me.m_ColumnNumber.Text = "Number"
        Me.m_ColumnNumber.Width = 94
        '
        'm_ColumnName
        '
        Me.m_ColumnName.Text = "Name"
        Me.m_ColumnName.Width = 160
        '
        'm_ColumnType
        '
        Me.m_ColumnType.Text = "Type"
        Me.m_ColumnType.Width = 111
        '
        'm_ColumnModuleId
        '
        Me.m_ColumnModuleId.Text = "Position"
        Me.m_ColumnModuleId.Width = 100
        '
        'MessageSetTab
        '
        Me.Controls.Add(Me.m_FleetPasswordButton)
        Me.Controls.Add(Me.m_DateTimeLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.m_NameBox)
        Me.Controls.Add(Me.m_PasswordBox)
        Me.Controls.Add(Me.m_FileInfoLabel)
        Me.Controls.Add(Me.m_moveDownButton)
        Me.Controls.Add(Me.m_MoveUpButton)
        Me.Controls.Add(Me.m_PreviewButton)
        Me.Controls.Add(Me.m_DeleteButton)
        Me.Controls.Add(Me.m_EditButton)
        Me.Controls.Add(Me.m_NewButton)
        Me.Controls.Add(Me.m_ListView)
        Me.Size = New System.Drawing.Size(525, 400)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents m_PreviewButton As System.Windows.Forms.Button
    Friend WithEvents m_DeleteButton As System.Windows.Forms.Button
    Friend WithEvents m_ColumnType As System.Windows.Forms.ColumnHeader
    Friend WithEvents m_EditButton As System.Windows.Forms.Button
    Friend WithEvents m_ColumnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents m_NewButton As System.Windows.Forms.Button
    Friend WithEvents m_ListView As ZenneRa.MessageBoardApp.MessageSetListView
    Friend WithEvents m_MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents m_moveDownButton As System.Windows.Forms.Button
    Friend WithEvents m_ColumnNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents m_FileInfoLabel As System.Windows.Forms.Label
    Friend WithEvents m_ColumnModuleId As System.Windows.Forms.ColumnHeader
    Friend WithEvents m_PasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents m_NameBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents m_DateTimeLabel As System.Windows.Forms.Label
    Friend WithEvents m_FleetPasswordButton As System.Windows.Forms.Button

End Class
