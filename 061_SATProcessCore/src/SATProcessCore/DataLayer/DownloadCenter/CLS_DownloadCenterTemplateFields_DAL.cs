using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.DataLayer.DownloadCenter
{
    /// <summary>
    /// Data access for the DownloadCenterTemplateFields book.
    /// </summary>
    public class CLS_DownloadCenterTemplateFields_DAL
    {
        public const string BookName = "DownloadCenterTemplateFields";
        private readonly CLS_BookTable Table;

        public string ConnectionString { get { return Table.ConnectionString; } set { Table.ConnectionString = value; } }

        public CLS_DownloadCenterTemplateFields_DAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        public List<CLS_DownloadCenterTemplateFields_Info> GetEntityObjects()
        {
            return CLS_BookTable.ToObjects<CLS_DownloadCenterTemplateFields_Info>(Table.Select(orderBy: "NUM_DOC"));
        }

        public CLS_DownloadCenterTemplateFields_Info GetEntityObject(int Id)
        {
            return GetEntityObject(Table.SelectById(Id));
        }

        /// <summary>
        /// The latest values saved for a scheduled document, or null.
        /// </summary>
        public CLS_DownloadCenterTemplateFields_Info GetEntityObjectByIdDocumentoProgramado(int IdDocumentoProgramado)
        {
            return GetEntityObject(Table.SelectFirst("IdDocumentoProgramado = @Id", new Hashtable { { "@Id", IdDocumentoProgramado } }, "NUM_DOC DESC"));
        }

        public CLS_DownloadCenterTemplateFields_Info GetEntityObject(DataRow row)
        {
            return CLS_BookTable.ToObject<CLS_DownloadCenterTemplateFields_Info>(row);
        }

        private static List<CLS_FieldValues> Fields(CLS_DownloadCenterTemplateFields_Info info)
        {
            return CLS_BookTable.ToFields(info, nameof(CLS_DownloadCenterTemplateFields_Info.DocumentKey));
        }

        public int Insert(CLS_DownloadCenterTemplateFields_Info info)
        {
            return info.Id = Table.Insert(Fields(info));
        }

        public int Update(CLS_DownloadCenterTemplateFields_Info info)
        {
            return Table.Update(info.Id, Fields(info));
        }

        public int LogicallyDelete(int Id)
        {
            return Table.LogicallyDelete(Id);
        }

        public int Delete(int Id)
        {
            return Table.Delete(Id);
        }
    }
}
