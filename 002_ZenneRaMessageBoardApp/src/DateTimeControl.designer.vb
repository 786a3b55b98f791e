<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateTimeControl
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
        Me.m_DatePicker = New System.Windows.Forms.DateTimePicker
        Me.m_TimePicker = New System.Windows.Forms.DateTimePicker
        Me.SuspendLayout()
        '
        'm_DatePicker
        '
        Me.m_DatePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.m_DatePicker.Location = New System.Drawing.Point(4, 4)
        Me.m_DatePicker.Name = "m_DatePicker"
        Me.m_DatePicker.Size = New System.Drawing.Size(97, 20)
        Me.m_DatePicker.TabIndex = 0
        '
        'm_TimePicker
        '
        Me.m_TimePicker.CustomFormat = "h:mm tt"
        Me.m_TimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.m_TimePicker.Location = New System.Drawing.Point(107, 4)
        Me.m_TimePicker.Name = "m_TimePicker"
        Me.m_TimePicker.ShowUpDown = True
        Me.m_TimePicker.Size = New System.Drawing.Size(76, 20)
        Me.m_TimePicker.TabIndex = 1
        '
        'DateTimeControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_TimePicker)
        Me.Controls.Add(Me.m_DatePicker)
        Me.Name = "DateTimeControl"
        Me.Size = New System.Drawing.Size(189, 28)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_DatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents m_TimePicker As System.Windows.Forms.DateTimePicker

End Class
