' Stand-in for the Windows WMI host (System.Management), whose queries throw under Mono. A query of
' Win32_SerialPort or Win32_PNPEntity lists this machine's serial ports, each with DeviceID (the
' port name), Caption ("Serial Port (name)") and PNPDeviceID ("ROOT\PORTS\name": no USB vendor or
' product id). Property names ignore case.

Namespace System.Management
    Public Class ObjectQuery
        Public Sub New(ByVal query As String)
        End Sub
    End Class

    Public Class ManagementScope
    End Class

    Public Class PropertyData
        Public ReadOnly Value As Object
        Public Sub New(ByVal value As Object)
            Me.Value = value
        End Sub
    End Class

    Public Class ManagementObject
        Public ReadOnly Properties As New Dictionary(Of String, PropertyData)(StringComparer.OrdinalIgnoreCase)
    End Class

    Public Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
        Implements IDisposable
        ' Holds no handle here.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Inherits ComponentModel.Component
        Public Sub New(ByVal scope As ManagementScope, ByVal query As ObjectQuery)
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim result As New ManagementObjectCollection
            For Each name As String In System.IO.Ports.SerialPort.GetPortNames()
                Dim obj As New ManagementObject
                obj.Properties("DeviceID") = New PropertyData(name)
                obj.Properties("Caption") = New PropertyData(String.Format("Serial Port ({0})", name))
                obj.Properties("PNPDeviceID") = New PropertyData("ROOT\PORTS\" & name)
                result.Add(obj)
            Next
            Return result
        End Function
    End Class
End Namespace
