''' <summary>
''' Asks for the start, stop and interval of the load steps. They come from clsIniParameter and are
''' saved back on OK.
''' </summary>
Public Class frmCustomLoadProfile
    Private _iniParameter As New clsIniParameter

    Private Sub frmCustomLoadProfile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        nudStart.Value = CDec(_iniParameter.LoadStepStart)
        nudStop.Value = CDec(_iniParameter.LoadStepStop)
        nudInterval.Value = CDec(_iniParameter.LoadStepInterval)
    End Sub
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        _iniParameter.LoadStepStart = nudStart.Value
        _iniParameter.LoadStepStop = nudStop.Value
        _iniParameter.LoadStepInterval = nudInterval.Value
    End Sub
    ''' <summary>
    ''' Start, start + interval, ... up to stop, e.g. 0, 20, 40, 60, 80, 100.
    ''' </summary>
    Public ReadOnly Property LoadSteps() As List(Of Double)
        Get
            Dim steps As New List(Of Double)
            Dim n As Integer = CInt(Math.Floor((nudStop.Value - nudStart.Value) / nudInterval.Value))
            For i As Integer = 0 To n
                steps.Add(CDbl(nudStart.Value + i * nudInterval.Value))
            Next
            Return steps
        End Get
    End Property
End Class
