using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// The suppliers of the ERP, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_SupplierERP_BAL
    {
        public const string BookName = "SupplierERP";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Proveedores del ERP", "RFC", "RazonSocial", "ClaveERP");
        }
    }
}
