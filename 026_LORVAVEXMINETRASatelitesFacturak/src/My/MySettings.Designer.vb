Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program's settings: the addresses of the web services its clients call (the
    ''' applicationSettings of eFacturas.exe.config override them). The defaults point at this
    ''' machine: the licence service at its stand-in's address.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        Public Shared Function GetInstance() As MySettings
            Return defaultInstance
        End Function

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8031/Service.asmx")>
        Public ReadOnly Property eFacturas_mx_com_minetra_www_Service() As String
            Get
                Return CType(Me("eFacturas_mx_com_minetra_www_Service"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/wseDocRecibo.asmx")>
        Public ReadOnly Property eFacturas_WsDalvolioTest_wseDocRecibo() As String
            Get
                Return CType(Me("eFacturas_WsDalvolioTest_wseDocRecibo"), String)
            End Get
        End Property
    End Class
End Namespace
