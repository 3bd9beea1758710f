' Stand-in for System.IO.Ports.SerialPort under Mono, whose own cannot open a pseudo-terminal,
' throws on ReceivedBytesThreshold and never raises DataReceived. It works on the port's device
' file: a background reader waits on it with poll, keeps what arrives, and raises DataReceived
' from its own thread when ReceivedBytesThreshold bytes wait. Only the members that the suite
' calls; the port list is Mono's.
Imports System.Runtime.InteropServices

Public Class SerialPort
    Private Const InfiniteTimeout As Integer = -1

    Public Property PortName As String = "COM1"
    Public Property BaudRate As Integer = 9600
    Public Property Parity As Parity = Parity.None
    Public Property DataBits As Integer = 8
    Public Property StopBits As StopBits = StopBits.One
    Public Property Handshake As Handshake = Handshake.None
    Public Property ReadBufferSize As Integer = 4096
    Public Property DiscardNull As Boolean
    Public Property ReadTimeout As Integer = InfiniteTimeout
    Public Property WriteTimeout As Integer = InfiniteTimeout
    Public Property ReceivedBytesThreshold As Integer = 1

    Public Event DataReceived As SerialDataReceivedEventHandler

    Private _stream As FileStream
    Private _reader, _raiser As Thread
    Private _open, _fresh As Boolean
    Private ReadOnly _in As New List(Of Byte)
    Private Shared ReadOnly Ascii As Text.Encoding = Text.Encoding.ASCII

    <StructLayout(LayoutKind.Sequential)>
    Private Structure PollFd
        Public Fd As Integer
        Public Events, REvents As Short
    End Structure

    <DllImport("libc", SetLastError:=True)>
    Private Shared Function poll(ByRef fd As PollFd, count As UInteger, timeout As Integer) As Integer
    End Function

    Public Sub New()
    End Sub

    Public Sub New(portName As String, baudRate As Integer, parity As Parity, dataBits As Integer, stopBits As StopBits)
        Me.PortName = portName : Me.BaudRate = baudRate : Me.Parity = parity : Me.DataBits = dataBits : Me.StopBits = stopBits
    End Sub

    Public Shared Function GetPortNames() As String()
        Return System.IO.Ports.SerialPort.GetPortNames()
    End Function

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return _open
        End Get
    End Property

    Public ReadOnly Property BytesToRead As Integer
        Get
            SyncLock _in
                Return _in.Count
            End SyncLock
        End Get
    End Property

    ''' <summary>A missing port throws FileNotFoundException (an IOException), one not allowed UnauthorizedAccessException.</summary>
    Public Sub Open()
        If _open Then Throw New InvalidOperationException("The port is already open.")
        _stream = New FileStream(PortName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        _open = True
        _reader = New Thread(AddressOf ReadLoop) With {.IsBackground = True}
        _raiser = New Thread(AddressOf RaiseLoop) With {.IsBackground = True}
        _reader.Start() : _raiser.Start()
    End Sub

    ''' <summary>Waits for the reader to stop, so that no byte meant for the next Open is taken.</summary>
    Public Sub Close()
        If Not _open Then Return
        SyncLock _in
            _open = False
            Monitor.PulseAll(_in)
        End SyncLock
        If Thread.CurrentThread IsNot _reader Then _reader.Join()
        _stream.Dispose()
        SyncLock _in
            _in.Clear()
        End SyncLock
    End Sub

    Private Sub ReadLoop()
        Dim buffer(4095) As Byte
        Dim fd As New PollFd With {.Fd = _stream.SafeFileHandle.DangerousGetHandle().ToInt32(), .Events = 1}
        While _open
            fd.REvents = 0
            If poll(fd, 1, 50) <= 0 OrElse Not _open Then Continue While
            Dim n As Integer
            Try
                n = _stream.Read(buffer, 0, buffer.Length)
            Catch ex As IOException
                n = 0
            End Try
            If n = 0 Then Thread.Sleep(50) : Continue While
            SyncLock _in
                For i As Integer = 0 To n - 1
                    If Not (DiscardNull AndAlso buffer(i) = 0) Then _in.Add(buffer(i))
                Next
                _fresh = True
                Monitor.PulseAll(_in)
            End SyncLock
        End While
    End Sub

    ''' <summary>Raises DataReceived, one at a time, while ReceivedBytesThreshold bytes wait and new ones have
    ''' come or the last handler took some (on a real port a reply arrives a few bytes at a time).</summary>
    Private Sub RaiseLoop()
        Dim args = CType(Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic,
                                                  Nothing, New Object() {SerialData.Chars}, Nothing), SerialDataReceivedEventArgs)
        Dim took As Boolean
        While _open
            Dim before As Integer
            SyncLock _in
                While _open AndAlso Not ((_fresh OrElse took) AndAlso _in.Count >= ReceivedBytesThreshold)
                    Monitor.Wait(_in, 100)
                End While
                _fresh = False
                before = _in.Count
            End SyncLock
            If Not _open Then Return
            RaiseEvent DataReceived(Me, args)
            took = BytesToRead < before
        End While
    End Sub

    Public Sub Write(str As String)
        If Not _open Then Throw New InvalidOperationException("The port is closed.")
        Dim bytes = Ascii.GetBytes(str)
        _stream.Write(bytes, 0, bytes.Length)
        _stream.Flush()
    End Sub

    ''' <summary>Takes count bytes from what has arrived, once there are that many, up to ReadTimeout.</summary>
    Private Function Take(count As Func(Of Integer), skip As Integer) As Byte()
        Dim deadline = If(ReadTimeout < 0, DateTime.MaxValue, DateTime.Now.AddMilliseconds(ReadTimeout))
        SyncLock _in
            Do
                If Not _open Then Throw New InvalidOperationException("The port is closed.")
                Dim n = count()
                If n >= 0 Then
                    Dim taken = _in.GetRange(0, n).ToArray()
                    _in.RemoveRange(0, n + skip)
                    Return taken
                End If
                Dim wait = If(ReadTimeout < 0, 100, Math.Min(100, CInt((deadline - DateTime.Now).TotalMilliseconds)))
                If wait <= 0 Then Throw New TimeoutException("The operation has timed out.")
                Monitor.Wait(_in, wait)
            Loop
        End SyncLock
    End Function

    Public Function ReadTo(value As String) As String
        Return Ascii.GetString(Take(Function() Ascii.GetString(_in.ToArray()).IndexOf(value, StringComparison.Ordinal), value.Length))
    End Function

    Public Function ReadLine() As String
        Return ReadTo(vbLf)
    End Function

    Public Function ReadExisting() As String
        Return Ascii.GetString(Take(Function() _in.Count, 0))
    End Function

    Public Function Read(buffer As Byte(), offset As Integer, count As Integer) As Integer
        Dim taken = Take(Function() If(_in.Count > 0, Math.Min(count, _in.Count), -1), 0)
        taken.CopyTo(buffer, offset)
        Return taken.Length
    End Function

    Public Sub DiscardInBuffer()
        SyncLock _in
            _in.Clear()
        End SyncLock
    End Sub

    ''' <summary>Writes go out at once, so nothing waits to be sent.</summary>
    Public Sub DiscardOutBuffer()
    End Sub
End Class
