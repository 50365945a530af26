using System.Configuration;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.Properties
{
    /// <summary>
    /// Addresses of the list services (applicationSettings of the host program's .config). The
    /// defaults point at this machine, so nothing leaves it until they are configured.
    /// </summary>
    internal sealed class Settings : ApplicationSettingsBase
    {
        public static Settings Default { get; } = (Settings)Synchronized(new Settings());

        [ApplicationScopedSetting, DefaultSettingValue("http://localhost/ValidateRFC/ValidacionWebService.asmx")]
        public string BlackListsNETCore_ValidateRFCNASA_ValidacionWebService { get { return (string)this[nameof(BlackListsNETCore_ValidateRFCNASA_ValidacionWebService)]; } }

        [ApplicationScopedSetting, DefaultSettingValue("http://localhost/ValidateSettingsLN/ConsultaConfiguracionesWS.asmx")]
        public string BlackListsNETCore_ValidateSettingsLN_ConsultaConfiguracionesWS { get { return (string)this[nameof(BlackListsNETCore_ValidateSettingsLN_ConsultaConfiguracionesWS)]; } }
    }
}
