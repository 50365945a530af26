using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The days whose SAT downloads are blocked (the columns of CLS_BloqueoDescargas_Info.FieldNames), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_BloqueoDescargas_BAL
    {
        public const string BookName = "BloqueoDescargas";

        /// <summary>The installer passes an empty connection string: the system database's is taken.</summary>
        public CLS_BloqueoDescargas_BAL(string ConnectionString) { }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Bloqueo de descargas", "Dia:FECHA", "Bloqueado:SINO", "Mensaje", "TotalDescargados:NUMERO");
        }
    }
}
