/*
 * Looks up, in the main database, which storage backend and settings apply to a document, and
 * turns the first result row into a DocumentConnection. For a new document, the settings come from
 * a resource query keyed by book, field and user. For an existing one, the log table is resolved
 * first, because the settings are read back from that table's active rows. Connection strings are
 * kept encrypted and are decrypted here with AESHelper.
 */
using System;
using System.Data;
using NorlaTix.Entities;
using NorlaTix.Properties;

namespace NorlaTix.Common
{
    internal class ConfigHelper
    {
        const string _typeColumnName = "Type";
        const string _connectionStringColumnName = "ConnectionString";
        const string _containerColumnName = "ContainerName";
        const string _logColumnName = "LogTableName";
        const string _defaultFilesLogTable = "StorageFiles";
        private readonly string _connectionString;


        internal ConfigHelper(string connectionString)
        {
            _connectionString = connectionString;
        }

        internal DocumentConnection GetOrDefaultConfigurationByDocument(Document document)
        {
            var connectionScript = string.Format(Resources.GetConnectionScript, document.BookId, SqlText.Escape(document.FieldName), SqlText.Escape(document.UserName));
            var connectionData = SqlHelper.ExecuteDataTable(connectionScript, _connectionString);

            return GetStorageConnection(connectionData);
        }

        /// <summary>
        /// Only the first row counts, and each column is optional. When there are no rows, or a
        /// column is absent or null, the property keeps its default, so Type stays LEGACY and the
        /// strings stay null.
        /// </summary>
        private DocumentConnection GetStorageConnection(DataTable table)
        {
            var connection = new DocumentConnection();

            if (table?.Rows?.Count > 0)
            {
                var row = table.Rows[0];

                if (table.Columns.Contains(_typeColumnName)           &&
                    row[_typeColumnName] != DBNull.Value          && 
                    row[_typeColumnName] != null)
                {
                    // Enum.Parse matches the text case-sensitively: "AZUREBLOB" maps to AZUREBLOB,
                    // while unknown text throws.
                    connection.Type = (DocumentConnection.ConnectionType)Enum.Parse(typeof(DocumentConnection.ConnectionType), row[_typeColumnName].ToString());
                }

                if (table.Columns.Contains(_connectionStringColumnName) &&
                    row[_connectionStringColumnName] != DBNull.Value    &&
                    row[_connectionStringColumnName] != null)
                {
                    connection.ConnectionString = AESHelper.Decrypt(row[_connectionStringColumnName].ToString());
                }

                if (table.Columns.Contains(_containerColumnName) &&
                    row[_containerColumnName] != DBNull.Value &&
                    row[_containerColumnName] != null)
                {
                    connection.Container = row[_containerColumnName].ToString();
                }

                if (table.Columns.Contains(_logColumnName) &&
                    row[_logColumnName] != DBNull.Value &&
                    row[_logColumnName] != null)
                {
                    connection.LogTableName = row[_logColumnName].ToString();
                }
            }

            return connection;
        }

        private string GetFilterString(Filter filter)
        {
            // Each criterion is added only when it is set, and every piece starts with " AND " so
            // it can follow an existing WHERE clause. For example, BookId 7 and FieldName "Photo"
            // give " AND BookId = 7 AND FieldName = 'Photo'".
            var filterString = string.Empty;

            if (filter.BookId > 0)
            {
                filterString += $" AND BookId = {filter.BookId}";
            }

            if (!string.IsNullOrEmpty(filter.FieldName))
            {
                filterString += $" AND FieldName = '{SqlText.Escape(filter.FieldName)}'";
            }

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

        internal DocumentConnection GetConnectionByFilter(Filter filter)
        {
            // The caller's filter is updated in place, so later calls with the same object reuse
            // the resolved table name.
            if (string.IsNullOrEmpty(filter.LogTableName))
                filter.LogTableName = GetLogTableName(filter);

            var connectionScript = GetConnectionScriptByFilter(filter);
            var connectionData = SqlHelper.ExecuteDataTable(connectionScript, _connectionString);

            var connection = GetStorageConnection(connectionData);
            // The settings query selects no LogTableName column, so without this line the result
            // would carry null.
            connection.LogTableName = filter.LogTableName;
            return connection;
        }

        private string GetLogTableName(Filter filter)
        {
            var logTableName = (string)SqlHelper.ExecuteScalar($"SELECT TOP 1 [LogTableName] FROM StorageFileConfigurations " +
                                                   $"WHERE BookId={filter.BookId} AND FieldName='{SqlText.Escape(filter.FieldName)}'",
                                                   this._connectionString);

            // Null or blank means no table is configured, so the log falls back to StorageFiles.
            if (string.IsNullOrWhiteSpace(logTableName))
                logTableName = _defaultFilesLogTable;

            return logTableName;
        }

        private string GetConnectionScriptByFilter(Filter filter)
        {
            var filterString = GetFilterString(filter);

            // The [Type] alias lets GetStorageConnection find the column, and NUM_DOC>0 skips rows
            // that LogHelper.DeleteLogic has negated.
            return $"SELECT ConnectionType as [Type], ConnectionString, ContainerName "   +
                $"FROM {QuoteTableName(filter.LogTableName)} WHERE NUM_DOC>0 " + filterString;

        }

        private static string QuoteTableName(string tableName)
        {
            if (tableName == null)
                return null;

            // Each dot-separated part is trimmed, stripped of existing brackets, has any inner ]
            // doubled and is bracketed again, so "dbo.Storage Files" becomes "[dbo].[Storage
            // Files]".
            var parts = tableName.Split('.');
            for (var i = 0; i < parts.Length; i++)
                parts[i] = "[" + parts[i].Trim().Trim('[', ']').Replace("]", "]]") + "]";
            return string.Join(".", parts);
        }
    }
}
