<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectDirection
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
        Me.optTensionOnly = New System.Windows.Forms.RadioButton
        Me.optCompressionOnly = New System.Windows.Forms.RadioButton
        Me.optTension = New System.Windows.Forms.RadioButton
        Me.optCompression = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'optTensionOnly
        '
        Me.optTensionOnly.AutoSize = True
        Me.optTensionOnly.Checked = True
        Me.optTensionOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTensionOnly.Location = New System.Drawing.Point(24, 21)
        Me.optTensionOnly.Name = "optTensionOnly"
        Me.optTensionOnly.Size = New System.Drawing.Size(99, 17)
        Me.optTensionOnly.TabIndex = 0
        Me.optTensionOnly.TabStop = True
        Me.optTensionOnly.Tag = "to"
        Me.optTensionOnly.Text = "Tension Only"
        Me.optTensionOnly.UseVisualStyleBackColor = True
        '
        'optCompressionOnly
        '
        Me.optCompressionOnly.AutoSize = True
        Me.optCompressionOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCompressionOnly.Location = New System.Drawing.Point(24, 102)
        Me.optCompressionOnly.Name = "optCompressionOnly"
        Me.optCompressionOnly.Size = New System.Drawing.Size(125, 17)
        Me.optCompressionOnly.TabIndex = 1
        Me.optCompressionOnly.Tag = "co"
        Me.optCompressionOnly.Text = "Compression Only"
        Me.optCompressionOnly.UseVisualStyleBackColor = True
        '
        'optTension
        '
        Me.optTension.AutoSize = True
        Me.optTension.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTension.Location = New System.Drawing.Point(24, 183)
        Me.optTension.Name = "optTension"
        Me.optTension.Size = New System.Drawing.Size(70, 17)
        Me.optTension.TabIndex = 2
        Me.optTension.Tag = "tu"
        Me.optTension.Text = "Tension (of Universal)"
        Me.optTension.UseVisualStyleBackColor = True
        '
        'optCompression
        '
        Me.optCompression.AutoSize = True
        Me.optCompression.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCompression.Location = New System.Drawing.Point(24, 264)
        Me.optCompression.Name = "optCompression"
        Me.optCompression.Size = New System.Drawing.Size(96, 17)
        Me.optCompression.TabIndex = 3
        Me.optCompression.Tag = "cu"
        Me.optCompression.Text = "Compression (of Universal)"
        Me.optCompression.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(42, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(273, 46)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "This load cell will be used in tension only. No separate compression calibration " & _
            "is required."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(42, 122)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(273, 46)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "This load cell will be used in compression only. No separate tension calibration " & _
            "is required."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(42, 203)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(273, 45)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "This load cell will be used in both in tension and compression. A separate compr" & _
            "ession calibration has been/will be performed."
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(42, 284)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(273, 43)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "This load cell will be used in both in tension and compression. A separate tensio" & _
            "n calibration has been/will be performed."
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(239, 350)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(76, 25)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Tag = "to"
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(157, 350)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(76, 25)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmSelectDirection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(326, 384)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.optCompression)
        Me.Controls.Add(Me.optTension)
        Me.Controls.Add(Me.optCompressionOnly)
        Me.Controls.Add(Me.optTensionOnly)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectDirection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Load Direction"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optTensionOnly As System.Windows.Forms.RadioButton
    Friend WithEvents optCompressionOnly As System.Windows.Forms.RadioButton
    Friend WithEvents optTension As System.Windows.Forms.RadioButton
    Friend WithEvents optCompression As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
