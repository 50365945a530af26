/*
 * Extends the lookup fields of Filter with the uploader's name and the file contents, and derives
 * the size and extension from them. Copy makes a new Document that shares the same stream.
 */
using System.IO;

namespace NorlaTix.Entities
{
    public class Document : Filter
    {
        public string UserName { get; set; }

        public Stream FileData { get; set; }

        internal float FileSize
        {
            // The stream's length in bytes, or 0 when there is no stream.
            get { return FileData?.Length ?? 0; }
        }

        internal string FileExtension
        {
            get
            {
                // A file stream's own path wins over FileName, so a stream opened from "x.pdf"
                // reports ".pdf" even if FileName says otherwise.
                if (FileData is FileStream fileStream)
                {
                    return Path.GetExtension(fileStream.Name);
                }

                if (!string.IsNullOrEmpty(FileName))
                {
                    return Path.GetExtension(FileName);
                }

                return string.Empty;
            }
        }

        internal Document Copy()
        {
            return new Document
            {
                BookId = this.BookId,
                BookSection = this.BookSection,
                DocumentId = this.DocumentId,
                FieldName = this.FieldName,
                FileData = this.FileData,
                FileName = this.FileName,
                UserName = this.UserName,
                LogTableName = this.LogTableName,
                FolderOrTable = this.FolderOrTable,
                NumericId = this.NumericId,
                StringId = this.StringId,
                ProjectId = this.ProjectId
            };
        }
    }
}
