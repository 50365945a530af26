using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal
{
    /// <summary>
    /// The local transferred taxes of the SAT CFDI (book of CLS_TrasladosLocalesDAL, columns of CLS_TrasladosLocalesInfo), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_TrasladosLocalesBAL
    {
        public const string BookName = "ImpuestosTrasladosLocalesSAT";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Traslados locales de los CFDI del SAT", "IdgMaestra:NUMERO", "IdImpuestoLocal:NUMERO", "ImpLocTrasladado", "TasadeTraslado:NUMERO", "Importe:NUMERO");
        }
    }
}
