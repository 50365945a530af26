// Stand-in for CloudStorage.ContainerManager (Azure Blob containers), written from this project's callers.
// Azure can't be reached here: each storage account is a local folder and each container a sub-folder.
using System;
using System.IO;
using System.Linq;

namespace CloudStorage
{
    public class ContainerManager
    {
        public void CreateContainer(string connectionString, string containerName)
        {
            Directory.CreateDirectory(GetContainerPath(connectionString, containerName));
        }

        /// <summary>
        /// The account folder is the connection string's BlobEndpoint when that is a local path or a
        /// file:// address, else a folder named after AccountName under the temp folder.
        /// </summary>
        internal static string GetContainerPath(string connectionString, string containerName)
        {
            if (string.IsNullOrWhiteSpace(connectionString))
                throw new ArgumentException("Connection string is empty.", nameof(connectionString));

            var settings = connectionString.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(x => x.Split(new[] { '=' }, 2))
                .Where(x => x.Length == 2)
                .ToDictionary(x => x[0].Trim(), x => x[1].Trim(), StringComparer.OrdinalIgnoreCase);

            string root;
            if (settings.TryGetValue("BlobEndpoint", out var endpoint) && Uri.TryCreate(endpoint, UriKind.Absolute, out var uri) && uri.IsFile)
                root = uri.LocalPath;
            else
                root = Path.Combine(Path.GetTempPath(), "CloudStorage", settings.TryGetValue("AccountName", out var account) ? account : "devstoreaccount1");

            return Path.Combine(root, containerName.ToLowerInvariant());
        }
    }
}
