' Talks to a load-measuring instrument over a serial port: it identifies the device, streams load
' readings and writes calibration values to it. The constructor opens the port, asks for model,
' ID, units and load capacity, then closes the port again. Later calls either go through TryOpen
' and TryClose or, in several calibration helpers, call Open and Close directly. Streaming is a
' request/reply loop: StartQuery sets _queryType to load and sends one request. Each reply handled
' in thisPort_DataReceived raises WData_Received and sends the next request, until StopQuery
' resets _queryType. Synchronous readers raise ReceivedBytesThreshold, clear _queryType, or both,
' so the handler stays out of their replies.
Option Compare Text

Imports System.Threading
Imports System.IO.Ports
Imports System.Text.RegularExpressions

Public Class clsLsFcmHs1KCalibrate
    Inherits clsLsDevice

    ''' <summary>
    ''' Selects what thisPort_DataReceived does with incoming bytes: only load is handled there and
    ''' none makes the handler ignore replies. hardwareTare is acted on by StartQuery as a command
    ''' and is never stored here.
    ''' </summary>
    Enum ENUM_QUERY_TYPE
        none = 0
        load = 3
        hardwareTare = 8
    End Enum

    ''' <summary>
    ''' One load sample passed to WData_Received. The load handler fills only timeStamp and w, while
    ''' StartQuery resets peak and low to the ±1000000 sentinels.
    ''' </summary>
    Public Structure STRUCT_DATA_PACKET
        Public timeStamp As DateTime
        Public w As Double
        Public peak As Double
        Public low As Double
        Public cc As Long
    End Structure

    Protected _subModel As String

    ''' <summary>
    ''' Shared, so WData_Received raised from the DataReceived handler is serialized across all
    ''' instances of this class, not just per port.
    ''' </summary>
    Protected Shared lockObject As New Object
    ''' <summary>
    ''' WithEvents binds thisPort_DataReceived to whatever SerialPort is assigned here, so a port
    ''' recreated by CreateThisPort gets the handler without extra wiring.
    ''' </summary>
    Protected WithEvents thisPort As SerialPort = Nothing

    Public Event PortException(message As String)
    ''' <summary>
    ''' Write timeout in milliseconds. SerialPortSlowWrite sends one character per Write call, so
    ''' the limit applies to each character, not to a whole command.
    ''' </summary>
    Private Const WTIME As Integer = 150
    Private Const MAX_ATTEMPTS As Integer = 2


    Event WData_Received(ByVal sensorId As UShort, ByVal dataPacket As STRUCT_DATA_PACKET)

    ''' <summary>
    ''' Reused for every reading. Because the structure is passed ByVal when the event is raised,
    ''' handlers get a copy that later readings do not change.
    ''' </summary>
    Public dataPacket_ As STRUCT_DATA_PACKET

    ''' <summary>
    ''' Read on the serial port's event thread and written from the caller's thread. Setting it to
    ''' none is what makes the DataReceived handler stop parsing replies and sending requests.
    ''' </summary>
    Protected _queryType As ENUM_QUERY_TYPE = ENUM_QUERY_TYPE.none
    Private serialNo_ As String
    Private partNo_ As String
    ''' <summary>
    ''' Number of replies ReadO0S1 waits through, read from the FcmOptions ini section with 50 as
    ''' the default.
    ''' </summary>
    Private _readingsToAverage As Int16

    Friend ReadOnly Property SerialNo() As String
        Get
            Return serialNo_
        End Get
    End Property

    Friend ReadOnly Property PartNo() As String
        Get
            Return partNo_
        End Get
    End Property

    Friend ReadOnly Property SubModel() As String
        Get
            Return _subModel
        End Get
    End Property

    ''' <summary>
    ''' Split characters for replies: the letter A, CR, LF, tab and space. With RemoveEmptyEntries,
    ''' runs of them collapse, so " 12.5 A" yields the single field "12.5".
    ''' </summary>
    Protected delimiters As Char() = ("A" & vbCr & vbLf & vbTab & Space(1)).ToCharArray
    Public tag As String


#Region "..........Method declare..............."
    ''' <summary>
    ''' Replaced in the constructor from the LC reply; it feeds the mV/V computation in
    ''' CalibrateAndBurn.
    ''' </summary>
    Private _loadCapacity As Double = 10.0
    Private Const o0s1 As String = "R" & vbCr
    Private Const o0w1 As String = "W" & vbCr
#End Region 'Method declare

    ''' <summary>
    ''' Set True by a successful constructor and by every DataReceived call, and set False by
    ''' StartQuery and by a failed constructor.
    ''' </summary>
    Public isPortAlive_ As Boolean = False
    ''' <summary>
    ''' Each identification command is followed by ReadTo(vbCr), which waits at most ReadTimeout
    ''' (1000 ms) and throws on silence. A throw sends control to the Catch, which closes the port,
    ''' clears thisPort and rethrows. On success the port is closed again, so later calls must
    ''' reopen it.
    ''' </summary>
    Public Sub New(ByVal comPort As String, ByVal baudrate As UInteger, ByVal model As clsLsDevice.Enum_LsDevice, ByVal vidpid As String)

        MyBase.New(comPort, baudrate, model, vidpid)
        Dim resp As String
        Dim ini As LvIniFile = New LvIniFile

        _sensorId = SensorId
        ini.Section = "FcmOptions"
        _readingsToAverage = ini.GetInteger("OperateReadingsToAverage", 50)
        Try
            CreateThisPort()
            TryOpen()
            _queryType = ENUM_QUERY_TYPE.none
            serialNo_ = ""
            partNo_ = ""
            ' A 1000-byte threshold keeps DataReceived from firing on these short replies, leaving
            ' the input to the ReadTo calls below.
            thisPort.ReceivedBytesThreshold = 1000
            SerialPortSlowWrite("MODEL" & vbCr)
            resp = thisPort.ReadTo(vbCr).Trim
            ' Dropping leftover bytes after each reply keeps one command's trailing output out of
            ' the next ReadTo.
            thisPort.DiscardInBuffer()
            ' Order matters: a reply containing both 1K and DI-1000 is classed as DI-1000HS-1K.
            ' Any other reply, an empty one included, falls to DI-100, which selects the DI-100
            ' constants in CalibrateAndBurn.
            If (resp.Contains("1K")) Then
                _subModel = "DI-1000HS-1K"
            ElseIf (resp.Contains("DI-1000")) Then
                _subModel = "DI-1000"
            Else
                _subModel = "DI-100"
            End If

            SerialPortSlowWrite("ID" & vbCr)
            resp = thisPort.ReadTo(vbCr).Trim
            thisPort.DiscardInBuffer()

            If (Len(resp) = 0) OrElse resp.StartsWith("??") Then
                serialNo_ = "Unknown"
            Else
                serialNo_ = resp
            End If

            SerialPortSlowWrite("UNITS" & vbCr)
            resp = thisPort.ReadTo(vbCr).Trim
            thisPort.DiscardInBuffer()
            calibratedUnits = resp

            SerialPortSlowWrite("LC" & vbCr)
            resp = thisPort.ReadTo(vbCr).Trim
            thisPort.DiscardInBuffer()
            ' Val reads the leading number and gives 0 for text it cannot parse, so "10.00 lbf"
            ' yields 10. A missing or non-positive capacity becomes 1.
            If Val(resp) > 0 Then
                _loadCapacity = Val(resp)
            Else
                _loadCapacity = 1
            End If


            isPortAlive_ = True

            TryClose()

        Catch ex As Exception
            Try
                _queryType = ENUM_QUERY_TYPE.none
                TryClose()
                isPortAlive_ = False
            Catch ex2 As Exception
                'Whatever
            End Try
            thisPort = Nothing
            Throw ex
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh 8-N-1 port without handshake from the base PortName and BaudRate, but does
    ''' not open it. Its 1000 ms read timeout bounds every ReadTo and ReadLine in this class.
    ''' Returns False instead of throwing if construction fails.
    ''' </summary>
    Private Function CreateThisPort() As Boolean
        Try
            thisPort = New SerialPort(PortName, BaudRate, Parity.None, 8, StopBits.One)
            thisPort.Handshake = Handshake.None
            thisPort.ReadBufferSize = 128000
            thisPort.ReadTimeout = 1000
            thisPort.WriteTimeout = WTIME
            thisPort.DiscardNull = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the port through TryOpen, which already waits one second when it opens a closed port,
    ''' then either starts the streaming loop or sends a tare. Clearing isPortAlive_ means only a
    ''' later DataReceived call marks the port alive again.
    ''' </summary>
    Public Overridable Sub StartQuery(ByVal qType As ENUM_QUERY_TYPE)


        dataPacket_.peak = -1000000
        dataPacket_.low = 1000000

        isPortAlive_ = False
        Try
            Hourglass.Show()

            TryOpen()

            Select Case qType
                Case ENUM_QUERY_TYPE.load
                    ' Flushing before _queryType is set stops stale bytes from being parsed as the
                    ' first reading. The threshold of 10 then lets the handler fire on short
                    ' replies.
                    FlushThisPort()
                    _queryType = qType
                    thisPort.ReceivedBytesThreshold = 10
                    ' This single request starts the loop; every later request is sent from the
                    ' handler's Finally.
                    SerialPortSlowWrite(o0w1, False)
                    ' Timestamps are _startTime plus stopwatch time, so a reply 2500 ms after this
                    ' line is stamped at _startTime + 2.5 s.
                    _startTime = System.DateTime.Now
                    _timeStampStopwatch.Restart()
                Case ENUM_QUERY_TYPE.hardwareTare
                    ' The current query type is parked as none while CT0 goes out, so the handler
                    ' ignores the tare exchange. The unsent output is dropped first, and the
                    ' previous value is restored afterwards.
                    Dim ttype As ENUM_QUERY_TYPE = _queryType
                    _queryType = ENUM_QUERY_TYPE.none
                    dataPacket_.peak = -1000000
                    dataPacket_.low = 1000000
                    FlushThisPort()
                    thisPort.DiscardOutBuffer()
                    SerialPortSlowWrite("CT0" & vbCr)

                    _queryType = ttype

                Case Else

            End Select

        Catch ex As Exception

            Throw ex

        Finally
            Hourglass.Release(False)
        End Try

    End Sub


    ''' <summary>
    ''' Clearing _queryType first means replies handled from here on send no further request. The
    ''' one-second flush then drops replies still in flight before the port closes.
    ''' </summary>
    Public Overridable Sub StopQuery()
        _queryType = ENUM_QUERY_TYPE.none
        FlushThisPort()
        thisPort.ReceivedBytesThreshold = 4
        _timeStampStopwatch.Stop()
        TryClose()
    End Sub

    ''' <summary>
    ''' Runs on the SerialPort's worker thread, not on the caller's thread. In load mode each call
    ''' reads one LF-terminated line, discards whatever follows it and converts the first field with
    ''' Val, where non-numeric text gives 0.
    ''' </summary>
    Protected Overridable Sub thisPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles thisPort.DataReceived
        isPortAlive_ = True
        Select Case _queryType
            Case ENUM_QUERY_TYPE.load
                Dim resp As String

                Try
                    resp = thisPort.ReadTo(vbLf)
                    ' Discarding the rest keeps one reply per event, so the input buffer cannot
                    ' build up behind the request/reply loop.
                    thisPort.DiscardInBuffer()
                    resp = resp.Trim

                    ' Return still runs the Finally below, so empty lines and Tared messages also
                    ' trigger the next request.
                    If resp.Length = 0 Then
                        Return
                    End If

                    If resp.Contains("Tared") Then
                        Return
                    End If

                    ' A reply made only of delimiter characters leaves fields empty, so fields(0)
                    ' throws. The Catch swallows that, and the Finally still sends the next
                    ' request.
                    Dim fields As String() = resp.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                    dataPacket_.timeStamp = _startTime.AddMilliseconds(_timeStampStopwatch.ElapsedMilliseconds)
                    dataPacket_.w = Val(fields(0))

                    SyncLock lockObject
                        RaiseEvent WData_Received(_sensorId, dataPacket_)
                    End SyncLock

                Catch ex As Exception
                Finally
                    ' Sending the next request here, whatever happened above, keeps one reading
                    ' per reply. The loop ends only when _queryType leaves load.
                    SerialPortSlowWrite(o0w1)
                End Try
        End Select
    End Sub

    Public Property ReadingsToAverage() As Int16
        Get
            Return _readingsToAverage
        End Get
        Set(ByVal value As Int16)
            _readingsToAverage = value
        End Set
    End Property


    Public ReadOnly Property LoadCapacity() As Double
        Get
            Return _loadCapacity
        End Get
    End Property
