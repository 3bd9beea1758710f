' A calibration screen for a load sensor chosen by port name from the global device list. Choosing
' a port moves the data handler onto that sensor and fills the fields from its stored serial,
' capacity, units and firmware settings. Two burn paths each write the ID, then the units and
' capacity, then either a millivolt calibration or a two-point calibration from zero-load and
' full-load counts, and then reread the firmware. Start and Stop run a load query whose packets
' only store a shared value, which a timer copies into the verify box.
Option Compare Text

Public Class frmFcmHS1KCal
    Private _sensor As clsLsFcmHs1KCalibrate
    Private _page(10) As Panel
    Private _ndecimal As UInt16 = 2
    ''' <summary>
    ''' Built from _ndecimal, which is declared above it and so is set first; with 2 decimals the
    ''' format is "0.00", so 12.3456 shows as 12.35.
    ''' </summary>
    Private _sDisplayFormat As String = "0." & New String("0", _ndecimal)
    Private _isOperating As Boolean
    Private _load As Double = 0

    Private Sub frmFcmHS1KCal_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The static flag makes the body run on the first activation only; setting SelectedIndex
        ' to 0 fires cmbPort_SelectedIndexChanged, which binds the first sensor, so at least one
        ' device must be listed.
        Static isActivated As Boolean = False
        If isActivated Then Exit Sub
        isActivated = True
        Hourglass.Show()
        Me.Refresh()

        cmbPort.SelectedIndex = 0
        Hourglass.Release(False)

    End Sub

    Private Sub frmFcmHS1KCal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Hourglass.Show()

        ' Get all FCM's 
        For Each dev As clsLsDevice In gLsDevices_

            ' Every device is cast to the calibration type, so the list must hold only that kind.
            cmbPort.Items.Add(CType(dev, clsLsFcmHs1KCalibrate).PortName)

        Next dev

        ' Load calibration UNITS

        With cmbUnits
            .Items.Add("LB")
            .Items.Add("KG")
            .Items.Add("G")
            .Items.Add("N")
            .Items.Add("kN")
            .Items.Add("IN")
            .Items.Add("MM")
            .Items.Add("N-M")
            .Items.Add("PSI")
            .Items.Add("KSI")
            .Items.Add("Pa")
            .Items.Add("KPa")
            .Items.Add("MPa")


        End With

        ' Index 0 sets the default gain that the two-point burn later reads as a number.
        cmbGain.SelectedIndex = 0
        Hourglass.Release(False)

    End Sub

    Private Sub cmbPort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPort.SelectedIndexChanged

        ' Find the sensor selected
        Dim portName As String
        portName = cmbPort.Text

        ' GetSensor object. Attach data handler
        If _sensor IsNot Nothing Then RemoveHandler _sensor.WData_Received, AddressOf Sensor_DataReceived
        _sensor = CType(gLsDevices_.Find(portName), clsLsFcmHs1KCalibrate)

        AddHandler _sensor.WData_Received, AddressOf Sensor_DataReceived


        ' Get parameters

        lblDevType.Text = _sensor.SubModel
        txtId.Text = _sensor.SerialNo
        txtCapacity.Text = _sensor.LoadCapacity.ToString("0.00")
        lblFirmwareVersion.Text = _sensor.ReadFirmwareVersion

        cmbUnits.Text = _sensor.calibratedUnits

        txtFirmware.Text = _sensor.ReadFirmwareSettings

        ' String.Contains is case-sensitive and ignores Option Compare Text, so only the exact
        ' text "DI-1000" shows the gain panel.
        pnlGain.Visible = txtFirmware.Text.Contains("DI-1000")

    End Sub


    Private Sub cmdBurnmvolt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBurnmvolt.Click

        Hourglass.Show()
        ' The box is cleared and repainted so it stays visibly empty until the reread after
        ' burning.
        txtFirmware.Clear()
        txtFirmware.Refresh()

        ' READ & BURN Firmware settings

        _sensor.BurnSs1(txtId.Text.Trim)

        ' BURN Load cell parameters

        Dim mv As Double = Val(txtmvolt.Text.Trim)

        ' This check runs after BurnSs1, so an entry of zero or text that does not parse still
        ' burns the ID but skips the units and the calibration.
        If mv = 0 Then
            FlashControl(txtmvolt)
            Exit Sub
        End If

        _sensor.BurnUnitsAndCapacity(cmbUnits.Text, Val(txtCapacity.Text))

        ' BURN mV Calibration

        _sensor.CalibrateAndBurn(mv)

        ' READ & DISPLAY Firmware 

        txtFirmware.Text = _sensor.ReadFirmwareSettings

        txtmVoltcal.Text = mv.ToString("0.0000")

        My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Asterisk)
        Hourglass.Release(False)


    End Sub

    Private Sub txtmvolt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtmvolt.TextChanged
        ' Val reads only the leading number: "1.5mV" gives 1.5 and enables the button, while "" or
        ' "x" gives 0 and disables it.
        cmdBurnmvolt.Enabled = (Val(txtmvolt.Text.Trim) <> 0)
    End Sub

    Private Sub txtLoad0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLoad0.TextChanged, txtLoad1.TextChanged

    End Sub

    Private Sub cmdRead0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead0.Click

        ' READ COUNT for ZERO LOAD

        txtCounts0.Text = _sensor.ReadO0S1.ToString("0")
        My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Asterisk)
    End Sub

    Private Sub cmdRead1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead1.Click

        ' READ COUNT for FULL LOAD

        txtCounts1.Text = _sensor.ReadO0S1.ToString("0")
        My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Asterisk)

    End Sub

    Private Sub cmdBurn2pcal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBurn2pcal.Click
        Hourglass.Show()
        txtFirmware.Clear()
        txtFirmware.Refresh()

        ' Create load and count arrays from displayed values

        Dim edir As clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION = clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOnly
        Dim newMVoltV As Double
        Dim load(1) As Double
        Dim counts(1) As Int64

        ' Load, gain and capacity

        load(0) = Val(txtLoad0.Text)
        load(1) = Val(txtLoad1.Text)
        ' CLng rounds half to even, so "1234.5" becomes 1234 and "1235.5" becomes 1236.
        counts(0) = CLng(Val(txtCounts0.Text))
        counts(1) = CLng(Val(txtCounts1.Text))

        ' BURN Firmware settings

        _sensor.BurnSs1(txtId.Text.Trim)

        ' BURN Load cell parameters

        _sensor.BurnUnitsAndCapacity(cmbUnits.Text, Val(txtCapacity.Text))

        ' BURN 2-pt Calibration

        _sensor.CalibrateAndBurn(load, CUInt(Val(cmbGain.Text)), counts, newMVoltV, edir, False)


        ' READ & DISPLAY Firmware 

        txtFirmware.Text = _sensor.ReadFirmwareSettings

        txtmVoltcal.Text = newMVoltV.ToString("0.0000")

        My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Asterisk)
        Hourglass.Release(False)

    End Sub

    Private Sub cmdTare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTare.Click
        Hourglass.Show()
        _sensor.StartQuery(clsLsFcmHs1KCalibrate.ENUM_QUERY_TYPE.hardwareTare)
        Hourglass.Release(False)

    End Sub


    Protected Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Hourglass.Show()
        _sensor.StartQuery(clsLsFcmHs1KCalibrate.ENUM_QUERY_TYPE.load)
        _isOperating = True
        cmdStart.Enabled = False
        cmdStop.Enabled = True
        ' With the timer running, the verify box picks up each stored load.
        TimerDisplay.Enabled = True
        Hourglass.Release(False)

    End Sub

    Protected Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Hourglass.Show()
        _sensor.StopQuery()
        _isOperating = False
        cmdStart.Enabled = True
        cmdStop.Enabled = False
        TimerDisplay.Enabled = False
        Hourglass.Release(False)
    End Sub


    Private Sub Sensor_DataReceived(ByVal sensorId As System.UInt16, ByVal dataPacket As clsLsFcmHs1KCalibrate.STRUCT_DATA_PACKET)

        ' Only the weight is stored here and no control is touched; the timer tick does the
        ' display.
        _load = dataPacket.w

    End Sub

    Private Sub frmFcmHS1KCal_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Detaching stops later packets from calling back into the closed form.
        If _sensor IsNot Nothing Then RemoveHandler _sensor.WData_Received, AddressOf Sensor_DataReceived
    End Sub

    Private Sub TimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick

        ' The last stored load is shown again on every tick until a new packet replaces it.
        txtVerify.Text = _load.ToString(_sDisplayFormat)

    End Sub

    Private Sub cmbUnits_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUnits.TextChanged

        ' The labels also follow when a port change sets the units from the sensor's
        ' calibratedUnits.
        lblUnits0.Text = cmbUnits.Text
        lblUnits1.Text = cmbUnits.Text
        lblUnits2.Text = cmbUnits.Text
        lblUnits3.Text = cmbUnits.Text

    End Sub
End Class
