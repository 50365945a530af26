using System.Configuration;

namespace CFDLib.Properties
{
    /// <summary>
    /// The addresses of the PAC web services. They are read from the applicationSettings section
    /// "CFDLib.Properties.Settings" of the host program's .config file; the defaults point at this
    /// machine.
    /// </summary>
    internal sealed class Settings : ApplicationSettingsBase
    {
        private static Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default
        {
            get
            {
                return defaultInstance;
            }
        }

        /// <summary>The same instance as Default.</summary>
        public static Settings a()
        {
            return defaultInstance;
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDISolucionFactibleTest/Timbrado")]
        public string CFDLib_CFDISolucionFactibleTest_Timbrado
        {
            get { return (string)this["CFDLib_CFDISolucionFactibleTest_Timbrado"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDIFacturaInteligente/FI_TFD")]
        public string CFDLib_CFDIFacturaInteligente_FI_TFD
        {
            get { return (string)this["CFDLib_CFDIFacturaInteligente_FI_TFD"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDIInvoiceOne/TimbreCFDI")]
        public string CFDLib_CFDIInvoiceOne_TimbreCFDI
        {
            get { return (string)this["CFDLib_CFDIInvoiceOne_TimbreCFDI"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CDFIComercioDigitalProduccion/TimbrarV3")]
        public string CFDLib_CDFIComercioDigitalProduccion_TimbrarV3
        {
            get { return (string)this["CFDLib_CDFIComercioDigitalProduccion_TimbrarV3"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDISolucionFactibleCancelarRetencionProduccion/Cancelacion")]
        public string CFDLib_CFDISolucionFactibleCancelarRetencionProduccion_Cancelacion
        {
            get { return (string)this["CFDLib_CFDISolucionFactibleCancelarRetencionProduccion_Cancelacion"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDIComercioDigitalPruebas/TimbrarV3")]
        public string CFDLib_CFDIComercioDigitalPruebas_TimbrarV3
        {
            get { return (string)this["CFDLib_CFDIComercioDigitalPruebas_TimbrarV3"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDIKonesh/TimbradorIntegradores")]
        public string CFDLib_CFDIKonesh_TimbradorIntegradores
        {
            get { return (string)this["CFDLib_CFDIKonesh_TimbradorIntegradores"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDIKoneshProductivo/TimbradorIntegradores")]
        public string CFDLib_CFDIKoneshProductivo_TimbradorIntegradores
        {
            get { return (string)this["CFDLib_CFDIKoneshProductivo_TimbradorIntegradores"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDIEdicom/CFDiService")]
        public string CFDLib_CFDIEdicom_CFDiService
        {
            get { return (string)this["CFDLib_CFDIEdicom_CFDiService"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDIFactureHoy/WsEmisionTimbradoService")]
        public string CFDLib_CFDIFactureHoy_WsEmisionTimbradoService
        {
            get { return (string)this["CFDLib_CFDIFactureHoy_WsEmisionTimbradoService"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDI33FactureHoyPruebas/WsEmisionTimbrado33")]
        public string CFDLib_CFDI33FactureHoyPruebas_WsEmisionTimbrado33
        {
            get { return (string)this["CFDLib_CFDI33FactureHoyPruebas_WsEmisionTimbrado33"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/com/facturehoy/wsprod3/WsEmisionTimbrado33")]
        public string CFDLib_com_facturehoy_wsprod3_WsEmisionTimbrado33
        {
            get { return (string)this["CFDLib_com_facturehoy_wsprod3_WsEmisionTimbrado33"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/FactureHoyRetencionesPrueba/WsTimbradoRetenciones")]
        public string CFDLib_FactureHoyRetencionesPrueba_WsTimbradoRetenciones
        {
            get { return (string)this["CFDLib_FactureHoyRetencionesPrueba_WsTimbradoRetenciones"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/FactureHoyRetencionesProduccion/WsTimbradoRetenciones")]
        public string CFDLib_FactureHoyRetencionesProduccion_WsTimbradoRetenciones
        {
            get { return (string)this["CFDLib_FactureHoyRetencionesProduccion_WsTimbradoRetenciones"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/FacturakCFDIService/Service")]
        public string CFDLib_FacturakCFDIService_Service
        {
            get { return (string)this["CFDLib_FacturakCFDIService_Service"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost/CFDISolucionFactible/Timbrado")]
        public string CFDLib_CFDISolucionFactible_Timbrado
        {
            get { return (string)this["CFDLib_CFDISolucionFactible_Timbrado"]; }
        }

        [ApplicationScopedSetting]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://localhost")]
        public string CFDLib_lib_wsV5_host
        {
            get { return (string)this["CFDLib_lib_wsV5_host"]; }
        }

        [ApplicationScopedSetting]
        [DefaultSettingValue("")]
        public string CFDLib_cte_tim5_T5_Usuario
        {
            get { return (string)this["CFDLib_cte_tim5_T5_Usuario"]; }
        }

        [ApplicationScopedSetting]
        [DefaultSettingValue("")]
        public string CFDLib_cte_tim5_T5_Password
        {
            get { return (string)this["CFDLib_cte_tim5_T5_Password"]; }
        }
    }
}
