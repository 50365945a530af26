/*
 * Holds the options passed to the loader: the same catalog, file and error-folder flags as the
 * import settings, plus the company RFC, a date type, a numeric request id and an import type.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public class CLS_LoaderSettings
    {
        public bool Clients { get; set; }
        public bool Suppliers { get; set; }
        public bool Employees { get; set; }
        public bool Products { get; set; }
        public bool ProductSuppliers { get; set; }
        public bool ProductEmployees { get; set; }
        public bool KeepFiles { get; set; }
        public bool Overwrite { get; set; }
        public string FolderErrorsDefault { get; set; }
        public string IdSolicitud { get; set; }
        public int SolicitudId { get; set; }
        public string RFCCompany { get; set; }
        public string TipoFecha { get; set; }
        public CLS_LoaderDataSet.ImportType ImportType { get; set; }

        /// <summary>
        /// Nothing is initialised, so the strings start as null, the bools as false and SolicitudId
        /// as 0.
        /// </summary>
        public CLS_LoaderSettings()
        {
        }
    }
}
