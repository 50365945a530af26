/*
 * Contract for scheduled download documents. It looks them up by id, by document key with
 * execution date, by date range, by status, by rescheduled origin, or as not yet executed. Many
 * queries come in two forms: entity lists and DataTables, with GetEntityObject(DataRow) mapping
 * rows to entities. It also updates status, information text and a Sent flag, and saves or deletes
 * records.
 */
using System;
using System.Collections.Generic;
using System.Data;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter.Interfaces
{
    public interface ISchedulingDocument
    {

        List<CLS_SchedulingDocument_Info> GetEntityObjects();
        CLS_SchedulingDocument_Info GetEntityObject(Int32 Id);
        /// <summary>
        /// Finds the document that reschedules the scheduled document with the given id.
        /// </summary>
        CLS_SchedulingDocument_Info GetRescheduledDocumentByScheduledDocumentID(Int32 documentId);
        /// <summary>
        /// Looks up one schedule by the pair of document key and execution date.
        /// </summary>
        CLS_SchedulingDocument_Info GetEntityObject(string DocumentKey, DateTime ExecutionDate);
        Int32 UpdateStatus(Int32 Id, eStatus Status);
        Int32 UpdateInformationById(Int32 Id, string NewInformation);
        /// <summary>
        /// Entity-list form of the current-date query. GetDocumentsSchedulingByCurrentDate returns
        /// the same kind of query as a DataTable.
        /// </summary>
        List<CLS_SchedulingDocument_Info> GetDocumentSchedulingByCurrentDate();
        List<CLS_SchedulingDocument_Info> GetDocumentSchedulingByDateRange(DateTime StartDate, DateTime EndDate);
        DataTable GetDocumentSchedulingTableByDateRange(DateTime StartDate, DateTime EndDate);
        DataTable GetDocumentsSchedulingByCurrentDate();
        DataTable GetDocumentsScheduling(DateTime StartDate, DateTime EndDate);
        /// <summary>
        /// DocumentTypeName is a string name, not an eDocumentType value.
        /// </summary>
        DataTable GetDocumentsSchedulingByDatesAndDocumentType(DateTime StartDate, DateTime EndDate, string DocumentTypeName);
        DataTable GetDocumentsSchedulingById(Int32 documentId);
        DataTable GetDocumentsSchedulingByStatus(eStatus Status);
        DataTable GetNotExecutedDocumentsScheduling();
        /// <summary>
        /// Filters by document key, scheduling key and one date, for schedules that have not yet
        /// executed.
        /// </summary>
        List<CLS_SchedulingDocument_Info> GetDocumentSchedulingWithOutExecuting(string DocumentKey, string SchedulingKey, DateTime Date);
        /// <summary>
        /// Combines a date range, a status and the Sent flag, so callers can select recurring
        /// schedules that are not yet sent.
        /// </summary>
        List<CLS_SchedulingDocument_Info> GetRecurringDocumentSchedulingByDateAndStatus(DateTime StartDate, DateTime EndDate, eStatus Status, bool Sent);
        CLS_SchedulingDocument_Info GetEntityObject(DataRow row);
        Int32 Save(CLS_SchedulingDocument_Info SchedulingDocumentInfo);
        /// <summary>
        /// One overload marks a single schedule and the other a whole list. IsSent reads the flag
        /// back by id.
        /// </summary>
        void UpdateSentField(CLS_SchedulingDocument_Info SchedulingDocument, bool Sent);
        void UpdateSentField(List<CLS_SchedulingDocument_Info> ListSchedulingDocument, bool Sent);
        Boolean IsSent(Int32 SchedulingDocumentId);
        Int32 LogicallyDelete(Int32 Id);
        Int32 Delete(Int32 Id);
    }
}
