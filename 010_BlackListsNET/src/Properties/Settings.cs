using System.Configuration;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Properties
{
    /// <summary>
    /// Address of the list-files service (applicationSettings of BlackListsNET.exe.config). The
    /// default points at this machine, so nothing leaves it until it is configured.
    /// </summary>
    internal sealed class Settings : ApplicationSettingsBase
    {
        public static Settings Default { get; } = (Settings)Synchronized(new Settings());

        [ApplicationScopedSetting, DefaultSettingValue("http://localhost/BlackListsCalls/Service.asmx")]
        public string BlackListsNET_BlackListsCalls { get { return (string)this[nameof(BlackListsNET_BlackListsCalls)]; } }
    }
}
