Option Compare Text
Imports LvCurveFitLib

''' <summary>
''' Main window. It opens one of the sensors found at start-up as an iLoadSensor, or as a clsDQ4000
''' on the channel given, and runs its jobs through that class, clsCalDataSet and clsVerifyDataSet:
''' calibration points, fits, saving and loading the points, burning and reading the coefficients,
''' verification, live monitoring and the identity and parameter burns. The controls are built
''' here in code; errors come to the user the way the called code reports them.
''' </summary>
Public Class frmCustomeriLoadCal
    Inherits Form

    ''' <summary>
    ''' Bounds every row loop in this form (rows 0 to 20) and sets both grids to this many rows, so
    ''' rows beyond the last index are never read or written.
    ''' </summary>
    Private Const MAX_POINTS As UInt16 = 21
    ''' <summary>
    ''' The same value goes to every clsCalDataSet and clsVerifyDataSet constructor and to both INI
    ''' reads, so the save and load calls for a serial number all pass the same output type.
    ''' </summary>
    Private Const DIGITAL As clsGlobals.Enum_SENSOR_OUTPUT = clsGlobals.Enum_SENSOR_OUTPUT.Digital

    ''' <summary>
    ''' WithEvents moves the S0DataReceived handler to each sensor that cmdOpen_Click assigns here,
    ''' so only the current sensor feeds the monitor.
    ''' </summary>
    Friend WithEvents _sensor As iLoadSensor
    ''' <summary>
    ''' The last computed calibration; burning, FAZ and the verification's W(software) use it.
    ''' </summary>
    Friend _calSet As clsCalDataSet
    Friend _verifySet As clsVerifyDataSet
    ''' <summary>
    ''' The event handler writes _packet and _gotPacket, and the timer tick reads them. StartMonitor
    ''' clears _gotPacket, so each run shows averages until its first packet arrives.
    ''' </summary>
    Private _packet As iLoadSensor.DATA_PACKET
    Private _gotPacket As Boolean
    ''' <summary>
    ''' Chosen by StartMonitor; tmrMonitor_Tick uses it to pick between the load-only line and the
    ''' counts display.
    ''' </summary>
    Private _monitorQuery As iLoadSensor.ENUM_QUERY_TYPE

    Friend cmbSensor As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 260}
    Friend txtChannel As New TextBox With {.Text = "1", .Width = 40}
    Friend lblSensor As New Label With {.AutoSize = True}
    Friend tabs As New TabControl With {.Dock = DockStyle.Fill, .Enabled = False}
    ''' <summary>
    ''' NewGrid is Shared, so it can run here in a field initializer, before the constructor body.
    ''' </summary>
    Friend WithEvents calCtl As calibrateUserControl = NewGrid(calibrateUserControl.Enum_MODE.calibrateDigital)
    Friend WithEvents verCtl As calibrateUserControl = NewGrid(calibrateUserControl.Enum_MODE.verifyDigital)
    Friend rdoCubic As New RadioButton With {.Text = "Cubic", .Checked = True, .AutoSize = True}
    Friend rdoQuadratic As New RadioButton With {.Text = "Quadratic", .AutoSize = True}
    Friend rdoComp As New RadioButton With {.Text = "Compression", .Checked = True, .AutoSize = True}
    Friend rdoTension As New RadioButton With {.Text = "Tension", .AutoSize = True}
    Friend rdoBoth As New RadioButton With {.Text = "Both", .AutoSize = True}
    Friend chkFlip As New CheckBox With {.Text = "Flip sign", .AutoSize = True}
    ''' <summary>
    ''' Kept as fields so that cmdCompute_Click can enable them. Btn is Shared for the same reason
    ''' as NewGrid.
    ''' </summary>
    Friend cmdBurn As Button = Btn("Burn coefficients", AddressOf cmdBurn_Click)
    Friend cmdFaz As Button = Btn("Burn FAZ of the calibration", AddressOf cmdBurnFaz_Click)
    ''' <summary>
    ''' A height above 0 makes this box read-only and multi-line, 300 high and 330 wide. Compute and
    ''' the coefficient reads write their results here.
    ''' </summary>
    Friend txtCal As TextBox = Box(300, "", 330)
    Friend lblMaxErr As New Label With {.AutoSize = True}
    Friend txtMonitor As TextBox = Box(200, "", 700)
    ''' <summary>
    ''' A Windows Forms timer, so Tick runs on the UI thread. At 250 ms it refreshes the monitor
    ''' about four times a second.
    ''' </summary>
    Friend WithEvents tmrMonitor As New System.Windows.Forms.Timer With {.Interval = 250}
    ''' <summary>
    ''' Assigned in the constructor from the boxes that Param returns.
    ''' </summary>
    Friend txtSerial, txtSku, txtCapacity, txtK0, txtCps, txtCss, txtCla, txtN0, txtN1, txtN2, txtCta, txtTare As TextBox
    Friend lblParam As New Label With {.AutoSize = True}

    Public Sub New()
        Text = "CydeLin"
        ClientSize = New Size(1140, 640)
        Dim top As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 58}
        top.Controls.AddRange(New Control() {Lbl("Sensor"), cmbSensor, Lbl("DQ4000 channel"), txtChannel, Btn("Open", AddressOf cmdOpen_Click)})
        ' Breaks the flow after the Open button, so lblSensor starts on a line of its own.
        top.SetFlowBreak(top.Controls(top.Controls.Count - 1), True)
        top.Controls.Add(lblSensor)
        For Each dev As clsLsDevice In gLsDevices_
            ' The entry is the port name, a space and the device type. cmdOpen_Click splits at the
            ' first space to find the device again.
            cmbSensor.Items.Add(dev.PortName & " " & dev.ComPortType.ToString)
        Next
        ' Count is converted to Boolean, so any nonzero count selects the first sensor. An empty
        ' list leaves nothing selected.
        If cmbSensor.Items.Count Then cmbSensor.SelectedIndex = 0

        Dim side As FlowLayoutPanel = Page("Calibrate", calCtl)
        Row(side, rdoCubic, rdoQuadratic)
        Row(side, rdoComp, rdoTension, rdoBoth)
        side.Controls.AddRange(New Control() {chkFlip, Btn("Compute", AddressOf cmdCompute_Click), Btn("Save points", AddressOf cmdSavePoints_Click),
                                Btn("Load points", AddressOf cmdLoadPoints_Click), cmdBurn,
                                Btn("Read coefficients", AddressOf cmdReadCoefficients_Click), txtCal})
        ' Burn, FAZ and the verify grid stay off until a Compute succeeds, because each one needs
        ' _calSet.
        cmdBurn.Enabled = False
        cmdFaz.Enabled = False
        verCtl.Enabled = False
        verCtl.Width = 890
        side = Page("Verify", verCtl)
        side.Controls.AddRange(New Control() {Btn("Save verification", AddressOf cmdSaveVerify_Click),
                                Btn("Load verification", AddressOf cmdLoadVerify_Click), lblMaxErr})

        side = Page("Monitor", Nothing)
        Row(side, Btn("Load", Sub() StartMonitor(iLoadSensor.ENUM_QUERY_TYPE.load)),
            Btn("Counts", Sub() StartMonitor(iLoadSensor.ENUM_QUERY_TYPE.loadFromCounts)),
            Btn("High-speed counts", Sub() StartMonitor(iLoadSensor.ENUM_QUERY_TYPE.highspeedCounts)),
            Btn("Stop", Sub() StopMonitor()), Btn("Tare", AddressOf cmdMonitorTare_Click))
        txtMonitor.Font = New Font(FontFamily.GenericMonospace, 14)
        side.Controls.Add(txtMonitor)

        side = Page("Parameters", Nothing)
        ' Param returns one box per field, and (0) takes the only one.
        txtSerial = Param(side, "Serial no", 1, "Burn", AddressOf cmdBurnSerial_Click)(0)
        txtSku = Param(side, "SKU", 1, "Burn", AddressOf cmdBurnSku_Click)(0)
        txtCapacity = Param(side, "Capacity", 1, "Burn", AddressOf cmdBurnCapacity_Click)(0)
        txtK0 = Param(side, "K0", 1, "Burn", AddressOf cmdBurnK0_Click)(0)
        txtCps = Param(side, "CPS", 1, "Burn", AddressOf cmdBurnCps_Click)(0)
        txtCss = Param(side, "CSS", 1, "Burn", AddressOf cmdBurnCss_Click)(0)
        txtCla = Param(side, "CLA", 1, "Burn", AddressOf cmdBurnCla_Click)(0)
        Dim n() As TextBox = Param(side, "n0, n1, n2, cta", 4, "Burn", AddressOf cmdBurnN0N1_Click)
        ' The four boxes come back in order n0, n1, n2, cta.
        txtN0 = n(0) : txtN1 = n(1) : txtN2 = n(2) : txtCta = n(3)
        txtTare = Param(side, "Tare counts", 1, "Force", AddressOf cmdForceTare_Click)(0)
        Row(side, cmdFaz)
        side.Controls.Add(lblParam)

        ' Docking runs from the last-added control to the first, so the menu docks topmost, the
        ' top panel docks below it and the tabs fill the rest.
        Controls.Add(tabs)
        Controls.Add(top)
        Dim menu As New MenuStrip
        Dim fcm = CType(menu.Items.Add("FCM"), ToolStripMenuItem)
        ' Each click makes a new modeless instance of the form.
        fcm.DropDownItems.Add("2-point and mV/V calibration", Nothing, Sub() Call New frmFcmCalibrate().Show())
        fcm.DropDownItems.Add("Cubic calibration", Nothing, Sub() Call New frmFcmCubicCal().Show())
        fcm.DropDownItems.Add("HS-1K calibration", Nothing, Sub() Call New frmFcmHS1KCal().Show())
        Controls.Add(menu)
    End Sub

