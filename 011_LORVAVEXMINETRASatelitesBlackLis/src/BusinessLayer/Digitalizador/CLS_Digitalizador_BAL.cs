using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Digitalizador;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Digitalizador;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Digitalizador
{
    /// <summary>
    /// The scanned documents of the article 69 lists, through CLS_Digitalizador_DAL.
    /// </summary>
    public class CLS_Digitalizador_BAL
    {
        private readonly CLS_Digitalizador_DAL DAL = new CLS_Digitalizador_DAL();

        public CLS_Digitalizador_Info GetEntityObject(int Id)
        {
            return DAL.GetEntityObject(Id);
        }

        /// <summary>Inserts a new document or updates an existing one, then stores its file.</summary>
        public int Save(CLS_Digitalizador_Info Info)
        {
            if (Info.Id > 0)
                DAL.Update(Info);
            else
                Info.Id = DAL.Insert(Info);
            DAL.AttachFile(Info);
            return Info.Id;
        }

        public int Delete(int Id)
        {
            return DAL.Delete(Id);
        }

        public DataTable GetDocumentosDigitalizados(string RFC, int BookId, int DocId, CLS_Enums_Info.ArticleType TipoArticulo)
        {
            return DAL.GetDocumentosDigitalizados(RFC, BookId, DocId, TipoArticulo);
        }

        public byte[] GetDocumentFileFromDb(int FileDataId)
        {
            return DAL.GetDocumentFileFromDb(FileDataId);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookStructureBuilder.Build(AssemblyName, CLS_Digitalizador_DAL.BookName, "Documentos digitalizados del artículo 69", "1.0.0.0",
                CLS_BookStructureBuilder.Texts("Llave", "BookId", "DocId", "RFC", "Tipo_Articulo", "Descripcion", "FileDataId", "FileName", "FileFullName", "FileType", "FileSizeDoc", "Observaciones"));
        }
    }
}
