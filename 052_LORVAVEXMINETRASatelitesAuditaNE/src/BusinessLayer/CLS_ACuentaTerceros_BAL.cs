using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The third-party (a cuenta de terceros) nodes of the SAT CFDI: Guardata.Core's book, with the SAT master's key (CLS_ACuentaTercerosFieldNames), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ACuentaTerceros_BAL
    {
        public const string BookName = "ACuentaTercerosSAT";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Tabla A cuenta terceros de los CFDI del SAT", "gMaestraSATID:NUMERO", "RfcACuentaTerceros", "NombreACuentaTerceros", "RegimenFiscalACuentaTerceros", "DomicilioFiscalACuentaTerceros");
        }
    }
}
