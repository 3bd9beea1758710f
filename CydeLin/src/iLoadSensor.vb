' Drives a serial-port load sensor through a text command protocol: the constructor opens the
' port, sends "?" to identify the firmware, reads the identity and parameter values, builds the
' moving averages and closes the port again. Every later operation repeats that pattern: TryOpen,
' set ReceivedBytesThreshold, send the command one character at a time with SerialPortSlowWrite,
' read replies ending in a carriage return, and call TryClose in a Finally block. _firmware, set
' once during construction, chooses the command names, the burn sequences and which reply fields
' are parsed. Streaming queries store their type in _queryType under _objLock. Each reply seen by
' thisPort_DataReceived is averaged and, for the polled types, answered with the next poll until
' StopQuery resets the type. Option Compare Text makes the = operator on strings case-insensitive,
' but String methods such as StartsWith and Contains are unaffected.
Option Compare Text
Imports System.IO.Ports
Imports System.Threading
Imports LvCurveFitLib
''' <summary>
''' One instance owns one SerialPort for its whole life. Methods never keep the port open between
''' calls, except the streaming queries started by StartQuery, which stay open until StopQuery or
''' Close.
''' </summary>
Public Class iLoadSensor
#Region "Properties and Events"
    ''' <summary>
    ''' The values are distinct powers of two, but the code only compares them one at a time in
    ''' Select Case and never combines them. none makes thisPort_DataReceived return at once.
    ''' hardwareTare is handled entirely inside StartQuery and is never stored in _queryType.
    ''' </summary>
    Public Enum ENUM_QUERY_TYPE
        none = 0
        loadFromCounts = 2
        load = 4
        hardwareTare = 8
        channelSwitch = 16
        highspeedCounts = 32
    End Enum
    ''' <summary>
    ''' Filled by thisPort_DataReceived for v9E and v9P count streams and for every highspeedCounts
    ''' reply. Each of the four count channels and wh has a current value plus a running peak, low
    ''' and noise, where noise is peak minus low. _s0Data is not reset between events.
    ''' </summary>
    Public Structure DATA_PACKET
        Dim cc As Double
        Dim ccPeak As Double
        Dim ccLow As Double
        Dim ccNoise As Double
        Dim cx As Double
        Dim cxPeak As Double
        Dim cxLow As Double
        Dim cxNoise As Double
        Dim cr As Double
        Dim crPeak As Double
        Dim crLow As Double
        Dim crNoise As Double
        Dim tc As Double
        Dim tcPeak As Double
        Dim tcLow As Double
        Dim tcNoise As Double
        Dim wh As Double
        Dim whPeak As Double
        Dim whLow As Double
        Dim whNoise As Double
    End Structure
    ''' <summary>
    ''' Filled by ReadBurntCoefficients from the SN0, SN1, SN2, SK0, SK1, SP0 and SP1 replies. A
    ''' field is 0 when its reply is empty or non-numeric, or when the firmware is not asked for
    ''' that value.
    ''' </summary>
    Public Structure BURNT_COEFF
        Dim k0 As Double
        Dim k1 As Double
        Dim n0 As Double
        Dim n1 As Double
        Dim n2 As Double
        Dim p0 As Double
        Dim p1 As Double
    End Structure
    ''' <summary>
    ''' Set by the constructor from the reply to "?". production is what remains when no
    ''' identification line matches before the read times out. Unknown is only the field
    ''' initializer's value.
    ''' </summary>
    Public Enum ENUM_FIRMWARE_VERSION
        Unknown = 0
        production = 1
        productionUniversal = 2
        v7H = 3
        v8D = 4
        v9C = 5
        v9E = 6
        vCSD = 7
        DQ4000 = 8
        v9APWL = 9
        v9P = 10
    End Enum

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on thisPort_DataReceived attaches to it. That
    ''' handler runs on the port's own thread, not the caller's.
    ''' </summary>
    Protected WithEvents thisPort As SerialPort = Nothing
    Protected _sensorName As String
    Protected _sku As String
    ''' <summary>
    ''' Number of readings per synchronous average and the window passed to every clsWeightedMovingAverage. It must
    ''' be at least 1, because GetCalibrationCounts and ReadO0W1 return when their counter equals it
    ''' and the counter starts at 1.
    ''' </summary>
    Protected _readingsToAverage As UInt16 = 5
    Private portName_ As String
    ''' <summary>
    ''' Rebuilt by the constructor, StartQuery and the ReadingsToAverage setter. Its second argument
    ''' is taken from _loadCapacity at that moment: a capacity of 50 gives 0.5, and an empty SLC
    ''' reply gives 0.
    ''' </summary>
    Public w0Avg As clsWeightedMovingAverage
    ''' <summary>
    ''' Four averages, indexes 0 to 3, one for each of the first four count fields of a reply.
    ''' </summary>
    Public s0Avg(3) As clsWeightedMovingAverage
    ''' <summary>
    ''' Split uses these characters as separators, with empty entries removed, so the letters S and
    ''' A are dropped along with white space. For example "S12\t34 56" becomes {"12","34","56"}.
    ''' Lower-case s and a are not separators, because Option Compare Text does not affect Split.
    ''' </summary>
    Protected delimiters() As Char = ("SA" & vbCr & vbLf & ControlChars.Tab & Space(1) & vbNullChar).ToCharArray

    ''' <summary>
    ''' Poll commands for counts and load. They are ReadOnly, so only the constructor can assign
    ''' them. It keeps "o0s1"/"o0w1" or switches to "S"/"W" for v9P, v9APWL, v8D, v9C and v9E.
    ''' </summary>
    Protected ReadOnly _o0s1 As String
    Protected ReadOnly _o0w1 As String

    Public tag As String

    Public Event PortException(ByVal message As String)
    ''' <summary>
    ''' Replaced in the constructor by the SLC reply, or by 0 when that reply is empty. DQ4000 skips
    ''' that read and keeps 10. BurnLoadCapacity also overwrites it.
    ''' </summary>
    Protected _loadCapacity As Integer = 10   ' reads as kg
    ' Report Variables
    Const WTIME As Integer = 150 ' wait time for loop
    Const MAX_ATTEMPTS As Integer = 2

    ''' <summary>
    ''' Set True at the start of every DataReceived event. In the load query it is set back to False
    ''' for each of the first _readingsToAverage valid readings, so it stays True only once that
    ''' many readings have arrived.
    ''' </summary>
    Public isAlive_ As Boolean = False
    ''' <summary>
    ''' Counts load readings since StartQuery, capped at _readingsToAverage.
    ''' </summary>
    Protected _noOfReadings As ULong = 0
    Private _baudRate As Integer = 9600
    ''' <summary>
    ''' Cached from the CPS, CSS and CLA replies in the constructor. BurnCPS, BurnCSS and BurnCLA
    ''' overwrite them with the value sent, without reading the sensor back.
    ''' </summary>
    Protected _cps, _css, _cla As UInt16
    Public _cc, _cx, _cr, _tc As Long
    ''' <summary>
    ''' _ck0 holds the SK0 reply read during construction. BurnK0 and BurnCK0 do not change it.
    ''' </summary>
    Public _ck0, _wh As Double

    Friend ReadOnly Property Firmware() As ENUM_FIRMWARE_VERSION
        Get
            Return _firmware
        End Get
    End Property
    Friend ReadOnly Property FirmwareVersion() As String
        Get
            Return _firmwareVersion
        End Get
    End Property

    Friend ReadOnly Property BurntCoeff() As BURNT_COEFF
        Get
            Return _burntCoeff
        End Get
    End Property
    Friend ReadOnly Property PortName() As String
        Get
            Return portName_
        End Get
    End Property
    ''' <summary>
    ''' The SS1 reply, or "Unknown" when that reply is empty or starts with "??". It stays an empty
    ''' string for DQ4000, and BurnSerialNo replaces it with the read-back value.
    ''' </summary>
    Friend ReadOnly Property SerialNo() As String
        Get
            Return _sensorName
        End Get
    End Property
    Friend ReadOnly Property SKU() As String
        Get
            Return _sku
        End Get
    End Property

    ''' <summary>
    ''' Read by thisPort_DataReceived to decide how to parse input. StartQuery and StopQuery write
    ''' it inside SyncLock _objLock; the synchronous and burn methods assign it directly.
    ''' </summary>
    Protected _queryType As ENUM_QUERY_TYPE = ENUM_QUERY_TYPE.none

    Protected _objLock As New Object
#End Region

