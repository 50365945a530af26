Namespace My

    ''' <summary>
    ''' The assembly's settings: the addresses of the web services it calls. A program sets them
    ''' in its configuration file (section applicationSettings,
    ''' LORVAVEX.MINETRA.CoreFoundation.My.MySettings); the values here are the defaults.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>Address of the licence service (ASMX, binding ServiceSoap).</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8031/Service.asmx")>
        Public ReadOnly Property PrivoRia_MinetraLicenseService_Service() As String
            Get
                Return CType(Me("PrivoRia_MinetraLicenseService_Service"), String)
            End Get
        End Property

        ''' <summary>Address of the DbMinetra web service.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8032/DbMinetraWS.asmx")>
        Public ReadOnly Property PrivoRia_v5_1_0_35_DbMinetraWS_Service() As String
            Get
                Return CType(Me("PrivoRia_v5_1_0_35_DbMinetraWS_Service"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.LORVAVEX.MINETRA.CoreFoundation.My.MySettings
            Get
                Return Global.LORVAVEX.MINETRA.CoreFoundation.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
