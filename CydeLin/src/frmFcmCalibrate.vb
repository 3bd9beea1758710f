' Calibrates a force sensor picked by port from the shared device list, either from a typed
' millivolt value or from two known loads and the raw counts read at each. Choosing a port binds
' _sensor and subscribes to its data event, and every later burn, read, tare and streaming handler
' uses that sensor, so a port must be chosen first. The two-point burn writes the serial number,
' then units and capacity, then the calibration, and rereads the firmware settings into
' txtFirmware. While streaming, the data event stores each load in _load and a timer copies it to
' the display. Load direction applies only to two-point calibration.
Option Compare Text
Public Class frmFcmCalibrate

	Private _sensor As clsLsFcmHs1KCalibrate
	Private _page(10) As Panel
	Private _ndecimal As UShort = 2
    ''' <summary>
    ''' Built once at field initialization from _ndecimal, which is initialized just above; with 2
    ''' decimals this gives "0.00". Changing _ndecimal later does not rebuild the format.
    ''' </summary>
    Private _sDisplayFormat As String = "0." & New String("0"c, _ndecimal)
    Private _isOperating As Boolean
    Private _load As Double = 0
    Private _loadDirection As clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION = clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.TensionOnly

    Private Sub frmFcmCalibrate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each sensor_ As clsLsDevice In gLsDevices_
            ' Every entry in gLsDevices_ is cast to clsLsFcmHs1KCalibrate, so any other device type in
            ' that list throws here.
            cmbPort.Items.Add(CType(sensor_, clsLsFcmHs1KCalibrate).PortName)
        Next
        With cmbUnits
            .Items.Add("LB")
            .Items.Add("KG")
            .Items.Add("G")
            .Items.Add("N")
            .Items.Add("kN")
            .Items.Add("IN")
            .Items.Add("MM")
            .Items.Add("N-M")
            .Items.Add("LBF-FT")
        End With
        ' Preselects the first gain so the Val(cmbGain.Text) read during a two-point burn has a
        ' value.
        cmbGain.SelectedIndex = 0
        Call ShowLoadDirection()
    End Sub

    Private Sub cmbPort_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbPort.SelectedIndexChanged
        Dim portName As String = cmbPort.Text
        ' Detaches the previous sensor first so it stops writing into _load once another port is
        ' chosen.
        If _sensor IsNot Nothing Then RemoveHandler _sensor.WData_Received, AddressOf Sensor_DataReceived
        Me._sensor = CType(gLsDevices_.Find(portName), clsLsFcmHs1KCalibrate)
		AddHandler _sensor.WData_Received, AddressOf Sensor_DataReceived
		With Me._sensor
			lblDevType.Text = .SubModel
			txtId.Text = .SerialNo
			txtCapacity.Text = .LoadCapacity.ToString("0.00")
			lblFirmwareVersion.Text = .ReadFirmwareVersion()
			cmbUnits.Text = .calibratedUnits
            txtFirmware.Text = .ReadFirmwareSettings()
            ' The gain panel appears only when the firmware settings text contains "DI-1000".
            pnlGain.Visible = txtFirmware.Text.Contains("DI-1000")
        End With
        ' Reapplies the direction control state, which depends on the calibration mode.
        Call HideDirectionSelection()
    End Sub

    Private Sub optmvolt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles opt2pcal.Click, optmvolt.Click
        ' One handler serves both radio buttons, showing only the group for the checked mode.
        grpmvolt.Visible = optmvolt.Checked
        grp2pcal.Visible = opt2pcal.Checked
        Call HideDirectionSelection()
    End Sub

    Private Sub cmdBurnmvolt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBurnmvolt.Click
        Hourglass.Show()
        txtFirmware.Clear()
        txtFirmware.Refresh()
        _sensor.BurnSs1(txtId.Text.Trim)
        ' Val reads the leading number and yields 0 for non-numeric text, so "2.5 mV" gives 2.5
        ' while "abc" is treated as zero.
        Dim mv As Double = Val(txtmvolt.Text.Trim)
        If mv = 0 Then
            FlashControl(txtmvolt)
            Exit Sub
        End If
        _sensor.BurnUnitsAndCapacity(cmbUnits.Text, Val(txtCapacity.Text))
        _sensor.CalibrateAndBurn(mv)
        txtFirmware.Text = _sensor.ReadFirmwareSettings
        txtmVoltcal.Text = mv.ToString("0.0000")
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        Hourglass.Release(False)
    End Sub

    Private Sub txtmvolt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtmvolt.TextChanged
        ' Keeps the burn button disabled until the millivolt field holds a nonzero number.
        cmdBurnmvolt.Enabled = (Val(txtmvolt.Text.Trim) <> 0)
    End Sub

    Private Sub txtLoad0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLoad0.TextChanged, txtLoad1.TextChanged
    End Sub

    Private Sub cmdRead0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead0.Click
        ' Both read buttons issue the same query; the counts go to the point whose button was
        ' pressed, taken after applying that point's load.
        txtCounts0.Text = _sensor.ReadO0S1.ToString("0")
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
    End Sub

    Private Sub cmdRead1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead1.Click
        txtCounts1.Text = _sensor.ReadO0S1.ToString("0")
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
    End Sub

    Private Sub cmdBurn2pcal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBurn2pcal.Click
        Hourglass.Show()
        txtFirmware.Clear()
        txtFirmware.Refresh()
        Dim mvCal As Double
        Dim load(1) As Double
        Dim counts(1) As Long
        load(0) = Val(txtLoad0.Text)
        load(1) = Val(txtLoad1.Text)
        ' CLng rounds the parsed value, so "1234.6" becomes 1235.
        counts(0) = CLng(Val(txtCounts0.Text))
        counts(1) = CLng(Val(txtCounts1.Text))
        _sensor.BurnSs1(txtId.Text.Trim)
        _sensor.BurnUnitsAndCapacity(cmbUnits.Text, Val(txtCapacity.Text))
        ' The gain comes from the combo text through Val and CUInt, so "128" gives 128.
        _sensor.CalibrateAndBurn(load, CUInt(Val(cmbGain.Text)), counts, mvCal, _loadDirection, False)
        txtFirmware.Text = _sensor.ReadFirmwareSettings
        txtmVoltcal.Text = mvCal.ToString("0.0000")
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        Hourglass.Release(False)
    End Sub

    Private Sub cmdTare_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTare.Click
        Hourglass.Show()
        _sensor.StartQuery(clsLsFcmHs1KCalibrate.ENUM_QUERY_TYPE.hardwareTare)
        Hourglass.Release(False)
    End Sub

    Protected Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmdStart.Click
        ' Starts continuous load queries and enables the timer that refreshes txtVerify.
        _sensor.StartQuery(clsLsFcmHs1KCalibrate.ENUM_QUERY_TYPE.load)
        _isOperating = True
        cmdStart.Enabled = False
        cmdStop.Enabled = True
        TimerDisplay.Enabled = True
    End Sub

    Protected Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmdStop.Click
        ' Stopping the query and disabling the timer leaves the last reading on screen.
        _sensor.StopQuery()
        _isOperating = False
        cmdStart.Enabled = True
        cmdStop.Enabled = False
        TimerDisplay.Enabled = False
    End Sub

    Private Sub frmFcmCalibrate_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Detaches from the sensor so it no longer calls into this form after closing.
        If _sensor IsNot Nothing Then RemoveHandler _sensor.WData_Received, AddressOf Sensor_DataReceived
    End Sub

    Private Sub Sensor_DataReceived(ByVal sensorId As UShort, ByVal dataPacket As clsLsFcmHs1KCalibrate.STRUCT_DATA_PACKET)
        ' Only the latest load is kept; readings arriving between timer ticks overwrite each
        ' other.
        _load = dataPacket.w
    End Sub

    Private Sub TimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        ' With the default format, a load of 12.345 shows as "12.35".
        txtVerify.Text = _load.ToString(_sDisplayFormat)
    End Sub

    Private Sub cmdDirection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDirection.Click
        Dim dlg As New frmSelectDirection(_loadDirection)
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            _loadDirection = dlg.LoadDirection
            Call ShowLoadDirection()
        End If
    End Sub

    Private Sub ShowLoadDirection()
        ' Case Else covers TensionOnly, the field's initial value, and any value not listed.
        Select Case _loadDirection
            Case CydeLin.clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOnly
                lblDirection.Text = "Compression Only"
            Case CydeLin.clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.TensionOfUniversal
                lblDirection.Text = "Tension"
            Case CydeLin.clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOfUniversal
                lblDirection.Text = "Compression"
            Case Else
                lblDirection.Text = "Tension Only"
        End Select
    End Sub

    Private Sub HideDirectionSelection()
        ' Direction matters only for two-point calibration, so it is disabled and its label hidden
        ' in millivolt mode.
        cmdDirection.Enabled = Not optmvolt.Checked
        lblDirection.Visible = cmdDirection.Enabled
    End Sub

    Private Sub cmbUnits_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbUnits.TextChanged
        ' All four unit labels mirror the selected units, including when a port choice sets the
        ' calibrated units.
        lblUnits0.Text = cmbUnits.Text
        lblUnits1.Text = cmbUnits.Text
        lblUnits2.Text = cmbUnits.Text
        lblUnits3.Text = cmbUnits.Text
    End Sub

End Class
