// Stand-in for Microsoft.Office.Interop.Outlook.Attachments (Outlook, COM), written from this project's callers.
using System.Collections.Generic;
using System.IO;

namespace Microsoft.Office.Interop.Outlook
{
    public class Attachments
    {
        internal List<string> Files { get; } = new List<string>();

        public int Count => Files.Count;

        /// <summary>Source is the path of the file to attach; Position and DisplayName are kept by Outlook only for display.</summary>
        public object Add(object Source, object Type = null, object Position = null, object DisplayName = null)
        {
            var path = (string)Source;
            if (!File.Exists(path)) throw new FileNotFoundException("No se encontró el archivo adjunto.", path);
            Files.Add(path);
            return path;
        }
    }
}
