' Stand-in for the device maker's library com.loadstar.universal, which can't be had here: only the
' DI-1000 reference container that RefSensor drives. The device is not rebuilt; each call returns
' at once.
Namespace com.loadstar.universal
    Public Class Di1000Container
        Public Overridable Sub StartReading()
        End Sub

        Public Overridable Sub StopReading()
        End Sub

        Public Overridable Sub Tare(ByVal channel As Integer)
        End Sub
    End Class
End Namespace
