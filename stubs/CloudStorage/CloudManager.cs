// Stand-in for CloudStorage.CloudManager (Azure Blob upload, download and delete), written from this project's callers.
// Azure can't be reached here: a blob is a file in its container's local folder (see ContainerManager).
using System;
using System.IO;

namespace CloudStorage
{
    public class CloudManager
    {
        public void SaveFile(string connectionString, string containerName, string blobName, Stream data)
        {
            var container = ContainerManager.GetContainerPath(connectionString, containerName);
            if (!Directory.Exists(container))
                throw new DirectoryNotFoundException($"The container [{containerName}] does not exist.");

            var path = GetBlobPath(container, blobName);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            using (var file = File.Create(path))
            {
                if (data.CanSeek)
                    data.Position = 0;
                data.CopyTo(file);
            }
        }

        public Stream GetFile(string connectionString, string containerName, string blobName)
        {
            var path = GetBlobPath(ContainerManager.GetContainerPath(connectionString, containerName), blobName);
            if (!File.Exists(path))
                throw new FileNotFoundException($"The blob [{blobName}] does not exist in [{containerName}].", path);
            return new MemoryStream(File.ReadAllBytes(path));
        }

        public void DeleteFile(string connectionString, string containerName, string blobName)
        {
            var path = GetBlobPath(ContainerManager.GetContainerPath(connectionString, containerName), blobName);
            if (File.Exists(path))
                File.Delete(path);
        }

        private static string GetBlobPath(string container, string blobName)
        {
            return Path.Combine(container, blobName.Replace('\\', '/').TrimStart('/'));
        }
    }
}
