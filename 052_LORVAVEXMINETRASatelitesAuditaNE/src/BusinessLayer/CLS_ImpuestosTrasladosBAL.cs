using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The transferred taxes of each SAT CFDI (the columns of CLS_ImpuestosTrasladosInfo.FieldNames), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ImpuestosTrasladosBAL
    {
        public const string BookName = "ImpuestosTrasladosSAT";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Impuestos trasladados de los CFDI del SAT", "IdComprobante:NUMERO", "impuesto", "tasa:NUMERO", "importe:NUMERO", "tipoFactor", "Base:NUMERO");
        }
    }
}
