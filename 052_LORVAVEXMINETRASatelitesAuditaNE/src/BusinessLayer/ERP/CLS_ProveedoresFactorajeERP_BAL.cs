using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// The factoring suppliers of the ERP, whose payments the reconciliation takes from a third party, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ProveedoresFactorajeERP_BAL
    {
        public const string BookName = "ProveedoresFactorajeERP";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Proveedores de factoraje del ERP", "RFC", "RazonSocial");
        }

        /// <summary>The default subset over the whole book.</summary>
        public CLS_SubsetInfo GetOrCreateDefaultSubset()
        {
            return CLS_SATBookBuilder.GetOrCreateSubset("ProveedoresFactorajeERP", BookName, "Proveedores de factoraje");
        }
    }
}
