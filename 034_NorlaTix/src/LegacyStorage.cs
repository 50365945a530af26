/*
 * Reads and deletes files kept in the main database's older layout, using the connection string
 * StorageManager passes in. A read first queries dbFilesUploaded and, when that yields nothing,
 * runs a resource query against the book's own data. Saving always throws. Lookups add criteria
 * only when the filter has them, but the delete always matches on book section and field.
 */
using System;
using System.IO;
using System.Text;
using NorlaTix.Common;
using NorlaTix.Entities;
using NorlaTix.Interfaces;
using Resources = NorlaTix.Properties.Resources;

namespace NorlaTix
{
    internal class LegacyStorage : IStorage
    {
        private readonly string _connectionString;
        public LegacyStorage(string connectionString)
        {
            _connectionString = connectionString;
        }

        public Document GetDocument(Filter filter)
        {
            Stream data = GetFileDataFromFilesUploaded(filter);

            if (data == null)
                data = GetFileDataFromBook(filter);

            if (data == null)
                return null;
            
            // Only the lookup keys and the data are copied; folder, log table and backend
            // identifiers are left unset.
            return new Document 
            { 
                BookId = filter.BookId,
                DocumentId = filter.DocumentId,
                FieldName = filter.FieldName,
                FileName = filter.FileName,
                FileData = data
            };
        }

        private Stream GetFileDataFromFilesUploaded(Filter filter)
        {
            var data = SqlHelper.ExecuteScalar(GetFileDataFromFilesUploadScript(filter), _connectionString);

            if (data == null)
                return null;

            return new MemoryStream((byte[])data);
        }

        private string GetFileDataFromFilesUploadScript(Filter filter)
        {
            // BookId, FieldName and DocumentId are matched against Cve_Bloq, Campo and Enc_Det;
            // with only BookId set, several files of that book can match.
            var script = $"SELECT FileData FROM dbFilesUploaded WHERE Cve_Bloq = {filter.BookId}";

            if (!string.IsNullOrEmpty(filter.FieldName))
            {
                script += $" AND Campo = '{SqlText.Escape(filter.FieldName)}'";
            }

            if (filter.DocumentId > 0)
            {
                script += $" AND Enc_Det = {filter.DocumentId}";
            }

            if (!string.IsNullOrEmpty(filter.FileName))
            {
                script += $" AND [FileName] = '{SqlText.Escape(filter.FileName)}'";
            }

            return script;

        }

        private Stream GetFileDataFromBook(Filter filter)
        {
            var data = SqlHelper.ExecuteScalar(GetFileDataScriptFromBook(filter), _connectionString);
            return ConvertObjetToStream(data);
        }

        private string GetFileDataScriptFromBook(Filter filter)
        {
            // The template receives BookId, the escaped FieldName and DocumentId, in that order.
            return string.Format(Resources.GetDocumentByBookTable, filter.BookId, SqlText.Escape(filter.FieldName), filter.DocumentId);
        }

        private Stream ConvertObjetToStream(object data)
        {
            // A byte array is wrapped directly. Any other value is turned into text and stored as
            // UTF-8, so the number 12 becomes the two bytes of "12". A DBNull value reaches the
            // default branch and gives an empty stream, not null.
            switch (data)
            {
                case null:
                    return null;
                case byte[] binary:
                    return new MemoryStream(binary);
                default:
                    return new MemoryStream(Encoding.UTF8.GetBytes(data.ToString()));
            }
        }

        public void SaveDocument(Document document)
        {
            throw new Exception("Don't save files with the legacy method");
        }

        public void DeleteDocument(Filter filter)
        {
            var script = GetDeleteScript(filter);
            SqlHelper.ExecuteNonQuery(script, _connectionString);
        }

        private string GetDeleteScript(Filter filter)
        {
            // BookSection and FieldName are always part of the match; a null one becomes '' and
            // matches only empty values.
            string sql = $"DELETE dbFilesUploaded " +
           $"WHERE Cve_bloq={filter.BookId} " +
           $"AND TipoSec='{SqlText.Escape(filter.BookSection)}' " +
           $"AND Campo='{SqlText.Escape(filter.FieldName)}'";
            if (filter.DocumentId > 0)
            {
                sql += $" AND Enc_Det={filter.DocumentId}";
            }

            if (!string.IsNullOrEmpty(filter.FileName))
            {
                sql += $" AND FileName='{SqlText.Escape(filter.FileName)}'";
            }
            return sql;
        }
    }
}
