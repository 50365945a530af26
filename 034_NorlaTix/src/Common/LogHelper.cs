/*
 * Keeps the log table that records where each stored file lives: its book, field, document, file
 * name, backend settings and the backend's NumericId or StringId. Rows with a positive NUM_DOC are
 * active. DeleteLogic negates NUM_DOC to hide a row from every lookup here, while Delete removes
 * rows outright. All queries share GetFilterString, so they always match on BookId and FieldName
 * and narrow further by DocumentId and FileName when those are set.
 */
using System;
using System.Data;
using NorlaTix.Entities;
using NorlaTix.Properties;

namespace NorlaTix.Common
{
    internal class LogHelper
    {

        private readonly string _connectionString;
        const string _fileNameColumnName = "FileName";
        const string _containerNameColumnName = "ContainerName";
        const string _savedFileNameColumnName = "SavedFileName";
        const string _numericIdColumnName = "NumericId";
        const string _stringIdColumnName = "StringId";

        internal LogHelper(string connectionString)
        {
            _connectionString = connectionString;
        }

        internal void Delete(Filter filter)
        {
            string filterString = GetFilterString(filter);
            // NUM_DOC<>0 also reaches rows already hidden by DeleteLogic, so this removes both
            // active and hidden entries for the same match.
            SqlHelper.ExecuteNonQuery($"DELETE {QuoteTableName(filter.LogTableName)} WHERE NUM_DOC<>0 " + filterString, _connectionString);
        }

        internal void DeleteLogic(Filter filter)
        {
            string filterString = GetFilterString(filter);
            // Example: NUM_DOC 5 becomes -5, and the NUM_DOC>0 condition keeps a second call from
            // turning it back to 5.
            SqlHelper.ExecuteNonQuery($"UPDATE {QuoteTableName(filter.LogTableName)} SET NUM_DOC=NUM_DOC*-1 WHERE NUM_DOC>0 " + filterString, _connectionString);
        }

        /// <summary>
        /// UserName fills two of the template's slots, and the connection string is stored
        /// encrypted. AESHelper.Encrypt throws on a null or empty string, so the connection must
        /// carry a connection string for registration to succeed. The backend's SaveDocument must
        /// already have set NumericId or StringId.
        /// </summary>
        internal void Register(Document document, DocumentConnection connection)
        {
            SqlHelper.ExecuteNonQuery(string.Format(Resources.InsertStorageFile, document.LogTableName,
                                                 SqlText.Escape(document.UserName),
                                                 SqlText.Escape(document.FileName),
                                                 document.BookId,
                                                 SqlText.Escape(document.FieldName),
                                                 document.DocumentId,
                                                 document.FileSize,
                                                 SqlText.Escape(document.FileExtension),
                                                 connection.Type.ToString(),
                                                 AESHelper.Encrypt(connection.ConnectionString),
                                                 SqlText.Escape(document.UserName),
                                                 SqlText.Escape(document.BookSection),
                                                 SqlText.Escape(document.FolderOrTable),
                                                 document.NumericId,
                                                 SqlText.Escape(document.StringId)),
                                   _connectionString);
        }

        /// <summary>
        /// With no matching active row, the returned Filter is empty: its strings are null and
        /// NumericId is 0.
        /// </summary>
        internal Filter GetSavedFilter(Filter filterObj)
        {
            string filterString = GetFilterString(filterObj);
            DataTable table =  SqlHelper.ExecuteDataTable("SELECT TOP 1 * FROM " + QuoteTableName(filterObj.LogTableName) +
                " where NUM_DOC>0 " + filterString,
                _connectionString);
            return GetFilterObject(table);
        }

        internal string GetDocumentOwnerByFilter(Filter filter)
        {
            string filterString = GetFilterString(filter);
            // Reads the USUARIO column of the first matching active row; StorageManager uses it
            // when a backend returns no user name.
            return (string)SqlHelper.ExecuteScalar($"SELECT USUARIO FROM {QuoteTableName(filter.LogTableName)} WHERE NUM_DOC>0 " + filterString,
                                      _connectionString);
        }

        private Filter GetFilterObject(DataTable table)
        {
            var filterObject = new Filter();
            if (table?.Rows?.Count > 0)
            {
                var row = table.Rows[0];

                if (table.Columns.Contains(_fileNameColumnName) &&
                    row[_fileNameColumnName] != DBNull.Value &&
                    row[_fileNameColumnName] != null)
                {
                    filterObject.FileName = row[_fileNameColumnName].ToString();
                }

                if (table.Columns.Contains(_containerNameColumnName) &&
                    row[_containerNameColumnName] != DBNull.Value &&
                    row[_containerNameColumnName] != null)
                {
                    // The log's ContainerName column holds the name of the backend folder or
                    // table.
                    filterObject.FolderOrTable = row[_containerNameColumnName].ToString();
                }

                if (table.Columns.Contains(_numericIdColumnName) &&
                    row[_numericIdColumnName] != DBNull.Value &&
                    row[_numericIdColumnName] != null)
                {
                    filterObject.NumericId = Convert.ToInt32(row[_numericIdColumnName].ToString());
                }
                if (table.Columns.Contains(_stringIdColumnName) &&
                    row[_stringIdColumnName] != DBNull.Value &&
                    row[_stringIdColumnName] != null)
                {
                    filterObject.StringId = row[_stringIdColumnName].ToString();
                }
            }
            return filterObject;
        }

        internal bool Exists(Filter filter)
        {
            var filterString = GetFilterString(filter);
            var numDoc = 0;
            // A null result, or one that isn't an integer, leaves numDoc at 0, which reads as not
            // existing.
            int.TryParse((SqlHelper.ExecuteScalar("SELECT TOP 1 NUM_DOC FROM " + QuoteTableName(filter.LogTableName) +
                " where NUM_DOC>0 " + filterString, _connectionString))?.ToString(), out numDoc);
            return numDoc > 0;
        }

        private string GetFilterString(Filter filter)
        {
            var filterString = string.Empty;
            // Unlike ConfigHelper's version, this one always includes BookId and FieldName. A null
            // FieldName becomes "FieldName = ''", because Escape returns null and interpolation
            // prints it as empty.
            filterString += $" AND BookId = {filter.BookId}";
            filterString += $" AND FieldName = '{SqlText.Escape(filter.FieldName)}'";

            if (filter.DocumentId > 0)
            {
                filterString += $" AND DocumentId = {filter.DocumentId}";
            }

            if (!string.IsNullOrEmpty(filter.FileName))
            {
                filterString += $" AND [FileName] = '{SqlText.Escape(filter.FileName)}'";
            }
            return filterString;
        }

        private static string QuoteTableName(string tableName)
        {
            if (tableName == null)
                return null;

            // The quoting matches ConfigHelper's: "[dbo].[Files]" and "dbo.Files" both become
            // "[dbo].[Files]".
            var parts = tableName.Split('.');
            for (var i = 0; i < parts.Length; i++)
                parts[i] = "[" + parts[i].Trim().Trim('[', ']').Replace("]", "]]") + "]";
            return string.Join(".", parts);
        }
    }
}
