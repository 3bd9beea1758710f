' Adds nothing to clsLsUsbSensor; the constructor passes all four arguments unchanged to the base.
Imports com.loadstar.universal
Imports com.loadstar.utility


Public Class clsLsDq4000 
	Inherits clsLsUsbSensor
	
	Public Sub New(ByVal comPort As String, ByVal baudrate As UInt32, model As clsLsDevice.Enum_LsDevice, vidpid As String)
		MyBase.New(comPort, baudrate, model, vidpid)
	End Sub
	
End Class
