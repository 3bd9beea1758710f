''' <summary>
''' Holds shared settings for the application: the run-type and sensor-output enums, display number
''' formats, the calibration site and run type, and database connection strings built from server
''' addresses read from application settings.
''' </summary>
Public Class clsGlobals

  Public Enum Enum_RUN_TYPE
    Calibration = 1
    Verification
    Monitor
    Characterize
    mVolt
  End Enum
  Public Enum Enum_SENSOR_OUTPUT
    Digital = 1
    Voltage
    mVolt
  End Enum
  Public Const _gVoltageDisplayFmt As String = "0.000000"
  Public Const _gInstronVoltageFormat As String = "0.0000000"

  '================= Shared =======================================
  Public Shared gCalSite As String = My.Settings.calSite

  Public Shared gCurrentRunType As Enum_RUN_TYPE = Enum_RUN_TYPE.Calibration
  ''' <summary>
  ''' Declared without Shared, so each clsGlobals instance keeps its own copy, unlike the fields
  ''' around it.
  ''' </summary>
  Public gOutputType As Enum_SENSOR_OUTPUT = Enum_SENSOR_OUTPUT.Digital

  Public Shared Function ConnectionString() As String
    Dim ip As String
    ip = My.Settings.serverIp

    ' The server address comes from settings on every call, so a change to that setting applies to
    ' later connections.
    Return String.Format("server={0};user id=mfguser;password=<password>;database=sensors;use procedure bodies=false",
                         ip)

  End Function
  Public Shared Function AlternateConnectionString() As String
    Dim ip As String

    ip = My.Settings.alternateServerIp

    Return String.Format("server={0};user id=root;password=<password>;database=sensors",
                         ip)

  End Function

  Private Shared _asReceived As Boolean = False
  Public Shared Property AsReceived() As Boolean
    Get
      Return _asReceived
    End Get
    Set(ByVal value As Boolean)
      _asReceived = value
    End Set
  End Property

End Class