#Region "CTOR"
    ''' <summary>
    ''' Opens the port, identifies the firmware, reads identity and parameters (except for DQ4000),
    ''' builds the five moving averages and closes the port. Any exception is rethrown after the
    ''' Finally block has closed the port.
    ''' </summary>
    Public Sub New(ByVal portName As String, ByVal baudRate As Integer)
        Dim lvIni As New LvIniFile
        lvIni.Section = "UsbDirectOptions"

        portName_ = portName
        _baudRate = baudRate
        _o0s1 = "o0s1" & vbCr
        _o0w1 = "o0w1" & vbCr

        Try
            'create the serial port object and set basic parameters  
            thisPort = New SerialPort(portName, _baudRate, Parity.None, 8, StopBits.One)
            thisPort.Handshake = Handshake.None
            thisPort.ReadBufferSize = 128000
            ' The read timeout comes from the UsbDirectOptions section of the ini file, with 5000
            ' ms as the fallback argument. Every ReadTo in this class can block for this long.
            thisPort.ReadTimeout = lvIni.GetInteger("ReadTimeOut", 5000)
            thisPort.WriteTimeout = WTIME
            ' With DiscardNull on, NUL bytes are dropped by the port before they reach ReadTo.
            thisPort.DiscardNull = True

            _queryType = ENUM_QUERY_TYPE.none

            'Get Sensor Name
            TryOpen()       ' Starts with portClosed- arrives with portClosed

            _sensorName = String.Empty
            _sku = String.Empty

            ' A high threshold keeps DataReceived from firing for every byte during command and
            ' response exchanges. _queryType is none here anyway, so the handler would return.
            thisPort.ReceivedBytesThreshold = 1000


            ClearInBuffer()


            Dim y As String
            _firmware = ENUM_FIRMWARE_VERSION.production
            _firmwareVersion = "Production"


            ' Lines are read until one matches a known identification string. When the sensor
            ' stops sending, ReadTo times out and Exit Do keeps the production default, so an
            ' unrecognised sensor costs one full ReadTimeout.
            SerialPortSlowWrite("?" & vbCr)
            Do
                Try
                    y = thisPort.ReadTo(vbCr).Trim
                Catch ex As Exception
                    Exit Do
                End Try
                ' Checked before the settings lists, so a line containing DQ4000 is never matched
                ' against them.
                If y.Contains("DQ4000") Then
                    _firmware = ENUM_FIRMWARE_VERSION.DQ4000
                    _firmwareVersion = y
                    Exit Do
                End If
                ' Each setting holds semicolon-separated fragments matched with String.Contains,
                ' which is case-sensitive. The first list with a matching fragment wins, in the
                ' order written here, so a line matching several lists takes the earliest.
                For Each s In My.Settings.v9P_id.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    If y.Contains(s) Then
                        _firmware = ENUM_FIRMWARE_VERSION.v9P
                        _firmwareVersion = y
                        _o0s1 = "S" & vbCr
                        _o0w1 = "W" & vbCr
                        ' Input is consumed up to the next line feed before moving on. A timeout
                        ' here is not caught by the inner Try, so it fails the constructor.
                        thisPort.ReadTo(vbLf)
                        GoTo gotIt
                    End If
                Next

                For Each s In My.Settings.v7H_id.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    If y.Contains(s) Then
                        _firmware = ENUM_FIRMWARE_VERSION.v7H
                        _firmwareVersion = y
                        GoTo gotIt
                    End If
                Next

                For Each s In My.Settings.v9APWL_id.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    If y.Contains(s) Then
                        _firmware = ENUM_FIRMWARE_VERSION.v9APWL
                        _firmwareVersion = y
                        _o0s1 = "S" & vbCr
                        _o0w1 = "W" & vbCr
                        thisPort.ReadTo(vbLf)
                        GoTo gotIt
                    End If
                Next

                For Each s In My.Settings.v8D_id.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    If y.Contains(s) Then
                        _firmware = ENUM_FIRMWARE_VERSION.v8D
                        _firmwareVersion = y
                        _o0s1 = "S" & vbCr
                        _o0w1 = "W" & vbCr
                        ' U354 is sent only for v8D, v9C and v9E, and its reply line is consumed
                        ' by the ReadTo that follows.
                        SerialPortSlowWrite("U354" & vbCr)
                        thisPort.ReadTo(vbLf)
                        GoTo gotIt
                    End If
                Next

                For Each s In My.Settings.v9C_id.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    If y.Contains(s) Then
                        _firmware = ENUM_FIRMWARE_VERSION.v9C
                        _firmwareVersion = y
                        _o0s1 = "S" & vbCr
                        _o0w1 = "W" & vbCr
                        SerialPortSlowWrite("U354" & vbCr)
                        thisPort.ReadTo(vbLf)
                        GoTo gotIt
                    End If
                Next

                For Each s In My.Settings.v9E_id.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    If y.Contains(s) Then
                        _firmware = ENUM_FIRMWARE_VERSION.v9E
                        _firmwareVersion = y
                        _o0s1 = "S" & vbCr
                        _o0w1 = "W" & vbCr
                        SerialPortSlowWrite("U354" & vbCr)
                        thisPort.ReadTo(vbLf)
                        GoTo gotIt
                    End If
                Next

                For Each s In My.Settings.v9E_id.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    If y.Contains(s) Then
                        _firmware = ENUM_FIRMWARE_VERSION.v9E
                        _firmwareVersion = y
                        _o0s1 = "S" & vbCr
                        _o0w1 = "W" & vbCr
                        SerialPortSlowWrite("U354" & vbCr)
                        thisPort.ReadTo(vbLf)
                        GoTo gotIt
                    End If
                Next

                ' The vCSD1_id list maps to vCSD and keeps the default o0s1/o0w1 polls.
                For Each s In My.Settings.vCSD1_id.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    If y.Contains(s) Then
                        _firmware = ENUM_FIRMWARE_VERSION.vCSD
                        _firmwareVersion = y
                        GoTo gotIt
                    End If
                Next

                For Each s In My.Settings.vProdU_id.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    If y.Contains(s) Then
                        _firmware = ENUM_FIRMWARE_VERSION.productionUniversal
                        _firmwareVersion = y
                        GoTo gotIt
                    End If
                Next
            Loop
' Reached either by GoTo after a list match or by falling out of the loop on DQ4000 or a read
' timeout.
gotIt:

            ClearInBuffer()

            ' DQ4000 skips all these reads, so name and SKU stay empty, capacity stays 10, and the
            ' four parameters stay 0.
            If _firmware <> ENUM_FIRMWARE_VERSION.DQ4000 Then

                y = GetCommandResponse("SS1")
                If Len(y) = 0 OrElse y.StartsWith("??") Then
                    _sensorName = "Unknown"
                Else
                    _sensorName = y
                End If

                y = GetCommandResponse("SS0")
                If Len(y) = 0 OrElse y.StartsWith("??") Then
                    _sku = "Unknown"
                Else
                    _sku = y.Trim
                End If
                y = GetCommandResponse("SLC")
                If Len(y) = 0 Then
                    _loadCapacity = 0
                Else
                    ' Val reads the leading number and ignores trailing text, so "25kg" gives 25.
                    ' CInt rounds halves to even, so "12.5" gives 12.
                    _loadCapacity = CInt(Val(y))
                End If

                y = GetCommandResponse("CPS")
                If Len(y) = 0 Then
                    _cps = 0
                Else
                    ' CUShort throws OverflowException on a negative or over-65535 reply, such as
                    ' "-1". The exception reaches the outer Catch and construction fails.
                    _cps = CUShort(Val(y))
                End If

                y = GetCommandResponse("CSS")
                If Len(y) = 0 Then
                    _css = 0
                Else
                    _css = CUShort(Val(y))
                End If

                y = GetCommandResponse("CLA")
                If Len(y) = 0 Then
                    _cla = 0
                Else
                    _cla = CUShort(Val(y))
                End If

                y = GetCommandResponse("SK0")
                If Len(y) = 0 Then
                    _ck0 = 0.0
                Else
                    _ck0 = Val(y)
                End If
            End If
            ' Built after the SLC read so w0Avg takes the capacity just read. The count averages
            ' use a fixed second argument of 10.
            w0Avg = New clsWeightedMovingAverage(_readingsToAverage, _loadCapacity / 100.0)
            Dim i As Byte
            For i = 0 To 3
                s0Avg(i) = New clsWeightedMovingAverage(_readingsToAverage, 10.0)
            Next i
        Catch ex As Exception
            Throw ex
        Finally
            Try
                TryClose()
            Catch ex As Exception
                Throw ex
            End Try
        End Try
    End Sub

#End Region

    Protected _firmware As ENUM_FIRMWARE_VERSION = ENUM_FIRMWARE_VERSION.Unknown
    Protected _firmwareVersion As String = String.Empty

    Dim _s0Data As DATA_PACKET
    Public Event S0DataReceived(ByRef packet As DATA_PACKET)


    Dim _burntCoeff As BURNT_COEFF
    ''' <summary>
    ''' Returns a text report built from query replies and refreshes _burntCoeff on the way. It
    ''' opens and closes the port itself. Any exception is rethrown as a plain Exception carrying
    ''' only the message.
    ''' </summary>
    Public Function ReadBurntCoefficients() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine(_firmwareVersion)


        Try
            Hourglass.ShowHourglass()
            TryOpen()      'Starts with PortClosed- arrives with portClosed

            'Rev 6-22-11
            thisPort.ReceivedBytesThreshold = 1000
            Dim s As String

            _queryType = ENUM_QUERY_TYPE.none
            Dim c() As String
            ' Picks the query list for the firmware. Entries starting with "<-" are copied to the
            ' report as headings. A leading "$" makes ReadBurntValue accept any reply other than
            ' "E" instead of only numeric ones, and it is stripped before the entry is shown.
            Select Case _firmware
                Case ENUM_FIRMWARE_VERSION.productionUniversal
                    c = {"<----- Quadratic Compression  ----->",
                    "SQA", "SQB", "SQC", "SQD",
                    "<----- Quadratic Tension  ----->",
                    "SA2", "SB2", "SC2", "SD2",
                    "<----- Other  ----->",
                    "SLC", "SAZ"}
                Case ENUM_FIRMWARE_VERSION.v7H
                    c = {"<-- Cubic/Quad. Comp. (Check SF) -->",
                    "SQA", "SQB", "SQC", "SQD",
                    "<----- Other  ----->",
                    "SLC", "SSS", "SPS"}


                Case ENUM_FIRMWARE_VERSION.v8D, ENUM_FIRMWARE_VERSION.v9E
                    c = {"<----- Quadratic Compression  ----->",
                    "CQA", "CQB", "CQC",
                    "<----- Cubic Compression  ----->", "CCA", "CCB", "CCC", "CCD",
                    "<----- Quadratic Tension  ----->", "TQA", "TQB", "TQC",
                    "<----- Cubic Tension  ----->", "TCA", "TCB", "TCC", "TCD",
                    "<----- Other  ----->",
                    "SLC", "SSS", "SPS", "FAZ", "FTA", "SLA"}

                Case ENUM_FIRMWARE_VERSION.v9C
                    c = {"<----- Cubic Compression  ----->",
                    "CCA", "CCB", "CCC", "CCD",
                    "<----- Cubic Tension  ----->",
                    "TCA", "TCB", "TCC", "TCD",
                    "<----- Other  ----->",
                    "SLC", "SSS", "SPS", "FAZ", "FTA", "CAW", "CJT", "CLA", "CSF"}

                Case ENUM_FIRMWARE_VERSION.DQ4000
                    c = {"<----- Channel  ----->",
                                        "$S",
                    "<----- Quadratic Compression  ----->",
                   "CQA", "CQB", "CQC",
                   "<----- Cubic Compression  ----->",
                    "CCA", "CCB", "CCC", "CCD",
                    "<----- Quadratic Tension  ----->",
                    "TQA", "TQB", "TQC",
                    "<----- Cubic Tension  ----->",
                    "TCA", "TCB", "TCC", "TCD",
                    "<----- Other  ----->",
                    "SLC", "SSS", "SPS", "FAZ", "FTA"}
                Case ENUM_FIRMWARE_VERSION.vCSD
                    c = {"<----- Cubic Compression  ----->",
                   "CCA", "CCB", "CCC", "CCD",
                   "<----- Other  ----->",
                   "SLC", "SSS", "SPS"}


                Case ENUM_FIRMWARE_VERSION.v9P
                    c = {"<----- Other  ----->",
                     "SS1", "SS0", "CLC", "CPS", "CFL", "CLA", "CK0", "CNP"}

                    ' v9P appends 25 pairs, C00/L00 through C24/L24, so i=3 adds "C03" and "L03"
                    ' and the list ends with 59 entries.
                    For i As UShort = 0 To 24
                        Array.Resize(c, c.Length + 2)
                        c(c.Length - 2) = "C" & i.ToString("00")
                        c(c.Length - 1) = "L" & i.ToString("00")
                    Next
                Case Else
                    c = {"<----- Quadratic Compression  ----->",
                    "SQA", "SQB", "SQC",
                    "<----- Other  ----->",
                    "SLC"}
            End Select


            If True Then
                For Each cc In c
                    If cc.StartsWith("<-") Then
                        sb.AppendLine(cc)
                    Else


                        s = ReadBurntValue(cc & vbCr, String.Empty)
                        ' A length of zero converts to False, so an empty reply, meaning
                        ' unanswered or rejected, leaves that item out of the report.
                        If s.Length Then
                            sb.AppendLine(cc.Replace("$", String.Empty) & " " & s)
                        End If
                    End If
                Next
            End If
            sb.AppendLine("------------------------------------")


            s = ReadBurntValue("SN0" & vbCr, String.Empty)
            If s.Length Then
                sb.AppendLine("SN0 " & s)
                ' Val also reads exponent notation, so a reply of "1.2E-3" stores 0.0012.
                _burntCoeff.n0 = Val(s)
            Else
                _burntCoeff.n0 = 0
            End If


            s = ReadBurntValue("SN1" & vbCr, String.Empty)
            If s.Length Then
                sb.AppendLine("SN1 " & s)
                _burntCoeff.n1 = Val(s)
            Else
                _burntCoeff.n1 = 0
            End If

            ' DQ4000 is never asked for SN2, SP0 or SP1, so n2, p0 and p1 stay 0 for it.
            If _firmware <> ENUM_FIRMWARE_VERSION.DQ4000 Then
                s = ReadBurntValue("SN2" & vbCr, String.Empty)
            Else
                s = ""
            End If
            If s.Length Then
                sb.AppendLine("SN2 " & s)
                _burntCoeff.n2 = Val(s)
            Else
                _burntCoeff.n2 = 0
            End If

            s = ReadBurntValue("SK0" & vbCr, String.Empty)
            If s.Length Then
                sb.AppendLine("SK0 " & s)
                _burntCoeff.k0 = Val(s)
            Else
                _burntCoeff.k0 = 0
            End If

            s = ReadBurntValue("SK1" & vbCr, String.Empty)
            If s.Length Then
                sb.AppendLine("SK1 " & s)
                _burntCoeff.k1 = Val(s)
            Else
                _burntCoeff.k1 = 0
            End If

            _burntCoeff.p0 = 0
            If _firmware <> ENUM_FIRMWARE_VERSION.DQ4000 Then
                s = ReadBurntValue("SP0" & vbCr, String.Empty)
                If s.Length Then
                    sb.AppendLine("SP0 " & s)
                    _burntCoeff.p0 = Val(s)
                End If
            End If

            _burntCoeff.p1 = 0
            If _firmware <> ENUM_FIRMWARE_VERSION.DQ4000 Then
                s = ReadBurntValue("SP1" & vbCr, String.Empty)
                If s.Length Then
                    sb.AppendLine("SP1 " & s)
                    _burntCoeff.p1 = Val(s)
                End If
            End If
            sb.AppendLine("------------------------------------")


            ' Identity values are read as text. DQ4000 is asked for FIT where the others are asked
            ' for SF.
            For Each k In New String() {"$SS1", "$SS0", If(_firmware = ENUM_FIRMWARE_VERSION.DQ4000, "$FIT", "$SF")}
                s = ReadBurntValue(k & vbCr, String.Empty)
                If s.Length Then
                    sb.AppendLine(k.Replace("$", String.Empty) & " " & s)
                End If
            Next


        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            TryClose()
            Hourglass.ReleaseHourglass(False)
        End Try
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Writes a calibration to the sensor. First it sends the N-term reset commands, then queues
    ''' coefficient commands for the firmware and flags, an optional CK0 and a SAVE for vCSD and
    ''' v8D, and finally sends the queue through BurnString. burnCubic picks the cubic or quadratic
    ''' fit, burnComp, burnTension and burnBoth pick the command sets, and flipCoeff negates every
    ''' coefficient.
    ''' </summary>
    Public Sub BurnHardwareCoefficients(ByVal calset As clsCalDataSet, ByVal burnCubic As Boolean, ByVal burnComp As Boolean,
                                        ByVal burnTension As Boolean, ByVal burnBoth As Boolean, flipCoeff As Boolean)
        ' With flipCoeff set, a coefficient of 1.5e-6 is formatted as "-1.5000000E-6"; 1234.5
        ' would become "1.2345000E3".
        Dim flipSign As Short = CShort(IIf(flipCoeff, -1, 1))


        ' Rev 3: Move CK0 to end only for PCS v8d
        Dim a As String = String.Empty
        Dim b As String = String.Empty
        Dim c As String = String.Empty
        Dim d As String = String.Empty

        Dim burnList As New List(Of String)
        Try
            Hourglass.ShowHourglass()
            TryOpen()       ' Starts with portClosed- arrives with portClosed

            _queryType = ENUM_QUERY_TYPE.none
            Dim s As String

            thisPort.ReceivedBytesThreshold = 1000

            ' These reset commands are sent at once, before any coefficient, and each waits for
            ' its reply line. v9P gets none. production, productionUniversal, v7H and v9APWL fall
            ' to Case Else.
            Select Case _firmware
                Case ENUM_FIRMWARE_VERSION.v8D, ENUM_FIRMWARE_VERSION.vCSD, ENUM_FIRMWARE_VERSION.DQ4000
                    s = "CN0 0" & vbCr
                    BurnString(s)
                    s = "CN1 0" & vbCr
                    BurnString(s)
                Case ENUM_FIRMWARE_VERSION.v9C, ENUM_FIRMWARE_VERSION.v9E
                    s = "CN0 1" & vbCr
                    BurnString(s)
                    s = "CN1 0" & vbCr
                    BurnString(s)
                    If _firmware <> ENUM_FIRMWARE_VERSION.DQ4000 Then
                        s = "CN2 0" & vbCr
                        BurnString(s)
                    End If
                Case ENUM_FIRMWARE_VERSION.v9P
                Case Else
                    s = "CN0 1" & vbCr
                    BurnString(s)
                    s = "CN1 1.0e-30" & vbCr
                    BurnString(s)
            End Select

            Select Case _firmware
                Case ENUM_FIRMWARE_VERSION.production
                    ' production always burns the quadratic fit to compression commands and
                    ' ignores burnCubic, burnComp, burnTension and burnBoth. Coeff(2) goes to CQA
                    ' and Coeff(0) to CQC.
                    a = Format(flipSign * calset.QuadraticFit.Coeff(2), "0.0000000E0")
                    b = Format(flipSign * calset.QuadraticFit.Coeff(1), "0.0000000E0")
                    c = Format(flipSign * calset.QuadraticFit.Coeff(0), "0.0000000E0")


                    burnList.Add("CQA " & a)
                    burnList.Add("CQB " & b)
                    burnList.Add("CQC " & c)


                Case ENUM_FIRMWARE_VERSION.productionUniversal

                    If burnCubic Then
                        a = Format(flipSign * calset.CubicFit.Coeff(3), "0.0000000E0")
                        b = Format(flipSign * calset.CubicFit.Coeff(2), "0.0000000E0")
                        c = Format(flipSign * calset.CubicFit.Coeff(1), "0.0000000E0")
                        d = Format(flipSign * calset.CubicFit.Coeff(0), "0.0000000E0")
                    Else
                        ' For a quadratic fit, the four-term commands get 1.0e-30 as the first
                        ' term, and the quadratic coefficients move into the B, C and D slots.
                        a = "1.0e-30"
                        b = Format(flipSign * calset.QuadraticFit.Coeff(2), "0.0000000E0")
                        c = Format(flipSign * calset.QuadraticFit.Coeff(1), "0.0000000E0")
                        d = Format(flipSign * calset.QuadraticFit.Coeff(0), "0.0000000E0")
                    End If

                    If burnComp Or burnBoth Then
                        burnList.Add("CQA " & a)
                        burnList.Add("CQB " & b)
                        burnList.Add("CQC " & c)
                        burnList.Add("CQD " & d)
                    End If
                    ' If none of burnComp, burnTension or burnBoth is set, no coefficient commands
                    ' are queued for this firmware.
                    If burnTension Or burnBoth Then
                        burnList.Add("CA2 " & a)
                        burnList.Add("CB2 " & b)
                        burnList.Add("CC2 " & c)
                        burnList.Add("CD2 " & d)
                    End If

                    burnList.Add("CAZ ")

                Case ENUM_FIRMWARE_VERSION.v7H
                    If burnCubic Then
                        a = Format(flipSign * calset.CubicFit.Coeff(3), "0.0000000E0")
                        b = Format(flipSign * calset.CubicFit.Coeff(2), "0.0000000E0")
                        c = Format(flipSign * calset.CubicFit.Coeff(1), "0.0000000E0")
                        d = Format(flipSign * calset.CubicFit.Coeff(0), "0.0000000E0")
                        ' v7H queues the CF or QF selector before the coefficients and always uses
                        ' the compression commands.
                        burnList.Add("CF")
                    Else

                        a = Format(flipSign * calset.QuadraticFit.Coeff(2), "0.0000000E0")
                        b = Format(flipSign * calset.QuadraticFit.Coeff(1), "0.0000000E0")
                        c = Format(flipSign * calset.QuadraticFit.Coeff(0), "0.0000000E0")
                        d = "1e-30"
                        burnList.Add("QF")
                    End If
                    burnList.Add("CQA " & a)
                    burnList.Add("CQB " & b)
                    burnList.Add("CQC " & c)
                    burnList.Add("CQD " & d)

                Case ENUM_FIRMWARE_VERSION.v8D, ENUM_FIRMWARE_VERSION.v9C, ENUM_FIRMWARE_VERSION.v9E
                    If burnCubic Then
                        a = Format(flipSign * calset.CubicFit.Coeff(3), "0.0000000E0")
                        b = Format(flipSign * calset.CubicFit.Coeff(2), "0.0000000E0")
                        c = Format(flipSign * calset.CubicFit.Coeff(1), "0.0000000E0")
                        d = Format(flipSign * calset.CubicFit.Coeff(0), "0.0000000E0")
                        If burnComp Or burnBoth Then
                            burnList.Add("CCA " & a)
                            burnList.Add("CCB " & b)
                            burnList.Add("CCC " & c)
                            burnList.Add("CCD " & d)
                        End If
                        If burnTension Or burnBoth Then
                            burnList.Add("TCA " & a)
                            burnList.Add("TCB " & b)
                            burnList.Add("TCC " & c)
                            burnList.Add("TCD " & d)
                        End If

                        burnList.Add("CF")
                    Else

                        a = Format(flipSign * calset.QuadraticFit.Coeff(2), "0.0000000E0")
                        b = Format(flipSign * calset.QuadraticFit.Coeff(1), "0.0000000E0")
                        c = Format(flipSign * calset.QuadraticFit.Coeff(0), "0.0000000E0")
                        If burnComp Or burnBoth Then
                            burnList.Add("CQA " & a)
                            burnList.Add("CQB " & b)
                            burnList.Add("CQC " & c)
                        End If
                        If burnTension Or burnBoth Then
                            burnList.Add("TQA " & a)
                            burnList.Add("TQB " & b)
                            burnList.Add("TQC " & c)
                        End If
                        burnList.Add("QF")
                    End If
                    Dim tc As Double = 0
                    ' The mean tc over the calibration points is sent scaled by 100, so tc values
                    ' of 20.1 and 20.3 give a mean of 20.2 and the command "FTA 2020".
                    For t As UShort = 0 To calset.PointCount - 1
                        tc += calset.tc(t)
                    Next
                    Dim dtc As Double = tc / calset.PointCount
                    burnList.Add("FTA " & (dtc * 100).ToString("0"))


                Case ENUM_FIRMWARE_VERSION.v9P
                    ' v9P burns the raw point table instead of a fit: three points give C00 to C02
                    ' with their counts, L00 to L02 with their applied loads, then "CNP 3".
                    Dim n As UShort = calset.PointCount
                    For i As UShort = 0 To CUShort(n - 1)
                        burnList.Add(String.Format("C{0} {1}", i.ToString("00"), calset.CC(i).ToString("0")))
                        burnList.Add(String.Format("L{0} {1}", i.ToString("00"), calset.AppliedLoad(i).ToString))
                    Next
                    burnList.Add("CNP " & n.ToString)

                Case ENUM_FIRMWARE_VERSION.DQ4000
                    If burnCubic Then
                        a = Format(flipSign * calset.CubicFit.Coeff(3), "0.0000000E0")
                        b = Format(flipSign * calset.CubicFit.Coeff(2), "0.0000000E0")
                        c = Format(flipSign * calset.CubicFit.Coeff(1), "0.0000000E0")
                        d = Format(flipSign * calset.CubicFit.Coeff(0), "0.0000000E0")
                        If burnComp Or burnBoth Then
                            burnList.Add("CCA " & a)
                            burnList.Add("CCB " & b)
                            burnList.Add("CCC " & c)
                            burnList.Add("CCD " & d)
                        End If
                        If burnTension Or burnBoth Then
                            burnList.Add("TCA " & a)
                            burnList.Add("TCB " & b)
                            burnList.Add("TCC " & c)
                            burnList.Add("TCD " & d)
                        End If

                        burnList.Add("FIT C")
                    Else

                        a = Format(flipSign * calset.QuadraticFit.Coeff(2), "0.0000000E0")
                        b = Format(flipSign * calset.QuadraticFit.Coeff(1), "0.0000000E0")
                        c = Format(flipSign * calset.QuadraticFit.Coeff(0), "0.0000000E0")
                        If burnComp Or burnBoth Then
                            burnList.Add("CQA " & a)
                            burnList.Add("CQB " & b)
                            burnList.Add("CQC " & c)
                        End If
                        If burnTension Or burnBoth Then
                            burnList.Add("TQA " & a)
                            burnList.Add("TQB " & b)
                            burnList.Add("TQC " & c)
                        End If
                        burnList.Add("FIT Q")
                    End If
                Case ENUM_FIRMWARE_VERSION.vCSD
                    If burnCubic Then
                        a = Format(flipSign * calset.CubicFit.Coeff(3), "0.0000000E0")
                        b = Format(flipSign * calset.CubicFit.Coeff(2), "0.0000000E0")
                        c = Format(flipSign * calset.CubicFit.Coeff(1), "0.0000000E0")
                        d = Format(flipSign * calset.CubicFit.Coeff(0), "0.0000000E0")
                        If burnComp Or burnBoth Then
                            burnList.Add("CCA " & a)
                            burnList.Add("CCB " & b)
                            burnList.Add("CCC " & c)
                            burnList.Add("CCD " & d)
                        End If

                    Else
                        ' For vCSD a quadratic burn writes zero to CCA and moves the quadratic
                        ' terms into CCB to CCD. Tension flags are ignored.
                        a = Format(CDbl(0), "0.0000000E0")
                        b = Format(flipSign * calset.QuadraticFit.Coeff(2), "0.0000000E0")
                        c = Format(flipSign * calset.QuadraticFit.Coeff(1), "0.0000000E0")
                        d = Format(flipSign * calset.QuadraticFit.Coeff(0), "0.0000000E0")
                        If burnComp Or burnBoth Then
                            burnList.Add("CCA " & a)
                            burnList.Add("CCB " & b)
                            burnList.Add("CCC " & c)
                            burnList.Add("CCD " & d)
                        End If

                    End If
            End Select

            ' Moved
            ' Rev 3: from previous to here
            ' Rev 3: Move ck0 to end only for PCS v8d
            s = "CK0 " & Format(calset.ComputeK0FromCalSet, "0.0000000E0") & vbCr
            ' K0 is queued only on a Yes answer. s already ends with a carriage return, so
            ' BurnString sends it followed by a second one.
            If MsgBox("Do you want to burn K0?" & vbLf & s & vbLf & vbLf &
                    "(Click OK if you are burning an older calibration)", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                burnList.Add(s)
            End If

            ' SAVE goes last so it follows every coefficient. Only vCSD and v8D get it here.
            Select Case _firmware
                Case ENUM_FIRMWARE_VERSION.vCSD, ENUM_FIRMWARE_VERSION.v8D
                    burnList.Add("SAVE" & vbCr)
                Case ENUM_FIRMWARE_VERSION.v9C
                Case ENUM_FIRMWARE_VERSION.DQ4000
            End Select
            'for each line
            For Each cmd As String In burnList
                ' Each command waits for a reply line. A sensor that stops answering makes ReadTo
                ' time out, the remaining commands are not sent, and the exception is rethrown
                ' with its message only.
                BurnString(cmd & vbCr)
            Next
            ClearInBuffer()


        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open
            Hourglass.ReleaseHourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' Writes N-terms and FTA in a layout that depends on the firmware. v9C forces CN0 to 1, shifts
    ''' n0 and n1 into CN1 and CN2, and ignores n2. v9E writes CN2 down to CN0 and sets FTA to 0,
    ''' ignoring cta. The rest write CN0 and CN1 and ignore n2. For example, cta 21.37 gives "FTA
    ''' 2137".
    ''' </summary>
    Public Sub BurnN0N1(ByVal n0 As Double, ByVal n1 As Double, ByVal n2 As Double, ByVal cta As Double)
        Dim burnList As New List(Of String)
        Try
            Hourglass.ShowHourglass()

            ' Starts with portClosed- arrives with opened
            TryOpen()
            _queryType = ENUM_QUERY_TYPE.none
            Dim cmd As String

            'Rev 6-22-11
            thisPort.ReceivedBytesThreshold = 1000

            Select Case _firmware
                Case ENUM_FIRMWARE_VERSION.v9C

                    cmd = "CN0 1" & " " + vbCr
                    BurnString(cmd)

                    cmd = "CN1 " & n0.ToString("0.0000000E0") & vbCr
                    BurnString(cmd)

                    cmd = "CN2 " & n1.ToString("0.0000000E0") & vbCr
                    BurnString(cmd)

                    cmd = "FTA " & (cta * 100).ToString("0") & vbCr
                    BurnString(cmd)

                Case ENUM_FIRMWARE_VERSION.v9E

                    cmd = "CN2 " & n2.ToString("0.0000000E0") & vbCr
                    BurnString(cmd)

                    cmd = "CN1 " & n1.ToString("0.0000000E0") & vbCr
                    BurnString(cmd)

                    cmd = "CN0 " & n0.ToString("0.0000000E0") & vbCr
                    BurnString(cmd)

                    cmd = "FTA 0" & vbCr
                    BurnString(cmd)

                Case Else
                    cmd = "CN0 " & n0.ToString("0.0000000E0") & vbCr
                    BurnString(cmd)

                    cmd = "CN1 " & n1.ToString("0.0000000E0") & vbCr
                    BurnString(cmd)

                    cmd = "FTA " & (cta * 100).ToString("0") & vbCr
                    BurnString(cmd)
            End Select


            ClearInBuffer()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open
            Hourglass.ReleaseHourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the command, waits 200 ms and reads the reply up to a line feed. The reply is
    ''' discarded, so this only confirms that the sensor answered before the next command is sent.
    ''' </summary>
    Private Sub BurnString(str As String)
        SerialPortSlowWrite(str)
        Thread.Sleep(200)
        thisPort.ReadTo(vbLf)

    End Sub

    ''' <summary>
    ''' Resets the reading counter and averages, opens the port and starts the chosen query.
    ''' Exceptions are shown in a message box and not rethrown. For the streaming types the port
    ''' stays open, and each reply is handled by thisPort_DataReceived.
    ''' </summary>
    Public Overridable Sub StartQuery(ByVal qType As ENUM_QUERY_TYPE)
        _noOfReadings = 0
        w0Avg = New clsWeightedMovingAverage(_readingsToAverage, _loadCapacity / 100.0)
        Dim i As Byte

        For i = 0 To 3
            s0Avg(i).Reset()
        Next i

        Try
            TryOpen()      '- starts with portClosed- arrives with portOpen
            Select Case qType
                Case ENUM_QUERY_TYPE.load
                    SyncLock _objLock
                        _queryType = qType
                    End SyncLock
                    ' The type is stored before the poll is written so the handler does not drop
                    ' the reply as none. A threshold of 1 raises DataReceived as soon as any byte
                    ' arrives.
                    thisPort.ReceivedBytesThreshold = 1
                    SerialPortSlowWrite(_o0w1)
                Case ENUM_QUERY_TYPE.loadFromCounts
                    SyncLock _objLock
                        _queryType = qType
                    End SyncLock
                    thisPort.ReceivedBytesThreshold = 1
                    SerialPortSlowWrite(_o0s1)

                ' Sends a bare carriage return, then CT0, waits one second and closes the port.
                ' _queryType is left unchanged.
                Case ENUM_QUERY_TYPE.hardwareTare         'Rev .98
                    thisPort.ReceivedBytesThreshold = 1000
                    SendCRToPort()
                    SerialPortSlowWrite("CT0" & vbCr)
                    Thread.Sleep(1000)
                    TryClose()


                Case ENUM_QUERY_TYPE.highspeedCounts         'Rev .98
                    SyncLock _objLock
                        _queryType = qType
                    End SyncLock
                    thisPort.ReceivedBytesThreshold = 1
                    SerialPortSlowWrite("O0S0" & vbCr)
            End Select

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "at StartQuery")
        End Try
    End Sub
    ''' <summary>
    ''' Clearing the type first makes the handler ignore any reply still arriving. The carriage
    ''' return and the close are tried, and their errors are swallowed.
    ''' </summary>
    Public Sub StopQuery()       'Becomes portClosed
        SyncLock _objLock
            _queryType = ENUM_QUERY_TYPE.none
        End SyncLock
        Try
            thisPort.Write(vbCr)
            TryClose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads the type under the lock, then parses without holding it. Both polled cases send their
    ''' next poll in Finally, so every reply, even one that fails to parse, triggers another request
    ''' while the query runs.
    ''' </summary>
    Protected Overridable Sub thisPort_DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs) Handles thisPort.DataReceived
        Dim str As String = String.Empty
        isAlive_ = True

        Dim parsed() As String
        Dim tmpType As ENUM_QUERY_TYPE
        SyncLock _objLock
            tmpType = _queryType
        End SyncLock

        If tmpType = ENUM_QUERY_TYPE.none Then Exit Sub


        Select Case tmpType
            Case ENUM_QUERY_TYPE.load

                Try
                    ' ReadTo blocks until a carriage return. Discarding the rest of the buffer
                    ' means only this reply is counted, and any older backlog is dropped.
                    str = thisPort.ReadTo(vbCr).Trim
                    thisPort.DiscardInBuffer()
                    If str Is Nothing Then Exit Try


                    parsed = str.Trim.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                    If parsed.Length >= 1 AndAlso IsNumeric(parsed(0)) Then

                        ' The first field must be numeric, but the last field is the value
                        ' averaged: "12 3456" splits into {"12","3456"} and adds 3456.
                        w0Avg.NewValue(Val(parsed(parsed.Length - 1)))
                        If _noOfReadings < _readingsToAverage Then
                            _noOfReadings += 1
                            isAlive_ = False
                        End If



                    End If
                Catch ex As Exception
                Finally
                    ' StopQuery may have closed the port meanwhile; the poll is then not sent.
                    Try
                        ' A poll is sent even when parsing failed, so one bad reply does not stop
                        ' the stream.
                        SerialPortSlowWrite(_o0w1)
                    Catch ex As Exception
                    End Try
                End Try
            Case ENUM_QUERY_TYPE.loadFromCounts

                Try
                    str = thisPort.ReadTo(vbCr).Trim
                    ' A first line starting with upper-case A is skipped and the next line is used
                    ' instead.
                    If str.StartsWith("A") Then str = thisPort.ReadTo(vbCr).Trim
                    thisPort.DiscardInBuffer()
                    parsed = str.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)
                    If parsed.Length >= 4 Then

                        For ch As Byte = 0 To 3
                            s0Avg(ch).NewValue(Convert.ToDouble(parsed(ch)))
                        Next ch
                        ' Only v9E and v9P fill _s0Data and raise S0DataReceived. The other listed
                        ' firmware only feed w0Avg, and firmware not listed update only the four
                        ' count averages.
                        Select Case _firmware
                            Case ENUM_FIRMWARE_VERSION.v8D, ENUM_FIRMWARE_VERSION.v9C, ENUM_FIRMWARE_VERSION.vCSD, ENUM_FIRMWARE_VERSION.DQ4000
                                w0Avg.NewValue(Convert.ToDouble(parsed(5)))
                            Case ENUM_FIRMWARE_VERSION.v9E, ENUM_FIRMWARE_VERSION.v9P
                                ' Return inside the Try still runs Finally, so the next poll is
                                ' sent even for a short reply.
                                If parsed.Length < 6 Then Return  '' do nothing if not-enough counts
                                w0Avg.NewValue(Convert.ToDouble(parsed(5)))
                                With _s0Data
                                    .cc = s0Avg(0).Average
                                    .cx = s0Avg(1).Average
                                    .cr = s0Avg(2).Average
                                    .tc = s0Avg(3).Average
                                    ' A w0Avg average of 12345 gives wh = 12.345.
                                    .wh = w0Avg.Average / 1000 '- convert first to kg from grams
                                    .ccPeak = Math.Max(.ccPeak, .cc)
                                    .cxPeak = Math.Max(.cxPeak, .cx)
                                    .crPeak = Math.Max(.crPeak, .cr)
                                    .tcPeak = Math.Max(.tcPeak, .tc)
                                    .whPeak = Math.Max(.whPeak, .wh)
                                    .ccLow = Math.Min(.ccLow, .cc)
                                    .cxLow = Math.Min(.cxLow, .cx)
                                    .crLow = Math.Min(.crLow, .cr)
                                    .tcLow = Math.Min(.tcLow, .tc)
                                    .whLow = Math.Min(.whLow, .wh)

                                    ' For example, a peak of 1010 and a low of 990 give a noise of
                                    ' 20. Before ResetPeakAndLow is first called, peak and low
                                    ' start at 0, so they include 0.
                                    .ccNoise = Math.Abs(.ccPeak - .ccLow)
                                    .cxNoise = Math.Abs(.cxPeak - .cxLow)
                                    .crNoise = Math.Abs(.crPeak - .crLow)
                                    .tcNoise = Math.Abs(.tcPeak - .tcLow)
                                    .whNoise = Math.Abs(.whPeak - .whLow)

                                End With
                                RaiseEvent S0DataReceived(_s0Data)
                        End Select
                    End If
                Catch ex As Exception

                Finally
                    Try
                        SerialPortSlowWrite(_o0s1)
                    Catch ex As Exception
                    End Try

                End Try
            ' Unlike the polled cases, nothing is discarded and nothing is written back. Each
            ' event handles one line, and other buffered lines wait for the next event.
            Case ENUM_QUERY_TYPE.highspeedCounts

                Try
                    str = thisPort.ReadTo(vbCr).Trim
                    parsed = str.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)
                    ' Values here are raw, not averaged. Peaks and lows are not updated, and wh is
                    ' field 5 divided by 1000, as in the counts case.
                    If parsed.Length >= 6 Then
                        With _s0Data
                            .cc = Convert.ToDouble(parsed(0))
                            .cx = Convert.ToDouble(parsed(1))
                            .cr = Convert.ToDouble(parsed(2))
                            .tc = Convert.ToDouble(parsed(3))
                            .wh = Convert.ToDouble(parsed(5)) / 1000 '- convert first to kg from grams
                        End With
                        RaiseEvent S0DataReceived(_s0Data)
                    End If
                Catch ex As Exception

                End Try

        End Select

    End Sub
    ''' <summary>
    ''' Setting the value replaces all five averages, so the history they held is lost. A negative
    ''' value makes CUShort throw OverflowException.
    ''' </summary>
    Public Overridable Property ReadingsToAverage() As Short
        Get
            Return CShort(_readingsToAverage)
        End Get
        Set(ByVal value As Short)
            _readingsToAverage = CUShort(value)
            w0Avg = New clsWeightedMovingAverage(_readingsToAverage, _loadCapacity / 100.0)
            Dim i As Byte
            For i = 0 To 3
                s0Avg(i) = New clsWeightedMovingAverage(_readingsToAverage, 10.0)
            Next i
        End Set
    End Property
    Public ReadOnly Property LoadCapacity() As Short
        Get
            Return CShort(_loadCapacity)
        End Get
    End Property
    ''' <summary>
    ''' Reads counts synchronously and returns the four channel averages. Clearing _queryType makes
    ''' the event handler ignore the replies, and the 30000 threshold keeps DataReceived from firing
    ''' during the loop. The only exit other than the return is an exception, such as a ReadTo
    ''' timeout.
    ''' </summary>
    Public Overridable Function GetCalibrationCounts() As Double()
        Dim local(3) As Double

        Dim str As String
        Dim strbits() As String


        _queryType = ENUM_QUERY_TYPE.none
        w0Avg.Reset()

        Dim j As Byte
        For j = 0 To 3
            s0Avg(j).Reset()
        Next j

        Try
            Hourglass.ShowHourglass()

            ' Starts with portClosed- arrives with portClosed

            TryOpen()
            With thisPort
                ' Read as quickly as possible for the calibration counts
                ' Rev 6: Was 1000
                .ReceivedBytesThreshold = 30000 '- Flush buffer to avoid buffer overflow
                .DiscardInBuffer()

                SerialPortSlowWrite(_o0s1)

                Dim c As Int16 = 0

                While True
                    str = .ReadTo(vbCr).Trim
                    If str.StartsWith("A") Then str = .ReadTo(vbCr).Trim
                    .DiscardInBuffer()
                    strbits = str.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                    If strbits.Length >= 4 Then
                        ' CDbl follows the current culture, so a reply with a decimal point fails
                        ' in a culture that uses a comma, and the whole call reports "Error
                        ' reading port."
                        For i As UShort = 0 To CUShort(s0Avg.Length - 1)
                            s0Avg(i).NewValue(CDbl(strbits(i)))
                        Next i
                        Select Case _firmware
                            Case ENUM_FIRMWARE_VERSION.v8D, ENUM_FIRMWARE_VERSION.v9C, ENUM_FIRMWARE_VERSION.v9E, ENUM_FIRMWARE_VERSION.vCSD, ENUM_FIRMWARE_VERSION.DQ4000, ENUM_FIRMWARE_VERSION.v9P
                                ' w0Avg is fed when the load field is there, but the load is not returned.
                                If strbits.Length > 5 Then w0Avg.NewValue(Val(strbits(5)))
                            Case Else
                        End Select
                        c += 1
                        ' With _readingsToAverage at 5, the first poll plus four re-polls give
                        ' five replies, and the fifth returns the averages. Replies with fewer
                        ' than four fields are not counted and send no new poll.
                        If c = _readingsToAverage Then
                            For i As UShort = 0 To CUShort(s0Avg.Length - 1)

                                local(i) = s0Avg(i).Average
                            Next i
                            Return local
                        Else
                            SerialPortSlowWrite(_o0s1)
                        End If
                    End If
                End While

            End With
        Catch ex As Exception
            ' Every failure, including timeouts and parse errors, becomes the same message, and
            ' the original exception is dropped.
            Throw New Exception("Error reading port.")
        Finally
            TryClose()      '- arrives with begin and end port open
            Hourglass.ReleaseHourglass(False)
        End Try
    End Function

    ''' <summary>
    ''' Reads load synchronously, in the same way as GetCalibrationCounts, and returns the average
    ''' of the last field of each reply divided by 1000. Five readings of 2500 return 2.5.
    ''' </summary>
    Public Overridable Function ReadO0W1() As Double

        Dim str As String = String.Empty
        Dim temp() As String


        _queryType = ENUM_QUERY_TYPE.none
        w0Avg.Reset()

        Try
            Hourglass.ShowHourglass()

            TryOpen()      ' Starts with portClosed- arrives with portClosed
            With thisPort
                ' Read as quickly as possible for the calibration counts
                ' Rev 6: Was 1000
                .ReceivedBytesThreshold = 30000 '- Flush buffer to avoid buffer overflow
                .DiscardInBuffer()

                SerialPortSlowWrite(_o0w1)

                Dim c As Int16 = 0
                While True
                    str = .ReadTo(vbCr).Trim
                    If str.StartsWith("A") Then str = .ReadTo(vbCr).Trim
                    .DiscardInBuffer()
                    temp = str.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                    If temp.Length >= 1 Then
                        ' Double.Parse follows the current culture and throws on a non-numeric
                        ' field, which ends the loop with "Error reading port."
                        w0Avg.NewValue(Double.Parse(temp(temp.Length - 1)))

                        c += 1
                        If c = _readingsToAverage Then
                            Return w0Avg.Average / 1000.0
                        Else
                            SerialPortSlowWrite(_o0w1)
                        End If
                    End If
                End While

            End With
        Catch ex As Exception
            Throw New Exception("Error reading port.")
        Finally
            TryClose()      '- arrives with begin and end port open
            Hourglass.ReleaseHourglass(False)
        End Try

    End Function
    ''' <summary>
    ''' Raises the threshold so the reply does not trigger DataReceived, sends a carriage return,
    ''' waits 500 ms, discards the input by default and restores the previous threshold.
    ''' </summary>
    Private Sub SendCRToPort(Optional ByVal discard As Boolean = True)
        With thisPort
            Dim rtb As Integer = .ReceivedBytesThreshold
            .ReceivedBytesThreshold = 1000
            .Write(vbCr)
            Thread.Sleep(500)
            If discard Then .DiscardInBuffer()
            .ReceivedBytesThreshold = rtb
        End With
    End Sub
    ''' <summary>
    ''' Returns newName only when the SS1 read-back equals it, and an empty string otherwise or on
    ''' error. _sensorName takes the read-back even when it differs. Under Option Compare Text the
    ''' comparison ignores case, so "ab12" matches "AB12".
    ''' </summary>
    Public Function BurnSerialNo(ByVal newName As String) As String
        Dim burnt As String = String.Empty

        Try
            TryOpen()      ' Starts with portClosed- arrives with portClosed

            With thisPort
                .ReceivedBytesThreshold = 1000
                SerialPortSlowWrite("CS1 " & newName & vbCr)
                Thread.Sleep(500)
                .DiscardInBuffer()
                SerialPortSlowWrite("SS1" & vbCr)
                Dim str As String = thisPort.ReadTo(vbCr).Trim
                thisPort.DiscardInBuffer()

                _sensorName = str
                If _sensorName = newName Then burnt = _sensorName
                ' SAVE is sent only for vCSD and DQ4000, after the read-back, and its reply is not
                ' read.
                Select Case _firmware
                    Case ENUM_FIRMWARE_VERSION.vCSD, ENUM_FIRMWARE_VERSION.DQ4000
                        'Burn New Name
                        SerialPortSlowWrite("SAVE" & vbCr)
                    Case ENUM_FIRMWARE_VERSION.v9C

                    Case ENUM_FIRMWARE_VERSION.v9E

                    Case Else

                End Select
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open
        End Try
        Return burnt
    End Function
    ''' <summary>
    ''' Same sequence as BurnSerialNo, using the lower-case cs0 and ss0 commands. _sku is replaced
    ''' by whatever the sensor returns.
    ''' </summary>
    Public Function BurnSKU(ByVal sku As String) As String
        Dim burnt As String = String.Empty

        Try
            TryOpen()      ' Starts with portClosed- arrives with portClosed

            With thisPort
                .ReceivedBytesThreshold = 1000
                SerialPortSlowWrite("cs0 " & sku & vbCr)
                Thread.Sleep(500)
                .DiscardInBuffer()
                SerialPortSlowWrite("ss0" & vbCr)
                Dim str As String = thisPort.ReadTo(vbCr).Trim
                thisPort.DiscardInBuffer()

                _sku = str
                If _sku = sku Then burnt = _sku
                Select Case _firmware
                    Case ENUM_FIRMWARE_VERSION.vCSD, ENUM_FIRMWARE_VERSION.DQ4000
                        SerialPortSlowWrite("SAVE" & vbCr)
                    Case ENUM_FIRMWARE_VERSION.v9C

                    Case ENUM_FIRMWARE_VERSION.v9E

                    Case Else

                End Select
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open
        End Try
        Return burnt
    End Function
    Public Function BurnLoadCapacity(ByVal lc As UInt16) As UInt16
        Dim burnt As UInt16

        Try
            Hourglass.ShowHourglass()
            TryOpen()     ' Starts with portClosed- arrives with portClosed


            With thisPort
                .ReceivedBytesThreshold = 1000
                ' A capacity of 0 is burned as 1.
                If lc = 0 Then lc = 1
                SerialPortSlowWrite("CLC " & Convert.ToString(lc) & vbCr)

                Thread.Sleep(500)
                .DiscardInBuffer()
                SerialPortSlowWrite("SLC" & vbCr)
                Thread.Sleep(500)
                Dim str As String = thisPort.ReadTo(vbCr).Trim
                thisPort.DiscardInBuffer()
                ' The read-back replaces _loadCapacity, but w0Avg keeps its old second argument
                ' until StartQuery or the ReadingsToAverage setter rebuilds it. A negative
                ' read-back makes CUShort throw, and the method returns 0.
                _loadCapacity = CInt(Val(str))
                burnt = CUShort(_loadCapacity)

                Select Case _firmware
                    Case ENUM_FIRMWARE_VERSION.vCSD, ENUM_FIRMWARE_VERSION.DQ4000
                        SerialPortSlowWrite("SAVE" & vbCr)
                    Case ENUM_FIRMWARE_VERSION.v9C

                    Case ENUM_FIRMWARE_VERSION.v9E

                    Case Else

                End Select

            End With
        Catch ex As Exception
            MsgBox(ex.Message)
            burnt = 0
        Finally
            TryClose()      '- arrives with begin and end port open
            Hourglass.ReleaseHourglass(False)
        End Try
        Return burnt
    End Function
    ''' <summary>
    ''' Sends k0 exactly as given and returns the raw SK0 reply, empty on error. No SAVE is sent.
    ''' </summary>
    Public Function BurnK0(ByVal k0 As String) As String
        Dim burnt As String = String.Empty

        Try
            TryOpen()      ' Starts with portClosed- arrives with portClosed
            With thisPort
                .ReceivedBytesThreshold = 1000
                SerialPortSlowWrite("CK0 " + k0 + vbCr)
                Thread.Sleep(500)
                .DiscardInBuffer()
                SerialPortSlowWrite("SK0" & vbCr)
                burnt = thisPort.ReadTo(vbCr).Trim
                thisPort.DiscardInBuffer()
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open
        End Try
        Return burnt
    End Function


#Region "Port Manipulation"
    Public ReadOnly Property IsOpen As Boolean
        Get
            Return thisPort.IsOpen
        End Get
    End Property
    ''' <summary>
    ''' A single discard with no wait; bytes still in transit may arrive afterwards.
    ''' </summary>
    Public Sub Flush()
        If thisPort.IsOpen Then thisPort.DiscardInBuffer()
    End Sub

    ''' <summary>
    ''' When the port is already open, it only drains input: the loop ends once no byte has arrived
    ''' during a 200 ms pause, so a sensor still streaming keeps it waiting. Otherwise it tries to
    ''' open, drains, and handles repeated failure as described below.
    ''' </summary>
    Protected Sub TryOpen()
        ' Nothing to attempt if there is no port.
        If thisPort Is Nothing Then Exit Sub
        If thisPort.IsOpen Then
            Do
                thisPort.DiscardInBuffer()
                Thread.Sleep(200)
            Loop Until thisPort.BytesToRead = 0
        Else
            Do
                ' Reset inside the outer loop so each Retry gets six fresh attempts, each followed
                ' by a WTIME pause.
                Dim attempts As Byte = 0
                Do
                    Try
                        thisPort.Open()
                        Do
                            thisPort.DiscardInBuffer()
                            Thread.Sleep(200)
                        Loop Until thisPort.BytesToRead = 0
                    Catch ex As Exception
                    End Try
                    attempts += 1
                    Thread.Sleep(WTIME)

                Loop Until thisPort.IsOpen Or attempts >= 6


                If thisPort.IsOpen = False Then
                    ' The hourglass is released before the prompt so the message box is usable.
                    Hourglass.ReleaseHourglass(True)
                    ' Retry starts another six open attempts and Cancel throws.
                    Dim x As MsgBoxResult = MsgBox("Error opening " + thisPort.PortName, _
                                        MsgBoxStyle.RetryCancel Or MsgBoxStyle.Question)

                    If x = MsgBoxResult.Cancel Then Throw New Exception("Error opening " & thisPort.PortName)
                Else

                    Exit Do
                End If
            Loop
        End If

    End Sub
    ''' <summary>
    ''' Drains and closes in up to MAX_ATTEMPTS rounds, checking IsOpen up to 15 times at WTIME
    ''' intervals (about 2.25 s) in each round. Close errors are swallowed. A port still open
    ''' afterwards raises an exception.
    ''' </summary>
    Protected Sub TryClose()
        Dim attempts As Int16 = 0
        Dim tries As Int16 = 0
        If thisPort Is Nothing Then Exit Sub

        If thisPort.IsOpen Then
            Do
                Try
                    attempts += 1S
                    Do
                        thisPort.DiscardInBuffer()
                        Thread.Sleep(200)
                    Loop Until thisPort.BytesToRead = 0
                    thisPort.Close()
                    ' close again to further clear buffer

                    tries = 0
                    Do
                        Thread.Sleep(WTIME)
                        tries += 1S

                    Loop While thisPort.IsOpen = True And tries < 15


                Catch ex As Exception
                End Try
            Loop While thisPort.IsOpen = True And attempts < MAX_ATTEMPTS


            'Throw an error if thisPort's not closed.
            If thisPort.IsOpen = True Then
                Throw New Exception("Error closing " & thisPort.PortName)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Takes at least 200 ms and repeats until a pause passes with nothing received. It needs an
    ''' open port, because DiscardInBuffer throws on a closed one.
    ''' </summary>
    Private Sub ClearInBuffer()
        Do
            thisPort.DiscardInBuffer()
            Thread.Sleep(200)
        Loop Until thisPort.BytesToRead = 0
    End Sub
    ''' <summary>
    ''' Only acts on an open port. While the type is cleared it sends a carriage return and reads up
    ''' to 8000 bytes at a time until nothing is waiting, then restores the saved type.
    ''' </summary>
    Public Sub FlushThisPort()
        Dim discard(8000) As Byte

        Hourglass.ShowHourglass()
        Dim savedQuery As ENUM_QUERY_TYPE = _queryType

        With thisPort
            If .IsOpen Then
                _queryType = ENUM_QUERY_TYPE.none
                .Write(vbCr)
                Do
                    .Read(discard, 0, 8000)
                Loop Until .BytesToRead = 0
                _queryType = savedQuery
            End If
        End With
        Hourglass.ReleaseHourglass(False)
    End Sub
