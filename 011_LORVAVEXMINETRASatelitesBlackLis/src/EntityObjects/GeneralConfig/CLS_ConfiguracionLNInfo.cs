namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig
{
    /// <summary>
    /// The settings record of the ConfiguracionLN book: the folders where the lists are downloaded
    /// (XML layouts and the SAT CSV files) and the project they belong to.
    /// </summary>
    public class CLS_ConfiguracionLNInfo
    {
        public int Id { get; set; }
        public string DirDescargaXML { get; set; }
        public string DirDescargaCSV { get; set; }
        public int IdProject { get; set; }
        public string Proyecto { get; set; }
    }
}
