' A serial-port driver for a load gauge. It reads the gauge's identity, streams force readings as
' events, and sends calibration commands. The constructor opens the port, asks for model, ID,
' units and load capacity, then closes it again. Streaming works as a chain: StartQuery(load)
' sends one "W" request, and each DataReceived reply yields a time-stamped packet and sends the
' next "W", until StopQuery clears _queryType. The calibration and burn methods each open the
' port, write commands with fixed pauses, collect or drop the replies, and close. Option Compare
' Text makes `=` string tests such as _subModel = "DI-100" case-insensitive.
Option Compare Text
Imports System.IO.Ports
Imports LvCurveFitLib

Public Class clsLsFcmCalibrate
	Inherits clsLsDevice

	''' <summary>
	''' Any MODEL reply that does not contain "DI-1000" is treated as DI-100. This value picks the
	''' reference voltage and resolution used in CalibrateAndBurn.
	''' </summary>
	Protected _subModel As String 'DI-100 or DI-1000

	''' <summary>
	''' WithEvents rebinds thisPort_DataReceived each time CreateThisPort assigns a new port.
	''' </summary>
	Protected WithEvents thisPort As SerialPort = Nothing

	Private serialNo_ As String
	Private partNo_ As String

	''' <summary>
	''' The number of non-empty replies ReadO0S1 consumes before it returns. It is loaded from the
	''' ini file, with a default of 50.
	''' </summary>
	Private _readingsToAverage As Int16
	''' <summary>
	''' Replies are split on these characters with empty entries removed, and only the first token
	''' is used. For example, "12.34&lt;Tab&gt;lbf" gives p(0) = "12.34".
	''' </summary>
	Protected delimiters() As Char = ("A" + ControlChars.Cr + ControlChars.Lf + ControlChars.Tab + Space(1)).ToCharArray()

	Public tag As String ''user defined name

	Public Event PortException(ByVal message As String)

	''' <summary>
	''' The constructor replaces this with the LC reply when that reply is positive, and otherwise
	''' with 1.0. CalibrateAndBurn scales the mV/V result by it.
	''' </summary>
	Private _loadCapacity As Double = 10
	Private Const WTIME As Int32 = 150
	Private Const MAX_ATTEMPTS As Int32 = 2
	''' <summary>
	''' Set True by every DataReceived event and by a successful constructor. StartQuery resets it
	''' to False, so it shows whether replies arrived since the last start.
	''' </summary>
	Public isPortAlive_ As Boolean = False


	'sensor object
	Protected _sensorId As UInt16 = 0

	''' <summary>
	''' A single-reading request used by ReadO0S1. o0w1 is the streaming request, re-sent after each
	''' reply.
	''' </summary>
	Private Const o0s1 As String = "R" & ControlChars.Cr
	Private Const o0w1 As String = "W" & ControlChars.Cr
	Protected _startTime As Date = Nothing
	''' <summary>
	''' The stopwatch gives monotonic elapsed milliseconds, which are added to _startTime so time
	''' stamps do not depend on clock changes during a run.
	''' </summary>
	Protected _timeStampStopwatch As New Stopwatch()

	Private _firmwareVersion As String
	Public calibratedUnits As String

	Public Event WData_Received(ByVal sensorId As UInt16, ByVal dataPacket As STRUCT_DATA_PACKET)

	''' <summary>
	''' One packet shared by all events. The handler fills only timeStamp and w; StartQuery resets
	''' peak and low to ∓1e6.
	''' </summary>
	Public dataPacket_ As STRUCT_DATA_PACKET


	Enum ENUM_QUERY_TYPE
		none = 0
		load = 3
		hardwareTare = 8
	End Enum

	''' <summary>
	''' Gates the DataReceived handler: only the load type produces packets or sends further
	''' requests.
	''' </summary>
	Protected _queryType As clsLsFcmCalibrate.ENUM_QUERY_TYPE = ENUM_QUERY_TYPE.none

	Public Structure STRUCT_DATA_PACKET
		Public timeStamp As Date
		Public w As Double
		Public peak As Double
		Public low As Double
		Public cc As Int64
	End Structure

	''' <summary>
	''' Shared by every instance, so packets from several gauges, whose events arrive on different
	''' port threads, are raised one at a time.
	''' </summary>
	Protected Shared lockObject As New Object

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
	''' Each query writes a command, reads up to CR (throwing after the 1 s ReadTimeout), then
	''' discards the rest so the next reply starts clean. Any failure closes the port, sets it to
	''' Nothing and rethrows.
	''' </summary>
	Public Sub New(ByVal comPort As String,
				   ByVal baudrate As UInt32,
				   ByVal model As Enum_LsDevice,
				   ByVal vidpid As String)

		MyBase.New(comPort, baudrate, model, vidpid)

		Dim resp As String
		Dim ini As New LvIniFile()
		_sensorId = Me.SensorId

		ini.Section = "FcmOptions"
		_readingsToAverage = ini.GetInteger("OperateReadingsToAverage", 50)

		Try
			CreateThisPort()

			Me.TryOpen()

			Me._queryType = ENUM_QUERY_TYPE.none

			Me.serialNo_ = ""
			Me.partNo_ = ""

			' A threshold this high stops DataReceived from firing on the short synchronous
			' replies below. _queryType is also none, so the handler would ignore them anyway.
			thisPort.ReceivedBytesThreshold = 1000

			SerialPortSlowWrite("MODEL" & vbCr)
			resp = thisPort.ReadTo(vbCr).Trim()
			thisPort.DiscardInBuffer()

			If (resp.Contains("DI-1000")) Then
				_subModel = "DI-1000"
			Else
				_subModel = "DI-100"
			End If

			SerialPortSlowWrite("ID" & vbCr)
			resp = thisPort.ReadTo(vbCr).Trim()
			thisPort.DiscardInBuffer()
			' An empty reply, or one starting with "??", is recorded as "Unknown".
			If Len(resp) = 0 OrElse resp.StartsWith("??") Then
				Me.serialNo_ = "Unknown"
			Else
				Me.serialNo_ = resp
			End If

			SerialPortSlowWrite("UNITS" & vbCr)
			resp = thisPort.ReadTo(vbCr).Trim()
			thisPort.DiscardInBuffer()
			calibratedUnits = resp

			SerialPortSlowWrite("LC" & vbCr)
			resp = thisPort.ReadTo(vbCr).Trim()
			thisPort.DiscardInBuffer()
			' Val parses the leading number, so "500 lbf" gives 500. A non-numeric reply gives 0,
			' which falls back to 1.0.
			If Val(resp) > 0 Then _loadCapacity = Val(resp) Else _loadCapacity = 1.0

			isPortAlive_ = True
			Me.TryClose()

		Catch ex As Exception
			Try
				Me._queryType = ENUM_QUERY_TYPE.none
				Me.TryClose()
				isPortAlive_ = False
			Catch
			End Try
			thisPort = Nothing
			Throw ex
		Finally
		End Try

	End Sub

	''' <summary>
	''' Builds the port as 8 data bits, no parity, one stop bit and no handshake. A failure only
	''' returns False; no exception escapes.
	''' </summary>
	Private Function CreateThisPort() As Boolean

		Try
			thisPort = New SerialPort(PortName, BaudRate, Parity.None, 8, StopBits.One)
			thisPort.Handshake = Handshake.None
			thisPort.ReadBufferSize = 128000
			' Bounds every ReadTo and ReadLine; a silent device raises TimeoutException after 1 s.
			thisPort.ReadTimeout = 1000
			thisPort.WriteTimeout = WTIME
			thisPort.DiscardNull = True
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' For load, the port is flushed, the threshold is set to 10 bytes, and one "W" starts the
	''' request/reply chain. The time base is taken right after that write.
	''' </summary>
	Public Overridable Sub StartQuery(ByVal qType As ENUM_QUERY_TYPE)

		dataPacket_.peak = -10 ^ 6
		dataPacket_.low = +10 ^ 6
		Me.isPortAlive_ = False
		Try
			Hourglass.Show()
			Me.TryOpen()
			Select Case qType
				Case ENUM_QUERY_TYPE.load
					FlushThisPort()
					_queryType = qType
					thisPort.ReceivedBytesThreshold = 10
					SerialPortSlowWrite(o0w1)
					_startTime = DateTime.Now
					_timeStampStopwatch.Restart()
				Case ENUM_QUERY_TYPE.hardwareTare
					' The tare saves the active query type and sets none, so replies during the
					' tare are ignored. It then flushes, sends CT0 and restores the saved type, so
					' a running stream resumes.
					qType = _queryType
					_queryType = ENUM_QUERY_TYPE.none
					dataPacket_.peak = -10 ^ 6
					dataPacket_.low = +10 ^ 6
					FlushThisPort()
					thisPort.DiscardOutBuffer()
					SerialPortSlowWrite("CT0" & vbCr)
					_queryType = qType
				Case Else
			End Select

		Catch ex As Exception
			Throw ex
		Finally
			Hourglass.Release(False)
		End Try
	End Sub

	''' <summary>
	''' _queryType is cleared first so the handler stops re-sending "W". The flush then waits 1 s to
	''' drop replies still in flight before the port closes.
	''' </summary>
	Public Overridable Sub StopQuery()
		_queryType = ENUM_QUERY_TYPE.none
		FlushThisPort()
		thisPort.ReceivedBytesThreshold = 4
		_timeStampStopwatch.Stop()
		TryClose()
	End Sub

	''' <summary>
	''' Runs on the SerialPort event thread. Only the first line is used, and anything queued behind
	''' it is discarded, so a backlog never builds up.
	''' </summary>
	Protected Overridable Sub thisPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles thisPort.DataReceived

		isPortAlive_ = True
		Select Case _queryType
			Case ENUM_QUERY_TYPE.load
				Try
					Dim l As String = thisPort.ReadTo(ControlChars.Lf)
					thisPort.DiscardInBuffer()
					l = l.Trim()

					' Exit Sub inside Try still runs Finally, so empty or "Tared" lines also send
					' the next "W" and keep the chain going.
					If l.Length() = 0 Then Exit Sub

					If l.Contains("Tared") Then
						Exit Sub
					End If

					Dim p() As String = l.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)
					dataPacket_.timeStamp = _startTime.AddMilliseconds(_timeStampStopwatch.ElapsedMilliseconds)
					' Val returns 0 for non-numeric text. An empty token array throws, which the
					' empty Catch swallows before Finally sends the next request.
					dataPacket_.w = Val(p(0))
					SyncLock lockObject
						RaiseEvent WData_Received(_sensorId, dataPacket_)
					End SyncLock
				Catch ex As Exception
				Finally
					SerialPortSlowWrite(o0w1)
				End Try

			Case Else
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

	Public ReadOnly Property IsOpen() As Boolean
		Get
			Return thisPort.IsOpen
		End Get
	End Property
	''' <summary>
	''' The 1 s sleep lets bytes already in transit arrive before the discard. As a result, every
	''' TryOpen and TryClose on an open port takes at least a second. Does nothing when the port is
	''' closed.
	''' </summary>
	Public Sub FlushThisPort()

		With thisPort
			If .IsOpen Then
				Threading.Thread.Sleep(1000)
				.DiscardInBuffer()
			End If
		End With
	End Sub

	''' <summary>
	''' Does nothing when no port exists. An already open port is only flushed; if that flush
	''' throws, the port is closed and rebuilt. Otherwise it tries to open, then rebuilds the port
	''' and tries once more without asking, then offers Retry/Cancel. Cancel throws.
	''' </summary>
	Protected Sub TryOpen()
		Dim errMsg As String = String.Empty
		If thisPort Is Nothing Then Exit Sub

		Dim answer As Int16
		If thisPort.IsOpen Then
			Try
				FlushThisPort()
				Exit Sub
			Catch ex2 As Exception
				'if connection exists but gets wonky, close it and create a new port
				Try
					thisPort.Close()
				Catch
				End Try
				CreateThisPort()
			End Try
		End If

		Do
			Try
				thisPort.Open()
				FlushThisPort()
			Catch ex As Exception
				errMsg = ex.Message
			End Try

			If thisPort.IsOpen() Then Exit Sub

			Hourglass.Release(True)
			Try
				CreateThisPort()
				thisPort.Open()
				FlushThisPort()
				Exit Sub
			Catch
			End Try

			answer = MsgBox("Error opening " & thisPort.PortName & vbCrLf & errMsg, MsgBoxStyle.RetryCancel Or MsgBoxStyle.Question)
		Loop While answer <> MsgBoxResult.Cancel

		Throw New Exception("Error opening " & thisPort.PortName)
	End Sub
	''' <summary>
	''' Flushes, then closes, swallowing close errors. It still throws if the port reports itself
	''' open afterwards.
	''' </summary>
	Protected Sub TryClose()

		If thisPort IsNot Nothing Then
			If thisPort.IsOpen = False Then Exit Sub

			Try
				FlushThisPort()
				thisPort.Close()

			Catch ex As Exception
			End Try

			If thisPort.IsOpen = True Then
				Throw New Exception("Error closing " & thisPort.PortName)
			End If
		End If
	End Sub
	''' <summary>
	''' The port reference is cleared even when closing throws.
	''' </summary>
	Public Sub Dispose()
		If thisPort IsNot Nothing Then
			Try
				TryClose()
			Catch ex As Exception
				Throw ex
			Finally
				thisPort = Nothing
			End Try

		End If

	End Sub

	Public Sub CheckIfPortIsAlive()
	End Sub

	Public Property SensorId() As UInt16
		Get
			Return _sensorId
		End Get
		Set(ByVal value As UInt16)
			_sensorId = value
		End Set
	End Property

	''' <summary>
	''' Writes one character per Write call. With discardOutput, it waits 500 ms and drops whatever
	''' the device echoed, so replies to burn commands do not pile up in the buffer.
	''' </summary>
	Protected Sub SerialPortSlowWrite(ByVal str As String, Optional ByVal discardOutput As Boolean = False)
		For Each c As Char In str
			thisPort.Write(c)
		Next c
		If discardOutput Then
			Threading.Thread.Sleep(500)
			Dim dump As String = thisPort.ReadExisting()
		End If
	End Sub


	''' <summary>
	''' Lets derived classes raise WData_Received, since a VB event can be raised only by its
	''' declaring class.
	''' </summary>
	Protected Sub Do_WData_Received(ByVal sensorId As UInt16, ByVal dataPacket As STRUCT_DATA_PACKET)
		RaiseEvent WData_Received(sensorId, dataPacket)
	End Sub


	''' <summary>
	''' Opens the port directly, so it fails if already open; an error is passed on with its message,
	''' the port is closed and _loadCapacity stays unchanged.
	''' </summary>
	Public Sub BurnUnitsAndCapacity(ByVal units As String, ByVal capacity As Double)
		Try
			Hourglass.Show()
			thisPort.Open()
			' Two bare CRs, each followed by a 1 s pause, come before the commands. The capacity
			' is sent with two decimals, so 250 becomes "LC 250.00".
			SerialPortSlowWrite(vbCr)
			Threading.Thread.Sleep(1000)
			SerialPortSlowWrite(vbCr)
			Threading.Thread.Sleep(1000)
			SerialPortSlowWrite("UNITS " & units & vbCr)
			Threading.Thread.Sleep(1000)
			thisPort.DiscardInBuffer()
			SerialPortSlowWrite("LC " & capacity.ToString("0.00") & vbCr)
			Threading.Thread.Sleep(1000)
			thisPort.DiscardInBuffer()
			thisPort.Close()
			_loadCapacity = capacity
		Catch ex As Exception
			Throw New Exception(ex.Message)
		Finally
			Me.TryClose()
			Hourglass.Release(False)
		End Try
	End Sub

	''' <summary>
	''' Opens the port directly. Each ReadLine strips the LF, so "a\r\nb\r\n" builds "a\rb\r". The
	''' final replaces turn that into "a\r\nb\r\n".
	''' </summary>
	Public Function GetSettings() As String
		Hourglass.Show()
		Dim s As String = String.Empty
		thisPort.Open()
		Try
			SerialPortSlowWrite("SETTINGS" & vbCr)
			Threading.Thread.Sleep(1000)
			Do
				s = s + thisPort.ReadLine()
			Loop Until thisPort.BytesToRead = 0

		Finally
			thisPort.Close()
			Hourglass.Release(False)
		End Try
		Return s.Replace(vbLf, String.Empty).Replace(vbCr, vbCrLf)

	End Function

	''' <summary>
	''' A three-step dialog: "CAL 2", then "2PCAL" with the load to three decimals (0 gives
	''' "0.000"), then "C". After each step it waits 1 s and reads until the buffer is empty, and
	''' all replies are joined in order.
	''' </summary>
	Public Function CalZeroPoint(ByVal appliedLoad As Double) As String
		Hourglass.Show()
		Dim resp As String = String.Empty
		thisPort.Open()

		SerialPortSlowWrite("CAL 2" & vbCr)
		Threading.Thread.Sleep(1000)
		Do
			resp = resp + thisPort.ReadExisting()
		Loop Until thisPort.BytesToRead = 0
		SerialPortSlowWrite("2PCAL " & appliedLoad.ToString("0.000") & vbCr)
		Threading.Thread.Sleep(1000)
		Do
			resp = resp + thisPort.ReadExisting()
		Loop Until thisPort.BytesToRead = 0

		SerialPortSlowWrite("C")
		Threading.Thread.Sleep(1000)
		Do
			resp = resp + thisPort.ReadExisting()
		Loop Until thisPort.BytesToRead = 0
		thisPort.Close()
		Hourglass.Release(False)
		Return resp

	End Function

	''' <summary>
	''' Sends a single "C" with no CR, unlike most commands, and returns the reply text.
	''' </summary>
	Public Function CalPoint2Load() As String
		Hourglass.Show()
		Dim resp As String = String.Empty
		thisPort.Open()

		SerialPortSlowWrite("C")
		Threading.Thread.Sleep(1000)
		Do
			resp = resp + thisPort.ReadExisting()
		Loop Until thisPort.BytesToRead = 0

		thisPort.Close()
		Hourglass.Release(False)
		Return resp
	End Function

	''' <summary>
	''' Sends a single "Q" with no CR and returns whatever the device answers within about a second.
	''' </summary>
	Public Function AbandonCal() As String
		Hourglass.Show()
		Dim resp As String = String.Empty
		thisPort.Open()

		SerialPortSlowWrite("Q")
		Threading.Thread.Sleep(1000)
		Do
			resp = resp + thisPort.ReadExisting()
		Loop Until thisPort.BytesToRead = 0

		thisPort.Close()
		Hourglass.Release(False)
		Return resp
	End Function

	''' <summary>
	''' Sends "CAL m", then the mV value to four decimals, and returns both replies joined together.
	''' </summary>
	Public Function CalMvolt(ByVal mVolt As Double) As String
		Hourglass.Show()
		Dim resp As String = String.Empty
		thisPort.Open()

		SerialPortSlowWrite("CAL m" & vbCr)
		Threading.Thread.Sleep(1000)
		Do
			resp = resp + thisPort.ReadExisting()
		Loop Until thisPort.BytesToRead = 0

		SerialPortSlowWrite("mVolt " & mVolt.ToString("0.0000") & vbCr)
		Threading.Thread.Sleep(1000)
		Do
			resp = resp + thisPort.ReadExisting()
		Loop Until thisPort.BytesToRead = 0

		thisPort.Close()
		Hourglass.Release(False)
		Return resp
	End Function

	''' <summary>
	''' Sends "SS1" with the given text unchanged and returns the raw reply.
	''' </summary>
	Public Function BurnSs1(ByVal ss1 As String) As String
		Hourglass.Show()
		Dim resp As String = String.Empty
		thisPort.Open()

		SerialPortSlowWrite("SS1 " & ss1 & vbCr)
		Threading.Thread.Sleep(1000)
		Do
			resp = resp + thisPort.ReadExisting()
		Loop Until thisPort.BytesToRead = 0

		thisPort.Close()
		Hourglass.Release(False)
		Return resp
	End Function

	''' <summary>
	''' The high threshold and the none query type keep DataReceived out of the way. Each non-empty
	''' reply advances a count, and the first token of the Nth reply is returned, where N is
	''' _readingsToAverage. Any error, including a Double.Parse failure or a timeout, becomes "Error
	''' reading port.".
	''' </summary>
	Public Function ReadO0S1() As Double
		Dim resp As String = String.Empty
		_queryType = ENUM_QUERY_TYPE.none

		Try
			Hourglass.Show()
			Me.TryOpen()

			With thisPort
				.ReceivedBytesThreshold = 30000
				.DiscardInBuffer()
				SerialPortSlowWrite(o0s1)

				Dim cnt As Int16 = 0

				Do
					resp = .ReadTo(vbCr).Trim()
					.DiscardInBuffer()
					Dim p() As String = resp.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)
					If p.Length() >= 1 Then

						cnt = cnt + 1
						If (cnt = _readingsToAverage) Then
							Return Double.Parse(p(0))
						Else
							SerialPortSlowWrite(o0s1)
						End If
					Else
						SerialPortSlowWrite(o0s1)
					End If
				Loop
			End With
		Catch ex As Exception
			Throw New Exception("Error reading port.")
		Finally
			Me.TryClose()
			Hourglass.Release(False)
		End Try

	End Function

	Enum Enum_LOAD_DIRECTION
		TensionOnly
		CompressionOnly
		TensionOfUniversal
		CompressionOfUniversal
	End Enum

	''' <summary>
	''' Needs at least two elements in load and counts. For DI-100, the gain is forced to 68 and lsb
	''' = (3.51/2)/68/1048575 ≈ 2.4613e-8 V. For example, 100000 counts over 100 load units at
	''' capacity 1000 gives 2.4613e-8·1000·100000·1000/100/3.51 ≈ 7.01 mV/V. The other model uses
	''' the given gain, a 2^24 count range and an extra factor of 2. The result is returned ByRef
	''' even when doNotBurn makes the function return False.
	''' </summary>
	Public Function CalibrateAndBurn(ByVal load() As Double,
									 ByVal gain As UInt32,
									 ByVal counts() As Int64,
									 ByRef mVoltPerVolt As Double,
									 ByVal loaddirection As Enum_LOAD_DIRECTION,
									 ByVal doNotBurn As Boolean) As Boolean

		Dim C_Lsb As Int64
		Dim vref, lsb As Double

		If _subModel = "DI-100" Then
			vref = 3.51
			gain = 68
			C_Lsb = 1048575L
			lsb = (vref / 2.0) / gain / C_Lsb
			mVoltPerVolt = lsb * 1000 * (counts(1) - counts(0)) * _loadCapacity / (load(1) - load(0)) / vref
		Else
			vref = 5.05
			C_Lsb = 16777216L
			lsb = (vref / 2.0) / gain / C_Lsb
			mVoltPerVolt = (lsb * 1000 * (counts(1) - counts(0))) * _loadCapacity * 2.0 / (load(1) - load(0)) / vref
		End If

		If doNotBurn Then Return False

		Me.TryOpen()
		Me._queryType = ENUM_QUERY_TYPE.none
		Select Case loaddirection
			Case Enum_LOAD_DIRECTION.TensionOnly, Enum_LOAD_DIRECTION.CompressionOnly

				' Each write uses discardOutput, adding a 500 ms pause. The value goes out with
				' six decimals, for example "mVolt 7.012345".
				Me.SerialPortSlowWrite(String.Format("mVolt {0:f6}", mVoltPerVolt) & vbCr, True)
				Me.SerialPortSlowWrite(String.Format("mVolt2 {0:f6}", mVoltPerVolt) & vbCr, True)
				Me.SerialPortSlowWrite("ncal 1" & vbCr, True)

			Case Enum_LOAD_DIRECTION.TensionOfUniversal, Enum_LOAD_DIRECTION.CompressionOfUniversal

				' Only one direction is written: rising counts set mVolt and falling counts set
				' mVolt2.
				If counts(1) >= counts(0) Then
					Me.SerialPortSlowWrite(String.Format("mVolt {0:f6}", mVoltPerVolt) & vbCr, True)
				Else
					Me.SerialPortSlowWrite(String.Format("mVolt2 {0:f6}", mVoltPerVolt) & vbCr, True)
				End If

				Me.SerialPortSlowWrite("ncal 2" & vbCr, True)

				'gets around firmware bug
				Me.SerialPortSlowWrite("FAZ " & counts(0) & vbCr, True)
		End Select


		Threading.Thread.Sleep(1000)
		Me.SerialPortSlowWrite("CAL m" & vbCr, True)
		Me.TryClose()
		Return True

	End Function


	''' <summary>
	''' Writes the same value for both directions, then "CAL M" and "NCAL 1", in the reverse order
	''' of the other overload.
	''' </summary>
	Public Function CalibrateAndBurn(ByVal mVoltPerVolt As Double) As Boolean
		Me.TryOpen()
		Me._queryType = ENUM_QUERY_TYPE.none
		Me.SerialPortSlowWrite(String.Format("mVolt {0:f6}", mVoltPerVolt) & vbCr, True)
		Me.SerialPortSlowWrite(String.Format("mVolt2 {0:f6}", mVoltPerVolt) & vbCr, True)
		Threading.Thread.Sleep(1000)
		Me.SerialPortSlowWrite("CAL M" & vbCr, True)
		Me.SerialPortSlowWrite("NCAL 1" & vbCr, True)
		Me.TryClose()
		Return True
	End Function

	''' <summary>
	''' Returns only what one ReadExisting finds after a fixed 2 s wait, unlike GetSettings, which
	''' keeps reading lines.
	''' </summary>
	Public Function ReadFirmwareSettings() As String
		Try
			Hourglass.Show()
			Me.TryOpen()
			SerialPortSlowWrite("Settings" & vbCr)
			Threading.Thread.Sleep(2000)
			ReadFirmwareSettings = thisPort.ReadExisting()

		Catch ex As Exception
			Throw New Exception(ex.Message)
		Finally
			Me.TryClose()
			Hourglass.Release(False)
		End Try
	End Function
	Public Function ReadFirmwareVersion() As String

		Try
			Hourglass.Show()
			Me.TryOpen()
			SerialPortSlowWrite("?" & vbCr)
			Threading.Thread.Sleep(3000)
			Dim resp As String = thisPort.ReadExisting()

			'Example: #013C4.33-Version 4.33-Oct.24.2012-101274

			Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(resp, "version(.*)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
			If (m.Success) Then
				_firmwareVersion = m.Groups(1).Value.Trim().Replace("-", "")
			End If

		Catch ex As Exception
			Throw New Exception(ex.Message)
		Finally
			Me.TryClose()
			Hourglass.Release(False)
		End Try

		Return _firmwareVersion
	End Function

	''' <summary>
	''' Returns True as soon as the write succeeds; Finally still closes the port. An open failure,
	''' including a Cancel from the user, returns False.
	''' </summary>
	Public Function BurnFAZ(ByVal counts0 As Int64) As Boolean

		Try
			Hourglass.Show()
			Me.TryOpen()
			SerialPortSlowWrite("FAZ " & counts0 & vbCr)
			Return True

		Catch
			Return False
		Finally
			Me.TryClose()
			Hourglass.Release(False)
		End Try
	End Function

	''' <summary>
	''' Coeff(3) goes to the A commands and Coeff(0) to the D commands, in "0.000000E0" form, so
	''' 0.00123456 becomes "1.234560E-3". CC commands are sent for direction 1 and TC commands for
	''' direction 2. Every character is followed by a 100 ms pause, so a 16-character command takes
	''' about 1.9 s. The reply to each command is dropped.
	''' </summary>
	Public Function BurnCubic(ByVal cFit As LvCubicFitMathNet, ByVal burnDirection1 As Boolean, ByVal burnDirection2 As Boolean, ByVal burnBoth As Boolean) As Boolean

		Me.TryOpen()
		Me._queryType = ENUM_QUERY_TYPE.none

		Dim s4, s3, s2, s1 As String
		s4 = String.Empty : s3 = String.Empty : s2 = String.Empty : s1 = String.Empty

		Dim commands As New List(Of String)

		Try
			s4 = Format(cFit.Coeff(3), "0.000000E0")
			s3 = Format(cFit.Coeff(2), "0.000000E0")
			s2 = Format(cFit.Coeff(1), "0.000000E0")
			s1 = Format(cFit.Coeff(0), "0.000000E0")

			Dim s As String
			Dim c As Char

			If burnBoth Then
				commands.Add("nCal 1")
			Else
				commands.Add("nCal 2")
			End If

			If burnDirection1 OrElse burnBoth Then
				commands.Add("CCA " & s4)
				commands.Add("CCB " & s3)
				commands.Add("CCC " & s2)
				commands.Add("CCD " & s1)
			End If

			If burnDirection2 OrElse burnBoth Then
				commands.Add("TCA " & s4)
				commands.Add("TCB " & s3)
				commands.Add("TCC " & s2)
				commands.Add("TCD " & s1)
			End If


			commands.Add("CAL C")

			For Each s In commands
				For Each c In s & vbCr
					thisPort.Write(c)
					Threading.Thread.Sleep(100)
				Next
				Threading.Thread.Sleep(200)
				thisPort.DiscardInBuffer()
			Next
			thisPort.DiscardInBuffer()

		Catch ex As Exception
			Throw New Exception(ex.Message)
		Finally
			Me.TryClose()
		End Try
		Return True

	End Function

  End Class
