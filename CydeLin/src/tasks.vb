''' <summary>
''' CalSheetData is a plain holder for calibration-sheet settings, with defaults for the run flags,
''' comments, model and voltage values. clsDQ4000 builds a load-sensor object over a serial port.
''' Its constructor opens the port, selects a channel, and clears that command's reply. It then
''' sends a fixed sequence of queries and stores each answer with a fallback default, and closes the
''' port before returning.
''' </summary>
Public Class CalSheetData
    Public sensorId As Integer
    Public runNo As Integer
    Public isVerificationRun As Boolean = True
    Public isVoltageCal As Boolean = False
    Public isMvoltCal As Boolean = False
    Public wSoftware As Double()
    Public capacity As Double
    Public comments As String = String.Empty
    Public capacityUnits As String
    Public outputUnits As String
    Public hideSignature As Boolean = True
    Public voltageGraphSlope As Double = 0
    Public mVolt As Double = 0
    Public model As String = String.Empty
End Class
#Region "clsDQ4000"
'=========================================================================
Public Class clsDQ4000
    Inherits iLoadSensor
    '===================================================================
    Public Sub New(portName As String, _
                   baudRate As Integer, _
                   channelNo As UInt16)
        MyBase.New(portName, baudRate)
        TryOpen()
        SerialPortSlowWrite("S" & channelNo & vbCr)
        ' This read must come before the first GetCommandResponse call, or the leftover reply to
        ' the channel-select command would be taken as the sensor-name answer.
        Dim s As String = thisPort.ReadTo(vbLf)
        ' The returned string is strangely the command that was sent followed by a newline. For future calls to GetCommandResponse() 
        ' it would be better to filter out that initial line. Perhaps the correct fix would be in the DiniQDLL. or changes within
        ' SerialPort_DataReceived. - Added followng code on 7/15/2016.
        s = GetCommandResponse("SS1")
        ' An empty reply, or one starting with "??", counts as no answer, so the name becomes
        ' "Unknown".
        If Len(s) = 0 OrElse s.StartsWith("??") Then
            _sensorName = "Unknown"
        Else : _sensorName = s
        End If
        s = GetCommandResponse("SS0")
        If Len(s) = 0 OrElse s.StartsWith("??") Then
            _sku = "Unknown"
        Else : _sku = s.Trim
        End If
        s = GetCommandResponse("SLC")
        If Len(s) = 0 Then
            _loadCapacity = 0
        Else : _loadCapacity = CInt(Val(s))
        End If
        s = GetCommandResponse("CPS")        ' counts per second
        If Len(s) = 0 Then
            ' With no reply, this field defaults to 1, while the other numeric fields default to
            ' 0.
            _cps = 1
        Else : _cps = CUShort(Val(s))
        End If
        s = GetCommandResponse("CSS")
        If Len(s) = 0 Then
            _css = 0
        Else : _css = CUShort(Val(s))
        End If
        s = GetCommandResponse("CK0")
        If Len(s) = 0 Then
            _ck0 = 0.0#
        Else : _ck0 = Val(s)
        End If
        s = GetCommandResponse("CLA")
        If Len(s) = 0 Then
            _cla = 0
        Else : _cla = CUShort(Val(s))
        End If
        ' The port is left closed after construction, so later calls have to reopen it.
        TryClose()
    End Sub
    '-------------------------------------------------------------------
    Public Overrides Sub Close()
        ' The port is reopened before the base Close runs.
        TryOpen()
        MyBase.Close()
    End Sub
End Class
#End Region
'=========================================================================
