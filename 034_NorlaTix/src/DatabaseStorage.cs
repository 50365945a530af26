/*
 * Keeps file bytes in a SQL Server table named after the document's folder, one row per file,
 * identified by the table's identity Id, which is carried as NumericId. Every operation first
 * strips spaces from the folder name and writes the result back onto the filter or document, so
 * the stored name and later lookups agree. SaveDocument creates the table on demand from a
 * resource script and inserts the data through a parameter. Reads and deletes build their SQL from
 * the bracket-escaped table name and NumericId.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using NorlaTix.Common;
using NorlaTix.Entities;
using NorlaTix.Interfaces;
using NorlaTix.Properties;

namespace NorlaTix
{
    internal class DatabaseStorage : IStorage
    {
        private readonly string _dbConnectionString;
        public DatabaseStorage(string dbConnectionString)
        {
            _dbConnectionString = dbConnectionString;
        }

        public Document GetDocument(Filter filter)
        {
            filter.FolderOrTable = NormalizeTableName(filter.FolderOrTable);
            var data = GetFileDataFromDB(filter);
            // A null result from GetFileDataFromDB ends the lookup with no document.
            if (data == null)
            {
                return null;
            }

            return new Document 
            { 
                BookId = filter.BookId,
                DocumentId = filter.DocumentId,
                FieldName = filter.FieldName,
                FileName = filter.FileName,
                BookSection = filter.BookSection,
                FileData = data,
                FolderOrTable = filter.FolderOrTable,
                LogTableName = filter.LogTableName,
                NumericId = filter.NumericId,
                StringId = filter.StringId,
            };
        }

        private Stream GetFileDataFromDB(Filter filter)
        {
            var fileData = SqlHelper.ExecuteScalar($"SELECT FileData FROM [{EscapeBracketName(filter.FolderOrTable)}] WHERE Id = {filter.NumericId}", _dbConnectionString);
            if (fileData == null)
            {
                return null;
            }
            return new MemoryStream((byte[])fileData);
        }

        public void SaveDocument(Document document)
        {
            document.FolderOrTable = NormalizeTableName(document.FolderOrTable);
            CreateTableIfNotExists(document.FolderOrTable);

            var result = SqlHelper.ExecuteScalar(GetInsertDocumentCommand(document), _dbConnectionString);
            // Scope_Identity returns a decimal, so it is converted to the int Id that GetDocument
            // and DeleteDocument later look up.
            document.NumericId = Convert.ToInt32(result);
        }

        private SqlCommand GetInsertDocumentCommand(Document document)
        {
            var cmd = new SqlCommand();
            cmd.CommandType = CommandType.Text;
            cmd.CommandText = $"INSERT INTO [{EscapeBracketName(document.FolderOrTable)}] (FileData) VALUES (@FileData); select Scope_Identity()";
            cmd.Parameters.Add(new SqlParameter("@FileData", SqlDbType.VarBinary, int.MaxValue,"FileData"));
            
            if (document.FileData is MemoryStream)
            {
                // A MemoryStream is sent as its byte array; any other stream is assigned to the
                // parameter as is.
                cmd.Parameters["@FileData"].Value = (document.FileData as MemoryStream).ToArray();
            } 
            else
            {
                cmd.Parameters["@FileData"].Value = document.FileData;
            }

            return cmd;
        }

        private void CreateTableIfNotExists(string container)
        {
            var createTableScript = string.Format(Resources.CreateFileTable, container);
            SqlHelper.ExecuteNonQuery(createTableScript, _dbConnectionString);
        }

        public void DeleteDocument(Filter filter)
        {
            filter.FolderOrTable = NormalizeTableName(filter.FolderOrTable);
            var deleteDocScript = $"DELETE [{EscapeBracketName(filter.FolderOrTable)}] WHERE Id={filter.NumericId};";
            SqlHelper.ExecuteNonQuery(deleteDocScript, _dbConnectionString);
        }

        private string NormalizeTableName(string tableName)
        {
            // Example: "My Files " becomes "MyFiles"; a null name throws.
            return tableName.Replace(" ", "");
        }

        private static string EscapeBracketName(string name)
        {
            // Doubling ] keeps the name inside one bracketed identifier, so "a]b" becomes
            // "[a]]b]".
            return name?.Replace("]", "]]");
        }
    }
}
