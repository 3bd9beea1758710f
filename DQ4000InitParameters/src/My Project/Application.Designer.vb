Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DQ4000_Init_Parameters.frmInitSensor
        End Sub
    End Class
End Namespace
