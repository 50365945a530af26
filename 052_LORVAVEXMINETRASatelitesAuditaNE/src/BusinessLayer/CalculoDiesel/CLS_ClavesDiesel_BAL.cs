using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel
{
    /// <summary>
    /// The product/service keys of the SAT that the diesel quota counts as diesel, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ClavesDiesel_BAL
    {
        public const string BookName = "ClavesDiesel";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Claves de productos de diésel", "ClaveProdServ", "Descripcion");
        }

        /// <summary>The default subset over the whole book.</summary>
        public CLS_SubsetInfo GetOrCreateDefaultSubset()
        {
            return CLS_SATBookBuilder.GetOrCreateSubset(BookName, BookName, "Claves de diésel");
        }

        /// <summary>The catalogue's default rows, added once while the book is empty.</summary>
        public void FillDefaultDatabase()
        {
            CLS_SATBookBuilder.FillDefaultRows(BookName, new[] { "ClaveProdServ", "Descripcion" }, new string[,]
            {
                { "15101505", "Combustible diésel" }
            });
        }
    }
}
