using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// The RFCs that the payments' reconciliation leaves out, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ExclusionesREP_BAL
    {
        public const string BookName = "ExclusionesREP";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Exclusiones de la conciliación de complementos de pago", "RFC", "Nombre", "Motivo");
        }

        /// <summary>The columns added after the book's first version: the structure's fields the table lacks are added.</summary>
        public void AlterColumns()
        {
            CLS_SATBookBuilder.AddMissingColumns(BookName, "RFC", "Nombre", "Motivo");
        }
    }
}
