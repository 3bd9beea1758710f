Option Compare Text
Option Strict On
Option Explicit On
Option Infer On

Imports System.Management
Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Collections.Generic
Imports System.IO.Ports
Imports System.Text.RegularExpressions
Imports com.loadstar.utility


''' <summary>
''' A list of serial port devices
''' </summary>
''' <remarks></remarks>
Public Class clsLsDevices
    Implements ICollection(Of clsLsDevice)

    '-- memeber variables
    Private Shared instance_ As clsLsDevices
    Private _lsDevices As Generic.List(Of clsLsDevice) = New Generic.List(Of clsLsDevice)
    Private ReadOnly iLoadVidPid_ As String = My.Settings.iLoadVidPid ' iLoad VID_PID
    Private ReadOnly _ftdiVidPid As String = My.Settings.ftdiVidPid

    ''' <summary>
    ''' Fires when an LS device is deleted from the list of available devices
    ''' </summary>
    ''' <param name="comPort"></param>
    Public Event Deleted(ByVal comPort As String)

    ''' <summary>
    ''' Fires when an LS device is added to the list of available devices
    ''' </summary>
    ''' <param name="comPort"></param>
    Public Event Added(ByVal comPort As String)

    ''' <summary>
    ''' Fires each time a COM port is tested
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Event PortScanning(ByVal portName As String, ByVal baudrate As UInteger)

    Private Shared padlock As New Object

    ''' <summary>
    ''' Lazily creates the single shared list under padlock. The first call blocks every caller
    ''' until the constructor's full port scan finishes.
    ''' </summary>
    Public Shared Function Instance() As clsLsDevices

        SyncLock padlock
            If instance_ Is Nothing Then
                instance_ = New clsLsDevices
            End If
            Return instance_
        End SyncLock
    End Function

    ''' <summary>
    ''' Construction probes every serial port, so it takes several seconds per port. The ports
    ''' are probed in parallel.
    ''' </summary>
    Protected Sub New()
        '-- make sure that we have refreshed the serial device port list
        RefreshPortListUsingEnumeration()
    End Sub

    '-------------
    '-- ONLY CALL FROM WITHIN THIS CLASS - it comsumes system resources (ie. CPU and Disk Input/output)
    '--------------------
    Friend Sub RefreshPortList()
        '-- remove all com port devices
        Dim portName As String
        Dim pnpDeviceID As String
        Dim portNamePattern As New Regex("COM\d+")
        Dim portNameMatch As Match
        Dim comNum As String
        Dim baudrate As UInteger
        Dim comPortType As clsLsDevice.Enum_LsDevice = clsLsDevice.Enum_LsDevice.Unknown

        ' The list holds only what this scan finds; devices from earlier scans are dropped.
        _lsDevices.Clear()

        '-- GET THE UART U61 iLoad DEVICES
        '----------------------------------
        '-- query to return a list of UART U61 based devices (ie. iLoad)
        Dim query As ObjectQuery = New ObjectQuery("SELECT * FROM Win32_SerialPort")
        Dim mgntScope As ManagementScope = New ManagementScope
        Dim searcher As ManagementObjectSearcher = New ManagementObjectSearcher(mgntScope, query)
        Dim objReturnCollection As ManagementObjectCollection = searcher.Get
        Dim threads As Generic.List(Of Thread) = New Generic.List(Of Thread)

        '-- add any found warp speed devices to the device list
        For Each obj As ManagementObject In objReturnCollection
            ' Any exception for one WMI entry skips that entry only; the scan carries on with
            ' the rest.
            Try
                '-- skip if not an iLoad device
                pnpDeviceID = obj.Properties("PnpDeviceId").Value.ToString
                ' String.Contains is ordinal and case-sensitive despite Option Compare Text. A
                ' missing PnpDeviceId makes ToString throw, and the entry is skipped.
                If Not pnpDeviceID.Contains(iLoadVidPid_) Then Continue For
                portName = CStr(obj.Properties("DeviceId").Value)
                '-- add the device if the port name looks like a com port
                If portName Like "COM#*" Then
                    ' Reached only when DeviceId is COM followed by a digit. Like is
                    ' case-insensitive under Option Compare Text.
                    DetectMicroChipWidgetType(portName, baudrate, comPortType)

                    ' Unknown results match no Case and are not added. The iLoad entry is
                    ' always built at 9600, whatever the probe left in baudrate.
                    Select Case comPortType
                        Case clsLsDevice.Enum_LsDevice.iLoad
                            _lsDevices.Add(New clsLsUsbSensor(portName,
                                                            9600,
                                                            clsLsDevice.Enum_LsDevice.iLoad,
                                                            iLoadVidPid_))
                        Case clsLsDevice.Enum_LsDevice.DQ4000
                            _lsDevices.Add(New clsLsDq4000(portName,
                                                           9600,
                                                           clsLsDevice.Enum_LsDevice.DQ4000,
                                                           iLoadVidPid_))
                    End Select
                End If
            Catch ex As Exception

            End Try
        Next

        objReturnCollection.Dispose()
        searcher.Dispose()

        '---------
        ' rf system uses to ftdi chip for serial communication

        '-- get any other serial devices in the device managers "PnpEntity" list
        '------------------------------------
        query = New ObjectQuery("SELECT * FROM Win32_PNPEntity")
        mgntScope = New ManagementScope
        searcher = New ManagementObjectSearcher(mgntScope, query)
        objReturnCollection = searcher.Get

        '-- add any found warp speed devices to the device list
        For Each obj As ManagementObject In objReturnCollection
            ' A missing property or failed probe skips this entry only.
            Try

                '-- skip if not an ftdi chip
                pnpDeviceID = CStr(obj.Properties("pnpDeviceId").Value)
                '-- for now, exclude anything other than the ftdi vid/pid.
                If Not pnpDeviceID.Contains(_ftdiVidPid) Then
                    Continue For
                End If

                Dim caption As String = CStr(obj.Properties("caption").Value)
                '-- find the com port name within this string, and find the ftdi chip baud rate
                portNameMatch = portNamePattern.Match(caption)
                ' Takes the first COMn in the caption, e.g. "USB Serial Port (COM12)" gives
                ' "COM12".
                If portNameMatch.Success Then
                    '-- find the comx number associated with this device.
                    comNum = portNameMatch.Value
                    '-- Get the ftdi chip baud rate and determine the chip type. 
                    DetectFtdiWidgetType(comNum, baudrate, comPortType)

                    '-- add the devices to the list
                    Select Case comPortType
                        ' Unknown falls through the Select and is not added here.
                        Case clsLsDevice.Enum_LsDevice.FCM
                            _lsDevices.Add(New clsLsFcmHs1KCalibrate(comNum, baudrate, comPortType, pnpDeviceID))
                        Case clsLsDevice.Enum_LsDevice.DQ4000
                            _lsDevices.Add(New clsLsDq4000(comNum, baudrate, comPortType, pnpDeviceID))
                        Case clsLsDevice.Enum_LsDevice.iLoad
                            _lsDevices.Add(New clsLsUsbSensor(comNum, baudrate, comPortType, pnpDeviceID))
                    End Select
                End If


            Catch ex As Exception

            End Try
        Next
        objReturnCollection.Dispose()
        searcher.Dispose()
    End Sub

    '----------------------
    '-- this routine tries to create a port. we call it periodically, and sniff for any
    '-- messages from the firmware.
    Private Sub DetectMicroChipWidgetType(ByVal portName As String, ByRef baudRate As UInteger, ByRef comPortType As clsLsDevice.Enum_LsDevice)
        ' Opens the port, sends CR and expects an "A" prompt, then asks for MODEL. The port is
        ' always closed again before returning.
        Dim comPort As SerialPort
        ' Only 9600 is tried, so baudRate is always 9600 on return.
        Dim baudrateTestArr As UInteger() = New UInteger() {9600}
        Dim modelCheckStr As String

        '-- default to unknown
        comPortType = clsLsDevice.Enum_LsDevice.Unknown

        '-- search the specified baudrates for the ftdi chip.
        '-- We are searching for either "CSD" (from iLoadLTCms.exe) or an endpoint device.
        For ibaud As Integer = 0 To baudrateTestArr.Length - 1
            '-- try to open the port and read the init string
            baudRate = baudrateTestArr(ibaud)

            '-- raise the port "scanned" event
            RaiseEvent PortScanning(portName, baudRate)

            ' A fresh SerialPort is used for each rate.
            comPort = New SerialPort
            With comPort
                .BaudRate = CInt(baudRate)
                .Parity = Parity.None
                .StopBits = StopBits.One
                .DataBits = 8
                .DiscardNull = True
                .Handshake = Handshake.None
                .PortName = portName
                ' ReadTo throws TimeoutException after 1000 ms without a CR; the Catch turns
                ' that into an empty reply.
                .ReadTimeout = 1000

                Try
                    '-- open the port
                    .Open()

                    '-- the widget will output an "A" waiting for a command.  A "\r" will reset the string
                    '-- This could be anything so issue a model request and record the type.
                    .Write(vbCr)
                    ' Gives the device time to answer before the blocking read.
                    System.Threading.Thread.Sleep(1000)
                    ' Returns the text before the CR and consumes the CR.
                    modelCheckStr = .ReadTo(vbCr)

                    '-- the widget is waiting for a command.
                    If modelCheckStr = "A" Then
                        '-- filter out any junk from initial transition to the program mode
                        .DiscardInBuffer()

                        '-- Get the model name
                        '-- the widget is waiting for a command.
                        SerialPortSlowWrite(comPort, "MODEL" & vbCr)
                        Thread.Sleep(1000)
                        modelCheckStr = .ReadTo(vbCr).Trim()

                        '-- filter out any junk from model request
                        .DiscardInBuffer()
                    End If

                Catch ex As Exception
                    ' An empty reply never matches a model, so any failure leaves the type
                    ' Unknown.
                    modelCheckStr = String.Empty
                Finally
                    If .IsOpen Then
                        .Close()
                        ' Spins until the driver reports closed, so the next probe can reopen
                        ' the same port.
                        Do Until .IsOpen = False
                        Loop
                    End If
                End Try

                ' These compares are case-insensitive under Option Compare Text. A first reply
                ' other than "A" is tested here directly.
                If modelCheckStr = "E" OrElse modelCheckStr = "iLoad" OrElse modelCheckStr = "CSD" Then
                    comPortType = clsLsDevice.Enum_LsDevice.iLoad
                    Exit Sub
                End If

            End With
        Next
    End Sub

    '----------------------
    '-- note that this method does not actually test the com port, but rather reads the registry and tests the port str.
    Private Sub DetectFtdiWidgetType(ByVal portName As String, ByRef baudRate As UInteger, ByRef comPortType As clsLsDevice.Enum_LsDevice)
        ' Despite the note above, this opens the port at each rate in turn and asks for the model.
        ' It stops at the first rate whose reply is recognised. With no match, baudRate is
        ' left at 230400 and the type stays Unknown. Each rate costs at least 2 s of sleeps
        ' plus up to 1 s of read timeout.
        Dim comPort As SerialPort
        ' Tried in this order, so a device answering at 9600 is never tested faster.
        Dim baudrateTestArr As UInteger() = New UInteger() {9600, 115200, 230400}
        Dim modelCheckStr As String

        ' In this mode no port is opened.
        If ModuleLvMain._gStayHealthyMode Then

            '-- raise the port "scanned" event
            RaiseEvent PortScanning(portName, CUInt(9600))

            '-- on rf systems, all chips are on 9600 baud.
            baudRate = CUInt(9600)
            ' Callers add these ports to the list as FCM devices.
            comPortType = clsLsDevice.Enum_LsDevice.FCM
            Exit Sub
        End If

        '-- default to unknown
        comPortType = clsLsDevice.Enum_LsDevice.Unknown

        '-- search the specified baudrates for the ftdi chip.
        '-- We are searching for either "CSD" (from iLoadLTCms.exe) or an endpoint device.
        For ibaud As Integer = 0 To baudrateTestArr.Length - 1
            '-- try to open the port and read the init string
            baudRate = baudrateTestArr(ibaud)

            '-- raise the port "scanned" event
            RaiseEvent PortScanning(portName, baudRate)

            comPort = New SerialPort
            With comPort
                .BaudRate = CInt(baudRate)
                .Parity = Parity.None
                .StopBits = StopBits.One
                .DataBits = 8
                .DiscardNull = True
                .Handshake = Handshake.None
                .PortName = portName
                .ReadTimeout = 1000

                Try
                    '-- open the port
                    .Open()

                    '-- this will work even if the widget init string has been sent.  If not, a \r should be resent. (well, maybe.  If reset, the normal init string will be sent)
                    .Write(vbCr)
                    Thread.Sleep(1000)

                    '-- might work for iLoad or iPro. clear the buffer of spurious data first
                    .DiscardInBuffer()
                    ' The buffer was just emptied, so only this CR's reply is read below.
                    .Write(vbCr)
                    Thread.Sleep(1000)
                    ' ReadExisting does not wait; it returns only what arrived during the
                    ' sleep.
                    modelCheckStr = .ReadExisting.Trim

                    '-- the widget is waiting for a command.
                    If modelCheckStr = "A" Then
                        '-- Get the model name
                        SerialPortSlowWrite(comPort, "MODEL" & vbCr)
                        ' No sleep here; ReadTo itself waits up to the 1000 ms ReadTimeout for
                        ' the CR.
                        modelCheckStr = .ReadTo(vbCr).Trim()
                        '-- filter out any junk from model request
                        .DiscardInBuffer()
                    End If

                Catch ex As Exception
                    modelCheckStr = String.Empty
                Finally
                    If .IsOpen = True Then
                        .Close()
                    End If
                End Try

                ' Exact iLoad replies are checked before the DQ4000 substring test.
                If modelCheckStr = "E" OrElse modelCheckStr = "iLoad" OrElse modelCheckStr = "CSD" Then
                    comPortType = clsLsDevice.Enum_LsDevice.iLoad
                    Exit Sub
                ElseIf modelCheckStr.Contains("DQ4000") Then
                    ' Contains is ordinal, so any reply holding "DQ4000" in that case counts.
                    comPortType = clsLsDevice.Enum_LsDevice.DQ4000
                    Exit Sub
                End If

            End With
        Next
    End Sub

    ''' <summary>
    ''' Add and Clear do nothing, and IsReadOnly is True. Only a refresh changes the list.
    ''' </summary>
    Private Sub Add(ByVal item As clsLsDevice) Implements ICollection(Of clsLsDevice).Add
        '-- noop, not used by client code
    End Sub

    Private Sub Clear() Implements ICollection(Of clsLsDevice).Clear
        '-- noop, not used by client code
    End Sub

    Public Function Contains(ByVal item As clsLsDevice) As Boolean Implements ICollection(Of clsLsDevice).Contains
        Return _lsDevices.Contains(item)
    End Function

    ''' <summary>
    ''' Port names compare case-insensitively, so "com3" finds "COM3".
    ''' </summary>
    Public Function Contains(ByVal portName As String) As Boolean
        Dim lsDev As clsLsDevice

        For Each lsDev In _lsDevices
            If lsDev.PortName = portName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Leaves destArr untouched.
    ''' </summary>
    Private Sub CopyTo(ByVal destArr() As clsLsDevice, ByVal arrayIndex As Integer) Implements ICollection(Of clsLsDevice).CopyTo
    End Sub

    ''' <summary>
    ''' Current number of port devices
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer Implements ICollection(Of clsLsDevice).Count
        Get
            Return _lsDevices.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of clsLsDevice).IsReadOnly
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Removes nothing and returns the default False.
    ''' </summary>
    Private Function Remove(ByVal item As clsLsDevice) As Boolean Implements ICollection(Of clsLsDevice).Remove
    End Function

    ''' <summary>
    ''' Enumerates the live list, so a refresh during enumeration makes the enumerator throw.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator(Of clsLsDevice) Implements IEnumerable(Of clsLsDevice).GetEnumerator
        Return _lsDevices.GetEnumerator
    End Function

    Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _lsDevices.GetEnumerator()
    End Function


    ''' <summary>
    ''' Returns the first device on that port, compared case-insensitively, or Nothing.
    ''' </summary>
    Public Function Find(ByVal portName As String) As clsLsDevice
        For Each dev As clsLsDevice In _lsDevices
            If dev.PortName = portName Then Return dev
        Next
        Return Nothing
    End Function

    '-- serial port slow write - because the widget is too slow to handle the serial port speed when doing a model update.
    Private Sub SerialPortSlowWrite(ByVal port As SerialPort, ByVal str As String)
        ' Each character goes out in its own Write call.
        For Each c As Char In str
            port.Write(c)
        Next
    End Sub

    Private Sub SimplyEnumerateSerialPorts()
    End Sub

    ''' <summary>
    ''' Uses Serial Port Enumeration to update the serial device collection
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Public Sub RefreshPortListUsingEnumeration()
        '-- remove all com port devices
        _lsDevices.Clear()

        '-- GET THE SERIAL PORT DEVICES
        '-- open and test each serial port
        Dim portArr As String() = SerialPort.GetPortNames()
        ' One probe thread per port, so the scan takes about as long as the slowest port.
        Dim threads As Generic.List(Of Thread) = New Generic.List(Of Thread)

        '-- GET THE SERIAL PORT DEVICES
        '-- open and test each serial port
        For index As Integer = 0 To portArr.Length - 1
            Dim name As String = portArr(index)
            Dim args = My.Application.CommandLineArgs
            ' The argument match is case-sensitive. With "/StayHealthy /COM4", only COM4 is
            ' probed.
            If args.Contains("/StayHealthy") Then
                If Not args.Contains("/" & name) Then
                    Continue For
                End If
            End If

            ' If a thread cannot be created or started, that port is skipped.
            Try
                ' name is declared inside the loop body, so each thread captures its own port
                ' name.
                Dim th As New Thread(Sub()
                                         Dim baudrate As UInteger
                                         Dim comPortType As clsLsDevice.Enum_LsDevice = clsLsDevice.Enum_LsDevice.Unknown
                                         Debug.Print(name)
                                         DetectFtdiWidgetType(name, baudrate, comPortType)  'cycle through the widget speeds
                                         '-- add the serial port to the device collection
                                         SyncLock _lsDevices
                                             Select Case comPortType
                                                 Case clsLsDevice.Enum_LsDevice.FCM
                                                     _lsDevices.Add(New clsLsFcmHs1KCalibrate(name, baudrate, comPortType, _ftdiVidPid))
                                                 Case clsLsDevice.Enum_LsDevice.DQ4000
                                                     _lsDevices.Add(New clsLsDq4000(name, baudrate, comPortType, _ftdiVidPid))
                                                 Case clsLsDevice.Enum_LsDevice.iLoad
                                                     _lsDevices.Add(New clsLsUsbSensor(name, baudrate, comPortType, _ftdiVidPid))
                                             End Select
                                         End SyncLock
                                     End Sub)

                th.Start()
                threads.Add(th)
            Catch ex As Exception

            End Try

        Next

        '-- now that all the threads are running, join them all at once.
        For Each th In threads
            ' Every probe must finish before the latency pass reads the list.
            th.Join()
        Next

        ' List order follows probe completion order, not port order.
        For Each lsDev As clsLsDevice In _lsDevices
            '-- if we are running higher than 9600, set the latency timer for the serial port
            If lsDev.BaudRate > 9600 Then
                ' Only ports found at 115200 or 230400 reach this call.
                Utility.SetLatencyTimer(lsDev.PortName)
            End If
        Next

    End Sub

End Class
