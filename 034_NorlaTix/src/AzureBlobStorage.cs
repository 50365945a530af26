/*
 * Stores, reads and deletes file contents as blobs through the CloudStorage library, with one
 * container per project whose name is the ProjectId as text. All three operations build the blob
 * name the same way: the normalized folder, a slash, the document's StringId and the file's
 * extension. SaveDocument creates the StringId as a new GUID, so the caller must keep that value
 * for GetDocument and DeleteDocument to rebuild the same name; StorageManager does this by logging
 * it.
 */
using System;
using System.IO;
using NorlaTix.Entities;
using NorlaTix.Interfaces;
using CloudStorage;

namespace NorlaTix
{
    internal class AzureBlobStorage : IStorage
    {
        private readonly string _azureConnectionString;
        private readonly CloudManager _cloud;
        public AzureBlobStorage(string azureConnectionString)
        {
            _azureConnectionString = azureConnectionString;
            _cloud = new CloudManager();
        }

        public void DeleteDocument(Filter filter)
        {
            var container = filter.ProjectId.ToString();
            // Example: ProjectId 42, folder " Scanned Files ", StringId abc and FileName "a.pdf"
            // give container "42" and blob "scanned-files/abc.pdf".
            var blobName = $"{NormalizeFolderName(filter.FolderOrTable)}/{filter.StringId}{GetExtencion(filter.FileName)}";
            _cloud.DeleteFile(_azureConnectionString, container, blobName);
        }

        public Document GetDocument(Filter filter)
        {
            var container = filter.ProjectId.ToString();
            var blobName = $"{NormalizeFolderName(filter.FolderOrTable)}/{filter.StringId}{GetExtencion(filter.FileName)}";
            var data = _cloud.GetFile(_azureConnectionString, container, blobName);
            return new Document 
            { 
                BookId = filter.BookId,
                FieldName = filter.FieldName,
                DocumentId = filter.DocumentId,
                FileName = filter.FileName,
                FileData = data,
                BookSection = filter.BookSection,
                FolderOrTable = filter.FolderOrTable,
                LogTableName = filter.LogTableName
            };
        }

        public void SaveDocument(Document document)
        {
            var container = document.ProjectId.ToString();
            CreateContainerIfNotExists(container);

            // A fresh identifier is written back onto the document before the upload, so the
            // caller can record it.
            document.StringId = Guid.NewGuid().ToString();
            var blobName = $"{NormalizeFolderName(document.FolderOrTable)}/{document.StringId}{GetExtencion(document.FileName)}";
            _cloud.SaveFile(_azureConnectionString, container, blobName, document.FileData);
        }

        private string NormalizeFolderName(string folderName)
        {
            // Example: " Scanned Files " becomes "scanned-files"; a null name throws.
            return folderName.Trim().Replace(" ", "-").ToLower();
        }

        private void CreateContainerIfNotExists(string containerName)
        {
            var containerManager = new CloudStorage.ContainerManager();
            containerManager.CreateContainer(_azureConnectionString, containerName);
        }

        private string GetExtencion(string fileName)
        {
            return Path.GetExtension(fileName);
        }
    }
}
