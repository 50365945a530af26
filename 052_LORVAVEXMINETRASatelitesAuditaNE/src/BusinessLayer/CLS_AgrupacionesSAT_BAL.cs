using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The groupings of the SAT CFDIs (book gAgrupacionesSAT), written from its callers: eFacturasCore's groupings
    /// through CLS_AgrupacionesSAT_DAL, with the SAT book's name and columns (eFacturasCore's groupings business class
    /// over the SAT book, as the viewers' settings hold it).
    /// </summary>
    public class CLS_AgrupacionesSAT_BAL : Facturak.Business.CLS_AgrupacionesBAL
    {
        public CLS_AgrupacionesSAT_BAL()
        {
            dq = new CLS_AgrupacionesSAT_DAL();
        }

        public List<Facturak.Entity.CLS_AgrupacionesInfo> GetAgreupacionesDefault()
        {
            return dq.GetAgreupacionesDefault();
        }

        /// <summary>eFacturasCore's groupings book, under the SAT book's name and columns.</summary>
        public new CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            CLS_BookStructure structure = new Facturak.Business.CLS_AgrupacionesBAL().GetBookStructure(AssemblyName);
            structure.Book.Name = dq.BookName;
            structure.Folder = dq.BookName;
            structure.Template.Description = dq.BookName;
            foreach (CLS_Template_Fields field in structure.Template.Fields)
                field.FieldName += "SAT";
            return structure;
        }
    }
}
