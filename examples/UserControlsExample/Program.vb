Imports System.Configuration
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Ipc

''' <summary>
''' A form with a calibrateUserControl and a DgvUserControl; prints each Read_Click. Arguments: the
''' DgvUserControl mode (default calibrateiLoad); or, to drive a running example over IPC,
''' "read ROW LOAD" or "tare".
''' </summary>
Module Program
    <STAThread>
    Sub Main(ByVal args As String())
        ' With read or tare, this run only calls a running example over IPC and returns without a
        ' form; IpcReceive raises Shared events, so the call reaches that example's control.
        If args.Length > 0 AndAlso (args(0) = "read" OrElse args(0) = "tare") Then
            ChannelServices.RegisterChannel(New IpcClientChannel(), False)
            ' The URL is fixed to channel 0, so it reaches only an example serving mfgChannel0.
            Dim remote As IpcReceive = CType(Activator.GetObject(GetType(IpcReceive), "ipc://mfgChannel0/mfgRemoteObj"), IpcReceive)
            ' The read command takes the row, then the load.
            If args(0) = "tare" Then remote.TareSensor() Else remote.ReadSensor(CUShort(args(1)), CDbl(args(2)))
            Return
        End If
        Dim form As New Form With {.Text = "LvMfgUserControls example", .Size = New Size(1300, 560)}
        Dim cal As New calibrateUserControl With {.Dock = DockStyle.Left, .Width = 730}
        cal.DbConnectionString = String.Format("server={0};user id=mfguser;password=<password>;database=sensors;use procedure bodies=false",
                                               ConfigurationManager.AppSettings("serverIp"))
        cal.MaxCalibrationPoints = 11
        AddHandler cal.Read_Click, Sub(i, shift) Console.WriteLine("calibrateUserControl Read_Click: row {0}, load {1}, shift {2}", i, cal(i), shift)
        Dim dgv As New DgvUserControl With {.Dock = DockStyle.Fill}
        ' Any other first argument must name an Enum_MODE member exactly, since Enum.Parse is
        ' case-sensitive here.
        dgv.SetInputMode(CType([Enum].Parse(GetType(DgvUserControl.Enum_MODE), If(args.Length > 0, args(0), "calibrateiLoad")), DgvUserControl.Enum_MODE))
        AddHandler dgv.Read_Click, Sub(i, shift) Console.WriteLine("DgvUserControl Read_Click: row {0}, load {1}", i, dgv(i, "AppliedLoad"))
        Dim clear As New Button With {.Text = "Clear sensor data", .Dock = DockStyle.Bottom}
        ' The grid is cleared only when the calibrate control's clear returns True, and the grid
        ' then asks for its own OK.
        AddHandler clear.Click, Sub() If cal.ClearSensorData(True) Then dgv.ClearSensorData()
        ' The fill control is added first, so the bottom button and left panel take their space
        ' before it.
        form.Controls.Add(dgv)
        form.Controls.Add(cal)
        form.Controls.Add(clear)
        Application.Run(form)
    End Sub
End Module
