namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// General settings of a ServerZero installation (CONFIG\ServerZeroConfig.xml).
    /// </summary>
    public class CLS_GeneralConfig_Info
    {
        public string ClientAlias { get; set; }
        public string ClientHostName { get; set; }
        public int ClientPort { get; set; }
        public bool IsMonitorable { get; set; }
        public int ServicePort { get; set; }
        public string WinUser { get; set; }
    }
}
