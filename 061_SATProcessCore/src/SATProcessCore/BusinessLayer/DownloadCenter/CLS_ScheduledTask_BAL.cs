using System;
using System.Collections;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using ServerZeroCore.EntityObjects;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Schedules of the download center documents, one row per scheduled document (Key = the
    /// document's Id as text).
    /// </summary>
    public class CLS_ScheduledTask_BAL
    {
        public const string BookName = "ScheduledTask";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_ScheduledTask_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        public CLS_ScheduledTask_Info GetEntityObject(string Key)
        {
            return CLS_BookTable.ToObject<CLS_ScheduledTask_Info>(Table.SelectFirst("[Key] = @Key", new Hashtable { { "@Key", Key } }));
        }

        /// <summary>
        /// A task whose Key is already stored replaces that row.
        /// </summary>
        public int Save(CLS_ScheduledTask_Info ScheduledTaskInfo)
        {
            if (ScheduledTaskInfo == null)
                throw new ArgumentNullException(nameof(ScheduledTaskInfo));
            CLS_ScheduledTask_Info stored = ScheduledTaskInfo.Id == 0 ? GetEntityObject(ScheduledTaskInfo.Key) : null;
            ScheduledTaskInfo.Id = Table.Save(stored?.Id ?? ScheduledTaskInfo.Id, CLS_BookTable.ToFields(ScheduledTaskInfo));
            return ScheduledTaskInfo.Id;
        }

        public int Delete(string Key)
        {
            return Table.Execute(string.Format("DELETE FROM {0} WHERE [Key] = @Key", Table.HeaderTableName), new Hashtable { { "@Key", Key } });
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_ScheduledTask_Info));
        }
    }
}
