''' <summary>
''' Drives frmInitSensor on the test thread as the program does. ShowForm installs a
''' WindowsFormsSynchronizationContext so that replies are posted back to the shown form, and Pump
''' calls Application.DoEvents every 20 ms until a deadline passes or a done condition holds,
''' because replies appear only while messages are pumped. Shown drops blank lines from a text box.
''' One test writes the example DQ4000 parameter file, waits for the two read-back replies, closes
''' the port, then sends "?" through OWC to list what the device kept. The other checks that a
''' missing port or baud rate opens nothing, sets no message and leaves Close disabled.
''' </summary>
Public Class InitSensorTests
    ''' <summary>The form on this thread, as the program runs it: shown, with replies posted back to it.</summary>
    Private Shared Function ShowForm() As frmInitSensor
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim form As New frmInitSensor()
        form.Show()
        Pump(200)
        Return form
    End Function

    Private Shared Sub Pump(ms As Integer, Optional done As Func(Of Boolean) = Nothing)
        Dim until = DateTime.Now.AddMilliseconds(ms)
        While DateTime.Now < until AndAlso (done Is Nothing OrElse Not done())
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    Private Shared Function Shown(box As TextBox) As String()
        Return box.Lines.Where(Function(l) l <> "").ToArray()
    End Function

    <Fact>
    Public Sub WritesTheParameterFileLineByLineAndShowsTheReplies()
        Using device As New SimulatedDevice("DQ4000"), form = ShowForm()
            form.cmbPort.SelectedItem = device.PortName
            form.cmbBaud.SelectedItem = "9600"
            ' As Open Settings File loads it.
            Dim lines = File.ReadAllLines(Path.Combine(SimulatedDevice.Root, "DQ4000InitParameters", "example", "DQ4000.TXT"))
            form.txtWrite.Text = String.Concat(lines.Select(Function(l) l.Trim & vbNewLine))

            form.cmdOpen.PerformClick()
            Assert.Equal("Port opened", form.lblMessage.Text)
            form.cmdWrite.PerformClick()
            Pump(10000, Function() Shown(form.txtRead).Length >= 2)
            ' Only the read-backs answer with more than an acknowledgement.
            Assert.Equal({"1000", "DQ4000-0001"}, Shown(form.txtRead))
            form.cmdClose.PerformClick()
            Assert.Equal("Port closed", form.lblMessage.Text)

            ' What the device kept: every line but the comments, the PAUSE and the reads.
            form.txtWrite.Text = "?"
            form.cmdOWC.PerformClick()
            Pump(10000, Function() Shown(form.txtRead).Length >= 9)
            Assert.Equal({"DQ4000", "CS1 DQ4000-0001", "CS0 SKU-100", "CLC 1000", "CCA 0.0000000E0", "CCB 0.0000000E0",
                          "CCC 1.0000000E0", "CCD 0.0000000E0", "FIT C"}, Shown(form.txtRead))
            Assert.True(form.cmdOpen.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub OpensNothingWithoutAPortOrABaudRate()
        Using device As New SimulatedDevice("DQ4000"), form = ShowForm()
            form.cmbBaud.SelectedItem = "9600"
            form.cmdOpen.PerformClick()
            form.cmdOWC.PerformClick()
            form.cmbPort.SelectedItem = device.PortName
            form.cmbBaud.SelectedIndex = -1
            form.cmdOpen.PerformClick()
            form.cmdOWC.PerformClick()
            Assert.Equal("", form.lblMessage.Text)
            Assert.False(form.cmdClose.Enabled)
        End Using
    End Sub
End Class
