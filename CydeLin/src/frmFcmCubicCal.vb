' Calibrates a load sensor chosen by serial port and writes the calibration to the device in one
' of three ways: a direct mV/V value, a two-point zero/full-load pair, or a cubic fit over up to
' ten rows of load and ADC counts from the grid. Choosing a port binds _sensor and subscribes to
' its data event, so almost every other handler depends on a port having been selected first.
' Start and Stop switch load streaming: each packet stores its load in _load, and a timer copies
' that value to the screen. The load direction picked in a dialog decides which switch flags the
' cubic burn receives.
Option Compare Text
Imports LvCurveFitLib
Public Class frmFcmCubicCal
    Dim _sensor As clsLsFcmHs1KCalibrate
    Dim _page(10) As Panel              '0 for A, 1 for B...
    Dim _ndecimal As UShort = 2
    ''' <summary>
    ''' The format is built once from _ndecimal when the form is created: with 2 it is "0.00".
    ''' Changing _ndecimal later does not change it.
    ''' </summary>
    Dim _sDisplayFormat As String = "0." & New String("0"c, _ndecimal)
    Dim _isOperating As Boolean
    ''' <summary>
    ''' Written by Sensor_DataReceived and read by TimerDisplay_Tick, so the screen refreshes at the
    ''' timer rate, not the packet rate.
    ''' </summary>
    Dim _load As Double = 0.0
    Dim _loadDirection As clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION = clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOnly


    Private Sub frmFcmCubicCal_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The static flag means the port is selected only on the first activation, not each time
        ' the form regains focus.
        Static beenActivated As Boolean = False
        If beenActivated = True Then Exit Sub
        beenActivated = True
        Hourglass.Show()
        ' Paints the form before the port selection below starts the device reads.
        Me.Refresh()
        ' Setting the index raises cmbPort_SelectedIndexChanged, which binds _sensor and fills the
        ' device fields.
        cmbPort.SelectedIndex = 0
        Hourglass.Release(False)

    End Sub

    Private Sub frmFcmCubicCal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Hourglass.Show()
        Dim sensor As clsLsDevice
        For Each sensor In gLsDevices_
            ' CType throws InvalidCastException for any device in the list that is not a
            ' clsLsFcmHs1KCalibrate.
            cmbPort.Items.Add(CType(sensor, clsLsFcmHs1KCalibrate).PortName)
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
            .Items.Add("PSI")
            .Items.Add("KSI")
            .Items.Add("Pa")
            .Items.Add("KPa")
            .Items.Add("MPa")
        End With

        cmbGain.SelectedIndex = 0
        ShowLoadDirection()
        Dim i As Integer
        With dgv
            .Rows.Clear()
            ' Ten numbered rows, each with a Read button. Only the leading rows with a load
            ' entered count toward the cubic fit.
            For i = 0 To 9
                .Rows.Add()
                .Rows(i).Cells(0).Value = i + 1
                .Rows(i).Cells("colRead").Value = "Read"
            Next
        End With
        Hourglass.Release(False)

    End Sub

    Private Sub cmbPort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPort.SelectedIndexChanged
        Dim portName As String = cmbPort.Text
        ' Detaches the old sensor before switching, so only the newly selected device writes
        ' _load.
        If _sensor IsNot Nothing Then RemoveHandler _sensor.WData_Received, AddressOf Sensor_DataReceived
        _sensor = gLsDevices_.Find(portName)
        AddHandler _sensor.WData_Received, AddressOf Sensor_DataReceived
        lblDevType.Text = _sensor.SubModel
        txtId.Text = _sensor.SerialNo
        txtCapacity.Text = _sensor.LoadCapacity.ToString("0.00")
        lblFirmwareVersion.Text = _sensor.ReadFirmwareVersion
        cmbUnits.Text = _sensor.calibratedUnits
        txtFirmware.Text = _sensor.ReadFirmwareSettings
        ' The gain choice is shown only when the firmware settings text contains "DI-1000".
        pnlGain.Visible = txtFirmware.Text.Contains("DI-1000")


    End Sub

    Private Sub cmdBurnmvolt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBurnmvolt.Click
        Hourglass.Show()
        txtFirmware.Clear()
        txtFirmware.Refresh()
        _sensor.BurnSs1(txtId.Text.Trim)
        ' Val reads leading numeric text and gives 0 otherwise, e.g. "1.5mV" gives 1.5 and "abc"
        ' gives 0. Zero is treated as no entry, and the box flashes.
        Dim mv As Double = Val(txtmvolt.Text.Trim)
        If mv = 0.0 Then
            FlashControl(txtmvolt)
            Exit Sub
        End If
        ' Units and capacity are written before the mV/V calibration. The settings are then read
        ' back so the text box shows what the device now holds.
        _sensor.BurnUnitsAndCapacity(cmbUnits.Text, Val(txtCapacity.Text))
        _sensor.CalibrateAndBurn(mv)
        txtFirmware.Text = _sensor.ReadFirmwareSettings()
        txtmVoltcal.Text = mv.ToString("0.0000")
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        Hourglass.Release(False)

    End Sub

    Private Sub txtmvolt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtmvolt.TextChanged
        ' Burning is possible only while the box holds a nonzero number.
        cmdBurnmvolt.Enabled = Not (Val(txtmvolt.Text.Trim) = 0.0)

    End Sub

    Private Sub txtLoad0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLoad0.TextChanged, txtLoad1.TextChanged
    End Sub
    Private Sub cmdRead0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead0.Click
        ' Both Read buttons take the same current count, so the operator must apply no load before
        ' Read 0 and full load before Read 1.
        txtCounts0.Text = _sensor.ReadO0S1().ToString("0")
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

    End Sub

    Private Sub cmdRead1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead1.Click
        txtCounts1.Text = _sensor.ReadO0S1().ToString("0")
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)

    End Sub

    Private Sub cmdBurn2pcal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBurn2pcal.Click
        Hourglass.Show()
        txtFirmware.Clear()
        txtFirmware.Refresh()
        Dim loadArray(1) As Double                   '0 for No load, 1 for full load
        Dim countArray(1) As Long
        Dim mvoltPerV As Double
        loadArray(0) = Val(txtLoad0.Text)
        loadArray(1) = Val(txtLoad1.Text)
        ' Val gives a Double that VB rounds into the Long, e.g. "1234.6" gives 1235.
        countArray(0) = Val(txtCounts0.Text)
        countArray(1) = Val(txtCounts1.Text)

        _sensor.BurnSs1(txtId.Text.Trim)
        _sensor.BurnUnitsAndCapacity(cmbUnits.Text, Val(txtCapacity.Text))
        ' Gain comes from the combo text through Val. After the call, txtmVoltcal shows whatever
        ' mvoltPerV holds, to four decimals.
        _sensor.CalibrateAndBurn(loadArray, Val(cmbGain.Text), countArray, mvoltPerV, _loadDirection, False)
        txtFirmware.Text = _sensor.ReadFirmwareSettings
        txtmVoltcal.Text = mvoltPerV.ToString("0.0000")
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        Hourglass.Release(False)

    End Sub

    Private Sub cmdTare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTare.Click
        Hourglass.Show()
        ' Asks the device to tare in hardware. _load and the display change only through later
        ' packets.
        _sensor.StartQuery(clsLsFcmHs1KCalibrate.ENUM_QUERY_TYPE.hardwareTare)
        Hourglass.Release(False)
    End Sub




    ''' <summary>
    ''' Starts load streaming and leaves only Stop enabled, so a second query cannot be started over
    ''' a running one.
    ''' </summary>
    Protected Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Hourglass.Show()
        _sensor.StartQuery(clsLsFcmHs1KCalibrate.ENUM_QUERY_TYPE.load)
        _isOperating = True
        cmdStart.Enabled = False
        cmdStop.Enabled = True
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
    Private Sub frmFcmCubicCal_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Detaches the handler so the closed form no longer receives packets from the device.
        If _sensor IsNot Nothing Then RemoveHandler _sensor.WData_Received, AddressOf Sensor_DataReceived
    End Sub
    ''' <summary>
    ''' Only stores the packet's w value. TimerDisplay_Tick moves it to the screen.
    ''' </summary>
    Private Sub Sensor_DataReceived(ByVal sensorId As UShort, ByVal dataPacket As clsLsFcmHs1KCalibrate.STRUCT_DATA_PACKET)
        _load = dataPacket.w
    End Sub

    Private Sub TimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        txtVerify.Text = _load.ToString(_sDisplayFormat)
    End Sub

    Private Sub cmdDirection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDirection.Click
        Dim frm As New frmSelectDirection(_loadDirection)
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            _loadDirection = frm.LoadDirection
            ShowLoadDirection()
        End If
    End Sub
    ''' <summary>
    ''' Case Else covers TensionOnly and any other value.
    ''' </summary>
    Private Sub ShowLoadDirection()
        Select Case _loadDirection
            Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOnly
                lblDirection.Text = "Compression Only"
            Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.TensionOfUniversal
                lblDirection.Text = "Tension (of Universal)"
            Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOfUniversal
                lblDirection.Text = "Compression (of Universal)"
            Case Else
                lblDirection.Text = "Tension Only"
        End Select
    End Sub


    ''' <summary>
    ''' Keeps the four unit labels beside the load inputs matching the chosen unit.
    ''' </summary>
    Private Sub cmbUnits_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUnits.TextChanged
        lblUnits0.Text = cmbUnits.Text
        lblUnits1.Text = cmbUnits.Text
        lblUnits2.Text = cmbUnits.Text
        lblUnits3.Text = cmbUnits.Text
    End Sub
    Private Sub dgv_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.CellContentClick
        ' Header cells give negative indexes and are ignored.
        If e.RowIndex < 0 Then Exit Sub
        If e.ColumnIndex < 0 Then Exit Sub
        ' A reading needs the row's load entered first, so counts are never stored in a row the
        ' cubic burn would skip.
        If (dgv.Rows(e.RowIndex).Cells("colLoad").Value & "").ToString.Trim.Length = 0 Then
            ShowWarningMessage("Enter applied load")
            Exit Sub
        End If
        If dgv.Columns(e.ColumnIndex).Name.Contains("colRead") = True Then
            dgv.Rows(e.RowIndex).Cells("colCounts").Value = _sensor.ReadO0S1().ToString("0")
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        End If

    End Sub

    ''' <summary>
    ''' Units and capacity are written even when there turn out to be too few points to fit.
    ''' </summary>
    Private Sub cmdBurnCubic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBurnCubic.Click
        _sensor.BurnUnitsAndCapacity(cmbUnits.Text, Val(txtCapacity.Text))
        Dim i As Integer
        Dim numberOfPoints As UInteger
        Dim adcList As New List(Of Double)
        Dim loadList As New List(Of Double)
        numberOfPoints = 0
        With dgv
            For i = 0 To .Rows.Count - 1
                ' Rows are collected until the first empty load, so rows after a gap are ignored.
                ' Loads in rows 1–5 and 7 give 5 points.
                If (.Rows(i).Cells("colLoad").Value & "").ToString.Trim.Length = 0 Then Exit For
                numberOfPoints += 1
                ' Cell values are converted to Double by VB's implicit conversion. A row with a
                ' load but no reading holds no count value.
                adcList.Add(.Rows(i).Cells("colCounts").Value)
                loadList.Add(.Rows(i).Cells("colLoad").Value)
            Next
        End With

        Dim forceOriginSwitch As Boolean
        Dim forceTensionSwitch As Boolean
        Dim forceComprSwitch As Boolean

        ' A cubic has four coefficients, so at least four points are required.
        If numberOfPoints >= 4 Then
            Dim cubicObj As New LvCubicFitMathNet(adcList, loadList, 1.0)
            cubicObj.Fit() 'Now select correct switch point settings depending on direction.
            Hourglass.Show()
            Select Case _loadDirection
                Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOfUniversal
                    'only one curve
                Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOnly
                    'This fixes the compr-only bug 
                    _sensor.BurnFAZ(dgv.Rows(0).Cells("colCounts").Value)

            End Select
            ' The direction comes from the first two readings. Counts of 1000 then 5000 rise, so
            ' the curve is taken as compression.
            Dim iscompressionCurve As Boolean = adcList(1) > adcList(0) 'ascending if compression
            Select Case _loadDirection
                ' Single-direction modes force the origin switch. Universal modes force either the
                ' compression or the tension switch, depending on which way the curve rises.
                Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.TensionOnly, clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOnly
                    forceOriginSwitch = True
                Case clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.TensionOfUniversal, clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION.CompressionOfUniversal
                    If iscompressionCurve Then
                        forceComprSwitch = True
                    Else
                        forceTensionSwitch = True
                    End If
            End Select
            ' The firmware text is refreshed only when BurnCubic returns True.
            If _sensor.BurnCubic(cubicObj, forceComprSwitch, forceTensionSwitch, forceOriginSwitch) Then
                txtFirmware.Text = _sensor.ReadFirmwareSettings
            End If
            Hourglass.Release(False)
        Else
            ShowInfoMessage("Need at least 4 points.")
            Exit Sub
        End If


    End Sub
End Class
