''' <summary>
''' The main window's jobs, through its own handlers, on simulated sensors (stubs/DeviceSimulator)
''' whose received lines are kept, so the commands that a job sends can be checked.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>The list that the splash builds.</summary>
    Private Class PortScan
        Inherits clsLsDevices
    End Class

    ''' <summary>
    ''' Every simulator started by Window is kept here so that Dispose can close them all after the
    ''' test.
    ''' </summary>
    Private ReadOnly _devices As New List(Of SimulatedDevice)

    Public Sub New()
        LvIniFile.FileName = Path.GetTempFileName()
        ' Each test runs with its own INI file, which sets ReadTimeOut to 3000 under
        ' [UsbDirectOptions].
        File.WriteAllText(LvIniFile.FileName, "[UsbDirectOptions]" & vbLf & "ReadTimeOut=3000" & vbLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _devices.ForEach(Sub(d) d.Dispose())
        File.Delete(LvIniFile.FileName)
    End Sub

    ''' <summary>Starts the devices, scans the ports as the splash does and makes the window.</summary>
    Private Function Window(ParamArray models As String()) As frmCustomeriLoadCal
        ' Simulators start in the order of models, so _devices(i) is the device for models(i).
        _devices.AddRange(models.Select(Function(m) New SimulatedDevice(m)))
        ' The scan result is set globally before the window is constructed.
        gLsDevices_ = New PortScan
        Return New frmCustomeriLoadCal
    End Function

    ''' <summary>Picks the device's entry and opens it.</summary>
    Private Shared Sub Open(w As frmCustomeriLoadCal, d As SimulatedDevice, Optional channel As String = "1")
        ' Picks the first combo entry that begins with the port name followed by a space. The
        ' space keeps a port such as COM1 from matching COM10. If no entry matches, First throws.
        w.cmbSensor.SelectedIndex = w.cmbSensor.Items.IndexOf(w.cmbSensor.Items.Cast(Of String).First(Function(s) s.StartsWith(d.PortName & " ")))
        w.txtChannel.Text = channel
        ' The click handler is called directly, with no sender and no event arguments.
        w.cmdOpen_Click(Nothing, Nothing)
    End Sub

    ''' <summary>Runs job, answering each message box that it shows; returns how many there were.</summary>
    Private Shared Function Answering(answer As Windows.Forms.DialogResult, job As Action) As Integer
        Dim shown As Integer
        ' A WinForms timer ticks on the UI thread even while a modal dialog runs its own message
        ' loop, so it can answer dialogs that the job opens on that thread.
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The open modal forms are copied to a list first, because setting
                               ' DialogResult closes a form and changes OpenForms.
                               For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal).ToList()
                                   ' The count rises for every modal form found at a tick.
                                   shown += 1
                                   f.DialogResult = answer
                               Next
                           End Sub
        t.Start()
        job()
        t.Stop()
        Return shown
    End Function

    ''' <summary>Reads rows at the device's loads; the grid's loads are twice those, as in another unit.</summary>
    Private Shared Sub ReadPoints(w As frmCustomeriLoadCal, d As SimulatedDevice, ParamArray loads As Double())
        ' Needs at least one load. With none, CUShort(-1) throws an OverflowException.
        For i As UShort = 0 To CUShort(loads.Length - 1)
            d.Load = loads(i)
            ' Grid loads are twice the device load, so a computed fit maps counts to double the
            ' load. A later reading at a device load of 25 should give 50.
            w.calCtl(i) = (2 * loads(i)).ToString
            w.ReadCalibrationPoint(i)
        Next
    End Sub

    ''' <summary>The names of as many lines as expected has, with a bar before the last.</summary>
    Private Shared Function Sent(lines As String(), expected As String) As String
        ' Takes one line for each word of expected except the bar, keeps each line's first word,
        ' and puts "|" before the last name. For example, "CN0 CN1 CQA CQB CQC | SQA" has 7 words,
        ' so it takes 6 lines and gives back "CN0 CN1 CQA CQB CQC | SQA" when the device received
        ' those commands.
        Dim n = lines.Take(expected.Split(" "c).Length - 1).Select(Function(l) l.Split(" "c)(0)).ToList
        n.Insert(n.Count - 1, "|")
        Return String.Join(" ", n)
    End Function

    <Fact>
    Public Sub OpenShowsTheSensorOfTheEntryPicked()
        Dim w = Window("iLoad-v9C", "DQ4000")
        Open(w, _devices(0))
        ' The label shows the serial number, SKU, capacity and firmware of the simulated
        ' iLoad-v9C.
        Assert.Equal("Serial no: iLoad-0001     SKU: SKU-100     Capacity: 100     Firmware: Firmware v9C", w.lblSensor.Text)
        Assert.True(w.tabs.Enabled)
        ' The mark is taken before the second open, so Lines(m) holds only what that open sent.
        Dim m = _devices(1).Mark
        Open(w, _devices(1), "3")
        Assert.IsType(Of clsDQ4000)(w._sensor)
        Assert.Equal("DQ4000-0001", w.txtSerial.Text)
        ' Opening on channel 3 sends the channel as S3.
        Assert.Contains("S3", _devices(1).Lines(m))
    End Sub

    <Fact>
    Public Sub BurntCalibrationChangesTheLoadEachFirmwareReports()
        ' Each firmware family that the burn tells apart, with the commands that it is sent.
        Dim expected As New Dictionary(Of String, String) From {
            {"iLoad-production", "CN0 CN1 CQA CQB CQC | SQA"},
            {"iLoad-v7H", "CN0 CN1 CF CQA CQB CQC CQD | SQA"},
            {"iLoad-v8D", "CN0 CN1 CCA CCB CCC CCD CF FTA SAVE | CQA"},
            {"iLoad-v9C", "CN0 CN1 CN2 CCA CCB CCC CCD CF FTA | CCA"},
            {"iLoad-v9P", "C00 L00 C01 L01 C02 L02 C03 L03 CNP | SS1"},
            {"iLoad-CSD1", "CN0 CN1 CCA CCB CCC CCD SAVE | CCA"},
            {"DQ4000", "CN0 CN1 CCA CCB CCC CCD FIT | S"}}
        ' Devices are created in key order, so IndexOf(d) gives back the model through
        ' Keys.ElementAt.
        Dim w = Window(expected.Keys.ToArray)
        For Each d In _devices
            Open(w, d)
            ReadPoints(w, d, 0, 15, 35, 50)
            w.cmdCompute_Click(Nothing, Nothing)
            Assert.StartsWith("Points: 4", w.txtCal.Text)
            ' The simulator gives 1000000 + 10000·load counts, and the grid holds twice the load,
            ' so load = 2·(counts − 1000000)/10000 = −200 + 2E-4·counts.
            Assert.Contains("Linear: -2.0000000E2 2.0000000E-4", w.txtCal.Text)
            Dim m = d.Mark
            ' The burn shows exactly one dialog, which is answered No.
            Assert.Equal(1, Answering(Windows.Forms.DialogResult.No, Sub() w.cmdBurn_Click(Nothing, Nothing)))
            Dim burnt = d.Lines(m)
            Dim model = expected.Keys.ElementAt(_devices.IndexOf(d))
            ' The burn ends where the read-back's first command comes.
            Assert.Equal(expected(model), Sent(burnt, expected(model)))
            ' After the burn, the calibration text starts with the firmware version that the
            ' read-back reports.
            Assert.StartsWith(w._sensor.FirmwareVersion, w.txtCal.Text)
            d.Load = 25
            ' A device load of 25 now reads 50, because the burnt fit doubles the load.
            Assert.Equal(50, w._sensor.ReadO0W1(), 3)
        Next
        ' Only the iLoad-v9C (index 3) is checked for FTA 2350.
        Assert.Contains("FTA 2350", _devices(3).Lines)
        ' The iLoad-v9P receives its points as C/L pairs, and the last grid load of 100 arrives as
        ' L03 100.
        Assert.Contains("L03 100", _devices(4).Lines)
    End Sub

    <Fact>
    Public Sub BurnChoicesQuadraticTensionBothFlipAndK0()
        Dim w = Window("iLoad-v9E", "DQ4000", "iLoad-v7H")
        Dim burnt As New List(Of String())
        For Each d In _devices
            Open(w, d)
            ReadPoints(w, d, 0, 15, 35, 50)
            w.cmdCompute_Click(Nothing, Nothing)
            ' Device 0 (v9E) gets a quadratic tension fit. Device 1 (DQ4000) gets a cubic for both
            ' directions with flip. Device 2 (v7H) gets a quadratic, and it alone has its dialog
            ' answered Yes.
            w.rdoQuadratic.Checked = d Is _devices(0) OrElse d Is _devices(2)
            w.rdoCubic.Checked = Not w.rdoQuadratic.Checked
            w.rdoTension.Checked = d Is _devices(0)
            w.rdoBoth.Checked = d Is _devices(1)
            w.chkFlip.Checked = d Is _devices(1)
            Dim m = d.Mark
            Answering(If(d Is _devices(2), Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.No), Sub() w.cmdBurn_Click(Nothing, Nothing))
            burnt.Add(d.Lines(m))
        Next
        Assert.Equal("CN0 CN1 CN2 TQA TQB TQC QF FTA | CQA", Sent(burnt(0), "CN0 CN1 CN2 TQA TQB TQC QF FTA | CQA"))
        Assert.Equal("CN0 CN1 CCA CCB CCC CCD TCA TCB TCC TCD FIT | S", Sent(burnt(1), "CN0 CN1 CCA CCB CCC CCD TCA TCB TCC TCD FIT | S"))
        ' With flip, the DQ4000's sent values carry the opposite signs of the linear fit's −200
        ' and 2E-4.
        Assert.Contains("CCC -2.0000000E-4", burnt(1))
        Assert.Contains("TCD 2.0000000E2", burnt(1))
        Assert.Contains("FIT C", burnt(1))
        Assert.Equal("CN0 CN1 QF CQA CQB CQC CQD CK0 | SQA", Sent(burnt(2), "CN0 CN1 QF CQA CQB CQC CQD CK0 | SQA"))
        Assert.Equal({"CQB 2.0000000E-4", "CQC -2.0000000E2", "CQD 1e-30", "CK0 2.5000000E-1"}, burnt(2).Skip(4).Take(4))
        ' The quadratic burnt into v7H doubles its load too.
        _devices(2).Load = 20
        Assert.Equal(40, w._sensor.ReadO0W1(), 3)
    End Sub

    <Fact>
    Public Sub ReadCoefficientsListsWhatTheFirmwareHolds()
        Dim w = Window("iLoad-v9P", "DQ4000", "iLoad-v9C")
        Open(w, _devices(0))
        w.cmdReadCoefficients_Click(Nothing, Nothing)
        Dim listing = w.txtCal.Lines
        ' The v9P listing opens with its firmware line, then an Other section that starts with CLC
        ' 100.
        Assert.Equal({"Firmware v9P", "<----- Other  ----->", "CLC 100"}, listing.Take(3))
        Assert.Equal({"C00 1000000", "L00 0", "C01 2000000", "L01 100"}, listing.SkipWhile(Function(l) Not l.StartsWith("C00")).Take(4))
        Assert.Contains("SS1 iLoad-0001", listing)
        Open(w, _devices(1), "4")
        w.cmdReadCoefficients_Click(Nothing, Nothing)
        listing = w.txtCal.Lines
        ' For the DQ4000 on channel 4, the channel section comes first, and the quadratic section
        ' is empty before the cubic section.
        Assert.Equal({"<----- Channel  ----->", "S 4", "<----- Quadratic Compression  ----->", "<----- Cubic Compression  ----->", "CCA 0"}, listing.Skip(1).Take(5))
        Assert.Contains("FIT C", listing)
        ' The DQ4000 listing has no SN2 or SP0 lines.
        Assert.DoesNotContain(listing, Function(l) l.StartsWith("SN2") OrElse l.StartsWith("SP0"))
        Open(w, _devices(2))
        w.cmdReadCoefficients_Click(Nothing, Nothing)
        listing = w.txtCal.Lines
        ' The v9C's Other section begins with its capacity, SSS and SPS values.
        Assert.Equal({"SLC 100", "SSS 1", "SPS 10"}, listing.SkipWhile(Function(l) l <> "<----- Other  ----->").Skip(1).Take(3))
        Assert.Contains("SF C", listing)
    End Sub

    <Fact>
    Public Sub PointsAreSavedAndLoadedBackIntoTheGrid()
        Dim w = Window("iLoad-v9C")
        Open(w, _devices(0))
        ' Loads 0, 10 and 20 give grid loads 0, 20 and 40, and counts 1000000, 1100000 and
        ' 1200000.
        ReadPoints(w, _devices(0), 0, 10, 20)
        w.cmdSavePoints_Click(Nothing, Nothing)
        ' The edits change rows that were saved and fill row 3, which was not saved. Loading must
        ' undo all of them.
        w.calCtl(1) = "" : w.calCtl.CC(2) = "7" : w.calCtl(3) = "9" : w.calCtl.CC(3) = "9"
        w.cmdLoadPoints_Click(Nothing, Nothing)
        ' Row 3 comes back empty, because loading replaces the grid's rows with those in the file.
        Assert.Equal({"0", "20", "40", ""}, Enumerable.Range(0, 4).Select(Function(i) w.calCtl(CUShort(i))))
        Assert.Equal({"1000000", "1100000", "1200000", ""}, Enumerable.Range(0, 4).Select(Function(i) w.calCtl.CC(CUShort(i))))
        ' The temperature read with each point is saved and restored too.
        Assert.Equal("23.5", w.calCtl.TC(2))
    End Sub

    <Fact>
    Public Sub VerificationComparesTheSensorAndTheCalibrationAndIsKept()
        Dim w = Window("iLoad-v9C")
        Dim d = _devices(0)
        Open(w, d)
        ReadPoints(w, d, 0, 15, 35, 50)
        w.cmdCompute_Click(Nothing, Nothing)
        d.Load = 5
        w.ReadVerificationPoint(0)
        ' The reading at a load of 5 becomes the tare, so the sensor's value at that point is
        ' zero.
        Assert.Equal("0.0000", w.verCtl.WH(0))
        ' Not burnt: the sensor reads the device's load, the calibration twice that, with the tare at 5.
        d.Load = 30
        w.verCtl(1) = "50"
        w.ReadVerificationPoint(1)
        ' The sensor reads 30 − 5 = 25 and the calibration reads 60, against an applied 50. The
        ' errors are therefore 25 − 50 = −25 and 60 − 50 = 10.
        Assert.Equal({"25.0000", "60.0000", "-25.000", "10.000"}, {w.verCtl.WH(1), w.verCtl.WS(1), w.verCtl.ErrorH(1), w.verCtl.ErrorS(1)})
        ' The largest error, 25 against a capacity of 100, is 25 %.
        Assert.Equal("Max error: 25.000 % of capacity", w.lblMaxErr.Text)
        w.cmdSaveVerify_Click(Nothing, Nothing)
        ' Row 1 is cleared so that only loading the saved verification can restore it.
        w.verCtl.WH(1) = "" : w.verCtl(1) = ""
        w.cmdLoadVerify_Click(Nothing, Nothing)
        Assert.Equal({"50", "25", "-25.000"}, {w.verCtl(1), w.verCtl.WH(1), w.verCtl.ErrorH(1)})
        ' The kept verification set holds both points, and its maximum error survives the reload.
        Assert.Equal(2, w._verifySet.PointCount)
        Assert.Equal(25, w._verifySet.MaxErrPercent, 6)
    End Sub

    <Fact>
    Public Sub MonitorShowsStreamedCountsLoadAndNoise()
        Dim w = Window("iLoad-v9E", "iLoad-v9C")
        Dim d = _devices(0)
        Open(w, d)
        d.Load = 25
        ' The load is 25 for the first 1.5 s and 27 for the next, so the window sees both.
        w.StartMonitor(iLoadSensor.ENUM_QUERY_TYPE.loadFromCounts)
        Threading.Thread.Sleep(1500)
        d.Load = 27
        Threading.Thread.Sleep(1500)
        ' The tick is called directly to write the monitor text from what has been received.
        w.tmrMonitor_Tick(Nothing, Nothing)
        w.StopMonitor()
        ' v9E sends packets: averaged counts and load (thousandths made whole), noise the span seen.
        Dim text = w.txtMonitor.Lines
        ' At a load of 27 the counts are 1000000 + 10000·27 = 1270000.
        Assert.StartsWith("Counts  CC 1270000  CX 4000000  CR 1000000  TC 23.50", text(0))
        Assert.Equal("Load    27.0000", text(1))
        ' The counts span 1250000 to 1270000, which gives a CC noise of 20000, and the load noise
        ' is 27 − 25 = 2.
        Assert.StartsWith("Noise   CC 20000", text(2))
        Assert.EndsWith("Load 2.0000", text(2))
        ' High-speed counts: the device streams raw lines, the load in thousandths.
        d.Load = 12.5
        w.StartMonitor(iLoadSensor.ENUM_QUERY_TYPE.highspeedCounts)
        Threading.Thread.Sleep(1500)
        w.tmrMonitor_Tick(Nothing, Nothing)
        w.StopMonitor()
        ' A load of 12.5 gives 1125000 counts.
        Assert.StartsWith("Counts  CC 1125000", w.txtMonitor.Lines(0))
        Assert.Equal("Load    12.5000", w.txtMonitor.Lines(1))
        ' Load: the load poll's average alone; Tare zeroes it.
        Open(w, _devices(1))
        _devices(1).Load = 40
        ' Tare is taken at 40 with the load unchanged, so the monitored load is 0.
        w.cmdMonitorTare_Click(Nothing, Nothing)
        w.StartMonitor(iLoadSensor.ENUM_QUERY_TYPE.load)
        Threading.Thread.Sleep(1500)
        w.tmrMonitor_Tick(Nothing, Nothing)
        w.StopMonitor()
        Assert.Equal({"Load    0.0000"}, w.txtMonitor.Lines)
        ' After StopMonitor nothing more reaches the device, so its mark stays the same for the
        ' next 500 ms.
        Dim m = _devices(1).Mark
        Threading.Thread.Sleep(500)
        Assert.Equal(m, _devices(1).Mark)
    End Sub

    <Fact>
    Public Sub ParametersAreBurntAndReadBack()
        Dim w = Window("iLoad-v9C", "iLoad-v9E", "iLoad-v9P")
        Dim d = _devices(0)
        Open(w, d)
        ' A capacity that isn't a number flashes its box and isn't sent; Open reads the old one back.
        Dim flashes As Integer
        ' Counts every colour change of the capacity box, which is how its flash is seen.
        AddHandler w.txtCapacity.BackColorChanged, Sub() flashes += 1
        Dim m = d.Mark
        w.txtCapacity.Text = "abc" : w.cmdBurnCapacity_Click()
        ' The invalid capacity changes the box's colour four times, and the device's mark is
        ' unchanged, so nothing was sent.
        Assert.Equal({4, m}, {flashes, d.Mark})
        Open(w, d)
        ' Opening again reads back the old capacity of 100.
        Assert.Equal("100", w.txtCapacity.Text)
        w.txtSerial.Text = "iLoad-0042" : w.cmdBurnSerial_Click()
        w.txtSku.Text = "SKU-7" : w.cmdBurnSku_Click()
        w.txtCapacity.Text = "250" : w.cmdBurnCapacity_Click()
        ' The label shows the burnt serial number, SKU and capacity, so each burn updates the
        ' sensor's details.
        Assert.Equal("Serial no: iLoad-0042     SKU: SKU-7     Capacity: 250     Firmware: Firmware v9C", w.lblSensor.Text)
        w.txtK0.Text = "0.5" : w.cmdBurnK0_Click()
        Assert.Equal("SK0 read back: 0.5", w.lblParam.Text)
        ' The mark is taken after the earlier burns, so Lines(m) starts with the CPS burn.
        m = d.Mark
        w.txtCps.Text = "20" : w.cmdBurnCps_Click()
        w.txtCss.Text = "2" : w.cmdBurnCss_Click()
        w.txtCla.Text = "3" : w.cmdBurnCla_Click()
        w.txtN0.Text = "0.1" : w.txtN1.Text = "0.2" : w.txtN2.Text = "0.3" : w.txtCta.Text = "0.25"
        w.cmdBurnN0N1_Click()
        ' v9C keeps n0 and n1 in CN1 and CN2, read back as SN1 and SN2.
        w.cmdReadCoefficients_Click(Nothing, Nothing)
        ' The v9C holds n0 and n1 in CN1 and CN2, so its read-back coefficients n1 and n2 are 0.1
        ' and 0.2.
        Assert.Equal({0.1, 0.2}, {w._sensor.BurntCoeff.n1, w._sensor.BurntCoeff.n2})
        ' A single point is not enough to burn, verify or set FAZ, so all three stay disabled.
        ReadPoints(w, d, 0)
        w.cmdCompute_Click(Nothing, Nothing)
        Assert.False(w.cmdBurn.Enabled Or w.verCtl.Enabled Or w.cmdFaz.Enabled)
        ' Up and down: the rising half 0, 50, 100 is too short for the up-only cubic, whose
        ' non-linearity stays 0.
        ReadPoints(w, d, 0, 50, 100, 50, 0)
        w.cmdCompute_Click(Nothing, Nothing)
        ' The five points still give the same linear fit, −200 + 2E-4·counts.
        Assert.Equal({"Points: 5", "Linear: -2.0000000E2 2.0000000E-4"}, w.txtCal.Lines.Take(2))
        Assert.StartsWith("Cubic: ", w.txtCal.Lines(3))
        Assert.Equal("Non-linearity    0.0000 / 0.0000 / 0.0000", w.txtCal.Lines(5))
        Assert.True(w.cmdBurn.Enabled And w.verCtl.Enabled And w.cmdFaz.Enabled)
        w.cmdBurnFaz_Click()
        w.txtTare.Text = "123" : w.cmdForceTare_Click()
        ' On the v9C, n0 and n1 go to CN1 and CN2 after CN0 1, and txtCta 0.25 is sent as FTA 25.
        Assert.Equal({"CPS 20", "CSS 2", "CLA 3", "CN0 1 ", "CN1 1.0000000E-1", "CN2 2.0000000E-1", "FTA 25"}, d.Lines(m).Take(7))
        ' The forced tare sends nothing to the v9C, so the FAZ burn of the zero-load count,
        ' 1000000, is the last line.
        Assert.Equal("FAZ 1000000", d.Lines.Last)
        ' v9E writes n2 down to n0 and no temperature; only v9P takes forced tare counts.
        For Each other In _devices.Skip(1)
            Open(w, other)
            m = other.Mark
            w.cmdBurnN0N1_Click()
            w.cmdForceTare_Click()
            ' The v9E receives CN2 down to CN0 and FTA 0. The v9P receives CN0, CN1 and FTA 25,
            ' then the forced tare counts 123 as FT0.
            Assert.Equal(If(other Is _devices(1), {"CN2 3.0000000E-1", "CN1 2.0000000E-1", "CN0 1.0000000E-1", "FTA 0"},
                            {"CN0 1.0000000E-1", "CN1 2.0000000E-1", "FTA 25", "FT0 123"}), other.Lines(m))
        Next
    End Sub
End Class
