Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' Addresses of the web services this library calls. The defaults point at this machine; a
    ''' program's configuration file may name other servers.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.9.0.0"),
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8031/Service.asmx")>
        Public ReadOnly Property CHK_NETWinForms_LicenseService_Service() As String
            Get
                Return CType(Me("CHK_NETWinForms_LicenseService_Service"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8031/Service.asmx")>
        Public ReadOnly Property CHK_NETWinForms_v5_1_0_9_LicenseService2012_Service() As String
            Get
                Return CType(Me("CHK_NETWinForms_v5_1_0_9_LicenseService2012_Service"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8034/ProductsService/Service.asmx")>
        Public ReadOnly Property CHK_NETWinForms_ProductsService_Service() As String
            Get
                Return CType(Me("CHK_NETWinForms_ProductsService_Service"), String)
            End Get
        End Property
    End Class
End Namespace
