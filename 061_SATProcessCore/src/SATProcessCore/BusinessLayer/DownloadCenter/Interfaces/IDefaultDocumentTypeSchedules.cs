/*
 * Contract for default schedule records per document type. Implementations list records, look one
 * up by id, name, document key (optionally with a periodicity) or scheduling key, map a DataRow to
 * an entity, and save or delete with an Int32 result.
 */
using System;
using System.Collections.Generic;
using System.Data;
using SATProcessCore.EntityObjects.DownloadCenter;
using static ServerZeroCore.Global.Enumeradores;

namespace SATProcessCore.BusinessLayer.DownloadCenter.Interfaces
{
    public interface IDefaultDocumentTypeSchedules
    {
        List<CLS_DefaultDocumentTypeSchedules_Info> GetEntityObjects();
        List<CLS_DefaultDocumentTypeSchedules_Info> GetDocumentsTypes();
        CLS_DefaultDocumentTypeSchedules_Info GetEntityObject(Int32 Id);
        CLS_DefaultDocumentTypeSchedules_Info GetEntityObjectByName(string Name);
        /// <summary>
        /// This ePeriodicidad comes from ServerZeroCore.Global.Enumeradores through the static
        /// using. It is not the same-named enum in
        /// SATProcessCore.EntityObjects.Enums.DownloadCenter.
        /// </summary>
        CLS_DefaultDocumentTypeSchedules_Info GetEntityObjectByDocumentKeyAndPeriodicity(string DocumentKey, ePeriodicidad DefaultPeriodicity);
        CLS_DefaultDocumentTypeSchedules_Info GetEntityObjectByDocumentKey(string DocumentKey);
        /// <summary>
        /// Unlike GetEntityObjectByDocumentKey, returns every record for the key as a list.
        /// </summary>
        List<CLS_DefaultDocumentTypeSchedules_Info> GetDocumentsByDocumentKey(string DocumentKey);
        CLS_DefaultDocumentTypeSchedules_Info GetEntityObjectBySchedulingKey(string SchedulingKey);
        CLS_DefaultDocumentTypeSchedules_Info GetEntityObject(DataRow row);
        Int32 Save(CLS_DefaultDocumentTypeSchedules_Info DefaultDocumentTypeSchedulesInfo);
        Int32 Delete(Int32 Id);
    }
}
