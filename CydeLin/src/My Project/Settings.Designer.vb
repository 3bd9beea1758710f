' Settings of CydeLin (My Project/Settings.settings): the calibration site, the database servers,
' the USB vendor and product ids of the devices, and for each firmware the semicolon list of texts
' that mark it in the device's reply to "?".
Namespace My
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("Local")>
        Public ReadOnly Property calSite() As String
            Get
                Return CType(Me("calSite"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("127.0.0.1")>
        Public ReadOnly Property serverIp() As String
            Get
                Return CType(Me("serverIp"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("127.0.0.1")>
        Public ReadOnly Property alternateServerIp() As String
            Get
                Return CType(Me("alternateServerIp"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("VID_04D8&PID_000A")>
        Public ReadOnly Property iLoadVidPid() As String
            Get
                Return CType(Me("iLoadVidPid"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("VID_0403+PID_6001")>
        Public ReadOnly Property ftdiVidPid() As String
            Get
                Return CType(Me("ftdiVidPid"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("v9P")>
        Public ReadOnly Property v9P_id() As String
            Get
                Return CType(Me("v9P_id"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("v7H")>
        Public ReadOnly Property v7H_id() As String
            Get
                Return CType(Me("v7H_id"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("v9APWL")>
        Public ReadOnly Property v9APWL_id() As String
            Get
                Return CType(Me("v9APWL_id"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("v8D")>
        Public ReadOnly Property v8D_id() As String
            Get
                Return CType(Me("v8D_id"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("v9C")>
        Public ReadOnly Property v9C_id() As String
            Get
                Return CType(Me("v9C_id"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("v9E")>
        Public ReadOnly Property v9E_id() As String
            Get
                Return CType(Me("v9E_id"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("CSD1")>
        Public ReadOnly Property vCSD1_id() As String
            Get
                Return CType(Me("vCSD1_id"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(), Global.System.Configuration.DefaultSettingValue("ProdU")>
        Public ReadOnly Property vProdU_id() As String
            Get
                Return CType(Me("vProdU_id"), String)
            End Get
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.CydeLin.My.MySettings
            Get
                Return Global.CydeLin.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