#End Region

#Region "Utility"
    ''' <summary>
    ''' Sends one query and returns its reply, or defString. Without a "$" prefix the reply must be
    ''' numeric, and with it any reply except "E" is accepted; the comparison ignores case, so "e"
    ''' also counts. Any exception, including a timeout, returns defString. For example, "SQA"
    ''' answered by "1.23E-05" returns that text.
    ''' </summary>
    Private Function ReadBurntValue(ByVal strToWrite As String, ByVal defString As String) As String

        Dim qLocal As Boolean = True
        Dim result As String
        Dim localString As String

        Try
            ' remove indicator of local vs. burnt value
            If strToWrite.StartsWith("$") Then
                qLocal = False
                strToWrite = strToWrite.Replace("$", String.Empty)
            End If
            SerialPortSlowWrite(strToWrite)
            Thread.Sleep(100)
            localString = thisPort.ReadTo(vbCr).Trim
            thisPort.DiscardInBuffer()
            If qLocal Then
                If IsNumeric(localString) Then
                    result = localString
                Else
                    result = defString
                End If
            Else
                If localString = "E" Then
                    result = defString
                Else
                    result = localString
                End If
            End If

        Catch ex As Exception
            result = defString
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Each character goes out in its own Write call, and the WTIME write timeout applies to each
    ''' call.
    ''' </summary>
    Protected Sub SerialPortSlowWrite(ByVal str As String)
        For Each c As Char In str
            thisPort.Write(c)
        Next
    End Sub
