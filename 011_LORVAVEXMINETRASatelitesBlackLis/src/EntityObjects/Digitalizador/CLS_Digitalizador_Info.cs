namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Digitalizador
{
    /// <summary>
    /// A scanned supporting document filed against a taxpayer's RFC and the client or supplier
    /// document it belongs to.
    /// </summary>
    public class CLS_Digitalizador_Info
    {
        public int Id { get; set; }
        public string Llave { get; set; }
        public int BookId { get; set; }
        public int DocId { get; set; }
        public string RFC { get; set; }
        public bool TipoArticulo { get; set; }
        public string Descripcion { get; set; }
        public int FileDataId { get; set; }
        public string FileName { get; set; }
        public string FileFullName { get; set; }
        public string FileType { get; set; }
        public string FileSizeDoc { get; set; }
        public string Observaciones { get; set; }
    }
}