#Region "--------- Port Functions -----------"

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return thisPort.IsOpen
        End Get
    End Property

    ''' <summary>
    ''' The one-second sleep lets bytes already on the wire arrive before the discard, and both
    ''' TryOpen and TryClose pay this delay. On a closed port nothing happens.
    ''' </summary>
    Public Sub FlushThisPort()
        With thisPort
            If .IsOpen Then
                Threading.Thread.Sleep(1000)
                thisPort.DiscardInBuffer()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns quietly when no port exists. An open port is only flushed, and if that flush throws,
    ''' the port is rebuilt and reopened through the loop below.
    ''' </summary>
    Protected Sub TryOpen()
        If thisPort Is Nothing Then Exit Sub

        Dim str As String = String.Empty
        Dim res As Int16

        If thisPort.IsOpen Then
            Try
                FlushThisPort()
            Catch ex As Exception
                ' If flushing an already open port fails, it is closed, a fresh port object is
                ' created and the open loop is entered.
                Try
                    thisPort.Close()
                Catch
                End Try
                CreateThisPort()
                GoTo OpenLoop
            End Try
            Exit Sub
        End If

' Each pass tries the current port, then a freshly created one. The user gets a Retry/Cancel box
' only if both attempts fail, and its text shows the message from the first attempt.
OpenLoop: Do
            Try
                thisPort.Open()
                FlushThisPort()
            Catch ex As Exception
                str = ex.Message
            End Try

            If thisPort.IsOpen Then Exit Sub

            Hourglass.Release(True)

            Try
                CreateThisPort()
                thisPort.Open()
                FlushThisPort()
            Catch ex As Exception
                GoTo AskRetry
            End Try

            Exit Sub

