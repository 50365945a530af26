using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The withheld taxes of each SAT CFDI (the columns of CLS_ImpuestosRetencionesInfo.FieldNames), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ImpuestosRetencionesBAL
    {
        public const string BookName = "ImpuestosRetencionesSAT";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Impuestos retenidos de los CFDI del SAT", "IdComprobante:NUMERO", "impuesto", "tasa:NUMERO", "importe:NUMERO", "Base:NUMERO");
        }
    }
}
