namespace SATDownloaderCore.Classes
{
    /// <summary>
    /// Connection data of one project: the eBook (system) database, the password database and the
    /// project's id and name. SysFunctions.Global holds the one the static members use.
    /// </summary>
    public class Global
    {
        public string EbookConnectionString { get; set; }
        public string PasswordConnectionString { get; set; }
        public int ProjectId { get; set; }
        public string ProjectName { get; set; }
    }
}
