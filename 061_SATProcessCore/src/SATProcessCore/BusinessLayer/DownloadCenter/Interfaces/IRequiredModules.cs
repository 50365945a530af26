/*
 * Contract for required module records: list, find by id, find all modules for a document key, map
 * a DataRow, save and delete.
 */
using System;
using System.Collections.Generic;
using System.Data;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter.Interfaces
{
    public interface IRequiredModules
    {
        List<CLS_RequiredModules_Info> GetEntityObjects();
        CLS_RequiredModules_Info GetEntityObject(Int32 Id);
        /// <summary>
        /// Returns a list, so one document key can yield several module records.
        /// </summary>
        List<CLS_RequiredModules_Info> GetEntityObjectByDocumentKey(string DocumentKey);
        CLS_RequiredModules_Info GetEntityObject(DataRow row);
        Int32 Save(CLS_RequiredModules_Info DocumentTypeInfo);
        Int32 Delete(Int32 Id);
    }
}