#Region "Layout helpers"
    Private Shared Function NewGrid(mode As calibrateUserControl.Enum_MODE) As calibrateUserControl
        ' The control reads mode and UseInstron once, when MaxCalibrationPoints builds the rows.
        Dim g As New calibrateUserControl With {.mode = mode, .Dock = DockStyle.Left, .Width = 760}
        g.DbConnectionString = clsGlobals.ConnectionString
        g.UseInstron = _gUseInstron
        g.MaxCalibrationPoints = MAX_POINTS
        Return g
    End Function
    ''' <summary>
    ''' Adds a tab holding grid (if any) on the left and returns the flow panel beside it.
    ''' </summary>
    Private Function Page(title As String, grid As Control) As FlowLayoutPanel
        ' The fill panel is added before the grid. The Left-docked grid is therefore docked first,
        ' and the panel takes the space beside it.
        Dim p As New TabPage(title)
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
        p.Controls.Add(flow)
        If grid IsNot Nothing Then p.Controls.Add(grid)
        tabs.TabPages.Add(p)
        Return flow
    End Function
    Private Sub Row(parent As Control, ParamArray items() As Control)
        ' A horizontal strip that does not wrap, inside the top-down page panel.
        Dim p As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        p.Controls.AddRange(items)
        parent.Controls.Add(p)
    End Sub
    Private Function Param(parent As Control, caption As String, boxes As Integer, buttonText As String, handler As Action) As TextBox()
        Dim t(boxes - 1) As TextBox
        Dim items As New List(Of Control) From {Lbl(caption)}
        ' A fixed minimum label width lines the boxes up across rows.
        items(0).MinimumSize = New Size(100, 0)
        For i As Integer = 0 To boxes - 1
            t(i) = Box(0, "0")
            items.Add(t(i))
        Next
        ' Turns the parameterless handler into a click handler. Btn still routes it through Run.
        items.Add(Btn(buttonText, Sub(s, e) handler()))
        Row(parent, items.ToArray)
        Return t
    End Function
    Private Shared Function Btn(text As String, handler As EventHandler) As Button
        Dim b As New Button With {.Text = text, .AutoSize = True}
        ' Every button built here runs through Run, so an exception thrown by a handler becomes a
        ' message box.
        AddHandler b.Click, Sub(s, e) Run(Sub() handler(s, e))
        Return b
    End Function
    ''' <summary>
    ''' Runs a job of a click; an error that it throws is shown with the message it carries.
    ''' </summary>
    Private Shared Sub Run(job As Action)
        ' The grid Read_Click handlers also call Run directly, because their events do not come
        ' from Btn.
        Try
            job()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    Private Shared Function Lbl(text As String) As Label
        Return New Label With {.Text = text, .AutoSize = True, .Anchor = AnchorStyles.Left}
    End Function
    ''' <summary>
    ''' A text box; a height above 0 makes it a read-only multi-line box.
    ''' </summary>
    Private Shared Function Box(height As Integer, text As String, Optional width As Integer = 110) As TextBox
        ' With height 0 the box stays a single-line editable field, which is what Param uses.
        Dim t As New TextBox With {.Text = text, .Width = width}
        If height > 0 Then
            t.Multiline = True
            t.ReadOnly = True
            t.ScrollBars = ScrollBars.Vertical
            t.Height = height
        End If
        Return t
    End Function
    ''' <summary>
    ''' True when every box holds a number (with number False, any text); else the first that
    ''' doesn't is flashed.
    ''' </summary>
    Private Shared Function Entered(number As Boolean, ParamArray boxes() As TextBox) As Boolean
        For Each b As TextBox In boxes
            ' Blank or all-space text fails even when number is False. The check stops at the
            ' first failing box, so only that box flashes. For example, with "1" then "abc", only
            ' the second box flashes.
            If b.Text.Trim = "" OrElse (number AndAlso Not IsNumeric(b.Text)) Then
                FlashControl(b)
                Return False
            End If
        Next
        Return True
    End Function
#End Region

#Region "Sensor"
    Friend Sub cmdOpen_Click(sender As Object, e As EventArgs)
        ' Only the part before the first space, the port name, is used for the lookup.
        Dim dev As clsLsDevice = gLsDevices_.Find(cmbSensor.Text.Split(" "c)(0))
        ' An unknown device leaves the current sensor in place.
        If dev Is Nothing Then FlashControl(cmbSensor) : Exit Sub
        ' Stops polling the old sensor before it is replaced.
        If _sensor IsNot Nothing Then StopMonitor()
        If dev.ComPortType = clsLsDevice.Enum_LsDevice.DQ4000 Then
            ' Val yields 0 for non-numeric channel text. A negative value makes CUShort throw,
            ' which Run shows. If either constructor throws, _sensor keeps the previous sensor and
            ' nothing below runs.
            _sensor = New clsDQ4000(dev.PortName, CInt(dev.BaudRate), CUShort(Val(txtChannel.Text)))
        Else
            _sensor = New iLoadSensor(dev.PortName, CInt(dev.BaudRate))
        End If
        ShowSensor()
        txtK0.Text = _sensor.CK0.ToString
        txtCps.Text = _sensor.CPS.ToString
        txtCss.Text = _sensor.CSS.ToString
        txtCla.Text = _sensor.CLA.ToString
        ' The tabs are enabled only after a sensor is open, so every handler on them can use
        ' _sensor.
        tabs.Enabled = True
    End Sub
    ''' <summary>
    ''' Refreshes the label and the identity boxes from the sensor's properties; each identity burn
    ''' calls it again.
    ''' </summary>
    Private Sub ShowSensor()
        With _sensor
            lblSensor.Text = String.Format("Serial no: {0}     SKU: {1}     Capacity: {2}     Firmware: {3}",
                                           .SerialNo, .SKU, .LoadCapacity, .FirmwareVersion)
            txtSerial.Text = .SerialNo
            txtSku.Text = .SKU
            txtCapacity.Text = .LoadCapacity.ToString
        End With
    End Sub
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Ends the timer and the query before the form closes.
        If _sensor IsNot Nothing Then StopMonitor()
        MyBase.OnFormClosing(e)
    End Sub
#End Region

#Region "Calibration"
    ''' <summary>
    ''' shiftKeyDown is not used.
    ''' </summary>
    Private Sub calCtl_Read_Click(index As UInt16, shiftKeyDown As Boolean) Handles calCtl.Read_Click
        Run(Sub() ReadCalibrationPoint(index))
    End Sub
    Friend Sub ReadCalibrationPoint(index As UInt16)
        ' The counts come in order CC, CX, CR, TC, as ShowCounts reads them.
        ShowCounts(calCtl, index, _sensor.GetCalibrationCounts())
    End Sub
    Private Sub ShowCounts(grid As calibrateUserControl, index As UInt16, counts() As Double)
        ' CC, CX and CR are rounded to whole counts (12345.6 shows as "12346"), and TC keeps two
        ' decimals.
        grid.CC(index) = counts(0).ToString("0")
        grid.CX(index) = counts(1).ToString("0")
        grid.CR(index) = counts(2).ToString("0")
        grid.TC(index) = counts(3).ToString("0.00")
    End Sub
    ''' <summary>A saved point's load, CC, CX, CR and TC into a row; Nothing empties it.</summary>
    Private Sub ShowSavedPoint(grid As calibrateUserControl, index As UInt16, values() As Double)
        ' Values fill the row in order load, CC, CX, CR, TC. The grid's default indexer is the
        ' load cell.
        Dim text() As String = If(values Is Nothing, {"", "", "", "", ""}, values.Select(Function(v) v.ToString).ToArray)
        grid(index) = text(0)
        grid.CC(index) = text(1)
        grid.CX(index) = text(2)
        grid.CR(index) = text(3)
        grid.TC(index) = text(4)
    End Sub
    ''' <summary>
    ''' The rows of the calibration grid that hold both a load and counts.
    ''' </summary>
    Private Function GridCalSet() As clsCalDataSet
        Dim cs As New clsCalDataSet(_sensor.SerialNo, DIGITAL)
        For i As UInt16 = 0 To MAX_POINTS - 1
            ' A row counts only when it has both a load and a CC value. Blank CX, CR or TC cells
            ' become 0 through Val. Rows keep their grid order, so rows 0, 1 and 3 filled give
            ' three points.
            If calCtl(i) <> "" AndAlso calCtl.CC(i) <> "" Then
                cs.AddPoint(Val(calCtl(i)), Val(calCtl.CC(i)), Val(calCtl.CX(i)), Val(calCtl.CR(i)), Val(calCtl.TC(i)))
            End If
        Next
        Return cs
    End Function
    Friend Sub cmdCompute_Click(sender As Object, e As EventArgs)
        ' _calSet is replaced even when the fit fails, and the buttons below are then disabled.
        _calSet = GridCalSet()
        Dim computed As Boolean = _calSet.ComputeStatistics(_sensor.LoadCapacity)
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("Points: " & _calSet.PointCount)
        Dim names() As String = {"Linear", "Quadratic", "Cubic"}
        Dim fits() As LvPolyFit = {_calSet.LinearFit, _calSet.QuadraticFit, _calSet.CubicFit}
        ' fits(o) has order o+1, so the inner loop prints o+2 coefficients: 2, 3 and 4. For
        ' example, 1234.5678 shows as 1.2345678E3.
        For o As Integer = 0 To 2
            If fits(o) IsNot Nothing Then
                sb.Append(names(o) & ":")
                For i As UShort = 0 To o + 1
                    sb.Append(" " & fits(o).Coeff(i).ToString("0.0000000E0"))
                Next
                sb.AppendLine()
            End If
        Next
        ' Without Stats, only the coefficients are shown.
        If _calSet.Stats IsNot Nothing Then
            With _calSet.Stats
                sb.AppendLine("% of capacity    order 1 / 2 / 3")
                sb.AppendLine(String.Format("Non-linearity    {0:0.0000} / {1:0.0000} / {2:0.0000}", .o1nl, .o2nl, .o3nl))
                sb.AppendLine(String.Format("NL + hysteresis  {0:0.0000} / {1:0.0000} / {2:0.0000}", .o1nlhsError, .o2nlhsError, .o3nlhsError))
                sb.AppendLine(String.Format("Zero return      {0:0.0000} / {1:0.0000} / {2:0.0000}", .o1zrc, .o2zrc, .o3zrc))
                sb.AppendLine(String.Format("Max hysteresis   {0:0.0000} / {1:0.0000} / {2:0.0000}", .o1maxHyst, .o2maxHyst, .o3maxHyst))
            End With
        End If
        txtCal.Text = sb.ToString
        cmdBurn.Enabled = computed
        cmdFaz.Enabled = computed
        verCtl.Enabled = computed
    End Sub
    Friend Sub cmdSavePoints_Click(sender As Object, e As EventArgs)
        ' Saves the grid as it stands now, not _calSet, so no Compute is needed first.
        GridCalSet().WriteCalDataSetToIniFile()
    End Sub
    Friend Sub cmdLoadPoints_Click(sender As Object, e As EventArgs)
        Dim cs As clsCalDataSet = clsCalDataSet.ReadCalDataSetFromIniFile(_sensor.SerialNo, DIGITAL)
        If cs Is Nothing Then
            MsgBox("No saved points for " & _sensor.SerialNo)
            Exit Sub
        End If
        For i As UInt16 = 0 To MAX_POINTS - 1
            ' Rows past the loaded count are emptied, so no row from an earlier set remains.
            ShowSavedPoint(calCtl, i, If(i < cs.PointCount, {cs(i), cs.CC(i), cs.CX(i), cs.CR(i), cs.TC(i)}, Nothing))
        Next
    End Sub
    Friend Sub cmdBurn_Click(sender As Object, e As EventArgs)
        ' Uses the last computed set, not the grid as it is now, so edits made after Compute are
        ' not burnt. When Cubic is not checked, the order passed is quadratic.
        _sensor.BurnHardwareCoefficients(_calSet, rdoCubic.Checked, rdoComp.Checked, rdoTension.Checked, rdoBoth.Checked, chkFlip.Checked)
        ' Shows what the sensor reports after the burn.
        txtCal.Text = _sensor.ReadBurntCoefficients()
    End Sub
    Friend Sub cmdReadCoefficients_Click(sender As Object, e As EventArgs)
        txtCal.Text = _sensor.ReadBurntCoefficients()
    End Sub
