<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpecialInputTextBox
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
        Me.m_TextBox = New System.Windows.Forms.TextBox
        Me.m_Button = New System.Windows.Forms.Button
        Me.m_ButtonTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'm_TextBox
        '
        Me.m_TextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_TextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.m_TextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_TextBox.Location = New System.Drawing.Point(0, 0)
        Me.m_TextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.m_TextBox.MaxLength = 16
        Me.m_TextBox.Name = "m_TextBox"
        Me.m_TextBox.Size = New System.Drawing.Size(186, 26)
        Me.m_TextBox.TabIndex = 4
        '
        'm_Button
        '
        Me.m_Button.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.m_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_Button.Location = New System.Drawing.Point(189, 3)
        Me.m_Button.Name = "m_Button"
        Me.m_Button.Size = New System.Drawing.Size(22, 22)
        Me.m_Button.TabIndex = 5
        Me.m_Button.Text = "§"
        Me.m_ButtonTooltip.SetToolTip(Me.m_Button, "Insert Special Character")
        Me.m_Button.UseVisualStyleBackColor = True
        '
        'SpecialInputTextBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_Button)
        Me.Controls.Add(Me.m_TextBox)
        Me.Name = "SpecialInputTextBox"
        Me.Size = New System.Drawing.Size(211, 26)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents m_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents m_Button As System.Windows.Forms.Button
    Friend WithEvents m_ButtonTooltip As System.Windows.Forms.ToolTip

End Class
