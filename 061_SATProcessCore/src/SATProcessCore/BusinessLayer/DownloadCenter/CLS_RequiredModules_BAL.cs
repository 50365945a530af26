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
    /// Modules required per document type (book RequiredModules).
    /// </summary>
    public class CLS_RequiredModules_BAL : IRequiredModules
    {
        public const string BookName = "RequiredModules";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_RequiredModules_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        public List<CLS_RequiredModules_Info> GetEntityObjects()
        {
            return CLS_BookTable.ToObjects<CLS_RequiredModules_Info>(Table.Select(orderBy: "NUM_DOC"));
        }

        public CLS_RequiredModules_Info GetEntityObject(int Id)
        {
            return GetEntityObject(Table.SelectById(Id));
        }

        public List<CLS_RequiredModules_Info> GetEntityObjectByDocumentKey(string DocumentKey)
        {
            return CLS_BookTable.ToObjects<CLS_RequiredModules_Info>(Table.Select("DocumentKey = @DocumentKey", new Hashtable { { "@DocumentKey", DocumentKey } }, "NUM_DOC"));
        }

        public CLS_RequiredModules_Info GetEntityObject(DataRow row)
        {
            return CLS_BookTable.ToObject<CLS_RequiredModules_Info>(row);
        }

        public int Save(CLS_RequiredModules_Info DocumentTypeInfo)
        {
            if (DocumentTypeInfo == null)
                throw new ArgumentNullException(nameof(DocumentTypeInfo));
            DocumentTypeInfo.Id = Table.Save(DocumentTypeInfo.Id, CLS_BookTable.ToFields(DocumentTypeInfo));
            return DocumentTypeInfo.Id;
        }

        public int Delete(int Id)
        {
            return Table.Delete(Id);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_RequiredModules_Info));
        }
    }
}
