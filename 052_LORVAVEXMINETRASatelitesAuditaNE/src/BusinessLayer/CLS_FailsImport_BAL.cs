using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The CFDI whose import failed (the columns of Guardata.Core's CLS_FailsImport_Info), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_FailsImport_BAL
    {
        public const string BookName = "FailsImport";

        /// <summary>The installer passes an empty connection string: the system database's is taken.</summary>
        public CLS_FailsImport_BAL(string ConnectionString) { }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Errores de importación", "UUID", "DateImport:FECHA", "XmlPath", "XmlContent", "Error");
        }
    }
}