#End Region
    'Rev 7
    Public Overridable Sub Close()
        TryClose()
    End Sub
    ''' <summary>
    ''' Sends CPS, waits one second and discards the reply without checking it. The cached value is
    ''' updated regardless of what the sensor answered.
    ''' </summary>
    Public Sub BurnCPS(cps As UInt16)
        Dim a As String = String.Empty


        Try
            TryOpen() 'For BurnParams,  starts with portClosed- arrives with portClosed
            With thisPort
                'Rev 6-22-11
                .ReceivedBytesThreshold = 1000
                Dim cmd As String

                cmd = "CPS " & cps.ToString + vbCr
                SerialPortSlowWrite(cmd)
                Thread.Sleep(1000)
                .DiscardInBuffer()


                _cps = cps

            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as BurnCPS, for CSS.
    ''' </summary>
    Public Sub BurnCSS(css As UInt16)
        Dim a As String = String.Empty


        Try
            TryOpen() 'For BurnParams,  starts with portClosed- arrives with portClosed

            With thisPort
                'Rev 6-22-11
                .ReceivedBytesThreshold = 1000
                Dim cmd As String
                cmd = "CSS " & css.ToString + vbCr
                SerialPortSlowWrite(cmd)
                Thread.Sleep(1000)
                .DiscardInBuffer()


                _css = css

            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open

        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as BurnCPS, for CLA.
    ''' </summary>
    Public Sub BurnCLA(cla As UInt16)
        Dim a As String = String.Empty


        Try
            TryOpen() 'For BurnParams,  starts with portClosed- arrives with portClosed

            With thisPort
                'Rev 6-22-11
                .ReceivedBytesThreshold = 1000
                Dim cmd As String
                cmd = "CLA " & cla.ToString + vbCr
                SerialPortSlowWrite(cmd)
                Thread.Sleep(1000)
                .DiscardInBuffer()


                _cla = cla

            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open

        End Try
    End Sub
    ''' <summary>
    ''' The text is sent as given with no read-back, and _ck0 is not updated.
    ''' </summary>
    Public Sub BurnCK0(ck0 As String)
        Dim a As String = String.Empty


        Try
            TryOpen()      ' Starts with portClosed- arrives with portClosed
            With thisPort
                'Rev 6-22-11
                .ReceivedBytesThreshold = 1000

                Dim cmd As String

                cmd = "CK0 " & ck0 & vbCr
                SerialPortSlowWrite(cmd)
                Thread.Sleep(1000)
                .DiscardInBuffer()
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open

        End Try
    End Sub

#Region "Parameter"
    Public ReadOnly Property CPS As UInt16
        Get
            Return _cps
        End Get
    End Property
    Public ReadOnly Property CSS As UInt16
        Get
            Return _css
        End Get
    End Property
    Public ReadOnly Property CLA As UInt16
        Get
            Return _cla
        End Get
    End Property
    Public ReadOnly Property CK0 As Double
        Get
            Return _ck0
        End Get
    End Property

    ''' <summary>
    ''' The sentinels make the first sample after a reset become both peak and low: a first cc of
    ''' 500 gives peak 500, low 500 and noise 0.
    ''' </summary>
    Friend Sub ResetPeakAndLow()
        With _s0Data
            .ccPeak = -1e10
            .crPeak = -1e10
            .cxPeak = -1e10
            .tcPeak = -1e10
            .whPeak = -1e10

            .ccLow = 1e10
            .crLow = 1e10
            .cxLow = 1e10
            .tcLow = 1e10
            .whLow = 1e10

            .ccNoise = 0
            .crNoise = 0
            .cxNoise = 0
            .tcNoise = 0
            .whNoise = 0
        End With
    End Sub
    ''' <summary>
    ''' Does nothing for any firmware except v9P, returning before the port is opened. The FT0 reply
    ''' is discarded.
    ''' </summary>
    Public Sub ForceTareCounts(tareCounts As Long)
        Select Case _firmware
            Case ENUM_FIRMWARE_VERSION.v9P
            Case Else
                Return
        End Select

        Try
            TryOpen() 'For BurnParams,  starts with portClosed- arrives with portClosed

            With thisPort
                'Rev 6-22-11
                .ReceivedBytesThreshold = 1000
                Dim cmd As String

                cmd = "FT0 " & tareCounts.ToString & vbCr
                SerialPortSlowWrite(cmd)
                Thread.Sleep(500)
                .DiscardInBuffer()

            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open

        End Try

    End Sub
    ''' <summary>
    ''' Sent for every firmware, and its reply is discarded.
    ''' </summary>
    Public Sub BurnFAZ(fazCounts As Long)

        Try
            TryOpen() 'For BurnParams,  starts with portClosed- arrives with portClosed

            With thisPort
                'Rev 6-22-11
                .ReceivedBytesThreshold = 1000
                Dim cmd As String
                cmd = "FAZ " & fazCounts.ToString & vbCr
                SerialPortSlowWrite(cmd)
                Thread.Sleep(500)
                .DiscardInBuffer()

            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            TryClose()      '- arrives with begin and end port open

        End Try

    End Sub

    ''' <summary>
    ''' Expects the port to be open already, since only the constructor calls it between TryOpen and
    ''' TryClose. A read timeout propagates to the caller, and an empty reply returns String.Empty.
    ''' </summary>
    Public Function GetCommandResponse(cmd As String) As String
        Dim result As String
        SerialPortSlowWrite(cmd & vbCr)
        result = thisPort.ReadTo(vbCr).Trim
        thisPort.DiscardInBuffer()
        If Len(result) = 0 Then
            Return String.Empty
        End If
        Return result.Trim
    End Function


#End Region

End Class
