/*
 * Describes one stored file: description, full and short names, size, type, RFC, a boolean article
 * flag, observations, and the file data, document and book ids. FielNames keys equal the property
 * names except Id, which maps to "NUM_DOC".
 */
using LORVAVEX.MINETRA.Tools;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69.Digitalizador
{
    public class CLS_Digitalizador_Info
    {
        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string Descripcion = "Descripcion";
            public const string FileFullName = "FileFullName";
            public const string FileSizeDoc = "FileSizeDoc";
            public const string FileDataId = "FileDataId";
            public const string RFC = "RFC";
            public const string TipoArticulo = "TipoArticulo";
            public const string Observaciones = "Observaciones";
            public const string DocId = "DocId";
            public const string BookId = "BookId";
            public const string FileName = "FileName";
            public const string FileType = "FileType";
        }
        public int Id { get; set; }
        public string Descripcion { get; set; }
        public string FileFullName { get; set; }
        /// <summary>
        /// The size is a string, so comparing or adding sizes requires parsing it first.
        /// </summary>
        public string FileSizeDoc { get; set; }
        public int FileDataId { get; set; }
        public string RFC { get; set; }
        /// <summary>
        /// TipoArticulo is a bool, so it can hold only two states.
        /// </summary>
        public bool TipoArticulo { get; set; }
        public string Observaciones { get; set; }
        public int DocId { get; set; }
        public int BookId { get; set; }
        public string FileName { get; set; }
        public string FileType { get; set; }
    }
}
