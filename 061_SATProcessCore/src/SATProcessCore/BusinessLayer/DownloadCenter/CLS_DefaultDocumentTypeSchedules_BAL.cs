using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.DownloadCenter;
using ServerZeroCore.Global;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Default schedules offered for each document type (daily download, weekly and monthly
    /// reviews, ...), and the schedules chosen for a series (SchedulingKey).
    /// </summary>
    public class CLS_DefaultDocumentTypeSchedules_BAL : IDefaultDocumentTypeSchedules
    {
        public const string BookName = "DefaultDocumentTypeSchedules";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_DefaultDocumentTypeSchedules_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        private CLS_DefaultDocumentTypeSchedules_Info First(string filter, Hashtable parameters)
        {
            return GetEntityObject(Table.SelectFirst(filter, parameters, "NUM_DOC"));
        }

        private List<CLS_DefaultDocumentTypeSchedules_Info> All(string filter, Hashtable parameters)
        {
            return CLS_BookTable.ToObjects<CLS_DefaultDocumentTypeSchedules_Info>(Table.Select(filter, parameters, "NUM_DOC"));
        }

        public List<CLS_DefaultDocumentTypeSchedules_Info> GetEntityObjects()
        {
            return All(null, null);
        }

        /// <summary>
        /// The active default schedules.
        /// </summary>
        public List<CLS_DefaultDocumentTypeSchedules_Info> GetDocumentsTypes()
        {
            return All("Status = 1", null);
        }

        public CLS_DefaultDocumentTypeSchedules_Info GetEntityObject(int Id)
        {
            return GetEntityObject(Table.SelectById(Id));
        }

        public CLS_DefaultDocumentTypeSchedules_Info GetEntityObjectByName(string Name)
        {
            return First("Name = @Name", new Hashtable { { "@Name", Name } });
        }

        public CLS_DefaultDocumentTypeSchedules_Info GetEntityObjectByDocumentKeyAndPeriodicity(string DocumentKey, Enumeradores.ePeriodicidad DefaultPeriodicity)
        {
            return First("DocumentKey = @DocumentKey AND DefaultPeriodicity = @Periodicity", new Hashtable { { "@DocumentKey", DocumentKey }, { "@Periodicity", (int)DefaultPeriodicity } });
        }

        public CLS_DefaultDocumentTypeSchedules_Info GetEntityObjectByDocumentKey(string DocumentKey)
        {
            return First("DocumentKey = @DocumentKey", new Hashtable { { "@DocumentKey", DocumentKey } });
        }

        public List<CLS_DefaultDocumentTypeSchedules_Info> GetDocumentsByDocumentKey(string DocumentKey)
        {
            return All("DocumentKey = @DocumentKey", new Hashtable { { "@DocumentKey", DocumentKey } });
        }

        public CLS_DefaultDocumentTypeSchedules_Info GetEntityObjectBySchedulingKey(string SchedulingKey)
        {
            return First("SchedulingKey = @SchedulingKey", new Hashtable { { "@SchedulingKey", SchedulingKey } });
        }

        public CLS_DefaultDocumentTypeSchedules_Info GetEntityObject(DataRow row)
        {
            return CLS_BookTable.ToObject<CLS_DefaultDocumentTypeSchedules_Info>(row);
        }

        public int Save(CLS_DefaultDocumentTypeSchedules_Info DefaultDocumentTypeSchedulesInfo)
        {
            if (DefaultDocumentTypeSchedulesInfo == null)
                throw new ArgumentNullException(nameof(DefaultDocumentTypeSchedulesInfo));
            DefaultDocumentTypeSchedulesInfo.Id = Table.Save(DefaultDocumentTypeSchedulesInfo.Id, CLS_BookTable.ToFields(DefaultDocumentTypeSchedulesInfo));
            return DefaultDocumentTypeSchedulesInfo.Id;
        }

        public int Delete(int Id)
        {
            return Table.Delete(Id);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_DefaultDocumentTypeSchedules_Info));
        }
    }
}