' Retry repeats the loop. Cancel (vbCancel = 2) ends it and throws.
AskRetry:   res = MsgBox("Error opening " & thisPort.PortName & vbCrLf & str, MsgBoxStyle.Question Or MsgBoxStyle.RetryCancel)
        Loop Until res = vbCancel

        Throw New Exception("Error opening " & thisPort.PortName)
    End Sub

    ''' <summary>
    ''' Closes the port after a one-second flush. Errors from closing are swallowed, and an
    ''' exception is raised only if the port is still open afterwards.
    ''' </summary>
    Protected Sub TryClose()
        If thisPort Is Nothing Then Exit Sub
        If Not thisPort.IsOpen Then Exit Sub

        Try
            FlushThisPort()
            thisPort.Close()
        Catch ex As Exception
        End Try

        If thisPort.IsOpen Then
            Throw New Exception("Error closing " & thisPort.PortName)
        End If
    End Sub

    ''' <summary>
    ''' thisPort is cleared in the Finally even when closing throws, so a repeated call returns at
    ''' once.
    ''' </summary>
    Public Sub Dispose()

        If thisPort Is Nothing Then Exit Sub

        Try
            TryClose()
        Catch ex As Exception
            Throw ex
        Finally
            thisPort = Nothing
        End Try
    End Sub

    Public Sub CheckIfPortIsAlive()

    End Sub

    Protected _sensorId As UShort = 0
    ''' <summary>
    ''' Sent as the sensorId argument with every WData_Received event.
    ''' </summary>
    Public Property SensorId() As UShort
        Get
            Return _sensorId
        End Get
        Set(ByVal value As UShort)
            _sensorId = value
        End Set
    End Property


#End Region


    Protected _startTime As Date = New Date
    Protected _timeStampStopwatch As New Stopwatch
    ''' <summary>
    ''' Sends str one character per Write, each call limited by WriteTimeout. With discardOutput, it
    ''' waits 500 ms and reads and throws away whatever the device answered, so that reply cannot be
    ''' taken for the answer to a later command.
    ''' </summary>
    Protected Sub SerialPortSlowWrite(ByVal str As String, Optional ByVal discardOutput As Boolean = False)
        Dim c As Char
        For Each c In str
            thisPort.Write(c)
        Next
        If discardOutput Then
            System.Threading.Thread.Sleep(500)
            Dim dump As String = thisPort.ReadExisting
        End If
    End Sub

    ''' <summary>
    ''' VB does not let derived classes raise an inherited event directly, so they go through this
    ''' method. Unlike the handler, it does not take lockObject.
    ''' </summary>
    Protected Sub Do_WData_Received(ByVal sensorId As UShort, ByVal dataPacket As STRUCT_DATA_PACKET)
        RaiseEvent WData_Received(sensorId, dataPacket)
    End Sub

    Private _firmwareVersion As String
    Public calibratedUnits As String

