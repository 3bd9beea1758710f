Imports com.loadstar.universal
Imports com.loadstar.utility


Public Class clsLsDq4000 
	Inherits clsLsUsbSensor
	
	''' <summary>
	''' Adds nothing to the base class; every argument passes straight through.
	''' </summary>
	public Sub New(ByVal comPort as String, Byval baudrate as uInt32, model As clsLsDevice.Enum_LsDevice, vidpid As String)
		MyBase.new(comPort, baudrate, model, vidpid)
	End Sub
	
End Class
