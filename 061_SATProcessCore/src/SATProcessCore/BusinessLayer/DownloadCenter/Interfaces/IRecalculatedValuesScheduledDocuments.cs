/*
 * Contract for recalculated values of scheduled documents: list, find by id or scheduling key, map
 * a DataRow, and save or delete returning Int32.
 */
using System;
using System.Collections.Generic;
using System.Data;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter.Interfaces
{
    public interface IRecalculatedValuesScheduledDocuments
    {
        List<CLS_RecalculatedValuesScheduledDocuments_Info> GetEntityObjects();
        List<CLS_RecalculatedValuesScheduledDocuments_Info> GetDocumentsTypes();
        CLS_RecalculatedValuesScheduledDocuments_Info GetEntityObject(Int32 Id);
        CLS_RecalculatedValuesScheduledDocuments_Info GetEntityObjectBySchedulingKey(string SchedulingKey);
        CLS_RecalculatedValuesScheduledDocuments_Info GetEntityObject(DataRow row);
        Int32 Save(CLS_RecalculatedValuesScheduledDocuments_Info RecalculatedValuesScheduledDocumentsInfo);
        Int32 Delete(Int32 Id);
    }
}
