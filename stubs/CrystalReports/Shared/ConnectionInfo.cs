// Stand-in for Crystal Reports CrystalDecisions.Shared.ConnectionInfo, written from this project's callers.
namespace CrystalDecisions.Shared
{
    /// <summary>Database logon a report table uses.</summary>
    public class ConnectionInfo
    {
        public string ServerName { get; set; } = string.Empty;
        public string DatabaseName { get; set; } = string.Empty;
        public string UserID { get; set; } = string.Empty;
        public string Password { get; set; } = string.Empty;
        public bool IntegratedSecurity { get; set; }
    }
}
