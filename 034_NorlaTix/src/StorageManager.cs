/*
 * The public entry point: it picks a storage backend per document from configuration, moves the
 * file through it and keeps the log table in step. Reads and deletes resolve settings from the
 * log, fill missing filter fields from the stored log row, then call the backend. Saves read the
 * configured settings, remove any earlier copy, store the data and then register it. Backends are
 * created per call and hold no state.
 */
using System;
using NorlaTix.Common;
using NorlaTix.Entities;
using NorlaTix.Interfaces;

namespace NorlaTix
{
    public class StorageManager : IStorage
    {
        private readonly string _connectionString;
        private readonly ConfigHelper _configurationManager;
        private readonly LogHelper _log;

        public StorageManager(string connectionString)
        {
            _connectionString = connectionString;
            _configurationManager = new ConfigHelper(connectionString);
            _log = new LogHelper(connectionString);
        }

        public Document GetDocument(Filter filter)
        {
            var config = _configurationManager.GetConnectionByFilter(filter);
            filter = FillInternalFilterData(filter, config);

            var document =  GetStorage(config.Type, config.ConnectionString).GetDocument(filter);
            if (document?.FileData != null)
                document.FileData.Position = 0;

            // None of the backends sets UserName, so the owner is read from the log row.
            if (IsUserNameNotAssigned(document))
                document.UserName = _log.GetDocumentOwnerByFilter(filter);

            return document;
        }

        /// <summary>
        /// For each field, the caller's value comes first, then the configuration, then the saved
        /// log row. LogTableName must be set before GetSavedFilter runs, because that method
        /// queries the table. The caller's filter is changed in place and returned.
        /// </summary>
        private Filter FillInternalFilterData(Filter filter, DocumentConnection config)
        {
            if (string.IsNullOrEmpty(filter.FolderOrTable))
                filter.FolderOrTable = config.Container;

            if (string.IsNullOrEmpty(filter.LogTableName))
                filter.LogTableName = config.LogTableName;

            var savedFilter = _log.GetSavedFilter(filter);

            if (string.IsNullOrEmpty(filter.FileName))
                filter.FileName = savedFilter.FileName;

            if (string.IsNullOrEmpty(filter.FolderOrTable))
                filter.FolderOrTable = savedFilter.FolderOrTable;

            if (filter.NumericId == 0)
                filter.NumericId = savedFilter.NumericId;

            if (string.IsNullOrEmpty(filter.StringId))
                filter.StringId = savedFilter.StringId;

            return filter;
        }

        private bool IsUserNameNotAssigned(Document document)
        {
            return document != null && string.IsNullOrEmpty(document.UserName);
        }

        public void SaveDocument(Document document)
        {
            var config = _configurationManager.GetOrDefaultConfigurationByDocument(document);
            // Configured values replace whatever the caller set for folder and log table.
            document.FolderOrTable = config.Container;
            document.LogTableName = config.LogTableName;

            // Order matters. The old copy is removed first so one active entry remains, and
            // Register runs after SaveDocument so the new NumericId or StringId gets logged.
            DeleteIfExists(document);
            GetStorage(config.Type, config.ConnectionString).SaveDocument(document);
            _log.Register(document, config);
        }

        private void DeleteIfExists(Document document)
        {
            // A DocumentId of 0 gives no way to identify an earlier version, so nothing is
            // removed.
            if (document.DocumentId == 0)
                return;

            var filteredDoc = document.Copy();
            // The copy clears FileName so any file of the same book, field and document matches.
            // It also clears FolderOrTable so the value is filled again from the configuration or
            // the log.
            filteredDoc.FileName = string.Empty;
            filteredDoc.FolderOrTable = string.Empty;
            if (_log.Exists(filteredDoc))
            {
                DeleteDocumentData(filteredDoc);
                _log.Delete(filteredDoc);
            }
        }

        public void DeleteDocument(Filter filter)
        {
            
            DeleteDocumentData(filter);
            _log.DeleteLogic(filter);
        }

        private void DeleteDocumentData(Filter filter)
        {
            var config = _configurationManager.GetConnectionByFilter(filter);
            filter = FillInternalFilterData(filter, config);
            GetStorage(config.Type, config.ConnectionString).DeleteDocument(filter);
        }

        private IStorage GetStorage(DocumentConnection.ConnectionType connectionType, string storageConnectionString)
        {
            switch (connectionType)
            {
                case DocumentConnection.ConnectionType.LEGACY:
                    // Legacy files live in the main database, so this backend gets the manager's
                    // own connection string instead of the configured one.
                    return new LegacyStorage(_connectionString);
                case DocumentConnection.ConnectionType.DATABASE:
                    return new DatabaseStorage(storageConnectionString);
                case DocumentConnection.ConnectionType.AZUREBLOB:
                    return new AzureBlobStorage(storageConnectionString);
                default:
                    throw new Exception("Tipo de almacenamiento no implementado");
            }
        }

    }
}
