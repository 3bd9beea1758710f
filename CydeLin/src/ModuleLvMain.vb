Imports com.loadstar.universal
Imports com.loadstar.utility

Module ModuleLvMain

    Public _gUseInstron As Boolean = False                              ' If the calibrator uses the Instron application for load stand control
    Public _gUseReferenceDi100 As Boolean = False                       ' If the calibrator uses a DI-100 device as a voltage measurement device
    Public _gDiRefContainer As Di1000Container                          ' Di1000Container instance used if using DI-100 reference device
    Public gLsDevices_ As clsLsDevices                                 ' Port instance contains list of all active devices
    Public _gStayHealthyMode As Boolean = False                         ' If the program will connect to equipment
    Public ReadOnly _gProductTitle As String = My.Application.Info.Title ' Title shown by the splash

    ''' <summary>
    ''' The main entry point for running calibration routines
    ''' </summary>
    Sub Main()
        _gStayHealthyMode = My.Application.CommandLineArgs.Contains("/StayHealthy")
        ' Visual styles must be enabled before the first form is created.
        Application.EnableVisualStyles()
        ' The splash is modal, so the calibration form opens only after it closes. Closing the
        ' calibration form ends Application.Run and the program.
        frmSplash.ShowDialog()
        Application.Run(New frmCustomeriLoadCal)
    End Sub

    ''' <summary>
    ''' Blinks the control red twice with a beep, then focuses it for correction.
    ''' </summary>
    Public Sub FlashControl(ByVal ctl As Control)
        Try
            Dim col As Color = ctl.BackColor
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            ctl.BackColor = Color.Red
            ctl.Refresh()
            System.Threading.Thread.Sleep(300)
            ctl.BackColor = col
            ctl.Refresh()
            System.Threading.Thread.Sleep(300)
            ctl.BackColor = Color.Red
            ctl.Refresh()
            System.Threading.Thread.Sleep(300)
            ctl.BackColor = col
            ctl.Focus()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ShowWarningMessage(ByVal message As String)
        MsgBox(message, MsgBoxStyle.Exclamation)
    End Sub

    Public Sub ShowInfoMessage(ByVal message As String)
        MsgBox(message, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Members number from 0 in declaration order, so inserting one renumbers all that follow.
    ''' </summary>
    Public Enum Enum_RUN_OPTION
        None
        Prepare
        iLoad_Cal
        iLoad_Verify
        Monitor_K0
        Monitor_HS
        FCM_Cal
        FCM_Verify
        Voltage_Cal
        Voltage_Monitor
        iLevel_Cal
        iForce_Cal
        Burn_Param
        MultiCal
        Web_DB
        Desktop_DB
    End Enum
End Module
