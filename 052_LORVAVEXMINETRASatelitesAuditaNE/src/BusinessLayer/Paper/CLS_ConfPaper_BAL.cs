using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper
{
    /// <summary>
    /// The settings of Paper (key and value), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ConfPaper_BAL
    {
        public const string BookName = "ConfPaper";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Configuración de Paper", "Clave", "Valor");
        }

        /// <summary>The settings' rows; none stand in the repository, the book starts empty.</summary>
        public void FillDefaultDAtabase()
        {
        }
    }
}
