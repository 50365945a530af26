using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The groupings of the SAT CFDIs (book gAgrupacionesSAT), written from its callers: eFacturasCore's groupings
    /// through CLS_AgrupacionesSAT_DAL, with the SAT book's name and columns.
    /// </summary>
    public class CLS_AgrupacionesSAT_BAL
    {
        private readonly CLS_AgrupacionesSAT_DAL dq = new CLS_AgrupacionesSAT_DAL();

        /// <summary>The default records of the book; as for eFacturasCore's groupings, none stand in the repository.</summary>
        public void FillDefaulDataBase()
        {
        }

        public List<Facturak.Entity.CLS_AgrupacionesInfo> GetAgreupacionesDefault()
        {
            return dq.GetAgreupacionesDefault();
        }

        public Facturak.Entity.CLS_AgrupacionesInfo GetAgrupacionSinClasificar(string Origen, string TipoComprobante)
        {
            return dq.GetAgrupacionSinClasificar(Origen, TipoComprobante);
        }

        /// <summary>The book's groupings (the SAT classifications window's tree).</summary>
        public List<Facturak.Entity.CLS_AgrupacionesInfo> GetEntityObjects()
        {
            return dq.GetEntityObjects();
        }

        /// <summary>Deletes the grouping; the rows deleted.</summary>
        public int Delete(int Id)
        {
            return dq.Delete(Id);
        }

        /// <summary>eFacturasCore's groupings book, under the SAT book's name and columns.</summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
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
