Namespace Global.IpcSharedInterfaces
    ''' <summary>
    ''' Served by calibrateUserControl as the well-known singleton "mfgRemoteObj" on the IPC channel
    ''' "mfgChannel&lt;n&gt;". Remoting makes its own instance, so the events are Shared: a call from
    ''' another program reaches the handlers of the control in this one.
    ''' </summary>
    Public Class IpcReceive
        Inherits MarshalByRefObject
        Public Shared Event EVReadSensor(ByVal pointNo As UInt16, ByVal appliedLoad As Double)
        Public Shared Event EvTareSensor()

        ''' <summary>
        ''' Has row pointNo read with appliedLoad as its load.
        ''' </summary>
        Public Sub ReadSensor(ByVal pointNo As UInt16, ByVal appliedLoad As Double)
            _gIpcAppliedLoad = appliedLoad
            RaiseEvent EVReadSensor(pointNo, appliedLoad)
        End Sub
        Public Sub TareSensor()
            RaiseEvent EvTareSensor()
        End Sub
    End Class

    Public Module IpcGlobals
        ''' <summary>
        ''' Number n of the channel "mfgChannel&lt;n&gt;" that this program serves.
        ''' </summary>
        Public _gIpcChannelNo As Short = -1
        ''' <summary>
        ''' Load sent with the last remote read, written into the row before it is read.
        ''' </summary>
        Public _gIpcAppliedLoad As Double
    End Module
End Namespace
