/*
 * Selects a stored document by book, field, document and file name. NumericId and StringId hold
 * backend identifiers; NumericId 0 and a null StringId mean not yet resolved.
 */
namespace NorlaTix.Entities
{
    public class Filter
    {
        public int BookId { get; set; }
        public string BookSection { get; set; }
        public string FieldName { get; set; }
        public int DocumentId { get; set; }
        public string FileName { get; set; }
        public string LogTableName { get; set; }

        internal int NumericId { get; set; } = 0;
        internal string StringId { get; set; }
        public int ProjectId { get; set; }
        public string FolderOrTable { get; set; }
    }
}
