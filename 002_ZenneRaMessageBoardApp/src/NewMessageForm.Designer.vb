<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewMessageForm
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.m_OkButton = New System.Windows.Forms.Button
        Me.m_CancelButton = New System.Windows.Forms.Button
        Me.m_AdvancedRadio = New System.Windows.Forms.RadioButton
        Me.m_SteadyRadio = New System.Windows.Forms.RadioButton
        Me.m_ScrollRadio = New System.Windows.Forms.RadioButton
        Me.m_FlashRadio = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(250, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please select the style of message."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OkButton
        '
        Me.m_OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_OkButton.Location = New System.Drawing.Point(208, 151)
        Me.m_OkButton.Name = "m_OkButton"
        Me.m_OkButton.Size = New System.Drawing.Size(54, 23)
        Me.m_OkButton.TabIndex = 4
        Me.m_OkButton.Text = "OK"
        Me.m_OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.m_CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_CancelButton.Location = New System.Drawing.Point(148, 151)
        Me.m_CancelButton.Name = "m_CancelButton"
        Me.m_CancelButton.Size = New System.Drawing.Size(54, 23)
        Me.m_CancelButton.TabIndex = 5
        Me.m_CancelButton.Text = "Cancel"
        Me.m_CancelButton.UseVisualStyleBackColor = True
        '
        'AdvancedRadio
        '
        Me.m_AdvancedRadio.AutoSize = True
        Me.m_AdvancedRadio.Location = New System.Drawing.Point(6, 79)
        Me.m_AdvancedRadio.Name = "m_AdvancedRadio"
        Me.m_AdvancedRadio.Size = New System.Drawing.Size(74, 17)
        Me.m_AdvancedRadio.TabIndex = 3
        Me.m_AdvancedRadio.Text = "Advanced"
        Me.m_AdvancedRadio.UseVisualStyleBackColor = True
        '
        'SteadyRadio
        '
        Me.m_SteadyRadio.AutoSize = True
        Me.m_SteadyRadio.Location = New System.Drawing.Point(6, 56)
        Me.m_SteadyRadio.Name = "m_SteadyRadio"
        Me.m_SteadyRadio.Size = New System.Drawing.Size(58, 17)
        Me.m_SteadyRadio.TabIndex = 2
        Me.m_SteadyRadio.Text = "Steady"
        Me.m_SteadyRadio.UseVisualStyleBackColor = True
        '
        'ScrollRadio
        '
        Me.m_ScrollRadio.AutoSize = True
        Me.m_ScrollRadio.Location = New System.Drawing.Point(6, 33)
        Me.m_ScrollRadio.Name = "m_ScrollRadio"
        Me.m_ScrollRadio.Size = New System.Drawing.Size(51, 17)
        Me.m_ScrollRadio.TabIndex = 1
        Me.m_ScrollRadio.Text = "Scroll"
        Me.m_ScrollRadio.UseVisualStyleBackColor = True
        '
        'FlashRadio
        '
        Me.m_FlashRadio.AutoSize = True
        Me.m_FlashRadio.Checked = True
        Me.m_FlashRadio.Location = New System.Drawing.Point(6, 10)
        Me.m_FlashRadio.Name = "m_FlashRadio"
        Me.m_FlashRadio.Size = New System.Drawing.Size(50, 17)
        Me.m_FlashRadio.TabIndex = 0
        Me.m_FlashRadio.TabStop = True
        Me.m_FlashRadio.Text = "Flash"
        Me.m_FlashRadio.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.m_AdvancedRadio)
        Me.GroupBox1.Controls.Add(Me.m_FlashRadio)
        Me.GroupBox1.Controls.Add(Me.m_SteadyRadio)
        Me.GroupBox1.Controls.Add(Me.m_ScrollRadio)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 35)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(247, 100)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'NewMessageForm
        '
        Me.AcceptButton = Me.m_OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.m_CancelButton
        Me.ClientSize = New System.Drawing.Size(274, 186)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.m_CancelButton)
        Me.Controls.Add(Me.m_OkButton)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewMessageForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Message Style"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents m_OkButton As System.Windows.Forms.Button
    Friend WithEvents m_CancelButton As System.Windows.Forms.Button
    Friend WithEvents m_AdvancedRadio As System.Windows.Forms.RadioButton
    Friend WithEvents m_SteadyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents m_ScrollRadio As System.Windows.Forms.RadioButton
    Friend WithEvents m_FlashRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
