' Stand-in for the device maker's library com.loadstar.utility, which can't be had here: the USB
' serial driver's latency timer is a Windows driver setting, so setting it does nothing.
Namespace com.loadstar.utility
    Public NotInheritable Class Utility
        Private Sub New()
        End Sub

        Public Shared Sub SetLatencyTimer(ByVal portName As String)
        End Sub
    End Class
End Namespace
