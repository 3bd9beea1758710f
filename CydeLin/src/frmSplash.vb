''' <summary>
''' Shows a splash window that scans serial ports for devices once, reports progress, and then
''' closes itself. On first activation, ScanPorts subscribes to the PortScanning event and fills
''' gLsDevices_ from clsLsDevices.Instance() on a worker thread. It pumps window messages until that
''' thread ends. If the scan finds no devices, the user is asked to retry, which calls
''' RefreshPortList, or to give up.
''' </summary>
Public Class frmSplash

    Private Sub frmSplash_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' A Static local keeps its value across Activated events, so the scan runs only the first
        ' time the window is activated.
        Static firstActivation As Boolean = True

        If firstActivation Then
            firstActivation = False
            ' Lets the window paint before the scan starts.
            System.Windows.Forms.Application.DoEvents()
            ScanPorts()
            ' The splash closes whether or not any device was found or an error was reported.
            Me.Close()
        End If
    End Sub

    Private Sub frmSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = String.Format("{0} ({1})", ModuleLvMain._gProductTitle, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())
        lblProgress.Text = String.Empty
    End Sub

    Private Sub gLsDevices__PortScanning(ByVal portName As String, ByVal baudrate As UInt32)
        lblProgress.Text = String.Format("Scanning {0}, Baud: {1}...", portName, baudrate.ToString())
        System.Windows.Forms.Application.DoEvents()
        ' Pauses 100 ms for each port and baud pair reported.
        System.Threading.Thread.Sleep(100)
    End Sub

    Private Sub ScanPorts()
        AddHandler clsLsDevices.PortScanning, AddressOf gLsDevices__PortScanning
        ' The scan runs beside this thread, which repaints the progress label until it ends (a
        ' blocked Join paints nothing under Mono).
        Dim scan As New System.Threading.Thread(Sub() gLsDevices_ = clsLsDevices.Instance())
        scan.Start()
        ' Join(50) returns False while the thread is still running, so messages are pumped about
        ' every 50 ms.
        Do Until scan.Join(50)
            System.Windows.Forms.Application.DoEvents()
        Loop

        Try
            ' Choosing OK rescans and checks again. Choosing Cancel leaves the loop with the count
            ' still zero.
            Do
                If gLsDevices_.Count = 0 Then
                    Dim result As MsgBoxResult = MsgBox("No loadcells or interfaces detected. Please check your device setup.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel)
                    If result = MsgBoxResult.Ok Then
                        gLsDevices_.RefreshPortList()
                    Else
                        Exit Do
                    End If
                End If
            Loop Until gLsDevices_.Count > 0

        Catch ex As Exception
            ' Any exception from Count or RefreshPortList ends up here. The splash still closes
            ' afterwards.
            MsgBox("Fatal error encountered. Program aborting..." & vbNewLine & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
        End Try
    End Sub

End Class
