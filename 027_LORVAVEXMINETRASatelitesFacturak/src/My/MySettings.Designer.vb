Option Strict On
Option Explicit On

Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.9.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.tools.example/WS/tools/ToolService/Service.asmx")>  _
        Public ReadOnly Property eFacturasCore_MinetraToolService_Service1() As String
            Get
                Return CType(Me("eFacturasCore_MinetraToolService_Service1"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.invoicing.example/InvoiceService2/Service1.asmx")>  _
        Public ReadOnly Property eFacturasCore_FacturakService_Service1() As String
            Get
                Return CType(Me("eFacturasCore_FacturakService_Service1"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.tools.example/WS/invoicing/InvoiceService/Service1.asmx")>  _
        Public ReadOnly Property eFacturasCore_FacturakMxService_Service1() As String
            Get
                Return CType(Me("eFacturasCore_FacturakMxService_Service1"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.tools.example/WS/tools/ToolService/Service.asmx")>  _
        Public ReadOnly Property eFacturasCore_MinetraMxToolService_Service1() As String
            Get
                Return CType(Me("eFacturasCore_MinetraMxToolService_Service1"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www2.dalvolio.com/integracion/recibecfd/wsedocrecibo.asmx")>  _
        Public ReadOnly Property eFacturasCore_WsDalvolioTest_wseDocRecibo() As String
            Get
                Return CType(Me("eFacturasCore_WsDalvolioTest_wseDocRecibo"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://serviciosweb.dalvolio.com/recibecfd/wsedocrecibo.asmx")>  _
        Public ReadOnly Property eFacturasCore_WsDalvolioProduccion_wseDocRecibo() As String
            Get
                Return CType(Me("eFacturasCore_WsDalvolioProduccion_wseDocRecibo"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.tools.example/WS/invoicing/CFDIService/Service.asmx")>  _
        Public ReadOnly Property eFacturasCore_FacturakCFDIService_Service() As String
            Get
                Return CType(Me("eFacturasCore_FacturakCFDIService_Service"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.tools.example/WS/invoicing/v33/InvoiceService.asmx")>  _
        Public ReadOnly Property eFacturasCore_mx_com_facturak_www_FacturakService() As String
            Get
                Return CType(Me("eFacturasCore_mx_com_facturak_www_FacturakService"),String)
            End Get
        End Property
    End Class
End Namespace