#Region "Public Calibration service functions"
    ''' <summary>
    ''' Calls Open directly, so the port must be closed on entry; otherwise Open throws and the
    ''' error is rethrown with its message. Two bare CRs a second apart go out before the commands,
    ''' and replies are discarded unchecked. Capacity is sent with two decimals, so 2.5 is sent as
    ''' LC 2.50.
    ''' </summary>
    Public Sub BurnUnitsAndCapacity(ByVal units As String, ByVal capacity As Double)
        Try

            Hourglass.Show()

            thisPort.Open()
            SerialPortSlowWrite(vbCr)
            System.Threading.Thread.Sleep(1000)
            SerialPortSlowWrite(vbCr)
            System.Threading.Thread.Sleep(1000)
            SerialPortSlowWrite("UNITS " & units & vbCr)
            System.Threading.Thread.Sleep(1000)
            thisPort.DiscardInBuffer()

            SerialPortSlowWrite("LC " & capacity.ToString("0.00") & vbCr)
            System.Threading.Thread.Sleep(1000)
            thisPort.DiscardInBuffer()

            thisPort.Close()

            ' Updated only when every write succeeds. An exception is passed on to the caller
            ' with its message, and the port is closed.
            _loadCapacity = capacity

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            ' After a normal Close this returns at once; it only acts when an exception left the
            ' port open.
            TryClose()
            Hourglass.Release(False)
        End Try 'error opening port
    End Sub

    ''' <summary>
    ''' Reads the multi-line settings dump after a one-second wait, one line at a time until nothing
    ''' is buffered. A last line without LF makes ReadLine wait out ReadTimeout and throw, and the
    ''' Finally still closes the port.
    ''' </summary>
    Public Function GetSettings() As String

        Hourglass.Show()
        Dim resp As String = String.Empty

        thisPort.Open()

        Try
            SerialPortSlowWrite("SETTINGS" & vbCr)

            System.Threading.Thread.Sleep(1000)

            Do
                resp &= thisPort.ReadLine
            Loop Until thisPort.BytesToRead = 0

        Finally
            thisPort.Close()

            Hourglass.Release(False)
        End Try
        ' ReadLine strips the LF but keeps the CR, so "LC 10" CR LF arrives as "LC 10" CR.
        ' Dropping LFs and turning CR into CRLF returns it as "LC 10" CRLF.
        Return resp.Replace(vbLf, String.Empty).Replace(vbCr, vbCrLf)

    End Function

    ''' <summary>
    ''' A three-step exchange: CAL 2, then 2PCAL with the applied load to three decimals (5 becomes
    ''' 2PCAL 5.000), then a lone C without CR. The output of all three steps is concatenated and
    ''' returned.
    ''' </summary>
    Public Function CalZeroPoint(ByVal appliedLoad As Double) As String
        Hourglass.Show()
        Dim resp As String = String.Empty

        thisPort.Open()

        SerialPortSlowWrite("CAL 2" & vbCr)
        System.Threading.Thread.Sleep(1000)

        ' Each drain stops the first time the buffer is empty after a read, so text that arrives
        ' after the one-second pause and that read is not collected.
        Do
            resp &= thisPort.ReadExisting
        Loop Until thisPort.BytesToRead = 0

        SerialPortSlowWrite("2PCAL " & appliedLoad.ToString("0.000") & vbCr)
        System.Threading.Thread.Sleep(1000)

        Do
            resp &= thisPort.ReadExisting
        Loop Until thisPort.BytesToRead = 0

        SerialPortSlowWrite("C")

        System.Threading.Thread.Sleep(1000)

        Do
            resp &= thisPort.ReadExisting
        Loop Until thisPort.BytesToRead = 0

        thisPort.Close()

        Hourglass.Release(False)

        Return resp

    End Function

    ''' <summary>
    ''' Sends a single C without CR, the same keystroke that ends CalZeroPoint, and returns whatever
    ''' arrived within about one second.
    ''' </summary>
    Public Function CalPoint2Load() As String

        Hourglass.Show()
        Dim resp As String = String.Empty


        thisPort.Open()

        SerialPortSlowWrite("C")

        System.Threading.Thread.Sleep(1000)

        Do
            resp &= thisPort.ReadExisting
        Loop Until thisPort.BytesToRead = 0

        thisPort.Close()

        Hourglass.Release(False)
        Return resp
    End Function

    ''' <summary>
    ''' Sends Q without CR and returns whatever the device printed within about one second.
    ''' </summary>
    Public Function AbandonCal() As String

        Hourglass.Show()
        Dim resp As String = String.Empty

        thisPort.Open()

        SerialPortSlowWrite("Q")

        System.Threading.Thread.Sleep(1000)

        Do
            resp &= thisPort.ReadExisting
        Loop Until thisPort.BytesToRead = 0

        thisPort.Close()

        Hourglass.Release(False)
        Return resp

    End Function

    ''' <summary>
    ''' Sends CAL m, then the value with four decimals (2.5 gives mVolt 2.5000), and returns both
    ''' replies together.
    ''' </summary>
    Public Function CalMvolt(mVolt As Double) As String
        Hourglass.Show()
        Dim resp As String = String.Empty

        thisPort.Open()

        SerialPortSlowWrite("CAL m" & vbCr)
        System.Threading.Thread.Sleep(1000)

        Do
            resp &= thisPort.ReadExisting
        Loop Until thisPort.BytesToRead = 0

        SerialPortSlowWrite("mVolt " & mVolt.ToString("0.0000") & vbCr)
        System.Threading.Thread.Sleep(1000)

        Do
            resp &= thisPort.ReadExisting
        Loop Until thisPort.BytesToRead = 0


        thisPort.Close()

        Hourglass.Release(False)
        Return resp
    End Function

    ''' <summary>
    ''' ss1 is sent exactly as given after SS1 and a space, with no formatting or check.
    ''' </summary>
    Public Function BurnSs1(ss1 As String) As String
        Hourglass.Show()
        Dim resp As String = String.Empty

        thisPort.Open()

        SerialPortSlowWrite("SS1" & " " & ss1 & vbCr)
        System.Threading.Thread.Sleep(1000)

        Do
            resp &= thisPort.ReadExisting
        Loop Until thisPort.BytesToRead = 0

        thisPort.Close()

        Hourglass.Release(False)
        Return resp
    End Function


    ''' <summary>
    ''' Reads synchronously: with _queryType set to none the handler ignores replies, so ReadTo here
    ''' gets each one. Every reply costs one request, and with the default of 50 the value comes
    ''' from the 50th non-empty reply; the 49 before it are read and dropped.
    ''' </summary>
    Public Function ReadO0S1() As Double
        Dim resp As String = String.Empty
        Dim reading As Double
        Dim substr As String()
        _queryType = ENUM_QUERY_TYPE.none

        Try
            Hourglass.Show()
            TryOpen()

            With thisPort
                ' A high threshold keeps DataReceived quiet while the loop below reads replies
                ' itself.
                .ReceivedBytesThreshold = 30000
                .DiscardInBuffer()

                SerialPortSlowWrite(o0s1)

                Dim readingsCount As Int16 = 0

                Do

                    resp = .ReadTo(vbCr).Trim
                    .DiscardInBuffer()
                    substr = resp.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                    If substr.Length < 1 Then
                        ' An empty reply asks again, so the next read has a reply to wait for.
                        SerialPortSlowWrite(o0s1)
                        Continue Do
                    End If

                    readingsCount += 1

                    ' If _readingsToAverage is zero or negative, the count, which starts at 1,
                    ' never equals it. The loop then ends only through a read timeout or an Int16
                    ' overflow, and either is rethrown as Error reading port.
                    If readingsCount = _readingsToAverage Then
                        ' Unlike Val, Double.Parse throws on non-numeric text, which also becomes
                        ' Error reading port.
                        reading = Double.Parse(substr(0))
                        Exit Do
                    Else
                        SerialPortSlowWrite(o0s1)
                    End If

                Loop
            End With
        Catch ex As Exception
            Throw New Exception("Error reading port.")

        Finally
            TryClose()
            Hourglass.Release(False)
        End Try

        Return reading
    End Function

    Public Enum Enum_LOAD_DIRECTION As Integer
        TensionOnly = 0
        CompressionOnly = 1
        TensionOfUniversal = 2
        CompressionOfUniversal = 3
    End Enum

    ''' <summary>
    ''' Computes mV/V from two calibration points and, unless doNotBurn is set, writes it to the
    ''' device. mVoltPerVolt is ByRef, so the caller gets the value either way; the result is False
    ''' when nothing is written. For example, DI-100 with capacity 10, counts 0 and 100000 at loads
    ''' 0 and 5 give 2.461e-8 × 1000 × 100000 × 10 / 5 / 3.51 ≈ 1.402.
    ''' </summary>
    Public Function CalibrateAndBurn(ByVal load() As Double, ByVal gain As UInt32, ByVal counts() As Int64, ByRef mVoltPerVolt As Double, ByVal loaddirection As Enum_LOAD_DIRECTION, ByVal doNotBurn As Boolean) As Boolean
        Dim MaxCounts As Int64
        Dim lsb, vref As Double

        ' Option Compare Text makes this comparison case-insensitive. Equal loads make the divisor
        ' zero, which for Double gives Infinity or NaN rather than an exception.
        If _subModel = "DI-100" Then
            vref = 3.51
            gain = 68
            MaxCounts = &HFFFFF
            ' lsb is the input voltage per ADC count. For DI-100: 3.51 / 2 / 68 / 1048575 ≈
            ' 2.461e-8 V per count. The gain argument is ByVal, so overwriting it with 68 here
            ' does not reach the caller.
            lsb = vref / 2 / gain / MaxCounts
            mVoltPerVolt = lsb * 1000 * (counts(1) - counts(0)) * _loadCapacity / (load(1) - load(0)) / vref
        Else
            vref = 5.05
            MaxCounts = 16777216
            ' Other models keep the caller's gain, use a 5.05 V reference and a 2^24 full scale,
            ' and double the result compared with the DI-100 formula.
            lsb = vref / 2 / gain / MaxCounts
            mVoltPerVolt = lsb * 1000 * (counts(1) - counts(0)) * _loadCapacity * 2 / (load(1) - load(0)) / vref
        End If


        If doNotBurn Then
            Return False
        End If

        TryOpen()
        _queryType = ENUM_QUERY_TYPE.none

        ' Single-direction sensors get the same value in mVolt and mVolt2, then ncal 1. Universal
        ' sensors get one slot chosen by the count slope (rising counts go to mVolt, falling to
        ' mVolt2), then ncal 2 and FAZ set to the first point's counts. Values are written with
        ' six decimals, so 1.4023 is sent as mVolt 1.402300.
        Select Case loaddirection

            Case Enum_LOAD_DIRECTION.TensionOnly, Enum_LOAD_DIRECTION.CompressionOnly
                SerialPortSlowWrite(String.Format("mVolt {0:f6}", mVoltPerVolt) & vbCr, True)
                SerialPortSlowWrite(String.Format("mVolt2 {0:f6}", mVoltPerVolt) & vbCr, True)
                SerialPortSlowWrite("ncal 1" & vbCr, True)
            Case Enum_LOAD_DIRECTION.TensionOfUniversal, Enum_LOAD_DIRECTION.CompressionOfUniversal
                If counts(1) >= counts(0) Then
                    SerialPortSlowWrite(String.Format("mVolt {0:f6}", mVoltPerVolt) & vbCr, True)
                Else
                    SerialPortSlowWrite(String.Format("mVolt2 {0:f6}", mVoltPerVolt) & vbCr, True)
                End If
                SerialPortSlowWrite("ncal 2" & vbCr, True)

                SerialPortSlowWrite("FAZ " & CStr(counts(0)) & vbCr, True)

        End Select
        Thread.Sleep(1000)
        SerialPortSlowWrite("CAL m" & vbCr, True)

        TryClose()
        Return True

    End Function

    ''' <summary>
    ''' Writes a given mV/V into both slots, then CAL M and NCAL 1. No value is computed, and the
    ''' result is True whenever no exception occurs.
    ''' </summary>
    Public Function CalibrateAndBurn(ByVal mVoltPerVolt As Double) As Boolean

        TryOpen()
        _queryType = ENUM_QUERY_TYPE.none

        SerialPortSlowWrite(String.Format("mVolt {0:f6}", mVoltPerVolt) & vbCr, True)
        SerialPortSlowWrite(String.Format("mVolt2 {0:f6}", mVoltPerVolt) & vbCr, True)

        Thread.Sleep(1000)
        SerialPortSlowWrite("CAL M" & vbCr, True)

        SerialPortSlowWrite("NCAL 1" & vbCr, True)

        TryClose()
        Return True

    End Function

#End Region

    ''' <summary>
    ''' The return value is read before the Finally runs, so the one-second flush in TryClose cannot
    ''' discard it. The two-second wait is the only time the dump gets to arrive.
    ''' </summary>
    Public Function ReadFirmwareSettings() As String

        Try
            Hourglass.Show()
            TryOpen()
            SerialPortSlowWrite("Settings" & vbCr)
            System.Threading.Thread.Sleep(2000)

            Return thisPort.ReadExisting

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            TryClose()
            Hourglass.Release(False)

        End Try

    End Function

    Public Function ReadFirmwareVersion() As String
        Dim resp As String
        Dim match As Match

        Try
            Hourglass.Show()
            TryOpen()

            SerialPortSlowWrite("?" & vbCr)

            System.Threading.Thread.Sleep(3000)

            resp = thisPort.ReadExisting

            ' Without Multiline, . stops at LF and $ matches only at the end or before a final LF,
            ' so only a version on the last line matches. A reply ending "Version 1-2" CR LF
            ' yields 12 once the CR is trimmed and hyphens are removed; no match keeps the
            ' previous value.
            match = Regex.Match(resp, "version(.*)$", RegexOptions.IgnoreCase)
            If match.Success Then
                _firmwareVersion = match.Groups(1).Value.Trim.Replace("-", "")
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally

            TryClose()
            Hourglass.Release(False)

        End Try

        Return _firmwareVersion
    End Function


    ''' <summary>
    ''' Returns True once FAZ is written and False if opening or writing throws; no reply is read.
    ''' The Finally still runs after either return.
    ''' </summary>
    Public Function BurnFAZ(ByVal counts0 As Int64) As Boolean
        Try
            Hourglass.Show()

            TryOpen()

            SerialPortSlowWrite("FAZ " & CStr(counts0) & vbCr)
            Return True

        Catch ex As Exception
            Return False

        Finally
            TryClose()
            Hourglass.Release(False)
        End Try

    End Function

    ''' <summary>
    ''' Coeff(3) down to Coeff(0) go to the CCA–CCD and/or TCA–TCD commands. They are preceded by
    ''' nCal 1 when burnBoth is set, or nCal 2 otherwise, and followed by CAL C. With all three
    ''' flags False, only nCal 2 and CAL C are sent.
    ''' </summary>
    Public Function BurnCubic(cFit As LvCurveFitLib.LvCubicFitMathNet, _
        burnDirection1 As Boolean, burnDirection2 As Boolean, burnBoth As Boolean) As Boolean

        ' TryOpen sits outside the Try, so a failure to open reaches the caller unwrapped and
        ' skips the Finally.
        TryOpen()
        _queryType = ENUM_QUERY_TYPE.none

        Dim str0, str1, str2, str3 As String
        str0 = String.Empty
        str1 = String.Empty
        str2 = String.Empty
        str3 = String.Empty

        Dim commands As New List(Of String)

        Try

            ' Scientific format with six decimals, so 0.00012345 becomes 1.234500E-4.
            str3 = Format(cFit.Coeff(3), "0.000000E0")
            str2 = Format(cFit.Coeff(2), "0.000000E0")
            str1 = Format(cFit.Coeff(1), "0.000000E0")
            str0 = Format(cFit.Coeff(0), "0.000000E0")

            If burnBoth Then
                commands.Add("nCal 1")
            Else
                commands.Add("nCal 2")
            End If

            If burnDirection1 OrElse burnBoth Then

                commands.Add("CCA " & str3)
                commands.Add("CCB " & str2)
                commands.Add("CCC " & str1)
                commands.Add("CCD " & str0)

            End If

            If burnDirection2 OrElse burnBoth Then

                commands.Add("TCA " & str3)
                commands.Add("TCB " & str2)
                commands.Add("TCC " & str1)
                commands.Add("TCD " & str0)

            End If

            commands.Add("CAL C")

            Dim c As Char
            For Each cmd In commands
                ' Paced at 100 ms per character plus 200 ms per command, so CCA 1.234500E-4 with
                ' its CR takes about 1.8 s. Replies are discarded after each command.
                For Each c In cmd & vbCr
                    thisPort.Write(c)
                    Thread.Sleep(100)
                Next
                Thread.Sleep(200)
                thisPort.DiscardInBuffer()
            Next

            thisPort.DiscardInBuffer()

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            TryClose()
        End Try

        Return True

    End Function

End Class
