/*
 * Contract for document type records: list all or the document types, find one by id or document
 * key, build an entity from a DataRow, and save or delete returning Int32.
 */
using System;
using System.Collections.Generic;
using System.Data;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter.Interfaces
{
    public interface IDocumentType
    {
        List<CLS_DocumentType_Info> GetEntityObjects();
        List<CLS_DocumentType_Info> GetDocumentsTypes();
        CLS_DocumentType_Info GetEntityObject(Int32 Id);
        CLS_DocumentType_Info GetEntityObjectByDocumentKey(string DocumentKey);
        CLS_DocumentType_Info GetEntityObject(DataRow row);
        Int32 Save(CLS_DocumentType_Info DocumentTypeInfo);
        Int32 Delete(Int32 Id);
    }
}
