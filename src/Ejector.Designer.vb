<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ejector
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnShutdown = New System.Windows.Forms.Button()
        Me.btnRestart = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnLogOff = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnShutdown
        '
        Me.btnShutdown.BackColor = System.Drawing.Color.Transparent
        Me.btnShutdown.BackgroundImage = My.Resources.Resources.Shutdown_Up
        Me.btnShutdown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnShutdown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShutdown.FlatAppearance.BorderSize = 0
        Me.btnShutdown.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnShutdown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnShutdown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShutdown.Location = New System.Drawing.Point(191, 178)
        Me.btnShutdown.Name = "btnShutdown"
        Me.btnShutdown.Size = New System.Drawing.Size(37, 36)
        Me.btnShutdown.TabIndex = 2
        Me.btnShutdown.UseVisualStyleBackColor = False
        '
        'btnRestart
        '
        Me.btnRestart.BackColor = System.Drawing.Color.Transparent
        Me.btnRestart.BackgroundImage = My.Resources.Resources.Restart_Up
        Me.btnRestart.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnRestart.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRestart.FlatAppearance.BorderSize = 0
        Me.btnRestart.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnRestart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnRestart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRestart.Location = New System.Drawing.Point(286, 178)
        Me.btnRestart.Name = "btnRestart"
        Me.btnRestart.Size = New System.Drawing.Size(37, 36)
        Me.btnRestart.TabIndex = 3
        Me.btnRestart.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 30000
        '
        'btnLogOff
        '
        Me.btnLogOff.BackColor = System.Drawing.Color.Transparent
        Me.btnLogOff.BackgroundImage = My.Resources.Resources.Logoff_Up
        Me.btnLogOff.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnLogOff.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLogOff.FlatAppearance.BorderSize = 0
        Me.btnLogOff.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnLogOff.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnLogOff.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLogOff.Location = New System.Drawing.Point(95, 178)
        Me.btnLogOff.Name = "btnLogOff"
        Me.btnLogOff.Size = New System.Drawing.Size(37, 36)
        Me.btnLogOff.TabIndex = 0
        Me.btnLogOff.UseVisualStyleBackColor = False
        '
        'Ejector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.CD_Ejector_Final_bg
        Me.ClientSize = New System.Drawing.Size(414, 236)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnLogOff)
        Me.Controls.Add(Me.btnRestart)
        Me.Controls.Add(Me.btnShutdown)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Ejector"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnShutdown As System.Windows.Forms.Button
    Friend WithEvents btnRestart As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnLogOff As System.Windows.Forms.Button

End Class
