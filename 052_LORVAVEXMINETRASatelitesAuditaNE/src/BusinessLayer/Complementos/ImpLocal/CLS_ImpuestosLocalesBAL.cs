using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal
{
    /// <summary>
    /// The local-taxes complement of the SAT CFDI (book of CLS_ImpuestosLocalesDAL, columns of CLS_ImpuestosLocalesInfo), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ImpuestosLocalesBAL
    {
        public const string BookName = "ImpuestoLocalesSAT";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Complemento de impuestos locales de los CFDI del SAT", "IdgMaestra:NUMERO", "Version", "TotaldeRetenciones:NUMERO", "TotaldeTraslados:NUMERO");
        }
    }
}
