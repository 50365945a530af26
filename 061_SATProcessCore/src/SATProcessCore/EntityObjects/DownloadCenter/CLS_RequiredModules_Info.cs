namespace SATProcessCore.EntityObjects.DownloadCenter
{
    /// <summary>
    /// A module (satellite) that a project must have for a document type to be downloaded.
    /// </summary>
    public class CLS_RequiredModules_Info
    {
        public int Id { get; set; }
        public string DocumentKey { get; set; }
        public string ModuleName { get; set; }
    }
}
