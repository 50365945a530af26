/*
 * Creates, expands, deletes, retries and reschedules scheduled download documents and their
 * per-company rows, and builds the notifications and download requests that follow. Document rows
 * go through the SchedulingDocument interface and company rows through SchedulingCompanies, while
 * template fields, tasks, recalculated values and requests use BAL objects created inside each
 * call. SaveSchedulingDocument is the shared write step, and it needs a non-empty company list
 * once a document id exists. Occurrences of one recurring schedule share a SchedulingKey, and each
 * occurrence's task stores the occurrence id as its Key, which deletion and rescheduling use to
 * find it again. The error, success and not-executed notices check IsSent first and call
 * UpdateSentField after EndProcess.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA;
using ServerZeroCore.EntityObjects;
using SATProcessCore.BusinessLayer.Configuration.Service;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects.Configuration.Service;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.EntityObjects.SATProcess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info;
using static SATProcessCore.Global.Funciones;
using CLS_Repaso_BAL = SATProcessCore.BusinessLayer.SATWSProcess.CLS_Repaso_BAL;
using CLS_Repaso_Info = SATProcessCore.EntityObjects.SATWSProcess.CLS_Repaso_Info;
using SATProcessCore.BusinessLayer.DownloadCenter.DocumentsTypes;
namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Holds no state besides the connection string and the two data-access interfaces, so one
    /// instance can serve any number of calls. Helper BAL objects are created inside the methods.
    /// Some receive ConnectionString and others an empty string, so which database each helper
    /// reaches is decided by that helper's own constructor, not by this class.
    /// </summary>
    public class CLS_StandardSchedulingDocument
    {
        /// <summary>
        /// Backing field for ConnectionString. The constructor always assigns it, either from the
        /// argument or from the global system connection string. It is passed to the helpers built
        /// in SaveSchedulingDocumentRecurrente, RetryDocumentDownload, the two-argument
        /// RescheduleDownload, ValidaSolicitudProject, SendRequest, SendCheckRequests and
        /// GenerateCheckRegisters.
        /// </summary>
        private string connectionString;
        public string ConnectionString { get => connectionString; set => connectionString = value; }
        /// <summary>
        /// Data access for scheduled-document rows: every read, save, delete, status update and
        /// sent-flag check on document rows in this class goes through this field. It is public,
        /// may be replaced after construction, and is never checked for null here.
        /// </summary>
        public Interfaces.ISchedulingDocument SchedulingDocument;

        /// <summary>
        /// Data access for the company rows that belong to a document through SchedulingDocumentId.
        /// Reads here ask either by document id or by document id plus company id, while deletes
        /// and UpdateStartDate go by the company row's own id.
        /// </summary>
        public Interfaces.ISchedulingCompanies SchedulingCompanies;
        #region Constructores y Destructores
        /// <summary>
        /// A null or empty ConnectionString falls back to the global system connection string. The
        /// two interfaces are stored as given with no null check, so a null one only fails at its
        /// first use, where the method's catch turns the NullReferenceException into a prefixed
        /// message.
        /// </summary>
        public CLS_StandardSchedulingDocument(Interfaces.ISchedulingDocument SchedulingDocument, Interfaces.ISchedulingCompanies SchedulingCompanies, string ConnectionString = "")
        {
            if (!string.IsNullOrEmpty(ConnectionString))
            {
                this.ConnectionString = ConnectionString;
            }
            else
            {
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            }
            this.SchedulingDocument = SchedulingDocument;
            this.SchedulingCompanies = SchedulingCompanies;
        }
        #endregion

        #region Métodos
        /// <summary>
        /// Método para guardar el programa de descarga
        /// </summary>
        /// <returns>Id de documento programado</returns>
        public int SaveSchedulingDocument(CLS_SchedulingDocument_Info SchedulingDocumentInfo)
        {
            // The document row is written before any company row because each company row stores
            // the document id, and company rows are written only when that id is positive. A
            // return of 0 means the document write produced no id: no company row is written and
            // no exception is raised. Failures are rethrown as a new Exception with the method
            // name prefixed, so the original stack trace is lost and nested callers stack their
            // prefixes, e.g. "NewSchedulingDocumentRecurrente: SaveSchedulingDocument:
            // SaveSchedulingDocument: Parametros incompletos."
            try
            {
                if (SchedulingDocumentInfo == null)
                {
                    throw new Exception("Parametros incompletos.");
                }
                int SchedulingDocumentID = 0;
                // A key is generated only when none is supplied, so callers that set SchedulingKey
                // beforehand keep one key across all their occurrences. The format is DocumentKey,
                // underscore, the current time as ddMMyyyyHHmmss, underscore, then the first four
                // characters of a new Guid's string. For CD_CFDI at 14:07:09 on day 05 of month 03
                // the middle part starts with 0503 and ends with 140709. The key is written into
                // the caller's object, so it outlives the call.
                if (string.IsNullOrWhiteSpace(SchedulingDocumentInfo.SchedulingKey))
                {
                    Guid Guid = Guid.NewGuid();
                    SchedulingDocumentInfo.SchedulingKey = string.Format("{0}_{1:ddMMyyyyHHmmss}_{2}", SchedulingDocumentInfo.DocumentKey, GetDateTimeNow(), Guid.ToString().Substring(0, 4));
                }
                // For a new row the id comes from Save's return value. When the caller's object
                // already has a positive Id, that Id wins over the return value, so saving an
                // existing document always yields its own id.
                SchedulingDocumentID = SchedulingDocument.Save(SchedulingDocumentInfo);
                if (SchedulingDocumentInfo.Id > 0)
                {
                    SchedulingDocumentID = SchedulingDocumentInfo.Id;
                }
                if (SchedulingDocumentID > 0)
                {
                    // This check runs only after the document row has been written, so a null or
                    // empty company list throws with that row already saved, and nothing in this
                    // method removes it. RescheduleDownload reaches this throw when every company
                    // was already finished and none is left to copy.
                    if (SchedulingDocumentInfo.Companies == null || SchedulingDocumentInfo.Companies.Count <= 0)
                    {
                        throw new Exception("Parametros incompletos.");
                    }
                    foreach (CLS_SchedulingCompanies_Info item in SchedulingDocumentInfo.Companies)
                    {
                        // Each company is stamped with the document id before saving, replacing
                        // the id it carried. The caller's own company objects are changed, so the
                        // caller sees the new SchedulingDocumentId on its list afterwards.
                        item.SchedulingDocumentId = SchedulingDocumentID;
                        SchedulingCompanies.Save(item);
                    }
                }
                return SchedulingDocumentID;
            }
            catch (Exception ex)
            {
                throw new Exception("SaveSchedulingDocument: " + ex.Message);
            }
        }

        /// <summary>
        /// Turns ScheduledTaskInfo.Periodicity into a list of absolute execution times and writes
        /// one document occurrence per time, each with its own template fields and scheduled task.
        /// DIARIO, SEMANAL and MENSUAL are the only handled values; any other periodicity leaves
        /// the list empty and nothing is written. The same document and task objects are reused for
        /// every occurrence and changed in place. Afterwards the caller's objects carry the last
        /// occurrence's ExecutionDate and Key, and the task's Id is 0.
        /// </summary>
        public void SaveSchedulingDocumentRecurrente(CLS_SchedulingDocument_Info SchedulingDocumentInfo, CLS_ScheduledTask_Info ScheduledTaskInfo, CLS_RecalculatedValuesScheduledDocuments_Info RecalculatedValuesScheduledDocument)
        {
            try
            {
                // Every document key except CD_OPINION_DE_CUMPLIMIENTO and CD_SITUACION_FISCAL
                // needs recalculated values. GetDataDownloadCenterTemplateFieldsInfo reads them
                // for CD_METADATOS, CD_CFDI and CD_VISORES and would fail on null. A null
                // DocumentKey fails here with a NullReferenceException that the catch wraps.
                if ((!SchedulingDocumentInfo.DocumentKey.Equals("CD_OPINION_DE_CUMPLIMIENTO") && !SchedulingDocumentInfo.DocumentKey.Equals("CD_SITUACION_FISCAL")) && RecalculatedValuesScheduledDocument == null)
                {
                    throw new Exception("No recibí los parámetros para la descarga automática");
                }
                #region Creación nueva
                CLS_ScheduledTask_BAL ScheduledTaskBAL = new CLS_ScheduledTask_BAL(ConnectionString);
                // CurrentDate is captured once, so the daily branch and each round's checks
                // measure against one moment, although the weekly and monthly branches also read
                // the clock again when they search from tomorrow.
                List<DateTime> Dates = new List<DateTime>();
                DateTime CurrentDate = GetDateTimeNow();
                DateTime lastDateTime = DateTime.MinValue;
                #region Recurrencia
                switch (ScheduledTaskInfo.Periodicity)
                {
                    case ServerZeroCore.Global.Enumeradores.ePeriodicidad.DIARIO:
                        // Daily schedules always produce 30 occurrences. If the task's time of day
                        // is still ahead of now, today comes first and 29 more days follow;
                        // otherwise the 30 start tomorrow. Example: at 10:00 a task set for 09:00
                        // gives tomorrow 09:00 through 30 days ahead, and a task set for 11:00
                        // gives today 11:00 through 29 days ahead. A task time equal to now, to
                        // the tick, is not ahead, so today is skipped.
                        int daysToAdd = 30;
                        // The occurrence time takes today's date with the task's hour, minute and
                        // second, so any fraction of a second in the task's time is dropped.
                        DateTime execution = new DateTime(CurrentDate.Year, CurrentDate.Month, CurrentDate.Day, ScheduledTaskInfo.Time.Hour, ScheduledTaskInfo.Time.Minute, ScheduledTaskInfo.Time.Second);
                        if (ScheduledTaskInfo.Time.TimeOfDay > CurrentDate.TimeOfDay)
                        {
                            Dates.Add(execution);
                            daysToAdd = 29;
                        }

                        for (int i = 1; i <= daysToAdd; i++)
                        {
                            Dates.Add(execution.AddDays(i));
                        }
                        break;
                    case ServerZeroCore.Global.Enumeradores.ePeriodicidad.SEMANAL:
                        // Weekly schedules are collected in four rounds. Each round asks
                        // GetNextExecutionDatesByWeekDays for the dates that follow a reference
                        // date. The first round takes that reference from
                        // GetLastExecutionDateByWeek, and later rounds use the latest date
                        // gathered so far. The total count is whatever the four calls return
                        // together.
                        for (int i = 1; i <= 4; i++)
                        {
                            lastDateTime = DateTime.MinValue;
                            List<DateTime> tempdis = null;
                            if (Dates != null && Dates.Count > 0)
                            {
                                lastDateTime = Dates.Last();
                                // When the latest gathered date is today and not yet past, the
                                // search starts from tomorrow instead of now, so the window opens
                                // after today. If that call returns null, tempdis stays null and
                                // the general call below runs with the same reference date.
                                if (lastDateTime.Date == CurrentDate.Date)
                                {
                                    if (lastDateTime.TimeOfDay >= CurrentDate.TimeOfDay)
                                    {
                                        tempdis = ServerZeroCore.Global.Funciones.GetNextExecutionDatesByWeekDays(GetDateTimeNow().AddDays(1), lastDateTime, ScheduledTaskInfo, false);
                                    }
                                }
                            }
                            if (tempdis == null)
                            {
                                // The reference is seeded from GetLastExecutionDateByWeek only
                                // when the list is still empty. That happens in the first round,
                                // or in a later round when no earlier round added anything.
                                // Otherwise the reference is the latest gathered date.
                                if (lastDateTime == DateTime.MinValue)
                                {
                                    lastDateTime = ServerZeroCore.Global.Funciones.GetLastExecutionDateByWeek(CurrentDate, ScheduledTaskInfo);
                                }
                                tempdis = ServerZeroCore.Global.Funciones.GetNextExecutionDatesByWeekDays(CurrentDate, lastDateTime, ScheduledTaskInfo, false);
                            }
                            // The list is re-sorted after each append so Dates.Last() is the
                            // latest date when the next round picks its reference. Dates that two
                            // rounds both return are kept twice.
                            if (tempdis != null && tempdis.Count > 0)
                            {
                                Dates.AddRange(tempdis);
                                Dates = Dates.OrderBy(x => x).ToList();
                            }
                        }
                        break;
                    case ServerZeroCore.Global.Enumeradores.ePeriodicidad.MENSUAL:
                        // Monthly schedules follow the weekly pattern with three rounds.
                        // GetLastExecutionDateByMonth seeds the first reference and
                        // GetNextExecutionDatesByMonth supplies each batch.
                        for (int i = 1; i <= 3; i++)
                        {
                            lastDateTime = DateTime.MinValue;
                            List<DateTime> tempdis = null;
                            if (Dates != null && Dates.Count > 0)
                            {
                                lastDateTime = Dates.Last();
                                if (lastDateTime.Date == CurrentDate.Date)
                                {
                                    if (lastDateTime.TimeOfDay >= CurrentDate.TimeOfDay)
                                    {
                                        tempdis = ServerZeroCore.Global.Funciones.GetNextExecutionDatesByMonth(GetDateTimeNow().AddDays(1), lastDateTime, ScheduledTaskInfo, false);
                                    }
                                }
                            }
                            if (tempdis == null)
                            {
                                if (lastDateTime == DateTime.MinValue)
                                {
                                    lastDateTime = ServerZeroCore.Global.Funciones.GetLastExecutionDateByMonth(CurrentDate, ScheduledTaskInfo);
                                }
                                tempdis = ServerZeroCore.Global.Funciones.GetNextExecutionDatesByMonth(CurrentDate, lastDateTime, ScheduledTaskInfo, false);
                            }
                            if (tempdis != null && tempdis.Count > 0)
                            {
                                Dates.AddRange(tempdis);
                                Dates = Dates.OrderBy(x => x).ToList();
                            }
                        }
                        break;
                }
                #endregion
                // Template fields are written through ConnectionString, one row for each
                // occurrence that has any fields.
                Interfaces.IDownloadCenterTemplateFields DocumentTemplateFieldsBAL = new CLS_DownloadCenterTemplateFields_BAL(ConnectionString);
                Guid Guid = Guid.NewGuid();
                // The key is fixed here, before the loop, so every occurrence and the recalculated
                // values share it, and SaveSchedulingDocument finds it filled and generates none
                // of its own. This format uses d for the day, so day 5 appears as 5 rather than
                // 05, and for days 1 to 9 the two key formats in this class differ.
                if (string.IsNullOrWhiteSpace(SchedulingDocumentInfo.SchedulingKey))
                {
                    SchedulingDocumentInfo.SchedulingKey = SchedulingDocumentInfo.DocumentKey + "_" + GetDateTimeNow().ToString("dMMyyyyHHmmss") + "_" + Guid.ToString().Substring(0, 4);
                }
                // Recalculated values are saved once per schedule, under the shared key, and only
                // when they do not carry a key yet. Values passed in that already have a key are
                // used as they are.
                if (RecalculatedValuesScheduledDocument != null && string.IsNullOrWhiteSpace(RecalculatedValuesScheduledDocument.SchedulingKey))
                {
                    CLS_RecalculatedValuesScheduledDocuments_BAL RecalculatedValuesSchedulBal = new CLS_RecalculatedValuesScheduledDocuments_BAL(ConnectionString);
                    RecalculatedValuesScheduledDocument.SchedulingKey = SchedulingDocumentInfo.SchedulingKey;
                    ((Interfaces.IRecalculatedValuesScheduledDocuments)RecalculatedValuesSchedulBal).Save(RecalculatedValuesScheduledDocument);
                }
                // Each occurrence is saved with the same document object, with only ExecutionDate
                // changed. If that object has a positive Id, SaveSchedulingDocument returns that
                // same Id for every date. An occurrence whose save returns 0 gets no template
                // fields and no task, and the loop goes on to the next date.
                foreach (DateTime execution in Dates)
                {
                    SchedulingDocumentInfo.ExecutionDate = execution;
                    int SchedulingDocumentID = SaveSchedulingDocument(SchedulingDocumentInfo);
                    if (SchedulingDocumentID > 0)
                    {
                        // For CD_METADATOS and CD_CFDI the range is computed from this
                        // occurrence's ExecutionDate, so each occurrence's range ends just before
                        // the day, week, month or year in which it runs. Keys without template
                        // fields return null and nothing is written.
                        CLS_DownloadCenterTemplateFields_Info data = GetDataDownloadCenterTemplateFieldsInfo(SchedulingDocumentInfo.DocumentKey, RecalculatedValuesScheduledDocument, SchedulingDocumentInfo.ExecutionDate);
                        if (data != null)
                        {
                            data.IdDocumentoProgramado = SchedulingDocumentID;
                            DocumentTemplateFieldsBAL.Save(data);
                        }
                        // The task's Key is the occurrence id as a string.
                        // NewSchedulingDocumentRecurrente, DeleteScheduledDocuments and both
                        // RescheduleDownload overloads find or delete tasks by this same string.
                        // Resetting Id to 0 after each save means every occurrence's task is saved
                        // with Id 0.
                        ScheduledTaskInfo.Key = SchedulingDocumentID.ToString();
                        ScheduledTaskInfo.TaskKey = SchedulingDocumentInfo.DocumentKey;
                        ScheduledTaskBAL.Save(ScheduledTaskInfo);
                        ScheduledTaskInfo.Id = 0;
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                throw new Exception("SaveSchedulingDocument: " + ex.Message);
            }
        }

        /// <summary>
        /// Rebuilds a recurring schedule. Each occurrence the data layer reports as not yet
        /// executed for this document key, scheduling key and Date is removed with its template
        /// fields, task and company rows. Then SaveSchedulingDocumentRecurrente writes a fresh set.
        /// Because SchedulingDocumentInfo keeps its SchedulingKey, the rebuilt occurrences join the
        /// same sequence. Removal and creation are separate writes, so a failure during creation
        /// happens after the old occurrences are already gone.
        /// </summary>
        public void NewSchedulingDocumentRecurrente(CLS_SchedulingDocument_Info SchedulingDocumentInfo, CLS_ScheduledTask_Info ScheduledTaskInfo, DateTime Date, CLS_RecalculatedValuesScheduledDocuments_Info RecalculatedValuesScheduledDocument)
        {
            try
            {
                #region Eliminación
                Interfaces.IDownloadCenterTemplateFields DocumentTemplateFieldsBAL = new CLS_DownloadCenterTemplateFields_BAL("");
                // These helpers get an empty connection string, unlike those in
                // SaveSchedulingDocumentRecurrente, which get ConnectionString.
                CLS_ScheduledTask_BAL ScheduledTaskBAL = new CLS_ScheduledTask_BAL("");
                List<CLS_SchedulingDocument_Info> Schedulings = SchedulingDocument.GetDocumentSchedulingWithOutExecuting(SchedulingDocumentInfo.DocumentKey, SchedulingDocumentInfo.SchedulingKey, Date);
                if (Schedulings != null && Schedulings.Count > 0)
                {
                    foreach (CLS_SchedulingDocument_Info scheduling in Schedulings)
                    {
                        // A failure removing an occurrence is rethrown, so the rebuild does not
                        // run next to old occurrences. Its template
                        // fields, its task and its companies are removed before the document row.
                        try
                        {
                            CLS_DownloadCenterTemplateFields_Info oldDocumentTemplateFieldsInfo = DocumentTemplateFieldsBAL.GetEntityObjectByIdDocumentoProgramado(scheduling.Id);
                            if (oldDocumentTemplateFieldsInfo != null)
                            {
                                DocumentTemplateFieldsBAL.Delete(oldDocumentTemplateFieldsInfo.Id);
                            }
                            // Tasks are found by the occurrence id as a string, matching the Key
                            // written in SaveSchedulingDocumentRecurrente.
                            ScheduledTaskBAL.Delete(scheduling.Id.ToString());
                            List<CLS_SchedulingCompanies_Info> Companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(scheduling.Id);
                            if (Companies != null && Companies.Count > 0)
                            {
                                foreach (CLS_SchedulingCompanies_Info Company in Companies)//Eliminación de empresas detalle
                                {
                                    // A failing company delete is ignored, so the remaining
                                    // companies and the document row are still removed.
                                    try
                                    {
                                        SchedulingCompanies.Delete(Company.Id);
                                    }
                                    catch { }
                                }
                            }
                            // The document row goes last, after every row that refers to its id.
                            SchedulingDocument.Delete(scheduling.Id);
                        }
                        catch { throw; }
                    }
                }
                #endregion

                #region Creación nueva
                // Creation runs only after every removal succeeded, because any removal error has
                // already left through the rethrow above.
                SaveSchedulingDocumentRecurrente(SchedulingDocumentInfo, ScheduledTaskInfo, RecalculatedValuesScheduledDocument);
                #endregion
            }
            catch (Exception ex)
            {
                throw new Exception("NewSchedulingDocumentRecurrente: " + ex.Message);
            }
        }

        /// <summary>
        /// Keeps a recurring schedule supplied. When no unexecuted occurrence remains for the key
        /// at SchedulingDocumentInfo.ExecutionDate, it builds a fresh document from this one and
        /// generates the next batch through SaveSchedulingDocumentRecurrente. The task is the one
        /// stored under this document's id. The recalculation rules come from the default
        /// document-type schedule for the key when one exists, otherwise from the recalculated
        /// values saved under the key.
        /// </summary>
        public void CheckPreregistrationsExist(CLS_SchedulingDocument_Info SchedulingDocumentInfo)
        {
            try
            {
                List<CLS_SchedulingDocument_Info> Schedulings = SchedulingDocument.GetDocumentSchedulingWithOutExecuting(SchedulingDocumentInfo.DocumentKey, SchedulingDocumentInfo.SchedulingKey, SchedulingDocumentInfo.ExecutionDate);
                // Any returned occurrence ends the method with nothing created.
                if (Schedulings != null && Schedulings.Count() > 0)
                {
                    return;
                }
                CLS_ScheduledTask_BAL ScheduledTaskBAL = new CLS_ScheduledTask_BAL("");
                // The task was saved with Key equal to the document id. If none is found,
                // ScheduledTaskInfo is null and SaveSchedulingDocumentRecurrente fails when it
                // reads Periodicity, which reaches the caller as a wrapped exception.
                CLS_ScheduledTask_Info ScheduledTaskInfo = ScheduledTaskBAL.GetEntityObject(SchedulingDocumentInfo.Id.ToString());
                CLS_DefaultDocumentTypeSchedules_Info DefaultDocumentTypeSchedules = ((Interfaces.IDefaultDocumentTypeSchedules)new CLS_DefaultDocumentTypeSchedules_BAL("")).GetEntityObjectBySchedulingKey(SchedulingDocumentInfo.SchedulingKey);
                CLS_RecalculatedValuesScheduledDocuments_Info RecalculatedValues = null;
                // Default schedule values take precedence over stored recalculated values.
                // SchedulingKey is not copied into this object, so unless the type fills it in,
                // SaveSchedulingDocumentRecurrente saves it as a new recalculated-values record
                // under the shared key.
                if (DefaultDocumentTypeSchedules != null)
                {
                    RecalculatedValues = new CLS_RecalculatedValuesScheduledDocuments_Info
                    {
                        DefaultData = DefaultDocumentTypeSchedules.DefaultData,
                        DefaultDayOrDate = DefaultDocumentTypeSchedules.DefaultDayOrDate,
                        DefaultDaysOfMonth = DefaultDocumentTypeSchedules.DefaultDaysOfMonth,
                        DefaultDaysOfWeek = DefaultDocumentTypeSchedules.DefaultDaysOfWeek,
                        DefaultExecutionTime = DefaultDocumentTypeSchedules.DefaultExecutionTime,
                        DefaultInterval = DefaultDocumentTypeSchedules.DefaultInterval,
                        DefaultMonthRule = DefaultDocumentTypeSchedules.DefaultMonthRule,
                        DefaultPeriodicity = DefaultDocumentTypeSchedules.DefaultPeriodicity,
                        DefaultRule = DefaultDocumentTypeSchedules.DefaultRule,
                        DefaultUnitOfTime = DefaultDocumentTypeSchedules.DefaultUnitOfTime
                    };
                }
                else
                {
                    RecalculatedValues = ((Interfaces.IRecalculatedValuesScheduledDocuments)new CLS_RecalculatedValuesScheduledDocuments_BAL("")).GetEntityObjectBySchedulingKey(SchedulingDocumentInfo.SchedulingKey);
                }
                // Id is not set, so each occurrence is saved as a new row, and the scheduling key
                // is reused so the batch stays in the same sequence. Result, Information and the
                // other fields are not copied, and Status starts as TOSTART.
                CLS_SchedulingDocument_Info ns = new CLS_SchedulingDocument_Info
                {
                    DocumentKey = SchedulingDocumentInfo.DocumentKey,
                    Automatic = SchedulingDocumentInfo.Automatic,
                    Manual = SchedulingDocumentInfo.Manual,
                    ExecutionDate = SchedulingDocumentInfo.ExecutionDate,
                    ExecutionType = SchedulingDocumentInfo.ExecutionType,
                    SchedulingKey = SchedulingDocumentInfo.SchedulingKey,
                    Status = eStatus.TOSTART,
                };
                // Only Company, CompanyId and Rfc are carried over, with Status reset, so old row
                // ids, results and dates stay behind. Without companies, ns.Companies is left as
                // the type initialises it, and SaveSchedulingDocument throws when it is null or
                // empty.
                if (SchedulingDocumentInfo.Companies != null && SchedulingDocumentInfo.Companies.Any())
                {
                    ns.Companies = new List<CLS_SchedulingCompanies_Info>();
                    foreach (CLS_SchedulingCompanies_Info Company in SchedulingDocumentInfo.Companies)
                    {
                        CLS_SchedulingCompanies_Info bt = new CLS_SchedulingCompanies_Info
                        {
                            Company = Company.Company,
                            CompanyId = Company.CompanyId,
                            Rfc = Company.Rfc,
                            Status = eStatus.TOSTART,
                        };
                        ns.Companies.Add(bt);
                    }
                }
                SaveSchedulingDocumentRecurrente(ns, ScheduledTaskInfo, RecalculatedValues);
            }
            catch (Exception ex)
            {
                throw new Exception("CheckPreregistrationsExist: " + ex.Message);
            }
        }

        /// <summary>
        /// Removes one scheduled document. For a RECURRENTE document with deleteSequence set, it
        /// also removes every unexecuted occurrence of its sequence at Date. An unknown id throws,
        /// but failures while removing individual occurrences do not.
        /// </summary>
        public void DeleteScheduledDocuments(int SchedulingDocumentId, DateTime Date, bool deleteSequence)
        {
            try
            {
                CLS_SchedulingDocument_Info info = SchedulingDocument.GetEntityObject(SchedulingDocumentId);
                if (info == null)
                {
                    throw new Exception("No se pudo encontrar el documento programado");
                }
                Interfaces.IDownloadCenterTemplateFields DocumentTemplateFieldsBAL = new CLS_DownloadCenterTemplateFields_BAL("");
                CLS_ScheduledTask_BAL ScheduledTaskBAL = new CLS_ScheduledTask_BAL("");
                List<CLS_SchedulingDocument_Info> Schedulings = null;
                if (info.ExecutionType == eExecutionType.RECURRENTE & deleteSequence)
                {
                    Schedulings = SchedulingDocument.GetDocumentSchedulingWithOutExecuting(info.DocumentKey, info.SchedulingKey, Date);
                    if (Schedulings == null)
                    {
                        Schedulings = new List<CLS_SchedulingDocument_Info>();
                    }
                    // The requested document is added when the sequence query did not return it,
                    // so it is always among the rows to remove.
                    if (Schedulings.Find(x => x.Id == SchedulingDocumentId) == null)
                    {
                        Schedulings.Add(info);
                    }
                }
                else
                {
                    Schedulings = new List<CLS_SchedulingDocument_Info>() { info };
                }


                if (Schedulings != null && Schedulings.Count > 0)
                {
                    // Each occurrence is removed in the same order as in
                    // NewSchedulingDocumentRecurrente: template fields, task, companies, then the
                    // document row. Here any failure is swallowed, so the loop moves on and the
                    // caller is not told which occurrences were left in place.
                    foreach (CLS_SchedulingDocument_Info scheduling in Schedulings)
                    {
                        try
                        {
                            CLS_DownloadCenterTemplateFields_Info oldDocumentTemplateFieldsInfo = DocumentTemplateFieldsBAL.GetEntityObjectByIdDocumentoProgramado(scheduling.Id);
                            if (oldDocumentTemplateFieldsInfo != null)
                            {
                                DocumentTemplateFieldsBAL.Delete(oldDocumentTemplateFieldsInfo.Id);
                            }
                            ScheduledTaskBAL.Delete(scheduling.Id.ToString());
                            List<CLS_SchedulingCompanies_Info> Companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(scheduling.Id);
                            if (Companies != null && Companies.Count > 0)
                            {
                                foreach (CLS_SchedulingCompanies_Info Company in Companies) //Eliminación de empresas detalle
                                {
                                    try
                                    {
                                        SchedulingCompanies.Delete(Company.Id);
                                    }
                                    catch { }
                                }
                            }
                            SchedulingDocument.Delete(scheduling.Id);
                        }
                        catch { }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("DeleteScheduledDocuments: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds the template fields stored beside each occurrence. CD_METADATOS and CD_CFDI get a
        /// FechaInicial to FechaFinal range computed back from CurrentDate, CD_VISORES gets a
        /// pipe-separated list of years, and every other key gets null. The three handled keys
        /// require DefaultInterval above zero and a non-blank DefaultRule and DefaultUnitOfTime.
        /// For them a null DocumentTypeSchedulesInfo fails and is wrapped, and a null DocumentKey
        /// falls to the default branch.
        /// </summary>
        public CLS_DownloadCenterTemplateFields_Info GetDataDownloadCenterTemplateFieldsInfo(string DocumentKey, CLS_RecalculatedValuesScheduledDocuments_Info DocumentTypeSchedulesInfo, DateTime CurrentDate)
        {
            try
            {
                int DefaultInterval = 0;
                DateTime FechaInicial = DateTime.MinValue;
                DateTime FechaFinal = DateTime.MinValue;
                CLS_DownloadCenterTemplateFields_Info downloadCenterTemplateFieldsInfo = null;
                switch (DocumentKey)
                {
                    case "CD_METADATOS":
                    case "CD_CFDI":
                        DefaultInterval = DocumentTypeSchedulesInfo.DefaultInterval;
                        if (DefaultInterval <= 0)
                        {
                            throw new Exception("Debe seleccionar el intervalo.");
                        }
                        if (string.IsNullOrWhiteSpace(DocumentTypeSchedulesInfo.DefaultRule))
                        {
                            throw new Exception("Debe seleccionar la regla del intervalo de tiempo.");
                        }
                        if (string.IsNullOrWhiteSpace(DocumentTypeSchedulesInfo.DefaultUnitOfTime))
                        {
                            throw new Exception("Debe seleccionar la unidad de tiempo.");
                        }
                        // If DefaultUnitOfTime matches none of the four labels GetDateRange knows,
                        // both dates stay at DateTime.MinValue. The notification methods treat
                        // MinValue dates as having no download period.
                        GetDateRange(CurrentDate, DocumentTypeSchedulesInfo.DefaultUnitOfTime, DefaultInterval, ref FechaInicial, ref FechaFinal);
                        downloadCenterTemplateFieldsInfo = new CLS_DownloadCenterTemplateFields_Info
                        {
                            FechaInicial = FechaInicial,
                            FechaFinal = FechaFinal,
                        };
                        break;
                    case "CD_VISORES":
                        DefaultInterval = DocumentTypeSchedulesInfo.DefaultInterval;
                        if (DefaultInterval <= 0)
                        {
                            throw new Exception("Debe seleccionar el intervalo.");
                        }
                        if (string.IsNullOrWhiteSpace(DocumentTypeSchedulesInfo.DefaultRule))
                        {
                            throw new Exception("Debe seleccionar la regla del intervalo de tiempo.");
                        }
                        if (string.IsNullOrWhiteSpace(DocumentTypeSchedulesInfo.DefaultUnitOfTime))
                        {
                            throw new Exception("Debe seleccionar la unidad de tiempo.");
                        }
                        // Years count back from the current clock year, not from CurrentDate, so
                        // every occurrence in a batch gets the same list. With current year Y and
                        // DefaultInterval 3, i runs Y-1, Y-2, Y-3, and the text is those three
                        // numbers joined by |, newest first. DefaultInterval 1 gives only Y-1.
                        int TempFechaInicial = GetDateTimeNow().Year - 1;
                        int TempFechaFinal = GetDateTimeNow().Year - DefaultInterval;
                        StringBuilder Ejercicios = new StringBuilder();
                        for (int i = TempFechaInicial; i >= TempFechaFinal; i--)
                        {
                            if (Ejercicios.Length <= 0)
                            {
                                Ejercicios.Append(i);
                            }
                            else
                            {
                                Ejercicios.AppendFormat("|{0}", i);
                            }
                        }
                        downloadCenterTemplateFieldsInfo = new CLS_DownloadCenterTemplateFields_Info
                        {
                            Ejercicio = Ejercicios.ToString()
                        };
                        break;
                    case "CD_REPS":
                    case "CD_RETENCIONES":
                    case "CD_ACUSE_DE_CANCELACION":
                    case "CD_DECLARACION_ANUAL":
                    case "CD_DECLARACION_PROVISIONAL":
                    case "CD_DECLARACION_MENSUAL":
                    case "CD_DECLARACION_RIF":
                    case "CD_DEVOLUCIONES":
                    case "CD_CONTABILIDAD_ELECTRONICA":
                    case "CD_SITUACION_FISCAL":
                    case "CD_OPINION_DE_CUMPLIMIENTO":
                    default:
                        break;
                }
                // The key is stamped after the switch and only on a non-null result, so both
                // branches that build fields share this step.
                if (downloadCenterTemplateFieldsInfo != null)
                {
                    downloadCenterTemplateFieldsInfo.DocumentKey = DocumentKey;
                }
                return downloadCenterTemplateFieldsInfo;
            }
            catch (Exception ex)
            {
                throw new Exception("GetDataDownloadCenterTemplateFieldsInfo: " + ex.Message);
            }
        }
        /// <summary>
        /// Dispatches on the unit label after upper-casing it, so "Dia(s)" and "DIA(S)" both match,
        /// while labels outside the four cases leave FechaInicial and FechaFinal unchanged. Each
        /// branch produces a range that ends just before the period containing CurrentDate. Errors
        /// are wrapped with the prefix GetStartDate.
        /// </summary>
        public void GetDateRange(DateTime CurrentDate, string UnidadTiempo, int Intervalo, ref DateTime FechaInicial, ref DateTime FechaFinal)
        {
            try
            {
                switch (UnidadTiempo.ToUpper())
                {
                    case "DIA(S)":
                        CalculateDatesByDaysAgo(CurrentDate, Intervalo, ref FechaInicial, ref FechaFinal);
                        break;
                    case "SEMANA(S)":
                        CalculateDatesByWeeksAgo(CurrentDate, Intervalo, ref FechaInicial, ref FechaFinal);
                        break;
                    case "MES(ES)":
                        CalculateDatesByMonthsAgo(CurrentDate, Intervalo, ref FechaInicial, ref FechaFinal);
                        break;
                    case "AÑO(S)":
                        CalculateDatesByYearsAgo(CurrentDate, Intervalo, ref FechaInicial, ref FechaFinal);
                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("GetStartDate: " + ex.Message);
            }
        }
        /// <summary>
        /// StartDate is midnight of CurrentDate moved back DaysBack days, and EndDate is 23:59:59
        /// of the day before CurrentDate. The range therefore holds exactly DaysBack whole days and
        /// excludes today. Example: DaysBack 7 on day 15, at any hour, gives day 8 00:00:00 to day
        /// 14 23:59:59.
        /// </summary>
        public void CalculateDatesByDaysAgo(DateTime CurrentDate, int DaysBack, ref DateTime StartDate, ref DateTime EndDate)
        {
            try
            {
                StartDate = new DateTime(CurrentDate.Year, CurrentDate.Month, CurrentDate.Day).AddDays(-DaysBack);
                EndDate = new DateTime(CurrentDate.Year, CurrentDate.Month, CurrentDate.Day, 23, 59, 59).AddDays(-1);
            }
            catch (Exception ex)
            {
                throw new Exception("CalculateDatesByDaysAgo: " + ex.Message);
            }
        }
        /// <summary>
        /// DayOfWeek counts Sunday as 0, so subtracting it lands on the Sunday that opens the
        /// current week. The range runs from the Sunday WeeksBack weeks before that to the Saturday
        /// just before it, at 23:59:59. Example: on a Wednesday (3) with WeeksBack 2, the start is
        /// 14 + 3 = 17 days back, a Sunday, and the end is 3 + 1 = 4 days back, a Saturday,
        /// covering two full weeks. On a Sunday the end is yesterday.
        /// </summary>
        public void CalculateDatesByWeeksAgo(DateTime CurrentDate, int WeeksBack, ref DateTime StartDate, ref DateTime EndDate)
        {
            try
            {
                StartDate = CurrentDate.AddDays(-(7 * WeeksBack + (int)CurrentDate.DayOfWeek));
                StartDate = new DateTime(StartDate.Year, StartDate.Month, StartDate.Day, 00, 00, 00);
                EndDate = CurrentDate.AddDays(-((int)CurrentDate.DayOfWeek + 1));
                EndDate = new DateTime(EndDate.Year, EndDate.Month, EndDate.Day, 23, 59, 59);
            }
            catch (Exception ex)
            {
                throw new Exception("CalculateDatesByWeeksAgo: " + ex.Message);
            }
        }
        /// <summary>
        /// StartDate is the first of the current month moved back MonthsBack months. EndDate is the
        /// previous month's last day at 23:59:59, reached by taking that day at midnight, adding
        /// one day and subtracting one second. Example: in month 5 with MonthsBack 3 the range is
        /// day 1 of month 2 to the last day of month 4. AddMonths crosses year boundaries, so month
        /// 1 with MonthsBack 2 starts in month 11 of the previous year.
        /// </summary>
        public void CalculateDatesByMonthsAgo(DateTime CurrentDate, int MonthsBack, ref DateTime StartDate, ref DateTime EndDate)
        {
            try
            {
                StartDate = new DateTime(CurrentDate.Year, CurrentDate.Month, 1).AddMonths(-MonthsBack);
                DateTime oldData = new DateTime(CurrentDate.Year, CurrentDate.Month, 1).AddMonths(-1);
                EndDate = new DateTime(oldData.Year, oldData.Month, DateTime.DaysInMonth(oldData.Year, oldData.Month)).AddDays(1).AddSeconds(-1);
            }
            catch (Exception ex)
            {
                throw new Exception("CalculateDatesByMonthsAgo: " + ex.Message);
            }
        }
        /// <summary>
        /// Covers YearsBack whole calendar years ending on 31 December of the previous year at
        /// 23:59:59. Example: YearsBack 2 in year Y gives 1 January of Y-2 to 31 December of Y-1 at
        /// 23:59:59.
        /// </summary>
        public static void CalculateDatesByYearsAgo(DateTime CurrentDate, int YearsBack, ref DateTime StartDate, ref DateTime EndDate)
        {
            try
            {
                StartDate = new DateTime(CurrentDate.Year, 1, 1).AddYears(-YearsBack);
                EndDate = new DateTime(CurrentDate.Year, 12, 31, 23, 59, 59).AddYears(-1);
            }
            catch (Exception ex)
            {
                throw new Exception("CalculateDatesByYearsAgo: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads the documents the data layer returns for the current date and fills each one's
        /// Companies from storage. A document without company rows keeps whatever Companies it was
        /// loaded with. The list itself is returned as the data layer gave it, including null.
        /// </summary>
        public List<CLS_SchedulingDocument_Info> GetSchedulingDocuments()
        {
            try
            {
                List<CLS_SchedulingDocument_Info> schedulingDocumentInfoList = SchedulingDocument.GetDocumentSchedulingByCurrentDate();
                if (schedulingDocumentInfoList != null && schedulingDocumentInfoList.Count() > 0)
                {
                    foreach (CLS_SchedulingDocument_Info info in schedulingDocumentInfoList)
                    {
                        List<CLS_SchedulingCompanies_Info> Companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(info.Id);
                        if (Companies != null && Companies.Count() > 0)
                        {
                            info.Companies = Companies;
                        }
                    }
                }
                return schedulingDocumentInfoList;
            }
            catch (Exception ex)
            {
                throw new Exception("GetSchedulingDocuments: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns null for an unknown id. A document found without any company row is treated as
        /// an error and throws, whereas GetAllScheduledDocuments leaves such a document as loaded.
        /// </summary>
        public CLS_SchedulingDocument_Info GetScheduledDocument(int documentId)
        {
            try
            {
                CLS_SchedulingDocument_Info document = SchedulingDocument.GetEntityObject(documentId);
                if (document != null)
                {
                    List<CLS_SchedulingCompanies_Info> Companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(document.Id);
                    if (Companies == null || !Companies.Any())
                    {
                        throw new Exception("La lista de empresas no puede estar vacia");
                    }
                    document.Companies = Companies;
                }
                return document;
            }
            catch (Exception ex)
            {
                throw new Exception("GetScheduledDocument: " + ex.Message);
            }
        }

        /// <summary>
        /// Looks up the reschedule whose parent is parentScheduledDocumentId and applies the same
        /// company rule as GetScheduledDocument: null when there is none, an exception when it
        /// exists without companies.
        /// </summary>
        public CLS_SchedulingDocument_Info GetRescheduledDocument(int parentScheduledDocumentId)
        {
            try
            {
                CLS_SchedulingDocument_Info document = SchedulingDocument.GetRescheduledDocumentByScheduledDocumentID(parentScheduledDocumentId);
                if (document != null)
                {
                    List<CLS_SchedulingCompanies_Info> Companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(document.Id);
                    if (Companies == null || !Companies.Any())
                    {
                        throw new Exception("La lista de empresas no puede estar vacia");
                    }
                    document.Companies = Companies;
                }
                return document;
            }
            catch (Exception ex)
            {
                throw new Exception("GetRescheduledDocument: " + ex.Message);
            }
        }
        /// <summary>
        /// Loads every document row and attaches company rows where they exist. Documents without
        /// companies are returned without error.
        /// </summary>
        public List<CLS_SchedulingDocument_Info> GetAllScheduledDocuments()
        {
            try
            {
                List<CLS_SchedulingDocument_Info> documents = SchedulingDocument.GetEntityObjects();
                if (documents != null && documents.Any())
                {
                    foreach (CLS_SchedulingDocument_Info info in documents)
                    {
                        List<CLS_SchedulingCompanies_Info> Companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(info.Id);
                        if (Companies != null && Companies.Any())
                        {
                            info.Companies = Companies;
                        }
                    }
                }
                return documents;
            }
            catch (Exception ex)
            {
                throw new Exception("GetAllScheduledDocuments: " + ex.Message);
            }
        }
        /// <summary>
        /// Puts a failed document back in progress. It returns 0 when the document is already
        /// FINISHED and -1 when no company that was in DOWNLOAD_ERROR could be reset. Otherwise it
        /// returns the id from SaveSchedulingDocument, which is this document's own Id. Finished
        /// companies are left alone. CD_CFDI companies in error are reset only after their stopped
        /// user requests were retried, and every other unfinished company is reset directly.
        /// </summary>
        public int RetryDocumentDownload(int Id, bool IsCentral)
        {
            try
            {
                CLS_SchedulingDocument_Info documentInfo = SchedulingDocument.GetEntityObject(Id);
                if (documentInfo == null)
                {
                    throw new Exception("Error al reintentar la descarga.");
                }
                if (documentInfo.Status == eStatus.FINISHED)
                {
                    return 0;
                }
                // These changes live only on the loaded object and reach storage only through the
                // SaveSchedulingDocument call at the end, so a -1 return leaves the stored
                // document untouched.
                documentInfo.ExecutionDate = GetDateTimeNow();
                documentInfo.Result = string.Empty;
                documentInfo.Status = eStatus.INPROGRESS;
                documentInfo.Information = eStatus.RETRY.GetEnumDescription();

                // A null company list fails at FindAll below and surfaces as a wrapped exception.
                List<CLS_SchedulingCompanies_Info> Companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(Id);
                CLS_SolicitudUsuario_BAL solicitudUsuario = null;
                // The document key must equal an eDocumentType member name, ignoring case. Any
                // other key makes Enum.Parse throw, and the outer catch wraps it.
                SATProcessCore.EntityObjects.Enums.eDocumentType documentType = (SATProcessCore.EntityObjects.Enums.eDocumentType)Enum.Parse(typeof(SATProcessCore.EntityObjects.Enums.eDocumentType), documentInfo.DocumentKey, true);
                if (documentType == SATProcessCore.EntityObjects.Enums.eDocumentType.CD_CFDI)
                {
                    solicitudUsuario = new CLS_SolicitudUsuario_BAL(ConnectionString);
                }
                List<CLS_SchedulingCompanies_Info> companiesToUpdate = new List<CLS_SchedulingCompanies_Info>(); //Lista de empresas que se encontre alguna con error, Esta variable es utilizada para la validacion de abajo no eliminar
                // The snapshot is taken before the loop changes any status, and the count check
                // after the loop compares against it.
                companiesToUpdate.AddRange(Companies.FindAll(x => x.Status == eStatus.DOWNLOAD_ERROR));
                foreach (CLS_SchedulingCompanies_Info company in Companies)
                {
                    try
                    {
                        if (company.Status == eStatus.FINISHED)
                        {
                            continue;
                        }
                        // Only CD_CFDI companies in DOWNLOAD_ERROR go through request retries. For
                        // any other document type, or a CD_CFDI company in another unfinished
                        // status, the company is reset directly below.
                        if (documentType == SATProcessCore.EntityObjects.Enums.eDocumentType.CD_CFDI && solicitudUsuario != null && company.Status == eStatus.DOWNLOAD_ERROR)
                        {
                            // IsCentral picks the permissions source used to find the company's
                            // project. A company without a project is skipped and keeps its
                            // current status.
                            Project project = (IsCentral ? CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance() : CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance(CLS_ProjectPermissionFactory_BAL.eSourceData.ABCP)).GetProjectById(company.CompanyId);
                            if (project == null)
                            {
                                continue;
                            }
                            CLS_SolicitudUsuario_BAL solicitudUsuarioConfig = new CLS_SolicitudUsuario_BAL(project.EbookConnectionString);
                            // Requests for this document are read from the project's own database
                            // and narrowed to those in Detenido. They are then retried through the
                            // BAL built with this class's ConnectionString. With no stopped
                            // request there is nothing to retry, so the company keeps its error
                            // status.
                            List<CLS_SolicitudUsuario_Info> SolicitudUsuarios = solicitudUsuarioConfig.GetUserRequestsBySheduledDocument(documentInfo.Id).FindAll(x => x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido);
                            if (!SolicitudUsuarios.Any())
                            {
                                continue;
                            }
                            int countEmpty = 0;
                            foreach (CLS_SolicitudUsuario_Info solicitudUsuarioInfo in SolicitudUsuarios)
                            {
                                // A retry that throws is ignored and not counted as discarded, so
                                // it still lets the company be reset.
                                try
                                {
                                    string Resultado = solicitudUsuario.ReintentarSolicitud(solicitudUsuarioInfo.IdInterno, company.CompanyId, IsCentral);
                                    if (Resultado.Contains("Solicitudes [CFDI] descartadas:"))
                                    {
                                        countEmpty++; //Esta variable se declaro para que en caso de que se presente el error de "Error al obtener la solicitud con tipo Comprobante y Tipo Solicitud CFDI" no se cambie a finalizado la empresa
                                    }
                                }
                                catch { }
                            }
                            // The company stays in error only when every retried request came back
                            // discarded, and a single accepted or throwing retry lets it through.
                            // Example: three stopped requests, two discarded and one accepted,
                            // gives countEmpty 2 of 3, so the company is reset.
                            if (countEmpty == SolicitudUsuarios.Count())
                            {
                                continue;
                            }
                        }
                        company.Status = eStatus.INPROGRESS;
                        company.Result = string.Empty;
                        company.Information = eStatus.RESCHEDULE.GetEnumDescription();
                    }
                    catch { }
                }
                // -1 means none of the companies that started in DOWNLOAD_ERROR left it, so
                // nothing is saved even if other companies were changed in memory. Example: with
                // two error companies, resetting one leaves one error against a snapshot of two
                // and the save runs, while resetting neither gives two equals two and returns -1.
                // With no error companies at all both counts are 0, so the result is also -1.
                if (Companies.Count(x => x.Status == eStatus.DOWNLOAD_ERROR) == companiesToUpdate.Count())
                {
                    return -1;
                }
                documentInfo.Companies = Companies;
                // documentInfo.Id is positive here, so SaveSchedulingDocument returns this same Id
                // and passes every company, with the statuses set above, to
                // SchedulingCompanies.Save.
                return SaveSchedulingDocument(documentInfo);
            }
            catch (Exception ex)
            {
                throw new Exception("RetryDocumentDownload: " + ex.Message);
            }
        }
        /// <summary>
        /// Reschedules the whole document once. A copy with Id 0 is saved for ExecutionDate with
        /// every unfinished company, and the original is marked RESCHEDULE. The original's template
        /// fields, and for recurring documents its task, are copied to the new id, and a
        /// notification listing the companies is prepared. It returns 0 when the document is
        /// FINISHED, otherwise the id SaveSchedulingDocument returns. A document that is itself a
        /// reschedule, or already has one, throws.
        /// </summary>
        public int RescheduleDownload(int Id, DateTime ExecutionDate)
        {
            CLS_Notifications_BAL Notifications = null;
            CLS_StartProcess_Info StartProcessInfo = null;
            CLS_ResultadoProceso_Info ResultadoProcesoInfo = null;
            try
            {
                Notifications = new CLS_Notifications_BAL();
                if (!string.IsNullOrWhiteSpace(ConnectionString))
                {
                    Notifications.ConnectionString = ConnectionString;
                }
                // The notification process is opened before any check. The finally block closes it
                // only when SuccessExecution is true, and this method sets it to true only after a
                // positive save.
                StartProcessInfo = Notifications.StartProcess();
                ResultadoProcesoInfo = new CLS_ResultadoProceso_Info("DOWNLOAD_CENTER_RESCHEDULING");
                CLS_SchedulingDocument_Info documentInfo = SchedulingDocument.GetEntityObject(Id);
                if (documentInfo == null)
                {
                    throw new Exception("Error al reagendar la descarga.");
                }
                if (documentInfo.Status == eStatus.FINISHED)
                {
                    return 0;
                }
                CLS_SchedulingDocument_Info prescheduledInfo = SchedulingDocument.GetRescheduledDocumentByScheduledDocumentID(Id);
                // A document may be rescheduled only once: it must not be a reschedule itself and
                // must not already have a child reschedule.
                if (documentInfo.RescheduledDocumentId > 0 || prescheduledInfo != null)
                {
                    throw new Exception("El documento no se puede reagendar mas de una vez.");
                }
                // The original execution date is captured before the object is reused for the
                // copy. The yyy specifier still prints the full year for four-digit years, and hh
                // with tt gives 12-hour time with an AM or PM designator.
                ResultadoProcesoInfo.Data5 = documentInfo.ExecutionDate.ToString("dd-MM-yyy hh:mm:ss tt");
                // The loaded object becomes the copy. Id 0 makes SaveSchedulingDocument take its
                // id from Save, and the cleared SchedulingKey makes it generate a fresh key.
                // RescheduledDocumentId links the copy back to the original, which is what the
                // once-only check above reads.
                documentInfo.Id = 0;
                documentInfo.ExecutionDate = ExecutionDate;
                documentInfo.Result = string.Empty;
                documentInfo.Status = eStatus.TOSTART;
                documentInfo.Information = "Documento de reagenda";
                documentInfo.RescheduledDocumentId = Id;
                documentInfo.SchedulingKey = string.Empty;
                // Finished companies are dropped so only unfinished ones are copied. A null list
                // fails here and is wrapped.
                List<CLS_SchedulingCompanies_Info> Companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(Id);
                Companies.RemoveAll(x => x.Status == eStatus.FINISHED);
                StringBuilder companies = new StringBuilder();
                foreach (CLS_SchedulingCompanies_Info Company in Companies)
                {
                    if (Company.Status != eStatus.FINISHED)
                    {
                        // The company Id is cleared so each row is saved for the copy rather than
                        // under its old id, and SaveSchedulingDocument then stamps it with the
                        // copy's id. Start and end dates are cleared so the copy's companies begin
                        // unstarted.
                        Company.Id = 0;
                        Company.Status = eStatus.TOSTART;
                        Company.Result = string.Empty;
                        Company.StartDate = DateTime.MinValue;
                        Company.EndDate = DateTime.MinValue;
                        Company.Information = eStatus.RESCHEDULE.GetEnumDescription();
                        // Company names are collected as HTML list items for the notification
                        // body.
                        companies.AppendFormat("<li>{0}</li>", Company.Company);
                    }
                }
                documentInfo.Companies = Companies;
                // If every company was finished, the list is empty and SaveSchedulingDocument
                // throws after writing the copy's document row.
                int result = SaveSchedulingDocument(documentInfo);
                if (result > 0)
                {
                    // The original is marked only after the copy has a positive id, so a save that
                    // yields no id leaves the original's status unchanged.
                    SchedulingDocument.UpdateStatus(Id, eStatus.RESCHEDULE);
                    SchedulingDocument.UpdateInformationById(Id, "Documento reagendado");
                    string Periodo = string.Empty;
                    Interfaces.IDownloadCenterTemplateFields downloadCenterTemplateFields = new CLS_DownloadCenterTemplateFields_BAL(ConnectionString);
                    // Template fields are copied from the original to the copy with Id cleared.
                    // The period line is added only when both dates are set. That holds for
                    // computed CD_METADATOS and CD_CFDI ranges but not for CD_VISORES, whose
                    // fields hold years instead.
                    CLS_DownloadCenterTemplateFields_Info oldDownloadCenterTemplateFieldsInfo = downloadCenterTemplateFields.GetEntityObjectByIdDocumentoProgramado(Id);
                    if (oldDownloadCenterTemplateFieldsInfo != null)
                    {
                        oldDownloadCenterTemplateFieldsInfo.Id = 0;
                        if (oldDownloadCenterTemplateFieldsInfo.FechaInicial != DateTime.MinValue && oldDownloadCenterTemplateFieldsInfo.FechaFinal != DateTime.MinValue)
                        {
                            ResultadoProcesoInfo.Data3 = oldDownloadCenterTemplateFieldsInfo.FechaInicial.ToString("dd-MM-yyy");
                            ResultadoProcesoInfo.Data4 = oldDownloadCenterTemplateFieldsInfo.FechaFinal.ToString("dd-MM-yyy");
                            Periodo = "Período de descarga del [DATA3] al [DATA4].";
                        }
                        oldDownloadCenterTemplateFieldsInfo.IdDocumentoProgramado = result;
                        downloadCenterTemplateFields.Save(oldDownloadCenterTemplateFieldsInfo);
                    }
                    // Only RECURRENTE documents have a task to carry. It is found by the original
                    // id string and saved again with Id 0 and the copy's id as Key, and the
                    // original's task stays in place.
                    if (documentInfo.ExecutionType == eExecutionType.RECURRENTE)
                    {
                        CLS_ScheduledTask_BAL scheduledTask = new CLS_ScheduledTask_BAL(ConnectionString);
                        CLS_ScheduledTask_Info taskBeforeInfo = scheduledTask.GetEntityObject(Id.ToString());
                        if (taskBeforeInfo != null)
                        {
                            taskBeforeInfo.Id = 0;
                            taskBeforeInfo.Key = result.ToString();
                            taskBeforeInfo.TaskKey = documentInfo.DocumentKey;
                            scheduledTask.Save(taskBeforeInfo);
                        }
                    }
                    // The document type's display name fills Data0. When no type is found, Data0
                    // keeps its initial value and the caption ends with it.
                    CLS_DocumentType_Info documentTypeInfo = ((Interfaces.IDocumentType)new CLS_DocumentType_BAL(ConnectionString)).GetEntityObjectByDocumentKey(documentInfo.DocumentKey);
                    if (documentTypeInfo != null)
                    {
                        ResultadoProcesoInfo.Data0 = documentTypeInfo.Name;
                    }
                    ResultadoProcesoInfo.Caption = "Reagenda de descarga " + ResultadoProcesoInfo.Data0;
                    ResultadoProcesoInfo.Data1 = documentInfo.ExecutionDate.ToString("dd-MM-yyy hh:mm:ss tt");
                    // The bracketed tokens are named after the DataN properties filled in this
                    // method: DATA0 the type name, DATA5 the original date, DATA1 the new date,
                    // and DATA3 and DATA4 the period when Periodo is set.
                    ResultadoProcesoInfo.Description = "Estimado usuario se ha reagendado la descarga de [DATA0] que estaba programado el día [DATA5], el siguiente intento se realizara el [DATA1].<br/>" + Periodo;
                    if (companies.Length > 0)
                    {
                        ResultadoProcesoInfo.Description += "<br/><ul align=\"left\"><h4 style=\"margin-left:5%\">Empresas</h4>" + companies.ToString() + "</ul><br/>";
                    }
                    ResultadoProcesoInfo.SuccessExecution = true;
                }
                return result;
            }
            catch (Exception ex)
            {
                // A failure records its message and a false SuccessExecution, so the finally block
                // skips EndProcess.
                if (ResultadoProcesoInfo != null)
                {
                    ResultadoProcesoInfo.Description = ex.Message;
                    ResultadoProcesoInfo.SuccessExecution = false;
                }
                throw new Exception("RescheduleDownload: " + ex.Message);
            }
            finally
            {
                if (Notifications != null && ResultadoProcesoInfo != null && ResultadoProcesoInfo.SuccessExecution)
                {
                    Notifications.EndProcess(StartProcessInfo, ResultadoProcesoInfo, true);
                }
            }
        }
        /// <summary>
        /// Reschedules one company. If a child reschedule of Id already exists, the company is
        /// added to it; otherwise the document is copied as in the other overload, but with only
        /// this company. It returns 0 when IsSent reports Id or the document is FINISHED, otherwise
        /// the reschedule's id. With SendEmail, the notification lists every unfinished company of
        /// the reschedule, and the reschedule is then marked sent.
        /// </summary>
        public int RescheduleDownload(int Id, DateTime ExecutionDate, int CompanyId, bool SendEmail)
        {
            CLS_Notifications_BAL Notifications = null;
            CLS_StartProcess_Info StartProcessInfo = null;
            CLS_ResultadoProceso_Info ResultadoProcesoInfo = null;
            CLS_SchedulingDocument_Info documentInfo = null;
            try
            {
                // IsSent guards the whole method, so once it reports true for Id, no company is
                // added through this path.
                if (SchedulingDocument.IsSent(Id))
                {
                    return 0;
                }
                // Without SendEmail no notification objects exist, so ResultadoProcesoInfo stays
                // null and the catch and finally blocks skip it.
                if (SendEmail)
                {
                    Notifications = new CLS_Notifications_BAL();
                    StartProcessInfo = Notifications.StartProcess();
                    ResultadoProcesoInfo = new CLS_ResultadoProceso_Info("DOWNLOAD_CENTER_RESCHEDULING");
                }
                CLS_SchedulingDocument_Info prescheduledInfo = SchedulingDocument.GetRescheduledDocumentByScheduledDocumentID(Id);
                // An existing child reschedule of Id is preferred, so repeated calls for different
                // companies of the same original collect into one reschedule document.
                documentInfo = prescheduledInfo == null ? SchedulingDocument.GetEntityObject(Id) : prescheduledInfo;
                if (documentInfo == null)
                {
                    throw new Exception("Error al reagendar la descarga.");
                }
                if (documentInfo.Status == eStatus.FINISHED)
                {
                    return 0;
                }
                int ResultSchedulingDocument = 0;
                // RescheduledDocumentId 0 means documentInfo is the original and no reschedule
                // exists yet, so one is created here. The company row is read by the original id
                // and CompanyId. If no row exists, the null fails at its Status check and surfaces
                // as a wrapped exception.
                if (documentInfo.RescheduledDocumentId <= 0)
                {
                    documentInfo.Id = 0;
                    documentInfo.ExecutionDate = ExecutionDate;
                    documentInfo.Result = string.Empty;
                    documentInfo.Status = eStatus.TOSTART;
                    documentInfo.Information = "Documento de reagenda";
                    documentInfo.RescheduledDocumentId = Id;
                    documentInfo.SchedulingKey = string.Empty;
                    CLS_SchedulingCompanies_Info Company = SchedulingCompanies.GetEntityObject(Id, CompanyId);
                    // A finished company is not copied. The copy is then saved through
                    // SchedulingDocument.Save directly, bypassing SaveSchedulingDocument's company
                    // check and key generation, so it gets no company rows and keeps the empty
                    // SchedulingKey unless Save fills it.
                    if (Company.Status != eStatus.FINISHED)
                    {
                        Company.Id = 0;
                        Company.Status = eStatus.TOSTART;
                        Company.Result = string.Empty;
                        Company.StartDate = DateTime.MinValue;
                        Company.EndDate = DateTime.MinValue;
                        Company.Information = eStatus.RESCHEDULE.ToString();
                        documentInfo.Companies = new List<CLS_SchedulingCompanies_Info> { Company };
                        ResultSchedulingDocument = SaveSchedulingDocument(documentInfo);
                    }
                    else
                    {
                        ResultSchedulingDocument = SchedulingDocument.Save(documentInfo);
                    }

                    // The follow-up writes match the other overload: the original is marked
                    // RESCHEDULE, its template fields are copied to the new id, and a RECURRENTE
                    // document's task is copied with the new id as Key.
                    if (ResultSchedulingDocument > 0)
                    {
                        SchedulingDocument.UpdateStatus(Id, eStatus.RESCHEDULE);
                        SchedulingDocument.UpdateInformationById(Id, "Documento reagendado");
                        Interfaces.IDownloadCenterTemplateFields downloadCenterTemplateFields = new CLS_DownloadCenterTemplateFields_BAL("");
                        CLS_DownloadCenterTemplateFields_Info oldDownloadCenterTemplateFieldsInfo = downloadCenterTemplateFields.GetEntityObjectByIdDocumentoProgramado(Id);
                        if (oldDownloadCenterTemplateFieldsInfo != null)
                        {
                            oldDownloadCenterTemplateFieldsInfo.Id = 0;
                            oldDownloadCenterTemplateFieldsInfo.IdDocumentoProgramado = ResultSchedulingDocument;
                            downloadCenterTemplateFields.Save(oldDownloadCenterTemplateFieldsInfo);
                        }
                        if (documentInfo.ExecutionType == eExecutionType.RECURRENTE)
                        {
                            CLS_ScheduledTask_BAL scheduledTask = new CLS_ScheduledTask_BAL("");
                            CLS_ScheduledTask_Info taskBeforeInfo = scheduledTask.GetEntityObject(Id.ToString());
                            if (taskBeforeInfo != null)
                            {
                                taskBeforeInfo.Id = 0;
                                taskBeforeInfo.Key = ResultSchedulingDocument.ToString();
                                taskBeforeInfo.TaskKey = documentInfo.DocumentKey;
                                scheduledTask.Save(taskBeforeInfo);
                            }
                        }
                    }
                }
                else
                {
                    // A reschedule already exists here: either the child found above, or the
                    // loaded document when it is itself a reschedule. Its id is the result. The
                    // company is added only when the reschedule has no row for it yet, by copying
                    // the original's row, reset, under the reschedule's id. A finished original
                    // row is not copied, and an original row that cannot be found fails at its
                    // Status check.
                    ResultSchedulingDocument = documentInfo.Id;
                    CLS_SchedulingCompanies_Info CompanyInfo = SchedulingCompanies.GetEntityObject(ResultSchedulingDocument, CompanyId);
                    if (CompanyInfo == null)
                    {
                        CLS_SchedulingCompanies_Info oldCompanyInfo = SchedulingCompanies.GetEntityObject(documentInfo.RescheduledDocumentId, CompanyId);
                        if (oldCompanyInfo.Status != eStatus.FINISHED)
                        {
                            oldCompanyInfo.Id = 0;
                            oldCompanyInfo.Status = eStatus.TOSTART;
                            oldCompanyInfo.Result = string.Empty;
                            oldCompanyInfo.StartDate = DateTime.MinValue;
                            oldCompanyInfo.EndDate = DateTime.MinValue;
                            oldCompanyInfo.Information = eStatus.RESCHEDULE.ToString();
                            oldCompanyInfo.SchedulingDocumentId = ResultSchedulingDocument;
                            SchedulingCompanies.Save(oldCompanyInfo);
                        }
                    }
                }
                // After a first reschedule documentInfo.Id is still 0, so it is set to the new id
                // before the company rows are read back. The list therefore covers every
                // unfinished company of the reschedule, not only CompanyId.
                if (SendEmail)
                {
                    if (documentInfo.Id <= 0)
                    {
                        documentInfo.Id = ResultSchedulingDocument;
                    }
                    List<CLS_SchedulingCompanies_Info> Companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(documentInfo.Id);
                    Companies.RemoveAll(x => x.Status == eStatus.FINISHED);
                    StringBuilder companies = new StringBuilder();
                    foreach (CLS_SchedulingCompanies_Info Company in Companies)
                    {
                        companies.AppendFormat("<li>{0}</li>", Company.Company);
                    }

                    // The original's execution date fills Data5. RescheduledDocumentId points at
                    // the original in both branches above.
                    CLS_SchedulingDocument_Info scheduledDocument = SchedulingDocument.GetEntityObject(documentInfo.RescheduledDocumentId);
                    if (scheduledDocument != null)
                    {
                        ResultadoProcesoInfo.Data5 = scheduledDocument.ExecutionDate.ToString("dd-MM-yyy hh:mm:ss tt");
                    }
                    var Periodo = string.Empty;
                    Interfaces.IDownloadCenterTemplateFields downloadCenterTemplateFields = new CLS_DownloadCenterTemplateFields_BAL("");
                    CLS_DownloadCenterTemplateFields_Info downloadCenterTemplateFieldsInfo = downloadCenterTemplateFields.GetEntityObjectByIdDocumentoProgramado(documentInfo.Id);
                    if (downloadCenterTemplateFieldsInfo != null)
                    {
                        if (downloadCenterTemplateFieldsInfo.FechaInicial != DateTime.MinValue && downloadCenterTemplateFieldsInfo.FechaFinal != DateTime.MinValue)
                        {
                            ResultadoProcesoInfo.Data3 = downloadCenterTemplateFieldsInfo.FechaInicial.ToString("dd-MM-yyy");
                            ResultadoProcesoInfo.Data4 = downloadCenterTemplateFieldsInfo.FechaFinal.ToString("dd-MM-yyy");
                            Periodo = "Período de descarga del [DATA3] al [DATA4].";
                        }
                    }
                    CLS_DocumentType_Info documentTypeInfo = ((Interfaces.IDocumentType)new CLS_DocumentType_BAL("")).GetEntityObjectByDocumentKey(documentInfo.DocumentKey);
                    if (documentTypeInfo != null)
                    {
                        ResultadoProcesoInfo.Data0 = documentTypeInfo.Name;
                    }
                    ResultadoProcesoInfo.Caption = "Reagenda de descarga " + ResultadoProcesoInfo.Data0;
                    ResultadoProcesoInfo.Data1 = documentInfo.ExecutionDate.ToString("dd-MM-yyy hh:mm:ss tt");
                    ResultadoProcesoInfo.Description = "Estimado usuario se ha reagendado la descarga de [DATA0] que estaba programado el día [DATA5], el siguiente intento se realizara el [DATA1].<br/>" + Periodo;
                    if (companies.Length > 0)
                    {
                        ResultadoProcesoInfo.Description += "<br/><ul align=\"left\"><h4 style=\"margin-left:5%\">Empresas</h4>" + companies.ToString() + "</ul><br/>";
                    }
                    ResultadoProcesoInfo.SuccessExecution = true;
                }
                return ResultSchedulingDocument;
            }
            catch (Exception ex)
            {
                if (ResultadoProcesoInfo != null)
                {
                    ResultadoProcesoInfo.Description = ex.Message;
                    ResultadoProcesoInfo.SuccessExecution = false;
                }
                throw new Exception("RescheduleDownload: " + ex.Message);
            }
            finally
            {
                // The notification is closed and the reschedule marked sent only when SendEmail
                // was set and the message was built without error.
                if (SendEmail && Notifications != null && ResultadoProcesoInfo != null && ResultadoProcesoInfo.SuccessExecution)
                {
                    Notifications.EndProcess(StartProcessInfo, ResultadoProcesoInfo, true);
                    if (documentInfo != null)
                    {
                        SchedulingDocument.UpdateSentField(documentInfo, true);
                    }
                }
            }
        }

        /// <summary>
        /// Sends the notice that a reschedule will not run. It returns true without sending when
        /// IsSent already reports Id, and false when Id is not a reschedule. Otherwise it builds
        /// the notice and returns true, and the finally block sends it and marks the document sent.
        /// An unknown id throws.
        /// </summary>
        public bool NotificationsRescheduleNotExecuted(int Id)
        {
            CLS_Notifications_BAL Notifications = null;
            CLS_StartProcess_Info StartProcessInfo = null;
            CLS_ResultadoProceso_Info ResultadoProcesoInfo = null;
            CLS_SchedulingDocument_Info documentInfo = null;
            try
            {
                if (SchedulingDocument.IsSent(Id))
                {
                    return true;
                }
                Notifications = new CLS_Notifications_BAL();
                StartProcessInfo = Notifications.StartProcess();
                ResultadoProcesoInfo = new CLS_ResultadoProceso_Info("DOWNLOAD_CENTER_RESCHEDULING_NOT_EXECUTED");
                documentInfo = SchedulingDocument.GetEntityObject(Id);
                if (documentInfo == null)
                {
                    throw new Exception("Error al reagendar la descarga.");
                }
                // Only reschedule documents get this notice. An original returns false, and since
                // SuccessExecution was not set to true, nothing is sent.
                if (documentInfo.RescheduledDocumentId <= 0)
                {
                    return false;
                }
                // The reschedule's unfinished companies are listed. A null list fails here and is
                // wrapped.
                List<CLS_SchedulingCompanies_Info> Companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(Id);
                Companies.RemoveAll(x => x.Status == eStatus.FINISHED);
                StringBuilder companies = new StringBuilder();
                foreach (CLS_SchedulingCompanies_Info Company in Companies)
                {
                    companies.AppendFormat("<li>{0}</li>", Company.Company);
                }

                var Periodo = string.Empty;
                Interfaces.IDownloadCenterTemplateFields downloadCenterTemplateFields = new CLS_DownloadCenterTemplateFields_BAL("");
                CLS_DownloadCenterTemplateFields_Info downloadCenterTemplateFieldsInfo = downloadCenterTemplateFields.GetEntityObjectByIdDocumentoProgramado(Id);
                if (downloadCenterTemplateFieldsInfo != null)
                {
                    if (downloadCenterTemplateFieldsInfo.FechaInicial != DateTime.MinValue && downloadCenterTemplateFieldsInfo.FechaFinal != DateTime.MinValue)
                    {
                        ResultadoProcesoInfo.Data3 = downloadCenterTemplateFieldsInfo.FechaInicial.ToString("dd-MM-yyy");
                        ResultadoProcesoInfo.Data4 = downloadCenterTemplateFieldsInfo.FechaFinal.ToString("dd-MM-yyy");
                        Periodo = "Período de descarga del [DATA3] al [DATA4].";
                    }
                }
                CLS_DocumentType_Info documentTypeInfo = ((Interfaces.IDocumentType)new CLS_DocumentType_BAL("")).GetEntityObjectByDocumentKey(documentInfo.DocumentKey);
                if (documentTypeInfo != null)
                {
                    ResultadoProcesoInfo.Data0 = documentTypeInfo.Name;
                }

                ResultadoProcesoInfo.Caption = "No se pudo descargar el documento reagendado de " + ResultadoProcesoInfo.Data0;
                // Here DATA1 is the reschedule's own execution date, while the reschedule notices
                // above put the original date in DATA5.
                ResultadoProcesoInfo.Data1 = documentInfo.ExecutionDate.ToString("dd-MM-yyy hh:mm:ss tt");
                ResultadoProcesoInfo.Description = "Estimado usuario la reagenda de descarga de [DATA0] que estaba programado el día [DATA1] no se ejecutara ya que los comprobantes han sido descargados.<br/>" + Periodo;
                if (companies.Length > 0)
                {
                    ResultadoProcesoInfo.Description += "<br/><ul align=\"left\"><h4 style=\"margin-left:5%\">Empresas</h4>" + companies.ToString() + "</ul><br/>";
                }
                ResultadoProcesoInfo.SuccessExecution = true;
                return true;
            }
            catch (Exception ex)
            {
                if (ResultadoProcesoInfo != null)
                {
                    ResultadoProcesoInfo.Description = ex.Message;
                    ResultadoProcesoInfo.SuccessExecution = false;
                }
                throw new Exception("NotificationsRescheduleNotExecuted: " + ex.Message);
            }
            finally
            {
                if (Notifications != null && ResultadoProcesoInfo != null && ResultadoProcesoInfo.SuccessExecution)
                {
                    Notifications.EndProcess(StartProcessInfo, ResultadoProcesoInfo, true);
                    if (documentInfo != null)
                    {
                        SchedulingDocument.UpdateSentField(documentInfo, true);
                    }
                }
            }
        }

        /// <summary>
        /// Chooses the notice by status. FINISHED sends the success notice, and DOWNLOAD_ERROR
        /// sends the error notice, with log details when SendDetails is set. Any other status sends
        /// nothing.
        /// </summary>
        public void SendRescheduleNotification(CLS_SchedulingDocument_Info SchedulingDocumentInfo, bool SendDetails = false)
        {
            try
            {
                switch (SchedulingDocumentInfo.Status)
                {
                    case eStatus.FINISHED:
                        SendRescheduleCorrectNotification(SchedulingDocumentInfo);
                        break;
                    case eStatus.DOWNLOAD_ERROR:
                        if (SendDetails)
                        {
                            SendRescheduleErrorDetNotification(SchedulingDocumentInfo);
                        }
                        else
                        {
                            SendRescheduleErrorNotification(SchedulingDocumentInfo);
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("SendRescheduleNotification: " + ex.Message);
            }
        }
        /// <summary>
        /// Sends the error notice for a reschedule, listing its companies in DOWNLOAD_ERROR. Once
        /// Notifications has been created, the finally block ends the process and marks the
        /// document sent even after an exception, so the sent flag is set whether or not the
        /// message was built.
        /// </summary>
        public void SendRescheduleErrorNotification(CLS_SchedulingDocument_Info SchedulingDocumentInfo)
        {
            CLS_Notifications_BAL Notifications = null;
            CLS_StartProcess_Info StartProcessInfo = null;
            CLS_ResultadoProceso_Info ResultadoProcesoInfo = null;
            try
            {
                if (SchedulingDocument.IsSent(SchedulingDocumentInfo.Id))
                {
                    return;
                }
                Notifications = new CLS_Notifications_BAL();
                StartProcessInfo = Notifications.StartProcess();
                ResultadoProcesoInfo = new CLS_ResultadoProceso_Info("DOWNLOAD_CENTER_RESCHEDULING_ERROR");
                CLS_DocumentType_Info documentTypeInfo = ((Interfaces.IDocumentType)new CLS_DocumentType_BAL("")).GetEntityObjectByDocumentKey(SchedulingDocumentInfo.DocumentKey);
                if (documentTypeInfo != null)
                {
                    ResultadoProcesoInfo.Data0 = " " + documentTypeInfo.Name;
                }
                string Periodo = string.Empty;
                Interfaces.IDownloadCenterTemplateFields downloadCenterTemplateFields = new CLS_DownloadCenterTemplateFields_BAL("");
                CLS_DownloadCenterTemplateFields_Info downloadCenterTemplateFieldsInfo = downloadCenterTemplateFields.GetEntityObjectByIdDocumentoProgramado(SchedulingDocumentInfo.Id);
                if (downloadCenterTemplateFieldsInfo != null)
                {
                    if (downloadCenterTemplateFieldsInfo.FechaInicial != DateTime.MinValue && downloadCenterTemplateFieldsInfo.FechaFinal != DateTime.MinValue)
                    {
                        ResultadoProcesoInfo.Data3 = downloadCenterTemplateFieldsInfo.FechaInicial.ToString("dd-MM-yyy");
                        ResultadoProcesoInfo.Data4 = downloadCenterTemplateFieldsInfo.FechaFinal.ToString("dd-MM-yyy");
                        Periodo = "Período de descarga del [DATA3] al [DATA4].";
                    }
                }
                // Data5 is the failed reschedule's execution date and Data2 its scheduling key.
                ResultadoProcesoInfo.Data5 = SchedulingDocumentInfo.ExecutionDate.ToString("dd-MM-yyy hh:mm:ss tt");
                ResultadoProcesoInfo.Data2 = SchedulingDocumentInfo.SchedulingKey;
                ResultadoProcesoInfo.Caption = "No se pudo descargar el documento de " + ResultadoProcesoInfo.Data0;
                ResultadoProcesoInfo.Description = "Lo sentimos se ha producido un error inesperado al intentar descargar el documento [DATA0] (Reagenda) con la fecha programada del [DATA5].<br/>" + Periodo;
                // The company block is appended whenever companies exist, even if none of them is
                // in DOWNLOAD_ERROR, in which case the list is empty. SuccessExecution is set to
                // true only here, so without companies it keeps its initial value when EndProcess
                // runs.
                if (SchedulingDocumentInfo.Companies != null && SchedulingDocumentInfo.Companies.Count > 0)
                {
                    StringBuilder companies = new StringBuilder();
                    foreach (CLS_SchedulingCompanies_Info Company in SchedulingDocumentInfo.Companies)
                    {
                        if (Company.Status == eStatus.DOWNLOAD_ERROR)
                        {
                            companies.AppendFormat("<li>{0}</li>", Company.Company);
                        }
                    }
                    ResultadoProcesoInfo.Description += "<br/><ul align=\"left\"><h4 style=\"margin-left:5%\">Empresas</h4>" + companies.ToString() + "</ul><br/>";
                    ResultadoProcesoInfo.SuccessExecution = true;
                }
            }
            catch (Exception ex)
            {
                if (ResultadoProcesoInfo != null)
                {
                    ResultadoProcesoInfo.Description = ex.Message;
                    ResultadoProcesoInfo.SuccessExecution = false;
                }
                throw new Exception("SendRescheduleErrorNotification: " + ex.Message);
            }
            finally
            {
                if (Notifications != null)
                {
                    Notifications.EndProcess(StartProcessInfo, ResultadoProcesoInfo, true);
                    SchedulingDocument.UpdateSentField(SchedulingDocumentInfo, true);
                }
            }
        }

        /// <summary>
        /// Sends the same notice as SendRescheduleErrorNotification, plus detail rows. For each
        /// company in DOWNLOAD_ERROR, the BitacoraSituacionFiscalBAL and
        /// BitacoraOpinionCumplimientoBAL logs for this document are read from the company's
        /// project database and added to FieldsRelations. Projects come from the permissions of the
        /// user whose initials are in the configuration file. Without initials, or without a
        /// matching project, only company names are listed.
        /// </summary>
        public void SendRescheduleErrorDetNotification(CLS_SchedulingDocument_Info SchedulingDocumentInfo)
        {
            CLS_Notifications_BAL Notifications = null;
            CLS_StartProcess_Info StartProcessInfo = null;
            CLS_ResultadoProceso_Info ResultadoProcesoInfo = null;
            try
            {
                if (SchedulingDocument.IsSent(SchedulingDocumentInfo.Id))
                {
                    return;
                }
                Notifications = new CLS_Notifications_BAL();
                StartProcessInfo = Notifications.StartProcess();
                ResultadoProcesoInfo = new CLS_ResultadoProceso_Info("DOWNLOAD_CENTER_RESCHEDULING_ERROR_DET");
                CLS_DocumentType_Info documentTypeInfo = ((Interfaces.IDocumentType)new CLS_DocumentType_BAL("")).GetEntityObjectByDocumentKey(SchedulingDocumentInfo.DocumentKey);
                if (documentTypeInfo != null)
                {
                    ResultadoProcesoInfo.Data0 = " " + documentTypeInfo.Name;
                }
                string Periodo = string.Empty;
                Interfaces.IDownloadCenterTemplateFields downloadCenterTemplateFields = new CLS_DownloadCenterTemplateFields_BAL("");
                CLS_DownloadCenterTemplateFields_Info downloadCenterTemplateFieldsInfo = downloadCenterTemplateFields.GetEntityObjectByIdDocumentoProgramado(SchedulingDocumentInfo.Id);
                if (downloadCenterTemplateFieldsInfo != null)
                {
                    if (downloadCenterTemplateFieldsInfo.FechaInicial != DateTime.MinValue && downloadCenterTemplateFieldsInfo.FechaFinal != DateTime.MinValue)
                    {
                        ResultadoProcesoInfo.Data3 = downloadCenterTemplateFieldsInfo.FechaInicial.ToString("dd-MM-yyy");
                        ResultadoProcesoInfo.Data4 = downloadCenterTemplateFieldsInfo.FechaFinal.ToString("dd-MM-yyy");
                        Periodo = "Período de descarga del [DATA3] al [DATA4].";
                    }
                }
                ResultadoProcesoInfo.Data5 = SchedulingDocumentInfo.ExecutionDate.ToString("dd-MM-yyy hh:mm:ss tt");
                ResultadoProcesoInfo.Data2 = SchedulingDocumentInfo.SchedulingKey;
                ResultadoProcesoInfo.Caption = "No se pudo descargar el documento de " + ResultadoProcesoInfo.Data0;
                ResultadoProcesoInfo.Description = "Lo sentimos se ha producido un error inesperado al intentar descargar el documento [DATA0] (Reagenda) con la fecha programada del [DATA5].<br/>" + Periodo;
                if (SchedulingDocumentInfo.Companies != null && SchedulingDocumentInfo.Companies.Count > 0)
                {
                    CLS_Configuration_BAL configurationBAL = new CLS_Configuration_BAL();
                    // When loading the configuration file yields null, a new default object takes
                    // its place, so SourceData and MinetraUserInitials come from that type's
                    // defaults.
                    CLS_Configuration_Info configurationInfo = configurationBAL.LoadFromFile();
                    if (configurationInfo == null)
                    {
                        configurationInfo = new CLS_Configuration_Info();
                    }
                    // The configured SourceData number is cast to eSourceData to pick the
                    // permissions source.
                    IPermissions Permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance((CLS_ProjectPermissionFactory_BAL.eSourceData)configurationInfo.SourceData);
                    ProjectPermission permissionInfo = null;
                    if (!string.IsNullOrWhiteSpace(configurationInfo.MinetraUserInitials))
                    {
                        permissionInfo = Permissions.GetByUserInitials(configurationInfo.MinetraUserInitials);
                    }
                    StringBuilder companies = new StringBuilder();
                    // The target table fixes the column names read below. DataTable.Merge appends
                    // rows from each log table and by default adds any of their columns this table
                    // lacks. A log table with other column names therefore still merges, but
                    // leaves these columns empty in its rows.
                    DataTable bitacora = new DataTable();
                    bitacora.Columns.Add("NUM_DOC", typeof(decimal));
                    bitacora.Columns.Add("RFC", typeof(string));
                    bitacora.Columns.Add("Date", typeof(DateTime));
                    bitacora.Columns.Add("ErrorMessage", typeof(string));
                    bitacora.Columns.Add("DescriptionStep", typeof(string));
                    bitacora.Columns.Add("NumberAttempt", typeof(double));
                    foreach (CLS_SchedulingCompanies_Info iCompany in SchedulingDocumentInfo.Companies)
                    {
                        // A failure for one company, including a failed log read or merge, is
                        // ignored, and that company's name may already have been appended.
                        try
                        {
                            if (iCompany.Status == eStatus.DOWNLOAD_ERROR)
                            {
                                companies.AppendFormat("<li>{0}</li>", iCompany.Company);
                                if (permissionInfo != null && permissionInfo.Projects != null && permissionInfo.Projects.Count > 0)
                                {
                                    Project projectTemp = permissionInfo.Projects.Find(x => x.Id == iCompany.CompanyId);
                                    if (projectTemp != null)
                                    {
                                        BitacoraSituacionFiscalBAL bitacoraSituacionFiscalBAL = new BitacoraSituacionFiscalBAL(projectTemp.EbookConnectionString);
                                        // Both logs are read for every error company whatever the
                                        // document key, and only non-empty ones are merged.
                                        DataTable bitacoraSituacionFiscal = bitacoraSituacionFiscalBAL.GetLogBySchedulingDocumentId(SchedulingDocumentInfo.Id);
                                        BitacoraOpinionCumplimientoBAL bitacoraOpinionCumplimientoBAL = new BitacoraOpinionCumplimientoBAL(projectTemp.EbookConnectionString);
                                        DataTable bitacoraOpinionCumplimiento = bitacoraOpinionCumplimientoBAL.GetLogBySchedulingDocumentId(SchedulingDocumentInfo.Id);
                                        if (bitacoraSituacionFiscal != null && bitacoraSituacionFiscal.Rows.Count > 0)
                                        {
                                            bitacora.Merge(bitacoraSituacionFiscal);
                                        }
                                        if (bitacoraOpinionCumplimiento != null && bitacoraOpinionCumplimiento.Rows.Count > 0)
                                        {
                                            bitacora.Merge(bitacoraOpinionCumplimiento);
                                        }
                                    }


                                }
                            }
                        }
                        catch { }
                    }
                    ResultadoProcesoInfo.Description += "<br/><ul align=\"left\"><h4 style=\"margin-left:5%\">Empresas</h4>" + companies.ToString() + "</ul><br/>";
                    ResultadoProcesoInfo.SuccessExecution = true;
                    // Each merged row becomes one detail entry: DetData0 RFC, DetData1 Date,
                    // DetData2 ErrorMessage, DetData3 DescriptionStep and DetData4 NumberAttempt,
                    // with NUM_DOC not carried. ToString turns DBNull into an empty string and
                    // formats Date and NumberAttempt with the current culture.
                    if (bitacora.Rows.Count > 0)
                    {
                        ResultadoProcesoInfo.FieldsRelations = new List<CLS_ResultadoProceso_Info.CLS_FieldRelation_Info>();
                        foreach (DataRow dr in bitacora.Rows)
                        {
                            CLS_ResultadoProceso_Info.CLS_FieldRelation_Info bitacoraInfo = new CLS_ResultadoProceso_Info.CLS_FieldRelation_Info();
                            bitacoraInfo.DetData0 = dr["RFC"].ToString();
                            bitacoraInfo.DetData1 = dr["Date"].ToString();
                            bitacoraInfo.DetData2 = dr["ErrorMessage"].ToString();
                            bitacoraInfo.DetData3 = dr["DescriptionStep"].ToString();
                            bitacoraInfo.DetData4 = dr["NumberAttempt"].ToString();
                            ResultadoProcesoInfo.FieldsRelations.Add(bitacoraInfo);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                if (ResultadoProcesoInfo != null)
                {
                    ResultadoProcesoInfo.Description = ex.Message;
                    ResultadoProcesoInfo.SuccessExecution = false;
                }
                throw new Exception("SendRescheduleErrorNotification: " + ex.Message);
            }
            finally
            {
                if (Notifications != null)
                {
                    Notifications.EndProcess(StartProcessInfo, ResultadoProcesoInfo, true);
                    SchedulingDocument.UpdateSentField(SchedulingDocumentInfo, true);
                }
            }
        }

        /// <summary>
        /// Sends the success notice for a reschedule, listing its FINISHED companies. The guard
        /// runs before any notification object is created, so a document that is not finished or is
        /// already sent returns without touching the sent flag.
        /// </summary>
        public void SendRescheduleCorrectNotification(CLS_SchedulingDocument_Info SchedulingDocumentInfo)
        {
            if (SchedulingDocumentInfo.Status != eStatus.FINISHED || SchedulingDocument.IsSent(SchedulingDocumentInfo.Id))
            {
                return;
            }
            CLS_Notifications_BAL Notifications = null;
            CLS_StartProcess_Info StartProcessInfo = null;
            CLS_ResultadoProceso_Info ResultadoProcesoInfo = null;
            try
            {
                Notifications = new CLS_Notifications_BAL();
                StartProcessInfo = Notifications.StartProcess();
                ResultadoProcesoInfo = new CLS_ResultadoProceso_Info("DOWNLOAD_CENTER_RESCHEDULING_CORRECT");
                CLS_DocumentType_Info documentTypeInfo = ((Interfaces.IDocumentType)new CLS_DocumentType_BAL("")).GetEntityObjectByDocumentKey(SchedulingDocumentInfo.DocumentKey);
                if (documentTypeInfo != null)
                {
                    ResultadoProcesoInfo.Data0 = " " + documentTypeInfo.Name;
                }
                var Periodo = string.Empty;
                Interfaces.IDownloadCenterTemplateFields downloadCenterTemplateFields = new CLS_DownloadCenterTemplateFields_BAL("");
                CLS_DownloadCenterTemplateFields_Info downloadCenterTemplateFieldsInfo = downloadCenterTemplateFields.GetEntityObjectByIdDocumentoProgramado(SchedulingDocumentInfo.Id);
                if (downloadCenterTemplateFieldsInfo != null)
                {
                    if (downloadCenterTemplateFieldsInfo.FechaInicial != DateTime.MinValue && downloadCenterTemplateFieldsInfo.FechaFinal != DateTime.MinValue)
                    {
                        ResultadoProcesoInfo.Data3 = downloadCenterTemplateFieldsInfo.FechaInicial.ToString("dd-MM-yyy");
                        ResultadoProcesoInfo.Data4 = downloadCenterTemplateFieldsInfo.FechaFinal.ToString("dd-MM-yyy");
                        Periodo = "Período de descarga del [DATA3] al [DATA4].";
                    }
                }
                ResultadoProcesoInfo.Data5 = SchedulingDocumentInfo.ExecutionDate.ToString("dd-MM-yyy hh:mm:ss tt");
                ResultadoProcesoInfo.Data2 = SchedulingDocumentInfo.SchedulingKey;
                ResultadoProcesoInfo.Caption = ResultadoProcesoInfo.Data0 + " descargado correctamente";
                ResultadoProcesoInfo.Description = "Estimado usuario el documento [DATA0] ha sido descargado correctamente en la reagenda con la fecha programada [DATA5].<br/>" + Periodo;
                if (SchedulingDocumentInfo.Companies != null && SchedulingDocumentInfo.Companies.Count > 0)
                {
                    StringBuilder companies = new StringBuilder();
                    foreach (CLS_SchedulingCompanies_Info Company in SchedulingDocumentInfo.Companies)
                    {
                        if (Company.Status == eStatus.FINISHED)
                        {
                            companies.AppendFormat("<li>{0}</li>", Company.Company);
                        }
                    }
                    ResultadoProcesoInfo.Description += "<br/><ul align=\"left\"><h4 style=\"margin-left:5%\">Empresas</h4>" + companies.ToString() + "</ul><br/>";
                    ResultadoProcesoInfo.SuccessExecution = true;
                }
            }
            catch (Exception ex)
            {
                if (ResultadoProcesoInfo != null)
                {
                    ResultadoProcesoInfo.Description = ex.Message;
                    ResultadoProcesoInfo.SuccessExecution = false;
                }
                throw new Exception("SendRescheduleCorrectNotification: " + ex.Message);
            }
            finally
            {
                // Once the notice was started, the document is marked sent whether or not building
                // the message succeeded.
                if (Notifications != null)
                {
                    Notifications.EndProcess(StartProcessInfo, ResultadoProcesoInfo, true);
                    SchedulingDocument.UpdateSentField(SchedulingDocumentInfo, true);
                }
            }
        }

        /// <summary>
        /// Splits a period into one [start, end] pair per calendar month. The first pair starts on
        /// StartDate's day at 00:00:00 and the last ends on EndDate's day at 23:59:59, so times of
        /// day in the inputs are ignored. Months in between run from day 1 to their last day.
        /// Example: day 20 of month 11 in year Y to day 10 of month 2 in Y+1 gives four pairs: days
        /// 20–30 of month 11, all of month 12, all of month 1, and days 1–10 of month 2.
        /// </summary>
        public List<List<DateTime>> GenerateDateRangeByMonth(DateTime StartDate, DateTime EndDate)
        {
            try
            {
                List<List<DateTime>> DateRanges = new List<List<DateTime>>();
                int startYear = StartDate.Year;
                int endYear = EndDate.Year;

                // If EndDate's year is before StartDate's, or the year is the same and the month
                // earlier, no pair is produced. Within one month, an earlier end day still yields
                // one pair whose end precedes its start.
                for (int year = startYear; year <= endYear; year++)
                {
                    int startMonth = (year == startYear) ? StartDate.Month : 1;
                    int endMonth = (year == endYear) ? EndDate.Month : 12;

                    for (int month = startMonth; month <= endMonth; month++)
                    {
                        int startDay = (month == startMonth && year == startYear) ? StartDate.Day : 1;
                        DateTime monthStartDate = new DateTime(year, month, startDay, 00, 00, 00);

                        int endDay = (month == endMonth && year == endYear) ? EndDate.Day : DateTime.DaysInMonth(monthStartDate.Year, monthStartDate.Month);
                        DateTime monthEndDate = new DateTime(year, month, endDay, 23, 59, 59);

                        DateRanges.Add(new List<DateTime> { monthStartDate, monthEndDate });
                    }
                }
                return DateRanges;
            }
            catch (Exception ex)
            {
                throw new Exception("GenerateDateRange: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns null when the project is null, or when the global closing for the start month or
        /// the end month is marked closed. A month with no closing record counts as open, and
        /// months between the two are not checked. When both dates fall in one month only one
        /// lookup is made.
        /// </summary>
        public Project ValidaSolicitudProject(Project project, DateTime FechaInicial, DateTime FechaFinal)
        {
            if (project == null) return null;
            DateTime FechaInicialTemp = FechaInicial.Date;
            DateTime FechaFinalTemp = FechaFinal;
            SATProcessCore.BusinessLayer.SATProcess.CLS_GlobalClosings_BAL globalClosingsBAL = new SATProcessCore.BusinessLayer.SATProcess.CLS_GlobalClosings_BAL(ConnectionString);
            CLS_GlobalClosings_Info globalClosingStart = globalClosingsBAL.GetEntityObjectByYearMonthAndProjectID(FechaInicialTemp.Year, FechaInicialTemp.Month, project.Id);
            CLS_GlobalClosings_Info globalClosingEnd;
            if (FechaInicialTemp.Year == FechaFinalTemp.Year && FechaInicialTemp.Month == FechaFinalTemp.Month)
            {
                globalClosingEnd = globalClosingStart;
            }
            else
            {
                globalClosingEnd = globalClosingsBAL.GetEntityObjectByYearMonthAndProjectID(FechaFinalTemp.Year, FechaFinalTemp.Month, project.Id);
            }
            if ((globalClosingStart != null && globalClosingStart.IsClosed) ||
                (globalClosingEnd != null && globalClosingEnd.IsClosed))
            {
                return null;
            }
            return project;
        }

        /// <summary>
        /// This overload sends with IsCentral set to true.
        /// </summary>
        public void SendRequest(List<Project> Projects, List<CLS_ProcessRange_Info> processedRanges, CLS_SchedulingDocument_Info document, DateTime startDate, DateTime endDate, bool metadataRequest = false)
        {
            SendRequest(Projects, processedRanges, document, startDate, endDate, metadataRequest, true);
        }

        /// <summary>
        /// Creates and sends one user request per project for the given range, of type CFDI by
        /// default or Metadatos when metadataRequest is set. It marks the project's company row as
        /// started the first time. A failure in any project stops the loop, is logged with the
        /// document's id and key, and is rethrown with its original stack.
        /// </summary>
        public void SendRequest(List<Project> Projects, List<CLS_ProcessRange_Info> processedRanges, CLS_SchedulingDocument_Info document, DateTime startDate, DateTime endDate, bool metadataRequest, bool IsCentral)
        {
            try
            {
                // Solicitudes is created for each project, so each SendRequest call receives
                // only the current project's request.
                foreach (Project project in Projects)
                {
                    List<CLS_SolicitudUsuario_Info> Solicitudes = new List<CLS_SolicitudUsuario_Info>();
                    // The processed range is matched on exact start and end equality.
                    // ByWebScraping is true only when such a range exists and its ByWebService is
                    // false. With no matching range, or no processed ranges at all, it is false.
                    RequestRange requestRange = processedRanges?.Find(x => x.ProjectId == project.Id)?.DateRanges?.Find(x => x.StartDate == startDate && x.EndDate == endDate);
                    CLS_CompaniaInfo company = new CLS_CompaniaBAL() { ConnectionString = project.EbookConnectionString }.GetCompaniaInfo();
                    // metadataRequest switches the request type and turns on CheckCFDI and
                    // CheckSolicitudesSAT together, while Metadatos and CFDI are set in both
                    // cases. The project name is RazonSocial, or NombreComercial when RazonSocial
                    // is blank.
                    CLS_SolicitudUsuario_Info solicitudUsuario = new CLS_SolicitudUsuario_Info()
                    {
                        Fecha = GetDateTimeNow(),
                        FechaInicial = startDate,
                        FechaFinal = endDate,
                        IdInterno = Guid.NewGuid().ToString(),
                        TipoComprobante = Tipo_Comprobante.Emitidos_Recibidos,
                        TipoSolicitud = !metadataRequest ? $"{Tipo_Solicitud.CFDI}" : $"{Tipo_Solicitud.Metadatos}",
                        ModoEnvio = Modo_Envio.AuditaNetService,
                        EstatusSolicitud = Estatus_Solicitud.EnEspera,
                        Metadatos = true,
                        CFDI = true,
                        CheckMetadatos = false,
                        CheckCFDI = metadataRequest,
                        CheckSolicitudesSAT = metadataRequest,
                        PorcentajeDescarga = 0,
                        IdProject = project.Id,
                        NombreProyecto = (!string.IsNullOrWhiteSpace(company.RazonSocial)) ? company.RazonSocial : company.NombreComercial,
                        IsScheduled = true,
                        ScheduledDocumentID = document.Id,
                        ByWebScraping = requestRange?.ByWebService == false,
                        Priority = RequestPriority.High
                    };
                    Solicitudes.Add(solicitudUsuario);
                    // The sender gets both the project connection string and this class's, and its
                    // ExecutionPath is set to Application.StartupPath before sending.
                    CLS_EnvioSolicitudUsuario enviarSolicitud = new CLS_EnvioSolicitudUsuario(project.EbookConnectionString, ConnectionString);
                    enviarSolicitud.ExecutionPath = Application.StartupPath;
                    Log($"Generando solicitudes en proyecto [{project.Id} - {project.Name}]", $"ScheduledDocument-{document.Id}-{document.DocumentKey}-{document.SchedulingKey}");
                    enviarSolicitud.SendRequest(Solicitudes, true, IsCentral);
                    if (document.Companies != null)
                    {
                        CLS_SchedulingCompanies_Info scheduledDocumentCompany = document.Companies.Find(x => x.CompanyId == project.Id);
                        // StartDate is written only while it is still MinValue, so the first
                        // request for a company records its start and later ranges leave it alone.
                        if (scheduledDocumentCompany != null && scheduledDocumentCompany.StartDate == DateTime.MinValue)
                        {
                            SchedulingCompanies.UpdateStartDate(scheduledDocumentCompany.Id, GetDateTimeNow());
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Log("SendRequest: " + ex.Message, $"ScheduledDocument-{document.Id}-{document.SchedulingKey}");
                throw;
            }
        }

        /// <summary>
        /// Copies the recalculated values into a default-schedule object for the other overload.
        /// Name is not copied, so for CD_METADATOS the unit-of-time branch decides unless the type
        /// supplies a Name.
        /// </summary>
        public eProcessAs GetEnumProcessAs(string DocumentKey, CLS_RecalculatedValuesScheduledDocuments_Info RecalculatedValuesScheduledDocument)
        {
            try
            {
                CLS_DefaultDocumentTypeSchedules_Info DefaultValue = new CLS_DefaultDocumentTypeSchedules_Info
                {
                    DocumentKey = DocumentKey,
                    DefaultInterval = RecalculatedValuesScheduledDocument.DefaultInterval,
                    DefaultRule = RecalculatedValuesScheduledDocument.DefaultRule,
                    DefaultUnitOfTime = RecalculatedValuesScheduledDocument.DefaultUnitOfTime,
                    DefaultExecutionTime = RecalculatedValuesScheduledDocument.DefaultExecutionTime,
                    DefaultDaysOfMonth = RecalculatedValuesScheduledDocument.DefaultDaysOfMonth,
                    DefaultDaysOfWeek = RecalculatedValuesScheduledDocument.DefaultDaysOfWeek,
                    DefaultMonthRule = RecalculatedValuesScheduledDocument.DefaultMonthRule,
                    DefaultPeriodicity = RecalculatedValuesScheduledDocument.DefaultPeriodicity
                };
                return GetEnumProcessAs(DefaultValue);
            }
            catch (Exception ex)
            {
                throw new Exception("GetEnumProcessAs: " + ex.Message);
            }
        }
        /// <summary>
        /// Maps a schedule to a processing mode, but only for CD_METADATOS, compared ignoring case;
        /// any other key returns NINGUNO. Without a Name the unit of time decides: Dia(s) gives
        /// ORDINARIA, Semana(s) and Mes(es) give REPASO_ESPECIAL, and Año(s) gives HISTORICO. With
        /// a Name the upper-cased name decides, and unknown names give ORDINARIA.
        /// </summary>
        public eProcessAs GetEnumProcessAs(CLS_DefaultDocumentTypeSchedules_Info DefaultValue)
        {
            eProcessAs ProcessAsL = eProcessAs.ORDINARIA;
            try
            {
                if (DefaultValue.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase))
                {
                    if (string.IsNullOrWhiteSpace(DefaultValue.Name))
                    {
                        // This switch is case-sensitive, unlike GetDateRange, so "MES(ES)" falls
                        // to the default and gives ORDINARIA while "Mes(es)" gives
                        // REPASO_ESPECIAL.
                        switch (DefaultValue.DefaultUnitOfTime)
                        {
                            case "Dia(s)":
                                ProcessAsL = eProcessAs.ORDINARIA;
                                break;
                            case "Semana(s)":
                            case "Mes(es)":
                                ProcessAsL = eProcessAs.REPASO_ESPECIAL;
                                break;
                            case "Año(s)":
                                ProcessAsL = eProcessAs.HISTORICO;
                                break;
                            default:
                                ProcessAsL = eProcessAs.ORDINARIA;
                                break;
                        }
                    }
                    else
                    {
                        switch (DefaultValue.Name.ToUpper())
                        {
                            case "REPASO SEMANAL":
                                ProcessAsL = eProcessAs.REPASO_SEMANAL;
                                break;
                            case "REPASO QUINCENAL":
                                ProcessAsL = eProcessAs.REPASO_ESPECIAL;
                                break;
                            case "REPASO MENSUAL":
                                ProcessAsL = eProcessAs.REPASO_MENSUAL;
                                break;
                            // DESCARGA DIARIA keeps ORDINARIA unless the unit is Año(s). A null
                            // unit here throws and is wrapped.
                            case "DESCARGA DIARIA":
                                if (DefaultValue.DefaultUnitOfTime.Equals("Año(s)", StringComparison.CurrentCultureIgnoreCase))
                                {
                                    ProcessAsL = eProcessAs.HISTORICO;
                                }
                                break;
                            default:
                                ProcessAsL = eProcessAs.ORDINARIA;
                                break;
                        }
                    }
                }
                else
                {
                    ProcessAsL = eProcessAs.NINGUNO;
                }
                return ProcessAsL;
            }
            catch (Exception ex)
            {
                throw new Exception("GetEnumProcessAs: " + ex.Message);
            }
        }

        /// <summary>
        /// For each project, makes sure check registers exist and then builds two check requests,
        /// one for each of the first two Tipo_Comprobante values by number. Each request is saved
        /// both to the central store and to the project's own store, and the company row is marked
        /// started. A null document returns at once.
        /// </summary>
        public void SendCheckRequests(List<Project> projects, CLS_SchedulingDocument_Info document, DateTime startDate, DateTime endDate)
        {
            try
            {
                if (document == null)
                {
                    return;
                }
                CLS_SolicitudUsuario_BAL consoleSolUsu_BLL = new CLS_SolicitudUsuario_BAL(ConnectionString);
                // The register type and both register ids are obtained once per project and shared
                // by that project's two requests.
                foreach (Project project in projects)
                {
                    (Tipo_Repaso TipoRepaso, int IdRepasoCentral, int IdRepasoProyecto) = GenerateCheckRegisters(document, project, startDate, endDate);
                    CLS_SolicitudUsuario_BAL _SolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL(project.EbookConnectionString);
                    CLS_CompaniaInfo G_Compania_Info = new CLS_CompaniaBAL()
                    {
                        ConnectionString = project.EbookConnectionString
                    }.GetCompaniaInfo();
                    for (int i = 0; i < 2; i++)
                    {
                        CLS_SolicitudUsuario_Info solicitudUsuario = new CLS_SolicitudUsuario_Info
                        {
                            Fecha = GetDateTimeNow(),
                            FechaInicial = startDate,
                            FechaFinal = endDate,
                            IdInterno = Guid.NewGuid().ToString(),
                            TipoComprobante = (CLS_SolicitudUsuario_Info.Tipo_Comprobante)i,
                            TipoSolicitud = $"{Tipo_Solicitud.CFDI}",
                            ModoEnvio = Modo_Envio.AuditaNetService,
                            EstatusSolicitud = Estatus_Solicitud.EnEspera,
                            Metadatos = true,
                            CFDI = true,
                            CheckMetadatos = false,
                            CheckCFDI = false,
                            CheckSolicitudesSAT = false,
                            PorcentajeDescarga = 0,
                            IdProject = project.Id,
                            NombreProyecto = (!string.IsNullOrWhiteSpace(G_Compania_Info.RazonSocial)) ? G_Compania_Info.RazonSocial : G_Compania_Info.NombreComercial,
                            IsACheck = true,
                            IsScheduled = true,
                            ScheduledDocumentID = document.Id,
                            TipoRepaso = TipoRepaso,
                            Priority = RequestPriority.Medium
                        };
                        // One object is saved twice: first through the central BAL with the
                        // central register id, then through the project BAL with the project
                        // register id. The central save must therefore come before IdRepaso is
                        // replaced.
                        solicitudUsuario.IdRepaso = IdRepasoCentral;
                        consoleSolUsu_BLL.Save(solicitudUsuario);
                        solicitudUsuario.IdRepaso = IdRepasoProyecto;
                        _SolicitudUsuario_BAL.Save(solicitudUsuario);
                    }
                    if (document.Companies != null)
                    {
                        CLS_SchedulingCompanies_Info company = document.Companies.Find(x => x.CompanyId == project.Id);
                        if (company != null && company.StartDate == DateTime.MinValue)
                        {
                            SchedulingCompanies.UpdateStartDate(company.Id, GetDateTimeNow());
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Log("SendCheckRequests: " + ex.Message, $"ScheduledDocument-{document.Id}-{document.SchedulingKey}");
                throw;
            }
        }

        /// <summary>
        /// Maps document.ProcessAs to a register type in both the register enum and the request
        /// enum, defaulting to Especial. A register for the same dates, type and project is looked
        /// up in the project database and in the central one, and an existing register's ID is
        /// reused. Otherwise one new register object is saved into each store that lacks one,
        /// project first, so both stores can receive the same IdInterno. Returns the request-side
        /// type with the central and project ids.
        /// </summary>
        private (Tipo_Repaso TipoRepaso, int IdRepasoCentral, int IdRepasoProyecto) GenerateCheckRegisters(CLS_SchedulingDocument_Info document, Project project, DateTime startDate, DateTime endDate)
        {
            try
            {
                CLS_Repaso_BAL repaso_BAL = new CLS_Repaso_BAL(ConnectionString);
                CLS_Repaso_Info.Tipo_Repaso TipoRepaso = CLS_Repaso_Info.Tipo_Repaso.Especial;
                Tipo_Repaso solicitudRepasoTemp = Tipo_Repaso.Especial;
                switch (document.ProcessAs)
                {
                    case eProcessAs.REPASO_ESPECIAL:
                        TipoRepaso = CLS_Repaso_Info.Tipo_Repaso.Especial;
                        solicitudRepasoTemp = Tipo_Repaso.Especial;
                        break;
                    case eProcessAs.REPASO_SEMANAL:
                        TipoRepaso = CLS_Repaso_Info.Tipo_Repaso.Semanal;
                        solicitudRepasoTemp = Tipo_Repaso.Semanal;
                        break;
                    case eProcessAs.REPASO_MENSUAL:
                        TipoRepaso = CLS_Repaso_Info.Tipo_Repaso.Mensual;
                        solicitudRepasoTemp = Tipo_Repaso.Mensual;
                        break;
                    default:
                        TipoRepaso = CLS_Repaso_Info.Tipo_Repaso.Especial;
                        solicitudRepasoTemp = Tipo_Repaso.Especial;
                        break;
                }
                CLS_Repaso_Info.Modo_Envio ModosEnvio = CLS_Repaso_Info.Modo_Envio.AuditaNetService;
                CLS_Repaso_BAL repasoProyectoBAL = new CLS_Repaso_BAL(project.EbookConnectionString);
                CLS_Repaso_Info repasoProyecto = repasoProyectoBAL.GetEntityObjectByDatesTypeAndProjectID(startDate, endDate, TipoRepaso, project.Id);
                CLS_Repaso_Info repasoCentral = repaso_BAL.GetEntityObjectByDatesTypeAndProjectID(startDate, endDate, TipoRepaso, project.Id);
                CLS_Repaso_Info repaso = new CLS_Repaso_Info
                {
                    IdInterno = Guid.NewGuid().ToString(),
                    FechaInicial = startDate,
                    FechaFinal = endDate,
                    Fecha = GetDateTimeNow(),
                    EstatusSolicitud = CLS_Repaso_Info.Estatus_Solicitud.Procesando,
                    ModoEnvio = ModosEnvio,
                    TipoCFDI = CLS_Repaso_Info.Tipo_Comprobante.Emitidos_Recibidos,
                    TipoRepaso = TipoRepaso,
                    IDProyecto = project.Id
                };
                int idRepasoProyecto = repasoProyecto == null ? repasoProyectoBAL.Save(repaso) : repasoProyecto.ID;
                int idRepasoCentral = repasoCentral == null ? repaso_BAL.Save(repaso) : repasoCentral.ID;
                return (solicitudRepasoTemp, idRepasoCentral, idRepasoProyecto);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Sends historical requests for one project and range. A Metadatos request is always sent.
        /// With generateCfdiRequest, a CFDI request is added that starts in EsperandoMetadatos with
        /// CheckMetadatos and DownloadedMetadata set. Both are low priority, not by web scraping,
        /// and sent with IsCentral true. Unlike SendRequest, the sender gets only the project
        /// connection string, and no company start date is written.
        /// </summary>
        public void SendHistoricalRequests(Project project, CLS_SchedulingDocument_Info document, DateTime startDate, DateTime endDate, bool generateCfdiRequest)
        {
            try
            {
                List<CLS_SolicitudUsuario_Info> solicitudes = new List<CLS_SolicitudUsuario_Info>();
                CLS_CompaniaInfo G_Compania_Info = new CLS_CompaniaBAL()
                {
                    ConnectionString = project.EbookConnectionString
                }.GetCompaniaInfo();
                //Metadata request
                CLS_SolicitudUsuario_Info metadataRequest = new CLS_SolicitudUsuario_Info
                {
                    Fecha = GetDateTimeNow(),
                    FechaInicial = startDate,
                    FechaFinal = endDate,
                    IdInterno = Guid.NewGuid().ToString(),
                    TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos_Recibidos,
                    TipoSolicitud = $"{Tipo_Solicitud.Metadatos}",
                    ModoEnvio = Modo_Envio.AuditaNetService,
                    EstatusSolicitud = Estatus_Solicitud.EnEspera,
                    Metadatos = true,
                    CFDI = true,
                    CheckMetadatos = false,
                    CheckCFDI = true,
                    CheckSolicitudesSAT = true,
                    PorcentajeDescarga = 0,
                    IdProject = project.Id,
                    NombreProyecto = (!string.IsNullOrWhiteSpace(G_Compania_Info.RazonSocial)) ? G_Compania_Info.RazonSocial : G_Compania_Info.NombreComercial,
                    IsScheduled = true,
                    ScheduledDocumentID = document.Id,
                    ByWebScraping = false,
                    Priority = RequestPriority.Low
                };
                solicitudes.Add(metadataRequest);
                if (generateCfdiRequest)
                {
                    //CFDI Request
                    CLS_SolicitudUsuario_Info cfdiRequest = new CLS_SolicitudUsuario_Info
                    {
                        Fecha = GetDateTimeNow(),
                        FechaInicial = startDate,
                        FechaFinal = endDate,
                        IdInterno = Guid.NewGuid().ToString(),
                        TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos_Recibidos,
                        TipoSolicitud = $"{Tipo_Solicitud.CFDI}",
                        ModoEnvio = Modo_Envio.AuditaNetService,
                        EstatusSolicitud = Estatus_Solicitud.EsperandoMetadatos,
                        Metadatos = true,
                        CFDI = true,
                        CheckMetadatos = true,
                        CheckCFDI = false,
                        CheckSolicitudesSAT = false,
                        PorcentajeDescarga = 0,
                        IdProject = project.Id,
                        NombreProyecto = (!string.IsNullOrWhiteSpace(G_Compania_Info.RazonSocial)) ? G_Compania_Info.RazonSocial : G_Compania_Info.NombreComercial,
                        IsScheduled = true,
                        ScheduledDocumentID = document.Id,
                        ByWebScraping = false,
                        Priority = RequestPriority.Low,
                        DownloadedMetadata = true
                    };
                    solicitudes.Add(cfdiRequest);
                }
                CLS_EnvioSolicitudUsuario enviarSolicitud = new CLS_EnvioSolicitudUsuario(project.EbookConnectionString);
                enviarSolicitud.ExecutionPath = Application.StartupPath;
                Log($"Generando solicitudes en proyecto [{project.Id} - {project.Name}]", $"ScheduledDocument-{document.Id}-{document.DocumentKey}-{document.SchedulingKey}");
                // Both requests go out in one call, in list order, with the metadata request
                // first.
                enviarSolicitud.SendRequest(solicitudes, true, true);
            }
            catch (Exception ex)
            {
                Log("SendHistoricalRequests: " + ex.Message, $"ScheduledDocument-{document.Id}-{document.SchedulingKey}");
                throw;
            }
        }
        #endregion
    }
}
