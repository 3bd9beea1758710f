' For tests: runs stubs/simulate.sh, a simulated device of the given model behind a port of its own
' (/dev/ttyUSBsim...), until disposed. The applied load is read from LoadFile.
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

    Public Sub New(model As String)
        Dim id = Process.GetCurrentProcess().Id & "x" & Threading.Interlocked.Increment(_count)
        PortName = "/dev/ttyUSBsim" & id
        LoadFile = Path.Combine(Path.GetTempPath(), "sim" & id & ".load")
        _socat = Process.Start(New ProcessStartInfo(Path.Combine(Root, "stubs", "simulate.sh"), $"{PortName} {model} {LoadFile}") With {.UseShellExecute = False})
        File.Delete(LoadFile)
        Dim deadline = DateTime.Now.AddSeconds(20)
        While Not (File.Exists(PortName) AndAlso File.Exists(LoadFile))
            If _socat.HasExited OrElse DateTime.Now > deadline Then Throw New IOException("simulator did not start on " & PortName)
            Threading.Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>Stops socat with SIGTERM, so that it removes the port's link and ends the simulator.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _socat.HasExited Then Process.Start("kill", _socat.Id.ToString()).WaitForExit()
        _socat.WaitForExit()
        File.Delete(LoadFile)
    End Sub
End Class
