/*
 * Contract for company assignments within scheduled documents. It supports lookups by id or by
 * scheduling document and company, status and start-date updates, and lookups by scheduling
 * document as lists or as DataTables. It also covers DataRow mapping, save, and logical or plain
 * delete.
 */
using System;
using System.Collections.Generic;
using System.Data;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter.Interfaces
{
    public interface ISchedulingCompanies
    {
        List<CLS_SchedulingCompanies_Info> GetEntityObjects();
        CLS_SchedulingCompanies_Info GetEntityObject(Int32 Id);
        /// <summary>
        /// Identifies an assignment by the pair of scheduling document id and company id rather
        /// than by its own Id.
        /// </summary>
        CLS_SchedulingCompanies_Info GetEntityObject(Int32 SchedulingDocumentId, Int32 CompanyId);
        Int32 UpdateStatus(Int32 Id, eStatus Status);
        /// <summary>
        /// Sets status and start date in one call, as an alternative to calling UpdateStatus and
        /// UpdateStartDate separately.
        /// </summary>
        Int32 UpdateStatusAndStartDate(Int32 Id, eStatus Status, DateTime StartDate);
        Int32 UpdateStartDate(Int32 Id, DateTime StartDate);
        List<CLS_SchedulingCompanies_Info> GetSchedulingCompaniesBySchedulingDocumentId(Int32 SchedulingDocumentId);
        /// <summary>
        /// Raw DataTable counterpart of GetSchedulingCompaniesBySchedulingDocumentId.
        /// GetEntityObject(DataRow) turns its rows into entities.
        /// </summary>
        DataTable GetSchedulingCompanies(Int32 SchedulingDocumentId);
        DataTable GetSchedulingCompaniesById(Int32 SchedulingDocumentId, Int32 CompanyId);
        CLS_SchedulingCompanies_Info GetEntityObject(DataRow row);
        Int32 Save(CLS_SchedulingCompanies_Info SchedulingDocumentInfo);
        Int32 LogicallyDelete(Int32 Id);
        Int32 Delete(Int32 Id);
    }
}
