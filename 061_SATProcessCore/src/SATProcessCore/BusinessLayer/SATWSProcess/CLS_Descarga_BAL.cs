using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.DataLayer.Books;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Packages downloaded from the SAT for each request (book Descarga).
    /// </summary>
    public class CLS_Descarga_BAL
    {
        public const string BookName = "Descarga";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public string ConnectionString { get { return Table.ConnectionString; } set { Table.ConnectionString = value; } }

        public CLS_Descarga_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        /// <summary>
        /// Downloads matching a filter written with the book's column names (CLS_DescargaInfo.FieldNames).
        /// </summary>
        public List<CLS_DescargaInfo> GetEntityObjectByFilter(string Filter)
        {
            return CLS_BookTable.ToObjects<CLS_DescargaInfo>(Table.Select(Filter, null, "NUM_DOC"));
        }

        /// <summary>
        /// Id 0 inserts; any other Id updates. A null download is not saved and gives 0.
        /// </summary>
        public int Save(CLS_DescargaInfo DescargaInfo)
        {
            if (DescargaInfo == null)
                return 0;
            DescargaInfo.Id = Table.Save(DescargaInfo.Id, CLS_BookTable.ToFields(DescargaInfo));
            return DescargaInfo.Id;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_DescargaInfo));
        }
    }
}
