using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.Digitalizador
{
    /// <summary>
    /// The scanned documents of the article 69 lists (the columns of CLS_Digitalizador_Info.FielNames), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_Digitalizador_BAL
    {
        public const string BookName = "Digitalizador";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Documentos digitalizados del artículo 69", "BookId:NUMERO", "DocId:NUMERO", "RFC", "TipoArticulo:SINO", "Descripcion", "FileDataId:NUMERO", "FileName", "FileFullName", "FileType", "FileSizeDoc", "Observaciones");
        }
    }
}
