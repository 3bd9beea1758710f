Imports System.IO.Ports

''' <summary>
''' Port, baud rate, device type and vendor/product id are fixed at construction. The properties
''' expose no setters.
''' </summary>
Public MustInherit Class clsLsDevice

  ''' <summary>
  ''' Values are explicit. 4 has no member.
  ''' </summary>
  Public Enum Enum_LsDevice
    Unknown = 0
    iLoad = 1
    FCM = 2
    DS3000 = 3
    DQ4000 = 5
    iLevel = 6
    iForce = 7
  End Enum

  Private portName_ As String                 'NAME OF USB COM PORT
  Private comPortType_ As Enum_LsDevice   'ICD, FCM, ETC.
  Private sVidPid_ As String              'IDENTIFIES VENDOR ID, PRODUCT ID FOR THE DEVICE
  Private firmwareVersion_ As String      ' VERSION NUMBER FIRMWARE FOR DEVICE
  Private baudRate_ As UInt32

  ReadOnly Property PortName() As String
    Get
      Return portName_
    End Get
  End Property

  ReadOnly Property ComPortType() As Enum_LsDevice
    Get
      Return comPortType_
    End Get
  End Property

  ReadOnly Property BaudRate() As UInt32
    Get
      Return baudRate_
    End Get
  End Property

  Public Sub New(ByVal comPort As String, ByVal baudrate As UInt32, ByVal comPortType As Enum_LsDevice, ByVal vidpid As String)
    portName_ = comPort
    comPortType_ = comPortType
    sVidPid_ = vidpid
    baudRate_ = baudrate
  End Sub

End Class
