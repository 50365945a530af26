using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer
{
    /// <summary>
    /// The investigation statuses a listed taxpayer can be given, and the change of status of the
    /// rows marked in a result grid.
    /// </summary>
    public class CLS_EstatusInvestigacionBAL
    {
        private readonly CLS_EstatusInvestigacionDAL DAL = new CLS_EstatusInvestigacionDAL { ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG?.SystemConnectionString };

        public DataTable ListaEstatusInvestigacion()
        {
            return DAL.ListaEstatusInvestigacion();
        }

        public bool InstallDefaultValues()
        {
            return DAL.InstallDefaultValues();
        }

        /// <summary>
        /// Gives the marked rows (their "Id") the status, through the list of the article, and
        /// returns the table.
        /// </summary>
        public DataTable CambiarEstatusInvestigacion(GridCheckBoxRowSelector Selector, string Estatus, CLS_Enums_Info.ArticleType Article, DataTable dt)
        {
            List<string> ids = new List<string>();
            for (int i = 0; i < Selector.SelectedCount; i++)
                ids.Add(((DataRowView)Selector.GetSelectedRow(i))["Id"].ToString());
            if (ids.Count == 0)
                return dt;
            if (Article == CLS_Enums_Info.ArticleType.Articulo69)
                new CLS_Articulo69DAL().CambiarEstatusInvestigacion(string.Join(",", ids), Estatus);
            else
                new CLS_Articulo69BDAL().CambiarEstatusInvestigacion(string.Join(",", ids), Estatus);
            return dt;
        }

        /// <summary>The book's header table is BK_EstatusInvestigacion, whose key BK_EstatusInvestigacion_Id the DAL reads.</summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            CLS_BookStructure structure = CLS_BookStructureBuilder.Build(AssemblyName, CLS_EstatusInvestigacionDAL.BookName, "Estatus de investigación", "1.0.0.0",
                CLS_BookStructureBuilder.Texts("BK_Estatus_EstatusInvestigacion", "BK_Descripcion_EstatusInvestigacion"));
            structure.Book.HeaderTableName = "BK_" + CLS_EstatusInvestigacionDAL.BookName;
            return structure;
        }
    }
}
