' Holds one shared reference to a Di1000Container and the sensor kind in use. Callers get the
' object through Instance, set Container, and can then tare it, test it or drop it.
Imports System.Threading

Imports System.Xml.Serialization
Imports System.Timers
Imports com.loadstar.universal
Imports com.loadstar.utility
Public Class RefSensor
	Private Sub New()
	End Sub
	''' <summary>
	''' Creates the single instance on the first call and returns that same object afterwards.
	''' </summary>
	Public Shared Function Instance() As RefSensor
		If _instance Is Nothing Then
			_instance = New RefSensor
		End If
		Return _instance
	End Function
	Private Shared _instance As RefSensor
	
	Public SensorType As Enum_SensorType = Enum_SensorType.none
	Private _refContainer As Di1000Container = Nothing
	Public Property Container As Di1000Container
		Get
			Return _refContainer
		End Get
		Set(ByVal value As Di1000Container)
			_refContainer = value
		End Set
	End Property
	Private WithEvents _timer As Timers.Timer = New Timers.Timer
	
	
	Private Sub _timer_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles _timer.Elapsed
	End Sub
	''' <summary>
	''' Does nothing when no container is set. Otherwise reading is stopped, the tare runs, and
	''' reading starts again.
	''' </summary>
	Public Sub Tare()
		If _refContainer IsNot Nothing Then
			_refContainer.StopReading()
			Thread.Sleep(1000)
			_refContainer.Tare(0)
			Thread.Sleep(1000)
			_refContainer.StartReading()
		End If
	End Sub
	
	Public Function HasReference() As Boolean
		Return _refContainer IsNot Nothing
	End Function
	Public Sub ClearReference()
		_refContainer = Nothing
	End Sub
	Public Enum Enum_SensorType
		none = 0
		instron = 1
		di1000 = 2
	End Enum
	
End Class
