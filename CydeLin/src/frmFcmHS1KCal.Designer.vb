<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFcmHS1KCal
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFcmHS1KCal))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabSpecs = New System.Windows.Forms.TabPage
        Me.pnlGain = New System.Windows.Forms.Panel
        Me.cmbGain = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblFirmwareVersion = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.cmbUnits = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtId = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtCapacity = New System.Windows.Forms.TextBox
        Me.lblUnits0 = New System.Windows.Forms.Label
        Me.cmbPort = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tabmV = New System.Windows.Forms.TabPage
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.cmdBurnmvolt = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtmvolt = New System.Windows.Forms.TextBox
        Me.tab2Pt = New System.Windows.Forms.TabPage
        Me.txtmVoltcal = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtLoad0 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtCounts0 = New System.Windows.Forms.TextBox
        Me.cmdBurn2pcal = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblUnits2 = New System.Windows.Forms.Label
        Me.txtLoad1 = New System.Windows.Forms.TextBox
        Me.lblUnits1 = New System.Windows.Forms.Label
        Me.txtCounts1 = New System.Windows.Forms.TextBox
        Me.cmdRead1 = New System.Windows.Forms.Button
        Me.cmdRead0 = New System.Windows.Forms.Button
        Me.tabVerify = New System.Windows.Forms.TabPage
        Me.lblUnits3 = New System.Windows.Forms.Label
        Me.txtVerify = New System.Windows.Forms.TextBox
        Me.cmdTare = New System.Windows.Forms.Button
        Me.cmdStop = New System.Windows.Forms.Button
        Me.cmdStart = New System.Windows.Forms.Button
        Me.txtFirmware = New System.Windows.Forms.TextBox
        Me.TimerDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.lblDevType = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.tabSpecs.SuspendLayout()
        Me.pnlGain.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tabmV.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab2Pt.SuspendLayout()
        Me.tabVerify.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tabSpecs)
        Me.TabControl1.Controls.Add(Me.tabmV)
        Me.TabControl1.Controls.Add(Me.tab2Pt)
        Me.TabControl1.Controls.Add(Me.tabVerify)
        Me.TabControl1.Location = New System.Drawing.Point(4, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(781, 440)
        Me.TabControl1.TabIndex = 1
        '
        'tabSpecs
        '
        Me.tabSpecs.Controls.Add(Me.pnlGain)
        Me.tabSpecs.Controls.Add(Me.lblFirmwareVersion)
        Me.tabSpecs.Controls.Add(Me.Label14)
        Me.tabSpecs.Controls.Add(Me.GroupBox3)
        Me.tabSpecs.Controls.Add(Me.cmbPort)
        Me.tabSpecs.Controls.Add(Me.Label3)
        Me.tabSpecs.Controls.Add(Me.lblDevType)
        Me.tabSpecs.Location = New System.Drawing.Point(4, 22)
        Me.tabSpecs.Name = "tabSpecs"
        Me.tabSpecs.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSpecs.Size = New System.Drawing.Size(773, 414)
        Me.tabSpecs.TabIndex = 0
        Me.tabSpecs.Text = "Specifications"
        Me.tabSpecs.UseVisualStyleBackColor = True
        '
        'pnlGain
        '
        Me.pnlGain.Controls.Add(Me.cmbGain)
        Me.pnlGain.Controls.Add(Me.Label19)
        Me.pnlGain.Controls.Add(Me.Label18)
        Me.pnlGain.Location = New System.Drawing.Point(15, 172)
        Me.pnlGain.Name = "pnlGain"
        Me.pnlGain.Size = New System.Drawing.Size(511, 47)
        Me.pnlGain.TabIndex = 67
        Me.pnlGain.Visible = False
        '
        'cmbGain
        '
        Me.cmbGain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGain.FormattingEnabled = True
        Me.cmbGain.Items.AddRange(New Object() {"64", "32", "16", "1"})
        Me.cmbGain.Location = New System.Drawing.Point(44, 7)
        Me.cmbGain.Name = "cmbGain"
        Me.cmbGain.Size = New System.Drawing.Size(67, 21)
        Me.cmbGain.TabIndex = 64
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(117, 4)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(136, 33)
        Me.Label19.TabIndex = 65
        Me.Label19.Text = "Load Cell: 64, Displacement Sensor: 1"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 10)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(32, 13)
        Me.Label18.TabIndex = 63
        Me.Label18.Text = "Gain:"
        '
        'lblFirmwareVersion
        '
        Me.lblFirmwareVersion.AutoSize = True
        Me.lblFirmwareVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirmwareVersion.Location = New System.Drawing.Point(365, 16)
        Me.lblFirmwareVersion.Name = "lblFirmwareVersion"
        Me.lblFirmwareVersion.Size = New System.Drawing.Size(19, 13)
        Me.lblFirmwareVersion.TabIndex = 73
        Me.lblFirmwareVersion.Text = "..."
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(286, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(71, 13)
        Me.Label14.TabIndex = 72
        Me.Label14.Text = "Firmware Ver:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.cmbUnits)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.txtId)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.txtCapacity)
        Me.GroupBox3.Controls.Add(Me.lblUnits0)
        Me.GroupBox3.Location = New System.Drawing.Point(13, 40)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(513, 114)
        Me.GroupBox3.TabIndex = 69
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sensor Parameters"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(17, 49)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(460, 32)
        Me.Label17.TabIndex = 62
        Me.Label17.Text = "Displacement sensor IDs must start with ""DISP-"", torque sensor IDs with ""TQ-"" and " & _
            "pressure sensor IDs with ""PR-""."
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(225, 17)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(227, 36)
        Me.Label11.TabIndex = 58
        Me.Label11.Text = "(Enter a unique string to identify this unit, 12 char max.)"
        '
        'cmbUnits
        '
        Me.cmbUnits.FormattingEnabled = True
        Me.cmbUnits.Location = New System.Drawing.Point(119, 84)
        Me.cmbUnits.Name = "cmbUnits"
        Me.cmbUnits.Size = New System.Drawing.Size(67, 21)
        Me.cmbUnits.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Calibration Units:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(212, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Sensor Capacity:"
        '
        'txtId
        '
        Me.txtId.Location = New System.Drawing.Point(119, 17)
        Me.txtId.MaxLength = 12
        Me.txtId.Name = "txtId"
        Me.txtId.Size = New System.Drawing.Size(100, 20)
        Me.txtId.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(21, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "ID:"
        '
        'txtCapacity
        '
        Me.txtCapacity.Location = New System.Drawing.Point(314, 84)
        Me.txtCapacity.Name = "txtCapacity"
        Me.txtCapacity.Size = New System.Drawing.Size(100, 20)
        Me.txtCapacity.TabIndex = 2
        '
        'lblUnits0
        '
        Me.lblUnits0.AutoSize = True
        Me.lblUnits0.Location = New System.Drawing.Point(420, 88)
        Me.lblUnits0.Name = "lblUnits0"
        Me.lblUnits0.Size = New System.Drawing.Size(16, 13)
        Me.lblUnits0.TabIndex = 2
        Me.lblUnits0.Text = "..."
        '
        'cmbPort
        '
        Me.cmbPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPort.FormattingEnabled = True
        Me.cmbPort.Location = New System.Drawing.Point(89, 13)
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(67, 21)
        Me.cmbPort.TabIndex = 67
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 13)
        Me.Label3.TabIndex = 70
        Me.Label3.Text = "Port Number:"
        '
        'tabmV
        '
        Me.tabmV.Controls.Add(Me.PictureBox4)
        Me.tabmV.Controls.Add(Me.cmdBurnmvolt)
        Me.tabmV.Controls.Add(Me.Label6)
        Me.tabmV.Controls.Add(Me.txtmvolt)
        Me.tabmV.Location = New System.Drawing.Point(4, 22)
        Me.tabmV.Name = "tabmV"
        Me.tabmV.Padding = New System.Windows.Forms.Padding(3)
        Me.tabmV.Size = New System.Drawing.Size(773, 414)
        Me.tabmV.TabIndex = 1
        Me.tabmV.Text = "mV/V Calibration"
        Me.tabmV.UseVisualStyleBackColor = True
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(482, 97)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(24, 32)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabIndex = 61
        Me.PictureBox4.TabStop = False
        '
        'cmdBurnmvolt
        '
        Me.cmdBurnmvolt.Enabled = False
        Me.cmdBurnmvolt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBurnmvolt.Image = Global.CydeLin.My.Resources.Resources.fire_16x16
        Me.cmdBurnmvolt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdBurnmvolt.Location = New System.Drawing.Point(23, 113)
        Me.cmdBurnmvolt.Name = "cmdBurnmvolt"
        Me.cmdBurnmvolt.Size = New System.Drawing.Size(168, 48)
        Me.cmdBurnmvolt.TabIndex = 1
        Me.cmdBurnmvolt.Text = "Burn mVolt/V Calibration"
        Me.cmdBurnmvolt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBurnmvolt.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(19, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(439, 38)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "This value is provided by the sensor manufacturer and is usually available either" & _
            " on the spec sheet or stamped on the sensor itself."
        '
        'txtmvolt
        '
        Me.txtmvolt.Location = New System.Drawing.Point(23, 33)
        Me.txtmvolt.Name = "txtmvolt"
        Me.txtmvolt.Size = New System.Drawing.Size(100, 20)
        Me.txtmvolt.TabIndex = 0
        '
        'tab2Pt
        '
        Me.tab2Pt.Controls.Add(Me.txtmVoltcal)
        Me.tab2Pt.Controls.Add(Me.Label12)
        Me.tab2Pt.Controls.Add(Me.Label13)
        Me.tab2Pt.Controls.Add(Me.txtLoad0)
        Me.tab2Pt.Controls.Add(Me.Label8)
        Me.tab2Pt.Controls.Add(Me.Label10)
        Me.tab2Pt.Controls.Add(Me.Label7)
        Me.tab2Pt.Controls.Add(Me.txtCounts0)
        Me.tab2Pt.Controls.Add(Me.cmdBurn2pcal)
        Me.tab2Pt.Controls.Add(Me.Label9)
        Me.tab2Pt.Controls.Add(Me.lblUnits2)
        Me.tab2Pt.Controls.Add(Me.txtLoad1)
        Me.tab2Pt.Controls.Add(Me.lblUnits1)
        Me.tab2Pt.Controls.Add(Me.txtCounts1)
        Me.tab2Pt.Controls.Add(Me.cmdRead1)
        Me.tab2Pt.Controls.Add(Me.cmdRead0)
        Me.tab2Pt.Location = New System.Drawing.Point(4, 22)
        Me.tab2Pt.Name = "tab2Pt"
        Me.tab2Pt.Size = New System.Drawing.Size(773, 414)
        Me.tab2Pt.TabIndex = 2
        Me.tab2Pt.Text = "2-Point Calibration"
        Me.tab2Pt.UseVisualStyleBackColor = True
        '
        'txtmVoltcal
        '
        Me.txtmVoltcal.BackColor = System.Drawing.SystemColors.Control
        Me.txtmVoltcal.Location = New System.Drawing.Point(257, 239)
        Me.txtmVoltcal.Name = "txtmVoltcal"
        Me.txtmVoltcal.ReadOnly = True
        Me.txtmVoltcal.Size = New System.Drawing.Size(80, 20)
        Me.txtmVoltcal.TabIndex = 78
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(203, 242)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 13)
        Me.Label12.TabIndex = 77
        Me.Label12.Text = "mVolt/V:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(15, 193)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(151, 13)
        Me.Label13.TabIndex = 76
        Me.Label13.Text = "C. Click 'Burn Calibration'"
        '
        'txtLoad0
        '
        Me.txtLoad0.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoad0.Location = New System.Drawing.Point(32, 76)
        Me.txtLoad0.Name = "txtLoad0"
        Me.txtLoad0.Size = New System.Drawing.Size(80, 20)
        Me.txtLoad0.TabIndex = 63
        Me.txtLoad0.Text = "0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(15, 119)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(348, 13)
        Me.Label8.TabIndex = 75
        Me.Label8.Text = "B. Place a known load (preferably full load) and click 'Read'"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(29, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(31, 13)
        Me.Label10.TabIndex = 69
        Me.Label10.Text = "Load"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(15, 35)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(247, 13)
        Me.Label7.TabIndex = 74
        Me.Label7.Text = "A. Remove load (Load=0) and click 'Read'"
        '
        'txtCounts0
        '
        Me.txtCounts0.BackColor = System.Drawing.SystemColors.Control
        Me.txtCounts0.Location = New System.Drawing.Point(162, 76)
        Me.txtCounts0.Name = "txtCounts0"
        Me.txtCounts0.ReadOnly = True
        Me.txtCounts0.Size = New System.Drawing.Size(80, 20)
        Me.txtCounts0.TabIndex = 68
        '
        'cmdBurn2pcal
        '
        Me.cmdBurn2pcal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBurn2pcal.Image = Global.CydeLin.My.Resources.Resources.fire_16x16
        Me.cmdBurn2pcal.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdBurn2pcal.Location = New System.Drawing.Point(18, 224)
        Me.cmdBurn2pcal.Name = "cmdBurn2pcal"
        Me.cmdBurn2pcal.Size = New System.Drawing.Size(168, 48)
        Me.cmdBurn2pcal.TabIndex = 67
        Me.cmdBurn2pcal.Text = "Burn 2-Point Calibration"
        Me.cmdBurn2pcal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBurn2pcal.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(159, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 13)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "Counts"
        '
        'lblUnits2
        '
        Me.lblUnits2.AutoSize = True
        Me.lblUnits2.Location = New System.Drawing.Point(118, 153)
        Me.lblUnits2.Name = "lblUnits2"
        Me.lblUnits2.Size = New System.Drawing.Size(16, 13)
        Me.lblUnits2.TabIndex = 73
        Me.lblUnits2.Text = "..."
        '
        'txtLoad1
        '
        Me.txtLoad1.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoad1.Location = New System.Drawing.Point(32, 150)
        Me.txtLoad1.Name = "txtLoad1"
        Me.txtLoad1.Size = New System.Drawing.Size(80, 20)
        Me.txtLoad1.TabIndex = 65
        '
        'lblUnits1
        '
        Me.lblUnits1.AutoSize = True
        Me.lblUnits1.Location = New System.Drawing.Point(118, 79)
        Me.lblUnits1.Name = "lblUnits1"
        Me.lblUnits1.Size = New System.Drawing.Size(16, 13)
        Me.lblUnits1.TabIndex = 72
        Me.lblUnits1.Text = "..."
        '
        'txtCounts1
        '
        Me.txtCounts1.BackColor = System.Drawing.SystemColors.Control
        Me.txtCounts1.Location = New System.Drawing.Point(162, 150)
        Me.txtCounts1.Name = "txtCounts1"
        Me.txtCounts1.ReadOnly = True
        Me.txtCounts1.Size = New System.Drawing.Size(80, 20)
        Me.txtCounts1.TabIndex = 71
        '
        'cmdRead1
        '
        Me.cmdRead1.Location = New System.Drawing.Point(248, 145)
        Me.cmdRead1.Name = "cmdRead1"
        Me.cmdRead1.Size = New System.Drawing.Size(65, 28)
        Me.cmdRead1.TabIndex = 66
        Me.cmdRead1.Text = "Read"
        Me.cmdRead1.UseVisualStyleBackColor = True
        '
        'cmdRead0
        '
        Me.cmdRead0.Location = New System.Drawing.Point(248, 71)
        Me.cmdRead0.Name = "cmdRead0"
        Me.cmdRead0.Size = New System.Drawing.Size(65, 28)
        Me.cmdRead0.TabIndex = 64
        Me.cmdRead0.Text = "Read"
        Me.cmdRead0.UseVisualStyleBackColor = True
        '
        'tabVerify
        '
        Me.tabVerify.Controls.Add(Me.lblUnits3)
        Me.tabVerify.Controls.Add(Me.txtVerify)
        Me.tabVerify.Controls.Add(Me.cmdTare)
        Me.tabVerify.Controls.Add(Me.cmdStop)
        Me.tabVerify.Controls.Add(Me.cmdStart)
        Me.tabVerify.Location = New System.Drawing.Point(4, 22)
        Me.tabVerify.Name = "tabVerify"
        Me.tabVerify.Size = New System.Drawing.Size(773, 414)
        Me.tabVerify.TabIndex = 4
        Me.tabVerify.Text = "Verify Calibration"
        Me.tabVerify.UseVisualStyleBackColor = True
        '
        'lblUnits3
        '
        Me.lblUnits3.AutoSize = True
        Me.lblUnits3.Location = New System.Drawing.Point(394, 36)
        Me.lblUnits3.Name = "lblUnits3"
        Me.lblUnits3.Size = New System.Drawing.Size(16, 13)
        Me.lblUnits3.TabIndex = 62
        Me.lblUnits3.Text = "..."
        '
        'txtVerify
        '
        Me.txtVerify.BackColor = System.Drawing.SystemColors.Control
        Me.txtVerify.Location = New System.Drawing.Point(308, 33)
        Me.txtVerify.Name = "txtVerify"
        Me.txtVerify.ReadOnly = True
        Me.txtVerify.Size = New System.Drawing.Size(80, 20)
        Me.txtVerify.TabIndex = 61
        '
        'cmdTare
        '
        Me.cmdTare.Image = CType(resources.GetObject("cmdTare.Image"), System.Drawing.Image)
        Me.cmdTare.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdTare.Location = New System.Drawing.Point(18, 25)
        Me.cmdTare.Name = "cmdTare"
        Me.cmdTare.Size = New System.Drawing.Size(81, 35)
        Me.cmdTare.TabIndex = 0
        Me.cmdTare.Text = "Tare"
        Me.cmdTare.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdTare.UseVisualStyleBackColor = True
        '
        'cmdStop
        '
        Me.cmdStop.Enabled = False
        Me.cmdStop.Image = CType(resources.GetObject("cmdStop.Image"), System.Drawing.Image)
        Me.cmdStop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdStop.Location = New System.Drawing.Point(210, 25)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(81, 35)
        Me.cmdStop.TabIndex = 2
        Me.cmdStop.Text = "Stop"
        Me.cmdStop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'cmdStart
        '
        Me.cmdStart.Image = CType(resources.GetObject("cmdStart.Image"), System.Drawing.Image)
        Me.cmdStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdStart.Location = New System.Drawing.Point(112, 25)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(81, 35)
        Me.cmdStart.TabIndex = 1
        Me.cmdStart.Text = "Start"
        Me.cmdStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'txtFirmware
        '
        Me.txtFirmware.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFirmware.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirmware.Location = New System.Drawing.Point(862, 12)
        Me.txtFirmware.Multiline = True
        Me.txtFirmware.Name = "txtFirmware"
        Me.txtFirmware.Size = New System.Drawing.Size(316, 427)
        Me.txtFirmware.TabIndex = 60
        '
        'TimerDisplay
        '
        Me.TimerDisplay.Interval = 250
        '
        'lblDevType
        '
        Me.lblDevType.AutoSize = True
        Me.lblDevType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDevType.Location = New System.Drawing.Point(168, 16)
        Me.lblDevType.Name = "lblDevType"
        Me.lblDevType.Size = New System.Drawing.Size(19, 13)
        Me.lblDevType.TabIndex = 71
        Me.lblDevType.Text = "..."
        '
        'frmFcmHS1KCal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1183, 449)
        Me.Controls.Add(Me.txtFirmware)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFcmHS1KCal"
        Me.Text = "Calibrate Sensor"
        Me.TabControl1.ResumeLayout(False)
        Me.tabSpecs.ResumeLayout(False)
        Me.tabSpecs.PerformLayout()
        Me.pnlGain.ResumeLayout(False)
        Me.pnlGain.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tabmV.ResumeLayout(False)
        Me.tabmV.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab2Pt.ResumeLayout(False)
        Me.tab2Pt.PerformLayout()
        Me.tabVerify.ResumeLayout(False)
        Me.tabVerify.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabSpecs As System.Windows.Forms.TabPage
    Friend WithEvents tabmV As System.Windows.Forms.TabPage
    Friend WithEvents tab2Pt As System.Windows.Forms.TabPage
    Friend WithEvents lblFirmwareVersion As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmbUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtId As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtCapacity As System.Windows.Forms.TextBox
    Friend WithEvents lblUnits0 As System.Windows.Forms.Label
    Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdBurnmvolt As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtmvolt As System.Windows.Forms.TextBox
    Friend WithEvents txtmVoltcal As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtLoad0 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtCounts0 As System.Windows.Forms.TextBox
    Friend WithEvents cmdBurn2pcal As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblUnits2 As System.Windows.Forms.Label
    Friend WithEvents txtLoad1 As System.Windows.Forms.TextBox
    Friend WithEvents lblUnits1 As System.Windows.Forms.Label
    Friend WithEvents txtCounts1 As System.Windows.Forms.TextBox
    Friend WithEvents cmdRead1 As System.Windows.Forms.Button
    Friend WithEvents cmdRead0 As System.Windows.Forms.Button
    Friend WithEvents pnlGain As System.Windows.Forms.Panel
    Friend WithEvents cmbGain As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtFirmware As System.Windows.Forms.TextBox
    Friend WithEvents tabVerify As System.Windows.Forms.TabPage
    Friend WithEvents lblUnits3 As System.Windows.Forms.Label
    Friend WithEvents txtVerify As System.Windows.Forms.TextBox
    Friend WithEvents cmdTare As System.Windows.Forms.Button
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents TimerDisplay As System.Windows.Forms.Timer
    Friend WithEvents lblDevType As System.Windows.Forms.Label

End Class
