<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomLoadProfile
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblStart = New System.Windows.Forms.Label
        Me.lblStop = New System.Windows.Forms.Label
        Me.lblInterval = New System.Windows.Forms.Label
        Me.nudStart = New System.Windows.Forms.NumericUpDown
        Me.nudStop = New System.Windows.Forms.NumericUpDown
        Me.nudInterval = New System.Windows.Forms.NumericUpDown
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(12, 15)
        Me.lblStart.Text = "Start load:"
        Me.lblStop.AutoSize = True
        Me.lblStop.Location = New System.Drawing.Point(12, 43)
        Me.lblStop.Text = "Stop load:"
        Me.lblInterval.AutoSize = True
        Me.lblInterval.Location = New System.Drawing.Point(12, 71)
        Me.lblInterval.Text = "Interval:"
        For Each nud As System.Windows.Forms.NumericUpDown In {Me.nudStart, Me.nudStop, Me.nudInterval}
            nud.DecimalPlaces = 3
            nud.Minimum = -1000000
            nud.Maximum = 1000000
            nud.Left = 90
            nud.Width = 100
        Next
        ' A zero or negative interval would give no end to the steps.
        Me.nudInterval.Minimum = 0.001D
        Me.nudStart.Top = 12
        Me.nudStop.Top = 40
        Me.nudInterval.Top = 68
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Location = New System.Drawing.Point(34, 104)
        Me.cmdOk.Text = "OK"
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(115, 104)
        Me.cmdCancel.Text = "Cancel"
        Me.AcceptButton = Me.cmdOk
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(206, 140)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblStart, Me.lblStop, Me.lblInterval, Me.nudStart, Me.nudStop, Me.nudInterval, Me.cmdOk, Me.cmdCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustomLoadProfile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Load Steps"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents lblStop As System.Windows.Forms.Label
    Friend WithEvents lblInterval As System.Windows.Forms.Label
    Friend WithEvents nudStart As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudStop As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
