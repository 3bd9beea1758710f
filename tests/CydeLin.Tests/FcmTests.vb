Imports System.Collections.ObjectModel
Imports System.Reflection
Imports LvCurveFitLib
Imports Direction = CydeLin.clsLsFcmHs1KCalibrate.Enum_LOAD_DIRECTION

''' <summary>FCM devices (clsLsFcmHs1KCalibrate) on the simulated DI-100, DI-1000 and DI-1000HS-1K, whose cell gives 2 mV/V at a load of 100.</summary>
Public Class FcmTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test points the shared
    ''' LvIniFile.FileName at its own temporary file, with the [FcmOptions] OperateReadingsToAverage
    ''' option set to 1, before any device is opened.
    ''' </summary>
    Public Sub New()
        LvIniFile.FileName = Path.GetTempFileName()
        File.WriteAllText(LvIniFile.FileName, "[FcmOptions]" & vbLf & "OperateReadingsToAverage=1" & vbLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes the temporary INI file once the test has finished with it.
        File.Delete(LvIniFile.FileName)
    End Sub

    Private Shared Function Open(device As SimulatedDevice) As clsLsFcmHs1KCalibrate
        ' Every test opens its simulated device at 9600 baud, as an FCM device, with an empty last
        ' argument.
        Return New clsLsFcmHs1KCalibrate(device.PortName, 9600, clsLsDevice.Enum_LsDevice.FCM, "")
    End Function

    ''' <summary>The parameters that the device lists in its settings, after the model line.</summary>
    Private Shared Function Stored(sensor As clsLsFcmHs1KCalibrate) As Dictionary(Of String, String)
        ' Splits the settings text on CRLF, drops empty lines and skips the first (model) line.
        ' Each remaining line is keyed by its text before the first space, case-insensitively, and
        ' its value is the rest. For example, "mVolt 2.000000" gives the key mVolt and the value
        ' 2.000000. A line without a space yields itself as both key and value. A repeated key
        ' makes ToDictionary throw.
        Return sensor.ReadFirmwareSettings().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Skip(1).
            ToDictionary(Function(l) l.Split(" "c)(0), Function(l) l.Substring(l.IndexOf(" "c) + 1), StringComparer.OrdinalIgnoreCase)
    End Function

    <Fact>
    Public Sub TwoPointCalibrationGivesTheCellsMvPerVoltFromCountsReadOnEachModel()
        For Each model In {"DI-100", "DI-1000"}
            Using device As New SimulatedDevice(model)
                Dim sensor = Open(device)
                Dim counts(1) As Long
                ' Zero-load counts come first, then counts at a load of 50, so counts lines up
                ' with the loads {0, 50} given to CalibrateAndBurn.
                counts(0) = CLng(sensor.ReadO0S1())
                device.Load = 50
                counts(1) = CLng(sensor.ReadO0S1())
                Dim mv As Double
                ' The DI-1000's is only computed.
                Assert.Equal(model = "DI-100", sensor.CalibrateAndBurn({0, 50}, 64, counts, mv, Direction.CompressionOnly, model = "DI-1000"))
                ' Both models must yield the cell's 2 mV/V, whether or not the result was burnt.
                Assert.Equal(2, mv, 4)
                If model = "DI-100" Then
                    Dim p = Stored(sensor)
                    ' A one-way burn writes the same six-decimal value to both mV slots, with ncal
                    ' 1 and CAL m.
                    Assert.Equal({mv.ToString("f6"), mv.ToString("f6"), "1", "m"}, {p("mVolt"), p("mVolt2"), p("ncal"), p("CAL")})
                End If
            End Using
        Next
    End Sub

    <Fact>
    Public Sub UniversalCalibrationBurnsTheSlotOfItsCountsDirectionAndTheZero()
        Using device As New SimulatedDevice("DI-1000")
            Dim sensor = Open(device)
            Dim mv As Double
            ' A tension burn writes only mVolt2, so mVolt still holds the device's 2.000000. It
            ' also sets ncal 2 and burns the zero count 700000 as FAZ.
            sensor.CalibrateAndBurn({0, -60}, 64, {700000, 100000}, mv, Direction.TensionOfUniversal, False)
            Dim p = Stored(sensor)
            Assert.Equal({"2.000000", mv.ToString("f6"), "2", "700000"}, {p("mVolt"), p("mVolt2"), p("ncal"), p("FAZ")})
            ' The compression burn fills mVolt, and its own zero count 600000 replaces the FAZ
            ' written by the tension burn.
            sensor.CalibrateAndBurn({0, 60}, 64, {600000, 900000}, mv, Direction.CompressionOfUniversal, False)
            p = Stored(sensor)
            Assert.Equal({mv.ToString("f6"), "600000"}, {p("mVolt"), p("FAZ")})
        End Using
    End Sub

    <Fact>
    Public Sub CubicBurnSendsTheSetsOfTheChosenDirections()
        ' The points lie exactly on y = 2x³ − x + 5 (for example x = 4 gives 128 − 4 + 5 = 129),
        ' so Coeff(3..0) are 2, 0, −1 and 5.
        Dim fit As New LvCubicFitMathNet({0.0, 1, 2, 3, 4}, {5.0, 6, 19, 56, 129}, 1.0)
        fit.Fit()
        Using device As New SimulatedDevice("DI-1000HS-1K")
            Dim sensor = Open(device)
            ' With only the second flag set, the burn sends the TC set: ncal 2, CAL C and no CC
            ' keys.
            Assert.True(sensor.BurnCubic(fit, False, True, False))
            Dim p = Stored(sensor)
            Assert.Equal({"2", "C"}, {p("ncal"), p("CAL")})
            Assert.False(p.ContainsKey("CCA"))
            Dim i = 3
            For Each c In "ABCD"
                ' TCA holds the highest power and TCD the constant, so the index runs down from 3
                ' while the letters run up.
                Assert.Equal(fit.Coeff(CUShort(i)), Double.Parse(p("TC" & c)), 5)
                i -= 1
            Next
            sensor.BurnCubic(fit, False, False, True)
            p = Stored(sensor)
            ' With only the third flag set, the CC set is sent with the same coefficients, so CCA
            ' equals the TCA already stored, and ncal becomes 1.
            Assert.Equal({"1", p("TCA")}, {p("ncal"), p("CCA")})
        End Using
    End Sub

    <Fact>
    Public Sub FazUnitsAndCapacityBurnsReportWhetherTheyWereWritten()
        Dim sensor As clsLsFcmHs1KCalibrate, other As clsLsFcmCalibrate
        Using device As New SimulatedDevice("DI-1000")
            sensor = Open(device)
            ' A plain clsLsFcmCalibrate on the same port shows that both classes report their FAZ
            ' burns.
            other = New clsLsFcmCalibrate(device.PortName, 9600, clsLsDevice.Enum_LsDevice.FCM, "")
            Assert.True(other.BurnFAZ(1234))
            Assert.True(sensor.BurnFAZ(4321))
            sensor.BurnUnitsAndCapacity("KG", 50)
            Dim p = Stored(sensor)
            ' The capacity is stored with two decimals, so 50 reads back as "50.00".
            Assert.Equal({"4321", "KG", "50.00"}, {p("FAZ"), p("UNITS"), p("LC")})
            Assert.Equal(50, sensor.LoadCapacity)
        End Using
        ' With the device gone, the port doesn't open and the burn says so.
        Assert.ThrowsAny(Of Exception)(Sub() sensor.BurnUnitsAndCapacity("N", 20))
        Assert.ThrowsAny(Of Exception)(Sub() other.BurnUnitsAndCapacity("N", 20))
        ' The failed burn leaves the capacity the object reports at the last value that was
        ' written.
        Assert.Equal(50, sensor.LoadCapacity)
    End Sub

    <Fact>
    Public Sub LiveLoadIsStreamedAndEachStartTimesItsOwnPackets()
        Using device As New SimulatedDevice("DI-1000")
            Dim sensor = Open(device)
            Dim packets As New List(Of clsLsFcmHs1KCalibrate.STRUCT_DATA_PACKET)
            ' The handler collects every packet that the query raises while it runs.
            AddHandler sensor.WData_Received, Sub(id, packet) packets.Add(packet)
            device.Load = 25
            sensor.StartQuery(clsLsFcmHs1KCalibrate.ENUM_QUERY_TYPE.load)
            Threading.Thread.Sleep(2000)
            sensor.StopQuery()
            ' After two seconds of streaming at a load of 25, the newest packet's w must match to
            ' two decimals.
            Assert.Equal(25, packets.Last.w, 2)
            packets.Clear()
            sensor.StartQuery(clsLsFcmHs1KCalibrate.ENUM_QUERY_TYPE.load)
            Threading.Thread.Sleep(500)
            ' The time is taken while the second query still runs. A packet stamped later than
            ' this, or a first packet that still carried an earlier run's stamp, would fail the
            ' check below.
            Dim seen = Date.Now
            sensor.StopQuery()
            Assert.True(packets.First.timeStamp <= seen, "packet of " & packets.First.timeStamp.ToString("HH:mm:ss.fff") & ", seen at " & seen.ToString("HH:mm:ss.fff"))
        End Using
    End Sub

    <Fact>
    Public Sub FirmwareVersionIsTheTextAfterVersion()
        Using device As New SimulatedDevice("DI-100")
            Assert.Equal("1.20", Open(device).ReadFirmwareVersion())
        End Using
    End Sub

    Private Class PortScan
        Inherits clsLsDevices
    End Class

    <Fact>
    Public Sub StayHealthyRegistersTheNamedPortsAsFcmDevices()
        ' InternalCommandLine is non-public, so reflection is the only way the test can give the
        ' application the command-line arguments that the scan reads.
        Dim commandLine = GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.Instance Or BindingFlags.NonPublic)
        Using hs1k As New SimulatedDevice("DI-1000HS-1K"), other As New SimulatedDevice("DI-100")
            Try
                ModuleLvMain._gStayHealthyMode = True
                ' Only the HS-1K port is named after /StayHealthy, although the DI-100 simulator
                ' is also running.
                commandLine.SetValue(Global.CydeLin.My.MyProject.Application, New ReadOnlyCollection(Of String)({"/StayHealthy", "/" & hs1k.PortName}))
                Dim scan As New PortScan
                ' Only the named port is registered, so the count is one.
                Assert.Equal(1, scan.Count)
                Dim sensor = Assert.IsType(Of clsLsFcmHs1KCalibrate)(scan.Find(hs1k.PortName))
                Assert.Equal({"DI-1000HS-1K", "DI1000HS1K-0001"}, {sensor.SubModel, sensor.SerialNo})
            Finally
                ' The global flag and the command line are both reset even when an assertion
                ' fails, so later tests scan normally.
                ModuleLvMain._gStayHealthyMode = False
                commandLine.SetValue(Global.CydeLin.My.MyProject.Application, New ReadOnlyCollection(Of String)({}))
            End Try
        End Using
    End Sub
End Class
