using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Document types of the download center (metadata, CFDI, declarations, ...), keyed by
    /// DocumentKey.
    /// </summary>
    public class CLS_DocumentType_BAL : IDocumentType
    {
        public const string BookName = "DocumentType";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public string ConnectionString { get { return Table.ConnectionString; } set { Table.ConnectionString = value; } }

        public CLS_DocumentType_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        public List<CLS_DocumentType_Info> GetEntityObjects()
        {
            return CLS_BookTable.ToObjects<CLS_DocumentType_Info>(Table.Select(orderBy: "NUM_DOC"));
        }

        /// <summary>
        /// The active document types.
        /// </summary>
        public List<CLS_DocumentType_Info> GetDocumentsTypes()
        {
            return CLS_BookTable.ToObjects<CLS_DocumentType_Info>(Table.Select("Status = 1", null, "NUM_DOC"));
        }

        public CLS_DocumentType_Info GetEntityObject(int Id)
        {
            return GetEntityObject(Table.SelectById(Id));
        }

        public CLS_DocumentType_Info GetEntityObjectByDocumentKey(string DocumentKey)
        {
            return GetEntityObject(Table.SelectFirst("DocumentKey = @DocumentKey", new Hashtable { { "@DocumentKey", DocumentKey } }));
        }

        public CLS_DocumentType_Info GetEntityObject(DataRow row)
        {
            return CLS_BookTable.ToObject<CLS_DocumentType_Info>(row);
        }

        /// <summary>
        /// Inserts a new type (Id 0, or a DocumentKey not stored yet) or updates the stored one;
        /// returns its Id.
        /// </summary>
        public int Save(CLS_DocumentType_Info DocumentTypeInfo)
        {
            if (DocumentTypeInfo == null)
                throw new ArgumentNullException(nameof(DocumentTypeInfo));
            if (DocumentTypeInfo.Id == 0)
                DocumentTypeInfo.Id = GetEntityObjectByDocumentKey(DocumentTypeInfo.DocumentKey)?.Id ?? 0;
            DocumentTypeInfo.Id = Table.Save(DocumentTypeInfo.Id, CLS_BookTable.ToFields(DocumentTypeInfo));
            return DocumentTypeInfo.Id;
        }

        public int Delete(int Id)
        {
            return Table.Delete(Id);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_DocumentType_Info));
        }
    }
}
