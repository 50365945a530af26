using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Schedule values recalculated for a series of scheduled documents (one row per
    /// SchedulingKey).
    /// </summary>
    public class CLS_RecalculatedValuesScheduledDocuments_BAL : IRecalculatedValuesScheduledDocuments
    {
        public const string BookName = "RecalculatedValuesScheduledDocuments";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_RecalculatedValuesScheduledDocuments_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        private CLS_RecalculatedValuesScheduledDocuments_Info First(string filter, Hashtable parameters)
        {
            return GetEntityObject(Table.SelectFirst(filter, parameters, "NUM_DOC"));
        }

        private List<CLS_RecalculatedValuesScheduledDocuments_Info> All(string filter, Hashtable parameters)
        {
            return CLS_BookTable.ToObjects<CLS_RecalculatedValuesScheduledDocuments_Info>(Table.Select(filter, parameters, "NUM_DOC"));
        }

        public List<CLS_RecalculatedValuesScheduledDocuments_Info> GetEntityObjects()
        {
            return All(null, null);
        }

        public List<CLS_RecalculatedValuesScheduledDocuments_Info> GetDocumentsTypes()
        {
            return All(null, null);
        }

        public CLS_RecalculatedValuesScheduledDocuments_Info GetEntityObject(int Id)
        {
            return GetEntityObject(Table.SelectById(Id));
        }





        public CLS_RecalculatedValuesScheduledDocuments_Info GetEntityObjectBySchedulingKey(string SchedulingKey)
        {
            return First("SchedulingKey = @SchedulingKey", new Hashtable { { "@SchedulingKey", SchedulingKey } });
        }

        public CLS_RecalculatedValuesScheduledDocuments_Info GetEntityObject(DataRow row)
        {
            return CLS_BookTable.ToObject<CLS_RecalculatedValuesScheduledDocuments_Info>(row);
        }

        public int Save(CLS_RecalculatedValuesScheduledDocuments_Info RecalculatedValuesScheduledDocumentsInfo)
        {
            if (RecalculatedValuesScheduledDocumentsInfo == null)
                throw new ArgumentNullException(nameof(RecalculatedValuesScheduledDocumentsInfo));
            RecalculatedValuesScheduledDocumentsInfo.Id = Table.Save(RecalculatedValuesScheduledDocumentsInfo.Id, CLS_BookTable.ToFields(RecalculatedValuesScheduledDocumentsInfo));
            return RecalculatedValuesScheduledDocumentsInfo.Id;
        }

        public int Delete(int Id)
        {
            return Table.Delete(Id);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_RecalculatedValuesScheduledDocuments_Info));
        }
    }
}
