<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFcmCalibrate
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents lblDevType As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents opt2pcal As System.Windows.Forms.RadioButton
	Friend WithEvents optmvolt As System.Windows.Forms.RadioButton
	Friend WithEvents txtId As System.Windows.Forms.TextBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents lblUnits0 As System.Windows.Forms.Label
	Friend WithEvents txtCapacity As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents cmbUnits As System.Windows.Forms.ComboBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents txtmvolt As System.Windows.Forms.TextBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents txtLoad0 As System.Windows.Forms.TextBox
	Friend WithEvents txtCounts1 As System.Windows.Forms.TextBox
	Friend WithEvents txtLoad1 As System.Windows.Forms.TextBox
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents txtCounts0 As System.Windows.Forms.TextBox
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents cmdRead0 As System.Windows.Forms.Button
	Friend WithEvents cmdRead1 As System.Windows.Forms.Button
	Friend WithEvents lblUnits1 As System.Windows.Forms.Label
	Friend WithEvents lblUnits2 As System.Windows.Forms.Label
	Friend WithEvents cmdBurn2pcal As System.Windows.Forms.Button
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents grp2pcal As System.Windows.Forms.GroupBox
	Friend WithEvents grpmvolt As System.Windows.Forms.GroupBox
	Friend WithEvents cmdBurnmvolt As System.Windows.Forms.Button
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents txtFirmware As System.Windows.Forms.TextBox
    Friend WithEvents txtmVoltcal As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblUnits3 As System.Windows.Forms.Label
    Friend WithEvents txtVerify As System.Windows.Forms.TextBox
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmdTare As System.Windows.Forms.Button
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents TimerDisplay As System.Windows.Forms.Timer
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblFirmwareVersion As System.Windows.Forms.Label
    Friend WithEvents grpDirection As System.Windows.Forms.GroupBox
    Friend WithEvents lblDirection As System.Windows.Forms.Label
    Friend WithEvents cmdDirection As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmbGain As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents pnlGain As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFcmCalibrate))
        Me.cmbUnits = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.opt2pcal = New System.Windows.Forms.RadioButton()
        Me.optmvolt = New System.Windows.Forms.RadioButton()
        Me.txtId = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblDevType = New System.Windows.Forms.Label()
        Me.lblUnits0 = New System.Windows.Forms.Label()
        Me.cmbPort = New System.Windows.Forms.ComboBox()
        Me.txtCapacity = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtmvolt = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtLoad0 = New System.Windows.Forms.TextBox()
        Me.txtCounts1 = New System.Windows.Forms.TextBox()
        Me.txtLoad1 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtCounts0 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmdRead0 = New System.Windows.Forms.Button()
        Me.cmdRead1 = New System.Windows.Forms.Button()
        Me.lblUnits1 = New System.Windows.Forms.Label()
        Me.lblUnits2 = New System.Windows.Forms.Label()
        Me.cmdBurn2pcal = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.grp2pcal = New System.Windows.Forms.GroupBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.txtmVoltcal = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblUnits3 = New System.Windows.Forms.Label()
        Me.txtVerify = New System.Windows.Forms.TextBox()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.cmdTare = New System.Windows.Forms.Button()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.grpmvolt = New System.Windows.Forms.GroupBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.cmdBurnmvolt = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtFirmware = New System.Windows.Forms.TextBox()
        Me.TimerDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblFirmwareVersion = New System.Windows.Forms.Label()
        Me.grpDirection = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.lblDirection = New System.Windows.Forms.Label()
        Me.cmdDirection = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmbGain = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.pnlGain = New System.Windows.Forms.Panel()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp2pcal.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpmvolt.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDirection.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGain.SuspendLayout()
        Me.SuspendLayout()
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.opt2pcal)
        Me.GroupBox1.Controls.Add(Me.optmvolt)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 42)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(513, 72)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Calibration Method"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(483, 19)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(24, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 60
        Me.PictureBox2.TabStop = False
        '
        'opt2pcal
        '
        Me.opt2pcal.AutoSize = True
        Me.opt2pcal.Location = New System.Drawing.Point(15, 42)
        Me.opt2pcal.Name = "opt2pcal"
        Me.opt2pcal.Size = New System.Drawing.Size(245, 17)
        Me.opt2pcal.TabIndex = 1
        Me.opt2pcal.TabStop = True
        Me.opt2pcal.Text = "Perform a 2-point calibration with a known load"
        Me.opt2pcal.UseVisualStyleBackColor = True
        '
        'optmvolt
        '
        Me.optmvolt.AutoSize = True
        Me.optmvolt.Checked = True
        Me.optmvolt.Location = New System.Drawing.Point(15, 19)
        Me.optmvolt.Name = "optmvolt"
        Me.optmvolt.Size = New System.Drawing.Size(412, 17)
        Me.optmvolt.TabIndex = 0
        Me.optmvolt.TabStop = True
        Me.optmvolt.Text = "Enter the mVolt/V value from the spec sheet provided by the sensor manufacturer."
        Me.optmvolt.UseVisualStyleBackColor = True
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
        'lblDevType
        '
        Me.lblDevType.AutoSize = True
        Me.lblDevType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDevType.Location = New System.Drawing.Point(173, 15)
        Me.lblDevType.Name = "lblDevType"
        Me.lblDevType.Size = New System.Drawing.Size(19, 13)
        Me.lblDevType.TabIndex = 30
        Me.lblDevType.Text = "..."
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
        Me.cmbPort.Location = New System.Drawing.Point(94, 12)
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(67, 21)
        Me.cmbPort.TabIndex = 0
        '
        'txtCapacity
        '
        Me.txtCapacity.Location = New System.Drawing.Point(314, 84)
        Me.txtCapacity.Name = "txtCapacity"
        Me.txtCapacity.Size = New System.Drawing.Size(100, 20)
        Me.txtCapacity.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 13)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Port Number:"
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
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(-76, 33)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "mVolt/V:"
        '
        'txtmvolt
        '
        Me.txtmvolt.Location = New System.Drawing.Point(24, 30)
        Me.txtmvolt.Name = "txtmvolt"
        Me.txtmvolt.Size = New System.Drawing.Size(100, 20)
        Me.txtmvolt.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(20, 53)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(439, 38)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "This value is provided by the sensor manufacturer and is usually available either on the spec sheet or stamped on the sensor itself."
        '
        'txtLoad0
        '
        Me.txtLoad0.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoad0.Location = New System.Drawing.Point(33, 71)
        Me.txtLoad0.Name = "txtLoad0"
        Me.txtLoad0.Size = New System.Drawing.Size(80, 20)
        Me.txtLoad0.TabIndex = 0
        Me.txtLoad0.Text = "0"
        '
        'txtCounts1
        '
        Me.txtCounts1.BackColor = System.Drawing.SystemColors.Control
        Me.txtCounts1.Location = New System.Drawing.Point(163, 145)
        Me.txtCounts1.Name = "txtCounts1"
        Me.txtCounts1.ReadOnly = True
        Me.txtCounts1.Size = New System.Drawing.Size(80, 20)
        Me.txtCounts1.TabIndex = 44
        '
        'txtLoad1
        '
        Me.txtLoad1.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoad1.Location = New System.Drawing.Point(33, 145)
        Me.txtLoad1.Name = "txtLoad1"
        Me.txtLoad1.Size = New System.Drawing.Size(80, 20)
        Me.txtLoad1.TabIndex = 2
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(160, 51)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 13)
        Me.Label9.TabIndex = 42
        Me.Label9.Text = "Counts"
        '
        'txtCounts0
        '
        Me.txtCounts0.BackColor = System.Drawing.SystemColors.Control
        Me.txtCounts0.Location = New System.Drawing.Point(163, 71)
        Me.txtCounts0.Name = "txtCounts0"
        Me.txtCounts0.ReadOnly = True
        Me.txtCounts0.Size = New System.Drawing.Size(80, 20)
        Me.txtCounts0.TabIndex = 40
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(30, 51)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(31, 13)
        Me.Label10.TabIndex = 41
        Me.Label10.Text = "Load"
        '
        'cmdRead0
        '
        Me.cmdRead0.Location = New System.Drawing.Point(249, 66)
        Me.cmdRead0.Name = "cmdRead0"
        Me.cmdRead0.Size = New System.Drawing.Size(65, 28)
        Me.cmdRead0.TabIndex = 1
        Me.cmdRead0.Text = "Read"
        Me.cmdRead0.UseVisualStyleBackColor = True
        '
        'cmdRead1
        '
        Me.cmdRead1.Location = New System.Drawing.Point(249, 140)
        Me.cmdRead1.Name = "cmdRead1"
        Me.cmdRead1.Size = New System.Drawing.Size(65, 28)
        Me.cmdRead1.TabIndex = 3
        Me.cmdRead1.Text = "Read"
        Me.cmdRead1.UseVisualStyleBackColor = True
        '
        'lblUnits1
        '
        Me.lblUnits1.AutoSize = True
        Me.lblUnits1.Location = New System.Drawing.Point(119, 74)
        Me.lblUnits1.Name = "lblUnits1"
        Me.lblUnits1.Size = New System.Drawing.Size(16, 13)
        Me.lblUnits1.TabIndex = 49
        Me.lblUnits1.Text = "..."
        '
        'lblUnits2
        '
        Me.lblUnits2.AutoSize = True
        Me.lblUnits2.Location = New System.Drawing.Point(119, 148)
        Me.lblUnits2.Name = "lblUnits2"
        Me.lblUnits2.Size = New System.Drawing.Size(16, 13)
        Me.lblUnits2.TabIndex = 50
        Me.lblUnits2.Text = "..."
        '
        'cmdBurn2pcal
        '
        Me.cmdBurn2pcal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBurn2pcal.Image = CType(resources.GetObject("cmdBurn2pcal.Image"), System.Drawing.Image)
        Me.cmdBurn2pcal.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdBurn2pcal.Location = New System.Drawing.Point(19, 219)
        Me.cmdBurn2pcal.Name = "cmdBurn2pcal"
        Me.cmdBurn2pcal.Size = New System.Drawing.Size(168, 48)
        Me.cmdBurn2pcal.TabIndex = 4
        Me.cmdBurn2pcal.Text = "Burn 2-Point Calibration"
        Me.cmdBurn2pcal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBurn2pcal.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 30)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(247, 13)
        Me.Label7.TabIndex = 52
        Me.Label7.Text = "A. Remove load (Load=0) and click 'Read'"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 114)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(348, 13)
        Me.Label8.TabIndex = 53
        Me.Label8.Text = "B. Place a known load (preferably full load) and click 'Read'"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(16, 188)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(151, 13)
        Me.Label13.TabIndex = 54
        Me.Label13.Text = "C. Click 'Burn Calibration'"
        '
        'grp2pcal
        '
        Me.grp2pcal.Controls.Add(Me.PictureBox5)
        Me.grp2pcal.Controls.Add(Me.txtmVoltcal)
        Me.grp2pcal.Controls.Add(Me.Label12)
        Me.grp2pcal.Controls.Add(Me.Label13)
        Me.grp2pcal.Controls.Add(Me.txtLoad0)
        Me.grp2pcal.Controls.Add(Me.Label8)
        Me.grp2pcal.Controls.Add(Me.Label10)
        Me.grp2pcal.Controls.Add(Me.Label7)
        Me.grp2pcal.Controls.Add(Me.txtCounts0)
        Me.grp2pcal.Controls.Add(Me.cmdBurn2pcal)
        Me.grp2pcal.Controls.Add(Me.Label9)
        Me.grp2pcal.Controls.Add(Me.lblUnits2)
        Me.grp2pcal.Controls.Add(Me.txtLoad1)
        Me.grp2pcal.Controls.Add(Me.lblUnits1)
        Me.grp2pcal.Controls.Add(Me.txtCounts1)
        Me.grp2pcal.Controls.Add(Me.cmdRead1)
        Me.grp2pcal.Controls.Add(Me.cmdRead0)
        Me.grp2pcal.Location = New System.Drawing.Point(15, 324)
        Me.grp2pcal.Name = "grp2pcal"
        Me.grp2pcal.Size = New System.Drawing.Size(513, 270)
        Me.grp2pcal.TabIndex = 3
        Me.grp2pcal.TabStop = False
        Me.grp2pcal.Text = "2-Point Calibration"
        Me.grp2pcal.Visible = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(483, 71)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(24, 32)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox5.TabIndex = 62
        Me.PictureBox5.TabStop = False
        '
        'txtmVoltcal
        '
        Me.txtmVoltcal.BackColor = System.Drawing.SystemColors.Control
        Me.txtmVoltcal.Location = New System.Drawing.Point(258, 234)
        Me.txtmVoltcal.Name = "txtmVoltcal"
        Me.txtmVoltcal.ReadOnly = True
        Me.txtmVoltcal.Size = New System.Drawing.Size(80, 20)
        Me.txtmVoltcal.TabIndex = 56
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(204, 237)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 13)
        Me.Label12.TabIndex = 55
        Me.Label12.Text = "mVolt/V:"
        '
        'lblUnits3
        '
        Me.lblUnits3.AutoSize = True
        Me.lblUnits3.Location = New System.Drawing.Point(385, 33)
        Me.lblUnits3.Name = "lblUnits3"
        Me.lblUnits3.Size = New System.Drawing.Size(16, 13)
        Me.lblUnits3.TabIndex = 62
        Me.lblUnits3.Text = "..."
        '
        'txtVerify
        '
        Me.txtVerify.BackColor = System.Drawing.SystemColors.Control
        Me.txtVerify.Location = New System.Drawing.Point(299, 30)
        Me.txtVerify.Name = "txtVerify"
        Me.txtVerify.ReadOnly = True
        Me.txtVerify.Size = New System.Drawing.Size(80, 20)
        Me.txtVerify.TabIndex = 61
        '
        'cmdStop
        '
        Me.cmdStop.Enabled = False
        Me.cmdStop.Image = CType(resources.GetObject("cmdStop.Image"), System.Drawing.Image)
        Me.cmdStop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdStop.Location = New System.Drawing.Point(201, 22)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(81, 35)
        Me.cmdStop.TabIndex = 2
        Me.cmdStop.Text = "Stop"
        Me.cmdStop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'cmdTare
        '
        Me.cmdTare.Image = CType(resources.GetObject("cmdTare.Image"), System.Drawing.Image)
        Me.cmdTare.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdTare.Location = New System.Drawing.Point(9, 22)
        Me.cmdTare.Name = "cmdTare"
        Me.cmdTare.Size = New System.Drawing.Size(81, 35)
        Me.cmdTare.TabIndex = 0
        Me.cmdTare.Text = "Tare"
        Me.cmdTare.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdTare.UseVisualStyleBackColor = True
        '
        'cmdStart
        '
        Me.cmdStart.Image = CType(resources.GetObject("cmdStart.Image"), System.Drawing.Image)
        Me.cmdStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdStart.Location = New System.Drawing.Point(103, 22)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(81, 35)
        Me.cmdStart.TabIndex = 1
        Me.cmdStart.Text = "Start"
        Me.cmdStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'grpmvolt
        '
        Me.grpmvolt.Controls.Add(Me.PictureBox4)
        Me.grpmvolt.Controls.Add(Me.cmdBurnmvolt)
        Me.grpmvolt.Controls.Add(Me.Label6)
        Me.grpmvolt.Controls.Add(Me.txtmvolt)
        Me.grpmvolt.Controls.Add(Me.Label5)
        Me.grpmvolt.Location = New System.Drawing.Point(15, 324)
        Me.grpmvolt.Name = "grpmvolt"
        Me.grpmvolt.Size = New System.Drawing.Size(511, 182)
        Me.grpmvolt.TabIndex = 4
        Me.grpmvolt.TabStop = False
        Me.grpmvolt.Text = "mVolt/V Calibration"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(483, 94)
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
        Me.cmdBurnmvolt.Image = CType(resources.GetObject("cmdBurnmvolt.Image"), System.Drawing.Image)
        Me.cmdBurnmvolt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdBurnmvolt.Location = New System.Drawing.Point(24, 110)
        Me.cmdBurnmvolt.Name = "cmdBurnmvolt"
        Me.cmdBurnmvolt.Size = New System.Drawing.Size(168, 48)
        Me.cmdBurnmvolt.TabIndex = 1
        Me.cmdBurnmvolt.Text = "Burn mVolt/V Calibration"
        Me.cmdBurnmvolt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBurnmvolt.UseVisualStyleBackColor = True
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
        'txtFirmware
        '
        Me.txtFirmware.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirmware.Location = New System.Drawing.Point(534, 52)
        Me.txtFirmware.Multiline = True
        Me.txtFirmware.Name = "txtFirmware"
        Me.txtFirmware.Size = New System.Drawing.Size(326, 633)
        Me.txtFirmware.TabIndex = 59
        '
        'TimerDisplay
        '
        Me.TimerDisplay.Interval = 250
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBox6)
        Me.GroupBox2.Controls.Add(Me.lblUnits3)
        Me.GroupBox2.Controls.Add(Me.txtVerify)
        Me.GroupBox2.Controls.Add(Me.cmdStop)
        Me.GroupBox2.Controls.Add(Me.cmdTare)
        Me.GroupBox2.Controls.Add(Me.cmdStart)
        Me.GroupBox2.Location = New System.Drawing.Point(18, 614)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(507, 67)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Verify"
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(477, 19)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(24, 32)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox6.TabIndex = 63
        Me.PictureBox6.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.PictureBox1)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.cmbUnits)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.txtId)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.txtCapacity)
        Me.GroupBox3.Controls.Add(Me.lblUnits0)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 126)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(513, 114)
        Me.GroupBox3.TabIndex = 2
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
        Me.Label17.Text = "Displacement sensor ID's must start with ""DISP-"". Torque sensor ID's must start with ""TQ-"""
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(483, 41)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(24, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 61
        Me.PictureBox1.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(229, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(71, 13)
        Me.Label14.TabIndex = 60
        Me.Label14.Text = "Firmware Ver:"
        '
        'lblFirmwareVersion
        '
        Me.lblFirmwareVersion.AutoSize = True
        Me.lblFirmwareVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirmwareVersion.Location = New System.Drawing.Point(308, 15)
        Me.lblFirmwareVersion.Name = "lblFirmwareVersion"
        Me.lblFirmwareVersion.Size = New System.Drawing.Size(19, 13)
        Me.lblFirmwareVersion.TabIndex = 61
        Me.lblFirmwareVersion.Text = "..."
        '
        'grpDirection
        '
        Me.grpDirection.Controls.Add(Me.Label16)
        Me.grpDirection.Controls.Add(Me.PictureBox3)
        Me.grpDirection.Controls.Add(Me.lblDirection)
        Me.grpDirection.Controls.Add(Me.cmdDirection)
        Me.grpDirection.Controls.Add(Me.Label15)
        Me.grpDirection.Location = New System.Drawing.Point(15, 250)
        Me.grpDirection.Name = "grpDirection"
        Me.grpDirection.Size = New System.Drawing.Size(511, 59)
        Me.grpDirection.TabIndex = 62
        Me.grpDirection.TabStop = False
        Me.grpDirection.Text = "Loading Direction (Not supported for firmware v 110 or for mVolt calibrations)"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Red
        Me.Label16.Location = New System.Drawing.Point(192, 30)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(241, 13)
        Me.Label16.TabIndex = 62
        Me.Label16.Text = "If you are not calibrating a load cell, skip this step."
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(483, 19)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(24, 32)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 61
        Me.PictureBox3.TabStop = False
        '
        'lblDirection
        '
        Me.lblDirection.AutoSize = True
        Me.lblDirection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDirection.Location = New System.Drawing.Point(118, 30)
        Me.lblDirection.Name = "lblDirection"
        Me.lblDirection.Size = New System.Drawing.Size(19, 13)
        Me.lblDirection.TabIndex = 38
        Me.lblDirection.Text = "..."
        '
        'cmdDirection
        '
        Me.cmdDirection.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDirection.Location = New System.Drawing.Point(18, 19)
        Me.cmdDirection.Name = "cmdDirection"
        Me.cmdDirection.Size = New System.Drawing.Size(81, 35)
        Me.cmdDirection.TabIndex = 36
        Me.cmdDirection.Text = "Select..."
        Me.cmdDirection.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(-76, 33)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(48, 13)
        Me.Label15.TabIndex = 35
        Me.Label15.Text = "mVolt/V:"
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
        'cmbGain
        '
        Me.cmbGain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGain.FormattingEnabled = True
        Me.cmbGain.Items.AddRange(New Object() {"64", "1"})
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
        'pnlGain
        '
        Me.pnlGain.Controls.Add(Me.cmbGain)
        Me.pnlGain.Controls.Add(Me.Label19)
        Me.pnlGain.Controls.Add(Me.Label18)
        Me.pnlGain.Location = New System.Drawing.Point(525, 5)
        Me.pnlGain.Name = "pnlGain"
        Me.pnlGain.Size = New System.Drawing.Size(334, 44)
        Me.pnlGain.TabIndex = 66
        Me.pnlGain.Visible = False
        '
        'frmFcmCalibrate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(872, 697)
        Me.Controls.Add(Me.pnlGain)
        Me.Controls.Add(Me.grpDirection)
        Me.Controls.Add(Me.lblFirmwareVersion)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.txtFirmware)
        Me.Controls.Add(Me.cmbPort)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblDevType)
        Me.Controls.Add(Me.grpmvolt)
        Me.Controls.Add(Me.grp2pcal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFcmCalibrate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calibrate Sensor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp2pcal.ResumeLayout(False)
        Me.grp2pcal.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpmvolt.ResumeLayout(False)
        Me.grpmvolt.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDirection.ResumeLayout(False)
        Me.grpDirection.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGain.ResumeLayout(False)
        Me.pnlGain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
