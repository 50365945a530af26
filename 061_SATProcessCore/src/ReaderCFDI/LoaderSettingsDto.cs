using System;

namespace ReaderCFDI.Loader
{
    /// <summary>
    /// Options of one CFDI import run (ImportCFDI.BusinessLayer.CLS_ImportCFDI), as the request
    /// processes fill them.
    /// </summary>
    public class LoaderSettingsDto
    {
        public Import.TypesEnums.TypeImport ImportType { get; set; }
        /// <summary>An invoice already imported (same UUID) is replaced instead of skipped.</summary>
        public bool Overwrite { get; set; }
        public string IdSolicitud { get; set; }
        public int SolicitudId { get; set; }
        public bool Clients { get; set; }
        public bool Suppliers { get; set; }
        public bool Employees { get; set; }
        public bool Products { get; set; }
        public bool ProductSuppliers { get; set; }
        public bool ProductEmployees { get; set; }
        /// <summary>The XML files stay on disk after the import; otherwise the imported ones are deleted.</summary>
        public bool KeepFiles { get; set; }
        public string TipoFecha { get; set; }
        /// <summary>Folder the files that fail to import are moved to.</summary>
        public string FolderErrorsDefault { get; set; }
        public string RFCCompany { get; set; }
        public string User { get; set; }
        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        /// <summary>The run imports invoices the company issued (else received ones).</summary>
        public bool Emitidos { get; set; }
    }
}

namespace ReaderCFDI.Import
{
    public class TypesEnums
    {
        public enum TypeImport
        {
            Massive,
            AUTOMATICO
        }
    }
}
