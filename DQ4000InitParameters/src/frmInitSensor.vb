' Sends a list of parameter commands to a device over a serial port and shows the device's
' replies. The user picks a port and baud rate and loads a text file into the write box. Each line
' is sent one character at a time with delays; comment lines are skipped and PAUSE lines wait one
' second. Replies are read on the port's event thread up to LF and posted to the UI thread through
' the captured context, except a bare "A" acknowledge. SetControlStates reads _port.IsOpen, so it
' may run only after a port has been created.
Option Compare Text

Imports System.IO
Imports System.IO.Ports
Imports System.Threading

Public Class frmInitSensor

    Private WithEvents _port As SerialPort
    Private noOfReadings_ As Integer = 0
    Private _strFromDevice As String
    Private _stopped As Boolean = True
    Private _command As String
    Private _cmdFile As String
    Private _objLock As New Object
    ''' <summary>
    ''' This is captured while the form is constructed. DataReceived uses it to hand reply text to
    ''' the UI thread.
    ''' </summary>
    Private _context As WindowsFormsSynchronizationContext = SynchronizationContext.Current

    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        If cmbPort.Text = "" Then FlashControl(cmbPort) : Exit Sub
        If cmbBaud.Text = "" Then FlashControl(cmbBaud) : Exit Sub

        Try
            ' Val turns the baud text into a number, so "9600" gives 9600. The port uses 8 data
            ' bits, no parity and one stop bit.
            _port = New SerialPort(cmbPort.Text, Val(cmbBaud.Text), Parity.None, 8, StopBits.One)
            _port.Handshake = Handshake.None
            _port.ReadBufferSize = 128000
            _port.DiscardNull = True
            ' The event fires as soon as one byte is waiting, and the handler then blocks in
            ' ReadTo until a full line arrives.
            _port.ReceivedBytesThreshold = 1
            _port.Open()
            lblMessage.Text = "Port opened"
            SetControlStates()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try


    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            Timer1.Enabled = True
            ' This blocks the UI thread for one second. Any input still unread after that is
            ' discarded before the close.
            Thread.Sleep(1000)
            _port.DiscardInBuffer()
            _port.Close()
            lblMessage.Text = "Port closed"
            SetControlStates()
        Catch ex As Exception
            MsgBox(ex.Message)
            SetControlStates()
        End Try
    End Sub

    ''' <summary>
    ''' This throws if _port is Nothing. Every caller runs it only after cmdOpen has created a port.
    ''' </summary>
    Private Sub SetControlStates()
        cmdWrite.Enabled = _port.IsOpen
        cmdClose.Enabled = _port.IsOpen
        cmdOpen.Enabled = Not _port.IsOpen
        ' One-button mode opens its own port, so it is offered only while the port is closed.
        cmdOWC.Enabled = Not _port.IsOpen
    End Sub

    Private Sub cmdWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWrite.Click
        Dim c As String
        Dim lines() As String

        ' The loop runs on the UI thread, so posted replies queue up and appear in txtRead only
        ' after this handler returns.
        If _port.IsOpen Then
            txtRead.Clear() : txtRead.Refresh()
            Timer1.Enabled = True
            cmdWrite.Enabled = False : cmdWrite.Refresh()
            lines = txtWrite.Lines
            For Each c In lines
                ShowStatus("Writing..." & c)
                SerialPortSlowWrite(c & vbCr)
            Next

            Thread.Sleep(1000)
            cmdWrite.Enabled = True
            ShowStatus("Done.")
        End If
    End Sub

    Private Sub port_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles _port.DataReceived
        Dim str As String

        Try
            ' Replies are taken a line at a time up to LF, one reader at a time. Any exception, such
            ' as the port closing mid-read, drops that reply silently.
            SyncLock _objLock
                str = _port.ReadTo(vbLf)
            End SyncLock
            ' Trim strips the CR before LF. Because of Option Compare Text, a lowercase "a" is
            ' also treated as an acknowledge.
            str = str.Trim

            'don't bother updating the display if it was an "A"cknowledge
            If str = "A" Then Exit Sub

            'SynchronizationContext object (_context) to invoke a method on the GUI thread.
            _context.Post(AddressOf UpdateTextRead, str)
            Exit Sub 'all done for now
        Catch ex As Exception
            Exit Sub
        Finally

        End Try

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim line As String

        txtWrite.Clear()

        With New OpenFileDialog
            .Filter = "Text Files(*.TXT)|*.TXT"
            .Title = "Select Initial Parameters File"
            .InitialDirectory = "."
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Each line is trimmed, so the comment and PAUSE checks in SerialPortSlowWrite see
                ' the first real character.
                Using sr As StreamReader = New StreamReader(.FileName)
                    While Not sr.EndOfStream
                        line = sr.ReadLine
                        txtWrite.AppendText(line.Trim & vbNewLine)
                    End While
                End Using
            End If
            .Dispose()
        End With
    End Sub


    Private Sub frmInitSensor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim str As String

        'put application name and version on form
        Me.Text = String.Format("{0} ({1})", My.Application.Info.ProductName, My.Application.Info.Version)

        'Display the ports on computer ==============================
        cmbPort.Items.Clear()
        For Each str In My.Computer.Ports.SerialPortNames
            cmbPort.Items.Add(str)
        Next

        txtWrite.Clear()
        lblMessage.Text = ""

        Me.WindowState = FormWindowState.Maximized


    End Sub

    Private Sub SerialPortSlowWrite(ByVal str As String)

        ' Lines typed into the box are not trimmed, so a comment marker after a leading space is
        ' sent to the device.
        If str.StartsWith("//") OrElse str.StartsWith("'") Then
            'skip lines that start with a comment character
        ElseIf str.ToUpper.StartsWith("PAUSE") Then


            ' Any line starting with PAUSE, in any case, waits exactly one second; text after the
            ' word is ignored.
            For i As Short = 0 To 9 'pause for 1 second
                Thread.Sleep(100)
            Next

        Else
            Dim ch As Char

            For i As Integer = 0 To str.Length - 1 'send one character at a time
                ch = str(i)
                _port.Write(ch)
                ' At 230400 baud each character waits 16 ms, and at other rates 4 ms. A
                ' 10-character line plus CR takes 176 ms or 44 ms, then waits 500 ms more.
                If Val(cmbBaud.Text) = 230400 Then
                    Thread.Sleep(16)
                Else : Thread.Sleep(4)
                End If
            Next
            Thread.Sleep(500)
        End If


        txtRead.Refresh()
    End Sub

    Private Sub ShowStatus(ByVal msg As String)
        lblMessage.Text = msg
        lblMessage.Refresh()
        ' Every status message costs 100 ms, which adds to the time for each written line.
        Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' The control flashes red twice over about 900 ms, blocking the UI. It then takes focus, and
    ''' any error is ignored.
    ''' </summary>
    Private Sub FlashControl(ByVal ctl As Control)

        Try
            Dim tempColor = ctl.BackColor 'want to save background color
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            ctl.BackColor = Color.Red
            ctl.Refresh()
            Thread.Sleep(300)
            ctl.BackColor = tempColor
            ctl.Refresh()
            Thread.Sleep(300)
            ctl.BackColor = Color.Red
            ctl.Refresh()
            Thread.Sleep(300)
            ctl.BackColor = tempColor
            ctl.Focus()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        Dim str As String

        'Display the ports on computer ==============================
        cmbPort.Items.Clear()
        For Each str In My.Computer.Ports.SerialPortNames
            cmbPort.Items.Add(str)
        Next

    End Sub

    Private Sub UpdateTextRead(ByVal msg As String)
        txtRead.AppendText(msg.Trim & vbNewLine)
    End Sub

    Private Sub cmdOWC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOWC.Click
        ' PerformClick runs the open handler synchronously. If validation or Open fails, _port is
        ' Nothing or closed, and nothing further happens.
        cmdOpen.PerformClick()
        If _port IsNot Nothing AndAlso _port.IsOpen Then
            ' With Shift held, only "?" is sent instead of the write box, and the port is then
            ' closed.
            If My.Computer.Keyboard.ShiftKeyDown Then 'Print Parameters
                SetControlStates()
                SerialPortSlowWrite("?" & vbCr)
                cmdClose.PerformClick()
                SetControlStates()
            Else
                SetControlStates()
                cmdWrite.PerformClick()
                cmdClose.PerformClick()
                SetControlStates()
            End If
        End If

    End Sub

End Class
