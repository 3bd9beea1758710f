<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class calibrateUserControl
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
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlTemplate = New System.Windows.Forms.Panel
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuApplyProfileHdr = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCreateProfile = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuClearLoads = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCustomLoadProfile = New System.Windows.Forms.ToolStripMenuItem
        Me.lblSError = New System.Windows.Forms.Label
        Me.txtSoftwareErrorTemplate = New System.Windows.Forms.TextBox
        Me.lblHError = New System.Windows.Forms.Label
        Me.txtHardwareErrorTemplate = New System.Windows.Forms.TextBox
        Me.lblWHard = New System.Windows.Forms.Label
        Me.lblWSoft = New System.Windows.Forms.Label
        Me.txtWHardwareTemplate = New System.Windows.Forms.TextBox
        Me.txtWSoftwareTemplate = New System.Windows.Forms.TextBox
        Me.cmdReadTemplate = New System.Windows.Forms.Button
        Me.txtLoadTemplate = New System.Windows.Forms.TextBox
        Me.txtTCTemplate = New System.Windows.Forms.TextBox
        Me.lblPtTemplate = New System.Windows.Forms.Label
        Me.txtCRTemplate = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtCXTemplate = New System.Windows.Forms.TextBox
        Me.txtCCTemplate = New System.Windows.Forms.TextBox
        Me.lblCX = New System.Windows.Forms.Label
        Me.lblCr = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.lblTC = New System.Windows.Forms.Label
        Me.chkOffset = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.panel3 = New System.Windows.Forms.Panel
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuWaitBeforeRead = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSetWaitTime = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSetNTimes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReadNTimes = New System.Windows.Forms.ToolStripMenuItem
        Me.TimerIpc = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.pnlTemplate.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.pnlTemplate)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(729, 511)
        Me.Panel1.TabIndex = 76
        '
        'pnlTemplate
        '
        Me.pnlTemplate.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlTemplate.Controls.Add(Me.MenuStrip1)
        Me.pnlTemplate.Controls.Add(Me.lblSError)
        Me.pnlTemplate.Controls.Add(Me.txtSoftwareErrorTemplate)
        Me.pnlTemplate.Controls.Add(Me.lblHError)
        Me.pnlTemplate.Controls.Add(Me.txtHardwareErrorTemplate)
        Me.pnlTemplate.Controls.Add(Me.lblWHard)
        Me.pnlTemplate.Controls.Add(Me.lblWSoft)
        Me.pnlTemplate.Controls.Add(Me.txtWHardwareTemplate)
        Me.pnlTemplate.Controls.Add(Me.txtWSoftwareTemplate)
        Me.pnlTemplate.Controls.Add(Me.cmdReadTemplate)
        Me.pnlTemplate.Controls.Add(Me.txtLoadTemplate)
        Me.pnlTemplate.Controls.Add(Me.txtTCTemplate)
        Me.pnlTemplate.Controls.Add(Me.lblPtTemplate)
        Me.pnlTemplate.Controls.Add(Me.txtCRTemplate)
        Me.pnlTemplate.Controls.Add(Me.Label4)
        Me.pnlTemplate.Controls.Add(Me.txtCXTemplate)
        Me.pnlTemplate.Controls.Add(Me.txtCCTemplate)
        Me.pnlTemplate.Controls.Add(Me.lblCX)
        Me.pnlTemplate.Controls.Add(Me.lblCr)
        Me.pnlTemplate.Controls.Add(Me.Label29)
        Me.pnlTemplate.Controls.Add(Me.lblTC)
        Me.pnlTemplate.Controls.Add(Me.chkOffset)
        Me.pnlTemplate.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTemplate.Location = New System.Drawing.Point(0, 0)
        Me.pnlTemplate.Name = "pnlTemplate"
        Me.pnlTemplate.Size = New System.Drawing.Size(725, 43)
        Me.pnlTemplate.TabIndex = 13
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(725, 24)
        Me.MenuStrip1.TabIndex = 26
        Me.MenuStrip1.Text = "Dead-weight Loading Profiles"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuApplyProfileHdr, Me.mnuCreateProfile, Me.ToolStripSeparator1, Me.mnuClearLoads, Me.ToolStripSeparator2, Me.mnuCustomLoadProfile})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(158, 20)
        Me.ToolStripMenuItem1.Text = "Dead-weight Loading Profiles"
        '
        'mnuApplyProfileHdr
        '
        Me.mnuApplyProfileHdr.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4})
        Me.mnuApplyProfileHdr.Name = "mnuApplyProfileHdr"
        Me.mnuApplyProfileHdr.Size = New System.Drawing.Size(227, 22)
        Me.mnuApplyProfileHdr.Text = "Apply Loading Profile"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(131, 22)
        Me.ToolStripMenuItem4.Text = "<Empty>"
        '
        'mnuCreateProfile
        '
        Me.mnuCreateProfile.Enabled = False
        Me.mnuCreateProfile.Name = "mnuCreateProfile"
        Me.mnuCreateProfile.Size = New System.Drawing.Size(227, 22)
        Me.mnuCreateProfile.Text = "Create New Loading Profile..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(224, 6)
        '
        'mnuClearLoads
        '
        Me.mnuClearLoads.Name = "mnuClearLoads"
        Me.mnuClearLoads.Size = New System.Drawing.Size(227, 22)
        Me.mnuClearLoads.Text = "Clear Loads..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(224, 6)
        '
        'mnuCustomLoadProfile
        '
        Me.mnuCustomLoadProfile.Name = "mnuCustomLoadProfile"
        Me.mnuCustomLoadProfile.Size = New System.Drawing.Size(227, 22)
        Me.mnuCustomLoadProfile.Text = "Specify Load Steps..."
        '
        'lblSError
        '
        Me.lblSError.AutoSize = True
        Me.lblSError.Location = New System.Drawing.Point(436, 29)
        Me.lblSError.Name = "lblSError"
        Me.lblSError.Size = New System.Drawing.Size(43, 13)
        Me.lblSError.TabIndex = 22
        Me.lblSError.Text = "Error(%)"
        '
        'txtSoftwareErrorTemplate
        '
        Me.txtSoftwareErrorTemplate.Font = New System.Drawing.Font("Lucida Sans Typewriter", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSoftwareErrorTemplate.ForeColor = System.Drawing.Color.Red
        Me.txtSoftwareErrorTemplate.Location = New System.Drawing.Point(439, 42)
        Me.txtSoftwareErrorTemplate.Name = "txtSoftwareErrorTemplate"
        Me.txtSoftwareErrorTemplate.ReadOnly = True
        Me.txtSoftwareErrorTemplate.Size = New System.Drawing.Size(65, 20)
        Me.txtSoftwareErrorTemplate.TabIndex = 21
        Me.txtSoftwareErrorTemplate.Text = "25000.00"
        Me.txtSoftwareErrorTemplate.Visible = False
        '
        'lblHError
        '
        Me.lblHError.AutoSize = True
        Me.lblHError.Location = New System.Drawing.Point(581, 29)
        Me.lblHError.Name = "lblHError"
        Me.lblHError.Size = New System.Drawing.Size(43, 13)
        Me.lblHError.TabIndex = 20
        Me.lblHError.Text = "Error(%)"
        '
        'txtHardwareErrorTemplate
        '
        Me.txtHardwareErrorTemplate.Font = New System.Drawing.Font("Lucida Sans Typewriter", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHardwareErrorTemplate.ForeColor = System.Drawing.Color.Red
        Me.txtHardwareErrorTemplate.Location = New System.Drawing.Point(581, 42)
        Me.txtHardwareErrorTemplate.Name = "txtHardwareErrorTemplate"
        Me.txtHardwareErrorTemplate.ReadOnly = True
        Me.txtHardwareErrorTemplate.Size = New System.Drawing.Size(65, 20)
        Me.txtHardwareErrorTemplate.TabIndex = 19
        Me.txtHardwareErrorTemplate.Text = "25000.00"
        Me.txtHardwareErrorTemplate.Visible = False
        '
        'lblWHard
        '
        Me.lblWHard.AutoSize = True
        Me.lblWHard.Location = New System.Drawing.Point(507, 29)
        Me.lblWHard.Name = "lblWHard"
        Me.lblWHard.Size = New System.Drawing.Size(68, 13)
        Me.lblWHard.TabIndex = 18
        Me.lblWHard.Text = "W(hardware)"
        '
        'lblWSoft
        '
        Me.lblWSoft.AutoSize = True
        Me.lblWSoft.Location = New System.Drawing.Point(365, 29)
        Me.lblWSoft.Name = "lblWSoft"
        Me.lblWSoft.Size = New System.Drawing.Size(64, 13)
        Me.lblWSoft.TabIndex = 17
        Me.lblWSoft.Text = "W(software)"
        '
        'txtWHardwareTemplate
        '
        Me.txtWHardwareTemplate.Font = New System.Drawing.Font("Lucida Sans Typewriter", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWHardwareTemplate.ForeColor = System.Drawing.Color.Blue
        Me.txtWHardwareTemplate.Location = New System.Drawing.Point(510, 42)
        Me.txtWHardwareTemplate.Name = "txtWHardwareTemplate"
        Me.txtWHardwareTemplate.Size = New System.Drawing.Size(65, 20)
        Me.txtWHardwareTemplate.TabIndex = 16
        Me.txtWHardwareTemplate.Text = "25000.00"
        Me.txtWHardwareTemplate.Visible = False
        '
        'txtWSoftwareTemplate
        '
        Me.txtWSoftwareTemplate.Font = New System.Drawing.Font("Lucida Sans Typewriter", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWSoftwareTemplate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtWSoftwareTemplate.Location = New System.Drawing.Point(368, 42)
        Me.txtWSoftwareTemplate.Name = "txtWSoftwareTemplate"
        Me.txtWSoftwareTemplate.Size = New System.Drawing.Size(65, 20)
        Me.txtWSoftwareTemplate.TabIndex = 15
        Me.txtWSoftwareTemplate.Text = "25000.00"
        Me.txtWSoftwareTemplate.Visible = False
        '
        'cmdReadTemplate
        '
        Me.cmdReadTemplate.ForeColor = System.Drawing.Color.Red
        Me.cmdReadTemplate.Location = New System.Drawing.Point(652, 35)
        Me.cmdReadTemplate.Name = "cmdReadTemplate"
        Me.cmdReadTemplate.Size = New System.Drawing.Size(46, 30)
        Me.cmdReadTemplate.TabIndex = 14
        Me.cmdReadTemplate.Text = "Read"
        Me.cmdReadTemplate.UseVisualStyleBackColor = True
        Me.cmdReadTemplate.Visible = False
        '
        'txtLoadTemplate
        '
        Me.txtLoadTemplate.Font = New System.Drawing.Font("Lucida Sans Typewriter", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoadTemplate.Location = New System.Drawing.Point(28, 42)
        Me.txtLoadTemplate.Name = "txtLoadTemplate"
        Me.txtLoadTemplate.Size = New System.Drawing.Size(65, 20)
        Me.txtLoadTemplate.TabIndex = 7
        Me.txtLoadTemplate.Text = "25000.00"
        Me.txtLoadTemplate.Visible = False
        '
        'txtTCTemplate
        '
        Me.txtTCTemplate.Font = New System.Drawing.Font("Lucida Sans Typewriter", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTCTemplate.Location = New System.Drawing.Point(312, 42)
        Me.txtTCTemplate.Name = "txtTCTemplate"
        Me.txtTCTemplate.Size = New System.Drawing.Size(50, 20)
        Me.txtTCTemplate.TabIndex = 11
        Me.txtTCTemplate.Text = "99.99"
        Me.txtTCTemplate.Visible = False
        '
        'lblPtTemplate
        '
        Me.lblPtTemplate.AutoSize = True
        Me.lblPtTemplate.Location = New System.Drawing.Point(4, 29)
        Me.lblPtTemplate.Name = "lblPtTemplate"
        Me.lblPtTemplate.Size = New System.Drawing.Size(24, 13)
        Me.lblPtTemplate.TabIndex = 0
        Me.lblPtTemplate.Text = "No."
        '
        'txtCRTemplate
        '
        Me.txtCRTemplate.Font = New System.Drawing.Font("Lucida Sans Typewriter", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCRTemplate.Location = New System.Drawing.Point(241, 42)
        Me.txtCRTemplate.Name = "txtCRTemplate"
        Me.txtCRTemplate.Size = New System.Drawing.Size(65, 20)
        Me.txtCRTemplate.TabIndex = 10
        Me.txtCRTemplate.Text = "5000000"
        Me.txtCRTemplate.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(25, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Applied Load"
        '
        'txtCXTemplate
        '
        Me.txtCXTemplate.Font = New System.Drawing.Font("Lucida Sans Typewriter", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCXTemplate.Location = New System.Drawing.Point(170, 42)
        Me.txtCXTemplate.Name = "txtCXTemplate"
        Me.txtCXTemplate.Size = New System.Drawing.Size(65, 20)
        Me.txtCXTemplate.TabIndex = 9
        Me.txtCXTemplate.Text = "5000000"
        Me.txtCXTemplate.Visible = False
        '
        'txtCCTemplate
        '
        Me.txtCCTemplate.Font = New System.Drawing.Font("Lucida Sans Typewriter", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCCTemplate.Location = New System.Drawing.Point(99, 42)
        Me.txtCCTemplate.Name = "txtCCTemplate"
        Me.txtCCTemplate.Size = New System.Drawing.Size(65, 20)
        Me.txtCCTemplate.TabIndex = 8
        Me.txtCCTemplate.Text = "5000000"
        Me.txtCCTemplate.Visible = False
        '
        'lblCX
        '
        Me.lblCX.AutoSize = True
        Me.lblCX.Location = New System.Drawing.Point(170, 29)
        Me.lblCX.Name = "lblCX"
        Me.lblCX.Size = New System.Drawing.Size(21, 13)
        Me.lblCX.TabIndex = 3
        Me.lblCX.Text = "CX"
        '
        'lblCr
        '
        Me.lblCr.AutoSize = True
        Me.lblCr.Location = New System.Drawing.Point(241, 29)
        Me.lblCr.Name = "lblCr"
        Me.lblCr.Size = New System.Drawing.Size(22, 13)
        Me.lblCr.TabIndex = 4
        Me.lblCr.Text = "CR"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(6, 46)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(22, 13)
        Me.Label29.TabIndex = 6
        Me.Label29.Text = "99."
        Me.Label29.Visible = False
        '
        'lblTC
        '
        Me.lblTC.AutoSize = True
        Me.lblTC.Location = New System.Drawing.Point(312, 29)
        Me.lblTC.Name = "lblTC"
        Me.lblTC.Size = New System.Drawing.Size(21, 13)
        Me.lblTC.TabIndex = 5
        Me.lblTC.Text = "TC"
        '
        'chkOffset
        '
        Me.chkOffset.AutoSize = True
        Me.chkOffset.Location = New System.Drawing.Point(100, 28)
        Me.chkOffset.Name = "chkOffset"
        Me.chkOffset.Size = New System.Drawing.Size(73, 17)
        Me.chkOffset.TabIndex = 23
        Me.chkOffset.Text = "CC/Offset"
        Me.chkOffset.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel2.AutoScroll = True
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel2.Controls.Add(Me.panel3)
        Me.Panel2.Location = New System.Drawing.Point(0, 44)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(725, 421)
        Me.Panel2.TabIndex = 7
        '
        'panel3
        '
        Me.panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.panel3.Location = New System.Drawing.Point(0, 0)
        Me.panel3.Name = "panel3"
        Me.panel3.Size = New System.Drawing.Size(705, 450)
        Me.panel3.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWaitBeforeRead, Me.mnuSetWaitTime, Me.ToolStripSeparator3, Me.mnuSetNTimes, Me.mnuReadNTimes})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(213, 120)
        '
        'mnuWaitBeforeRead
        '
        Me.mnuWaitBeforeRead.Name = "mnuWaitBeforeRead"
        Me.mnuWaitBeforeRead.Size = New System.Drawing.Size(212, 22)
        Me.mnuWaitBeforeRead.Text = "Wait before reading"
        '
        'mnuSetWaitTime
        '
        Me.mnuSetWaitTime.Name = "mnuSetWaitTime"
        Me.mnuSetWaitTime.Size = New System.Drawing.Size(212, 22)
        Me.mnuSetWaitTime.Text = "Set wait time..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(209, 6)
        '
        'mnuSetNTimes
        '
        Me.mnuSetNTimes.Name = "mnuSetNTimes"
        Me.mnuSetNTimes.Size = New System.Drawing.Size(212, 22)
        Me.mnuSetNTimes.Text = "Set Number of Times to Read..."
        '
        'mnuReadNTimes
        '
        Me.mnuReadNTimes.Name = "mnuReadNTimes"
        Me.mnuReadNTimes.Size = New System.Drawing.Size(212, 22)
        Me.mnuReadNTimes.Text = "Read 3 Times"
        '
        'TimerIpc
        '
        '
        'calibrateUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "calibrateUserControl"
        Me.Size = New System.Drawing.Size(729, 511)
        Me.Panel1.ResumeLayout(False)
        Me.pnlTemplate.ResumeLayout(False)
        Me.pnlTemplate.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents panel3 As System.Windows.Forms.Panel
    Friend WithEvents pnlTemplate As System.Windows.Forms.Panel
    Friend WithEvents cmdReadTemplate As System.Windows.Forms.Button
    Friend WithEvents txtLoadTemplate As System.Windows.Forms.TextBox
    Friend WithEvents txtTCTemplate As System.Windows.Forms.TextBox
    Friend WithEvents lblPtTemplate As System.Windows.Forms.Label
    Friend WithEvents txtCRTemplate As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtCXTemplate As System.Windows.Forms.TextBox
    Friend WithEvents txtCCTemplate As System.Windows.Forms.TextBox
    Friend WithEvents lblCX As System.Windows.Forms.Label
    Friend WithEvents lblCr As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents lblTC As System.Windows.Forms.Label
    Friend WithEvents lblWHard As System.Windows.Forms.Label
    Friend WithEvents lblWSoft As System.Windows.Forms.Label
    Friend WithEvents txtWHardwareTemplate As System.Windows.Forms.TextBox
    Friend WithEvents txtWSoftwareTemplate As System.Windows.Forms.TextBox
    Friend WithEvents lblHError As System.Windows.Forms.Label
    Friend WithEvents txtHardwareErrorTemplate As System.Windows.Forms.TextBox
    Friend WithEvents lblSError As System.Windows.Forms.Label
    Friend WithEvents txtSoftwareErrorTemplate As System.Windows.Forms.TextBox
    Friend WithEvents chkOffset As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuApplyProfileHdr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuClearLoads As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuWaitBeforeRead As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetWaitTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerIpc As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCustomLoadProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSetNTimes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReadNTimes As System.Windows.Forms.ToolStripMenuItem

End Class