#End Region

#Region "Verification"
    ''' <summary>
    ''' Row 0 tares the sensor first. Every row then takes counts, the sensor's load as W(hardware)
    ''' and the computed calibration's load from the counts as W(software).
    ''' </summary>
    Private Sub verCtl_Read_Click(index As UInt16, shiftKeyDown As Boolean) Handles verCtl.Read_Click
        Run(Sub() ReadVerificationPoint(index))
    End Sub
    Friend Sub ReadVerificationPoint(index As UInt16)
        If index = 0 Then _sensor.StartQuery(iLoadSensor.ENUM_QUERY_TYPE.hardwareTare)
        Dim counts() As Double = _sensor.GetCalibrationCounts()
        ShowCounts(verCtl, index, counts)
        verCtl.WH(index) = _sensor.ReadO0W1().ToString("0.0000")
        ' The Calibrate tab's choice at the time of the read decides the fit. Changing it later
        ' does not redo earlier rows.
        Dim fit As LvCurveFit.Enum_FIT_TYPE = If(rdoCubic.Checked, LvCurveFit.Enum_FIT_TYPE.Cubic, LvCurveFit.Enum_FIT_TYPE.Quadratic)
        ' Only CC (counts(0)) feeds the software load.
        verCtl.WS(index) = _calSet.ComputeLoadFromCounts(counts(0), fit).ToString("0.0000")
        ShowVerification()
    End Sub
    ''' <summary>
    ''' Builds the verification set from the rows that hold W(hardware), shows both errors of each
    ''' row in percent of capacity and the set's largest error.
    ''' </summary>
    Private Sub ShowVerification()
        ' Built again on every call, so a row is never added twice.
        _verifySet = New clsVerifyDataSet(_sensor.SerialNo, DIGITAL) With {.SensorCapacity = _sensor.LoadCapacity}
        For i As UInt16 = 0 To MAX_POINTS - 1
            ' Only rows with W(hardware) are included, so rows emptied by a load are skipped.
            If verCtl.WH(i) <> "" Then
                _verifySet.AddPoint(Val(verCtl(i)), Val(verCtl.CC(i)), Val(verCtl.CX(i)), Val(verCtl.CR(i)), Val(verCtl.TC(i)),
                                    Val(verCtl.WH(i)), Val(verCtl.WS(i)))
                ' For example, load 100, W 100.5 and capacity 1000 give 100 × 0.5 / 1000 = 0.050
                ' %.
                verCtl.ErrorH(i) = (100 * (Val(verCtl.WH(i)) - Val(verCtl(i))) / _verifySet.SensorCapacity).ToString("0.000")
                verCtl.ErrorS(i) = (100 * (Val(verCtl.WS(i)) - Val(verCtl(i))) / _verifySet.SensorCapacity).ToString("0.000")
            End If
        Next
        _verifySet.ComputeStatistics()
        lblMaxErr.Text = "Max error: " & _verifySet.MaxErrPercent.ToString("0.000") & " % of capacity"
    End Sub
    Friend Sub cmdSaveVerify_Click(sender As Object, e As EventArgs)
        ' Rebuilds the set first, so the file matches the grid, hand edits included.
        ShowVerification()
        _verifySet.WriteVerifyDataSetToIniFile()
    End Sub
    Friend Sub cmdLoadVerify_Click(sender As Object, e As EventArgs)
        Dim vs As clsVerifyDataSet = clsVerifyDataSet.ReadVerifyDataSetFromIniFile(_sensor.SerialNo, DIGITAL)
        If vs Is Nothing Then
            MsgBox("No saved verification for " & _sensor.SerialNo)
            Exit Sub
        End If
        For i As UInt16 = 0 To MAX_POINTS - 1
            Dim has As Boolean = i < vs.PointCount
            ShowSavedPoint(verCtl, i, If(has, {vs(i), vs.CC(i), vs.CX(i), vs.CR(i), vs.TC(i)}, Nothing))
            verCtl.WH(i) = If(has, vs.O0W1(i).ToString, "")
            verCtl.WS(i) = If(has, vs.WS(i).ToString, "")
            ' Cleared here, and ShowVerification refills them only for rows that hold W(hardware).
            verCtl.ErrorH(i) = ""
            verCtl.ErrorS(i) = ""
        Next
        ShowVerification()
    End Sub
