/*
 * Contract for the exceptions dictionary: list entries, find by id or code, map a DataRow, and
 * save or delete returning Int32.
 */
using System;
using System.Collections.Generic;
using System.Data;
using SATProcessCore.EntityObjects;

namespace SATProcessCore.BusinessLayer.Interfaces
{
    public interface IExceptionsDictionary
    {
        List<CLS_ExceptionsDictionary_Info> GetEntityObjects();
        CLS_ExceptionsDictionary_Info GetEntityObject(Int32 Id);
        CLS_ExceptionsDictionary_Info GetEntityObjectByCode(string Code);
        CLS_ExceptionsDictionary_Info GetEntityObject(DataRow row);
        Int32 Save(CLS_ExceptionsDictionary_Info SchedulingDocumentInfo);
        Int32 Delete(Int32 Id);
    }
}
