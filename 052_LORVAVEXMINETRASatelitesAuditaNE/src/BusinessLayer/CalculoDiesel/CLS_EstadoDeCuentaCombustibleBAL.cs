using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel
{
    /// <summary>
    /// The fuel account-statement complement of the SAT CFDI (columns of CLS_EstadoDeCuentaCombustibleInfo.FieldNames), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_EstadoDeCuentaCombustibleBAL
    {
        public const string BookName = "EstadoDeCuentaCombustibleSAT";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Complemento estado de cuenta de combustible", "UUID", "TipoOperacion", "NumeroDeCuenta", "SubTotal:NUMERO", "Total:NUMERO");
        }
    }
}