#End Region

#Region "Monitor"
    Friend Sub StartMonitor(q As iLoadSensor.ENUM_QUERY_TYPE)
        ' Stops any running query first, so only one query and the timer run. Peak and low restart
        ' with each run.
        StopMonitor()
        _gotPacket = False
        _monitorQuery = q
        _sensor.ResetPeakAndLow()
        _sensor.StartQuery(q)
        tmrMonitor.Start()
    End Sub
    Friend Sub StopMonitor()
        tmrMonitor.Stop()
        _sensor.StopQuery()
    End Sub
    Friend Sub cmdMonitorTare_Click(sender As Object, e As EventArgs)
        ' The tare ends monitoring and does not restart it; the display keeps its last text.
        StopMonitor()
        _sensor.StartQuery(iLoadSensor.ENUM_QUERY_TYPE.hardwareTare)
    End Sub
    Private Sub _sensor_S0DataReceived(ByRef packet As iLoadSensor.DATA_PACKET) Handles _sensor.S0DataReceived
        ' Each packet replaces the last one, so the tick shows only the newest packet. Packets
        ' that arrive between ticks are never displayed.
        _packet = packet
        _gotPacket = True
    End Sub
    ''' <summary>
    ''' Shows the last packet; firmwares that send none show the averages the query feeds, the
    ''' load scaled as ReadO0W1 scales it. The load poll reads the load alone.
    ''' </summary>
    Friend Sub tmrMonitor_Tick(sender As Object, e As EventArgs) Handles tmrMonitor.Tick
        If _monitorQuery = iLoadSensor.ENUM_QUERY_TYPE.load Then
            ' The average is divided by 1000. For example, 12345 shows as 12.3450.
            txtMonitor.Text = String.Format("Load    {0:0.0000}", _sensor.w0Avg.Average / 1000)
            Return
        End If
        Dim p As iLoadSensor.DATA_PACKET = _packet
        If Not _gotPacket Then
            ' s0Avg indices 0 to 3 hold CC, CX, CR and TC. The noise fields are left as p holds
            ' them.
            p.cc = _sensor.s0Avg(0).Average
            p.cx = _sensor.s0Avg(1).Average
            p.cr = _sensor.s0Avg(2).Average
            p.tc = _sensor.s0Avg(3).Average
            p.wh = _sensor.w0Avg.Average / 1000
        End If
        ' {10} is the line break, which gives three lines: counts, load and noise.
        txtMonitor.Text = String.Format("Counts  CC {0:0}  CX {1:0}  CR {2:0}  TC {3:0.00}{10}Load    {4:0.0000}{10}Noise   CC {5:0}  CX {6:0}  CR {7:0}  TC {8:0.00}  Load {9:0.0000}",
                                        p.cc, p.cx, p.cr, p.tc, p.wh, p.ccNoise, p.cxNoise, p.crNoise, p.tcNoise, p.whNoise, vbCrLf)
    End Sub
