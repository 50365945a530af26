using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel
{
    /// <summary>
    /// The SAT payment forms with which a diesel purchase counts for the quota, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_FormaDePagoDiesel_BAL
    {
        public const string BookName = "FormaDePagoDiesel";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Formas de pago aceptadas para el diésel", "FormaPago", "Descripcion");
        }

        /// <summary>The default subset over the whole book.</summary>
        public CLS_SubsetInfo GetOrCreateDefaultSubset()
        {
            return CLS_SATBookBuilder.GetOrCreateSubset(BookName, BookName, "Formas de pago del diésel");
        }

        /// <summary>The catalogue's default rows, added once while the book is empty.</summary>
        public void FillDefaultDatabase()
        {
            CLS_SATBookBuilder.FillDefaultRows(BookName, new[] { "FormaPago", "Descripcion" }, new string[,]
            {
                { "02", "Cheque nominativo" },
                { "03", "Transferencia electrónica de fondos" },
                { "04", "Tarjeta de crédito" },
                { "28", "Tarjeta de débito" }
            });
        }
    }
}
