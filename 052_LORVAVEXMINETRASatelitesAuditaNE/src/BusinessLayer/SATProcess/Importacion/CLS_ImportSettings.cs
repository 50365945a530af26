/*
 * Holds the options for one import run: whether documents are issued or received, whether they
 * come from the web service or by scraping, which catalogs to fill, whether to keep files and
 * overwrite, the request id and the error folder. The constructor gives every option a value, so a
 * fresh instance can be used without further setup.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public class CLS_ImportSettings
    {
        /// <summary>
        /// Picks whether the import works on issued invoices or on received documents.
        /// </summary>
        public enum DirectionType
        {
            Invoice,
            Received
        }

        /// <summary>
        /// Picks the source of the documents: the web service or page scraping.
        /// </summary>
        public enum MethodImportType
        {
            WebService,
            Scrapping
        }

        public DirectionType DirectionImport { get; set; }
        public MethodImportType MethodImport { get; set; }
        public bool Clients { get; set; }
        public bool Suppliers { get; set; }
        public bool Employees { get; set; }
        public bool Products { get; set; }
        public bool ProductSuppliers { get; set; }
        public bool ProductEmployees { get; set; }
        public bool KeepFiles { get; set; }
        public bool Overwrite { get; set; }
        public string IdSolicitud { get; set; }
        public string FolderErrorsDefault { get; set; }

        /// <summary>
        /// By default, all six catalog flags are on, KeepFiles and Overwrite are off, and both
        /// strings are empty rather than null.
        /// </summary>
        public CLS_ImportSettings()
        {
            DirectionImport = DirectionType.Invoice;
            MethodImport = MethodImportType.WebService;
            Clients = true;
            Suppliers = true;
            Employees = true;
            Products = true;
            ProductSuppliers = true;
            ProductEmployees = true;
            KeepFiles = false;
            Overwrite = false;
            IdSolicitud = string.Empty;
            FolderErrorsDefault = string.Empty;
        }
    }
}
