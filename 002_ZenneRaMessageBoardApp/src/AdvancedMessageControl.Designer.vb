<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedMessageControl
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
        Me.m_PageList = New ZenneRa.MessageBoardApp.AdvancedPageListControl
        Me.SuspendLayout()
        '
        'm_PageList
        '
        Me.m_PageList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.m_PageList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_PageList.DraggedControl = Nothing
        Me.m_PageList.Location = New System.Drawing.Point(0, 0)
        Me.m_PageList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.m_PageList.Name = "m_PageList"
        Me.m_PageList.Size = New System.Drawing.Size(510, 226)
        Me.m_PageList.TabIndex = 9
        '
        'AdvancedMessageControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_PageList)
        Me.Name = "AdvancedMessageControl"
        Me.Size = New System.Drawing.Size(510, 226)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_PageList As AdvancedPageListControl

End Class
