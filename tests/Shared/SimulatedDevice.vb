' For tests: a simulated device (stubs/DeviceSimulator) of the given model behind a port of its own
' (/dev/ttyUSBsim...), until disposed. The applied load is read from LoadFile; what the port sends
' the device is kept in Log.
Imports System.Diagnostics
Imports System.IO

Public NotInheritable Class SimulatedDevice
    Implements IDisposable

    ''' <summary>The repository's root, four levels above tests/Part.Tests/bin/Debug.</summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(SimulatedDevice).Assembly.Location), "..", "..", "..", ".."))
    Private Shared _count As Integer
    Private ReadOnly _socat As Process

    Public ReadOnly Property PortName As String
    Public ReadOnly Property LoadFile As String
    Public ReadOnly Property Log As String

    Public Sub New(model As String)
        Dim id = Process.GetCurrentProcess().Id & "x" & Threading.Interlocked.Increment(_count)
        PortName = "/dev/ttyUSBsim" & id
        LoadFile = Path.Combine(Path.GetTempPath(), "sim" & id & ".load")
        Log = Path.Combine(Path.GetTempPath(), "sim" & id & ".log")
        File.Delete(LoadFile)
        Dim exe = Path.Combine(Root, "stubs", "DeviceSimulator", "bin", "Debug", "DeviceSimulator.exe")
        _socat = Process.Start("socat", $"PTY,link={PortName},raw,echo=0 SYSTEM:""tee {Log} | mono {exe} {model} {LoadFile}""")
        Dim deadline = DateTime.Now.AddSeconds(20)
        While Not (File.Exists(PortName) AndAlso File.Exists(LoadFile))
            If _socat.HasExited OrElse DateTime.Now > deadline Then Throw New IOException("simulator did not start on " & PortName)
            Threading.Thread.Sleep(50)
        End While
    End Sub

    Public WriteOnly Property Load As Double
        Set(value As Double)
            File.WriteAllText(LoadFile, value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    ''' <summary>The lines received since mark (a length of the log).</summary>
    Public Function Lines(Optional mark As Long = 0) As String()
        Return File.ReadAllText(Log).Substring(CInt(mark)).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Public Function Mark() As Long
        Return New FileInfo(Log).Length
    End Function

    ''' <summary>Stops socat with SIGTERM, so that it removes the port's link and ends the simulator.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _socat.HasExited Then Process.Start("kill", _socat.Id.ToString()).WaitForExit()
        _socat.WaitForExit()
        File.Delete(LoadFile)
        File.Delete(Log)
    End Sub
End Class
