''' <summary>
''' Adds no behaviour of its own; the constructor passes all four arguments straight to clsLsDevice.
''' </summary>
Public Class clsLsUsbSensor
    Inherits clsLsDevice

    Public Sub New(ByVal comPort As String, ByVal baudrate As UInteger, ByVal model As clsLsDevice.Enum_LsDevice, ByVal vidpid As String)
        MyBase.New(comPort, baudrate, model, vidpid)
    End Sub
End Class
