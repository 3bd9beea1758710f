Imports System.Diagnostics
Imports com.loadstar.universal

''' <summary>Detection, identification and readings of simulated devices (stubs/DeviceSimulator).</summary>
Public Class DeviceTests
    Implements IDisposable

    Public Sub New()
        LvIniFile.FileName = Path.GetTempFileName()
        ' The device code gets its read timeout from this ini section, so a port that stays silent
        ' ends its read instead of waiting without limit.
        File.WriteAllText(LvIniFile.FileName, "[UsbDirectOptions]" & vbLf & "ReadTimeOut=1500" & vbLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(LvIniFile.FileName)
    End Sub

    ''' <summary>The list that the splash builds: every port probed when it is made.</summary>
    Private Class PortScan
        Inherits clsLsDevices
    End Class

    <Fact>
    Public Sub ScanFindsILoadsAndDq4000ByTheirModelReplies()
        ' The process id makes the link name unique to this test run.
        Dim port = "/dev/ttyUSBsilent" & Process.GetCurrentProcess().Id
        ' silent is a pseudo-terminal made by socat. Its other end only runs sleep, so it takes
        ' writes and never replies.
        Using iLoad As New SimulatedDevice("iLoad-v9C"), csd As New SimulatedDevice("iLoad-CSD1"), old As New SimulatedDevice("iLoad-v7H"),
              dq As New SimulatedDevice("DQ4000"), silent = Process.Start("socat", $"PTY,link={port},raw,echo=0 EXEC:""sleep 60""")
            Try
                ' socat creates the link a moment after it starts, so the scan must wait until the
                ' port exists.
                While Not File.Exists(port)
                    Threading.Thread.Sleep(50)
                End While
                ' Making the list probes every port, including the silent one.
                Dim scan As New PortScan
                ' Three different iLoad firmware models are all detected as the same iLoad device
                ' type.
                Assert.Equal(clsLsDevice.Enum_LsDevice.iLoad, scan.Find(iLoad.PortName).ComPortType)
                Assert.Equal(clsLsDevice.Enum_LsDevice.iLoad, scan.Find(csd.PortName).ComPortType)
                Assert.Equal(clsLsDevice.Enum_LsDevice.iLoad, scan.Find(old.PortName).ComPortType)
                ' The DQ4000 gets its own device class, found at 9600 baud.
                Assert.IsType(Of clsLsDq4000)(scan.Find(dq.PortName))
                Assert.Equal(9600UI, scan.Find(dq.PortName).BaudRate)
                ' A port that never answers is left out of the list.
                Assert.Null(scan.Find(port))
            Finally
                ' SIGTERM, so that socat removes the port's link.
                Process.Start("kill", silent.Id.ToString()).WaitForExit()
                ' The test waits for socat to exit so that its link is gone before the next test.
                silent.WaitForExit()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub FirmwareIsToldApartByTheIdentificationReply()
        Dim expected As New Dictionary(Of String, iLoadSensor.ENUM_FIRMWARE_VERSION) From {
            {"iLoad-production", iLoadSensor.ENUM_FIRMWARE_VERSION.production}, {"iLoad-ProdU", iLoadSensor.ENUM_FIRMWARE_VERSION.productionUniversal},
            {"iLoad-v7H", iLoadSensor.ENUM_FIRMWARE_VERSION.v7H}, {"iLoad-v8D", iLoadSensor.ENUM_FIRMWARE_VERSION.v8D},
            {"iLoad-v9C", iLoadSensor.ENUM_FIRMWARE_VERSION.v9C}, {"iLoad-v9E", iLoadSensor.ENUM_FIRMWARE_VERSION.v9E},
            {"iLoad-CSD1", iLoadSensor.ENUM_FIRMWARE_VERSION.vCSD}, {"iLoad-v9APWL", iLoadSensor.ENUM_FIRMWARE_VERSION.v9APWL},
            {"iLoad-v9P", iLoadSensor.ENUM_FIRMWARE_VERSION.v9P}, {"DQ4000", iLoadSensor.ENUM_FIRMWARE_VERSION.DQ4000}}
        ' A fresh sensor is made for each simulated model, and firmware is told apart only by what
        ' the device replies.
        For Each model In expected.Keys
            Using device As New SimulatedDevice(model)
                Dim sensor As New iLoadSensor(device.PortName, 9600)
                Assert.Equal(expected(model), sensor.Firmware)
                ' The identification values are read from all but the DQ4000.
                Assert.Equal(If(model = "DQ4000", "", "iLoad-0001"), sensor.SerialNo)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub IdentificationValuesAndUnknownName()
        Using device As New SimulatedDevice("iLoad-v9C")
            Dim sensor As New iLoadSensor(device.PortName, 9600)
            Assert.Equal({"iLoad-0001", "SKU-100"}, {sensor.SerialNo, sensor.SKU})
            Assert.Equal(100, sensor.LoadCapacity)
            Assert.Equal({10US, 1US, 0US}, {sensor.CPS, sensor.CSS, sensor.CLA})
            ' BurnSerialNo is expected to return the serial number it was given.
            Assert.Equal("??", sensor.BurnSerialNo("??"))
            ' A second sensor made on the same port is expected to report "Unknown" as its serial
            ' number.
            Assert.Equal("Unknown", New iLoadSensor(device.PortName, 9600).SerialNo)
        End Using
    End Sub

    <Fact>
    Public Sub CountsAndLoadAreAveragedFromThePolls()
        Using iLoad As New SimulatedDevice("iLoad-v9C"), dq As New SimulatedDevice("DQ4000")
            iLoad.Load = 25
            dq.Load = -40
            Dim sensor As New iLoadSensor(iLoad.PortName, 9600)
            ' A load of 25 gives 1,000,000 + 25 × 10,000 = 1,250,000 counts, followed by the
            ' simulator's fixed excitation, reference and temperature.
            Assert.Equal({1250000.0, 4000000, 1000000, 23.5}, sensor.GetCalibrationCounts())
            Assert.Equal(25, sensor.ReadO0W1(), 6)
            sensor.StartQuery(iLoadSensor.ENUM_QUERY_TYPE.hardwareTare)
            ' The expected 0 matches the simulator's tare, which stores the current counts as FT0
            ' and subtracts their load from every later reading.
            Assert.Equal(0, sensor.ReadO0W1(), 6)

            Dim channel As New clsDQ4000(dq.PortName, 9600, 2)
            Assert.Equal("DQ4000-0001", channel.SerialNo)
            ' A load of −40 gives 1,000,000 − 400,000 = 600,000 counts.
            Assert.Equal({600000.0, 4000000, 1000000, 23.5}, channel.GetCalibrationCounts())
            Assert.Equal(-40, channel.ReadO0W1(), 6)
        End Using
    End Sub

    ''' <summary>
    ''' The container records its calls in order, so the test can check the sequence that RefSensor
    ''' produces.
    ''' </summary>
    Private Class RecordingContainer
        Inherits Di1000Container
        Public ReadOnly Calls As New List(Of String)
        Public Overrides Sub StopReading()
            Calls.Add("stop")
        End Sub
        Public Overrides Sub Tare(channel As Integer)
            Calls.Add("tare " & channel)
        End Sub
        Public Overrides Sub StartReading()
            Calls.Add("start")
        End Sub
    End Class

    <Fact>
    Public Sub ReferenceTareStopsReadingTaresAndResumes()
        Dim container As New RecordingContainer
        RefSensor.Instance().Container = container
        RefSensor.Instance().Tare()
        ' Taring must stop reading, tare channel 0 and then resume, in exactly that order.
        Assert.Equal({"stop", "tare 0", "start"}, container.Calls)
        RefSensor.Instance().ClearReference()
        RefSensor.Instance().Tare()
        ' After ClearReference, Tare makes no more calls, so the count stays at 3.
        Assert.Equal(3, container.Calls.Count)
    End Sub
End Class