#End Region

#Region "Identity and parameters"
    Friend Sub cmdBurnSerial_Click()
        ' Any non-blank text passes the check, and the trimmed text is burnt.
        If Not Entered(False, txtSerial) Then Exit Sub
        _sensor.BurnSerialNo(txtSerial.Text.Trim)
        ShowSensor()
    End Sub
    Friend Sub cmdBurnSku_Click()
        If Not Entered(False, txtSku) Then Exit Sub
        _sensor.BurnSKU(txtSku.Text.Trim)
        ShowSensor()
    End Sub
    Friend Sub cmdBurnCapacity_Click()
        If Not Entered(True, txtCapacity) Then Exit Sub
        ' CUShort limits capacity to 0 to 65535. For example, "70000" throws an overflow, which
        ' Run shows.
        _sensor.BurnLoadCapacity(CUShort(Val(txtCapacity.Text)))
        ShowSensor()
    End Sub
    Friend Sub cmdBurnK0_Click()
        If Not Entered(True, txtK0) Then Exit Sub
        ' K0 is passed as trimmed text, and the value the sensor returns is shown.
        lblParam.Text = "SK0 read back: " & _sensor.BurnK0(txtK0.Text.Trim)
    End Sub
    Friend Sub cmdBurnCps_Click()
        If Not Entered(True, txtCps) Then Exit Sub
        ' The same 0 to 65535 limit as capacity applies to CPS, CSS and CLA.
        _sensor.BurnCPS(CUShort(Val(txtCps.Text)))
    End Sub
    Friend Sub cmdBurnCss_Click()
        If Not Entered(True, txtCss) Then Exit Sub
        _sensor.BurnCSS(CUShort(Val(txtCss.Text)))
    End Sub
    Friend Sub cmdBurnCla_Click()
        If Not Entered(True, txtCla) Then Exit Sub
        _sensor.BurnCLA(CUShort(Val(txtCla.Text)))
    End Sub
    Friend Sub cmdForceTare_Click()
        If Not Entered(True, txtTare) Then Exit Sub
        ' CLng rounds to the nearest whole count, with halves going to even.
        _sensor.ForceTareCounts(CLng(Val(txtTare.Text)))
    End Sub
    Friend Sub cmdBurnN0N1_Click()
        If Not Entered(True, txtN0, txtN1, txtN2, txtCta) Then Exit Sub
        ' All four values are passed as Doubles, with no range check.
        _sensor.BurnN0N1(Val(txtN0.Text), Val(txtN1.Text), Val(txtN2.Text), Val(txtCta.Text))
    End Sub
    Friend Sub cmdBurnFaz_Click()
        ' Comes from the last computed calibration; this button is enabled only after a successful
        ' Compute. CLng rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
        Dim faz As Long = CLng(_calSet.ComputeFAZ())
        _sensor.BurnFAZ(faz)
        lblParam.Text = "FAZ burnt: " & faz
    End Sub
#End Region

End Class
