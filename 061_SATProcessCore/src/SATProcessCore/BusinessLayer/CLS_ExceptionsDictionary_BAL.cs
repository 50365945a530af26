using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.BusinessLayer.Interfaces;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects;

namespace SATProcessCore.BusinessLayer
{
    /// <summary>
    /// Dictionary of known exception codes and their descriptions (book ExceptionsDictionary).
    /// </summary>
    public class CLS_ExceptionsDictionary_BAL : IExceptionsDictionary
    {
        public const string BookName = "ExceptionsDictionary";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_ExceptionsDictionary_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        public List<CLS_ExceptionsDictionary_Info> GetEntityObjects()
        {
            return CLS_BookTable.ToObjects<CLS_ExceptionsDictionary_Info>(Table.Select(orderBy: "NUM_DOC"));
        }

        public CLS_ExceptionsDictionary_Info GetEntityObject(int Id)
        {
            return GetEntityObject(Table.SelectById(Id));
        }

        public CLS_ExceptionsDictionary_Info GetEntityObjectByCode(string Code)
        {
            return GetEntityObject(Table.SelectFirst("Code = @Code", new Hashtable { { "@Code", Code } }));
        }

        public CLS_ExceptionsDictionary_Info GetEntityObject(DataRow row)
        {
            return CLS_BookTable.ToObject<CLS_ExceptionsDictionary_Info>(row);
        }

        public int Save(CLS_ExceptionsDictionary_Info SchedulingDocumentInfo)
        {
            if (SchedulingDocumentInfo == null)
                throw new ArgumentNullException(nameof(SchedulingDocumentInfo));
            SchedulingDocumentInfo.Id = Table.Save(SchedulingDocumentInfo.Id, CLS_BookTable.ToFields(SchedulingDocumentInfo));
            return SchedulingDocumentInfo.Id;
        }

        public int Delete(int Id)
        {
            return Table.Delete(Id);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_ExceptionsDictionary_Info));
        }
    }
}
