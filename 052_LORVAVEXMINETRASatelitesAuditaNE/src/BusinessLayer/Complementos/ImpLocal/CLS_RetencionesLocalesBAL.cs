using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.ImpLocal
{
    /// <summary>
    /// The local withholdings of the SAT CFDI (book of CLS_RetencionesLocalesDAL, columns of CLS_RetencionesLocalesInfo), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_RetencionesLocalesBAL
    {
        public const string BookName = "ImpuestosRetencionesLocalesSAT";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Retenciones locales de los CFDI del SAT", "IdgMaestra:NUMERO", "IdImpuestoLocal:NUMERO", "ImpLocRetenido", "TasadeRetencion:NUMERO", "Importe:NUMERO");
        }
    }
}
