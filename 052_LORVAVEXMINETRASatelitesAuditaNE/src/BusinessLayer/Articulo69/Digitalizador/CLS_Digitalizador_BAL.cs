using System;
using System.Collections;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69.Digitalizador;
using F = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69.Digitalizador.CLS_Digitalizador_Info.FielNames;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.Digitalizador
{
    /// <summary>
    /// The scanned documents of the article 69 lists (the columns of CLS_Digitalizador_Info.FielNames), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure,
    /// and from the digitizer window (xAND100010), which lists the documents of an RFC's record, opens one (its file kept in CoreFoundation's FileData by FileDataId) and deletes one.
    /// </summary>
    public class CLS_Digitalizador_BAL
    {
        public const string BookName = "Digitalizador";

        public string ConnectionString { get; set; } = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString;

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Documentos digitalizados del artículo 69", "BookId:NUMERO", "DocId:NUMERO", "RFC", "TipoArticulo:SINO", "Descripcion", "FileDataId:NUMERO", "FileName", "FileFullName", "FileType", "FileSizeDoc", "Observaciones");
        }

        private string TableName()
        {
            return new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
        }

        private DataTable Query(string Sql, Hashtable Parameters)
        {
            string table = TableName();
            return string.IsNullOrEmpty(table) ? new DataTable() : PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format(Sql, table), Parameters, ConnectionString, 30);
        }

        /// <summary>The documents of one record of a book for an RFC and list (0 article 69, 1 article 69-B).</summary>
        public DataTable GetDocumentosDigitalizados(string RFC, int BookId, int DocId, int TipoArticulo)
        {
            return Query("SELECT * FROM {0} WHERE NUM_DOC > 0 AND RFC = @RFC AND BookId = @BookId AND DocId = @DocId AND TipoArticulo = @TipoArticulo",
                new Hashtable { { "@RFC", RFC ?? string.Empty }, { "@BookId", BookId }, { "@DocId", DocId }, { "@TipoArticulo", TipoArticulo } });
        }

        /// <summary>The document, or null.</summary>
        public CLS_Digitalizador_Info GetEntityObject(int Id)
        {
            DataTable dt = Query("SELECT * FROM {0} WHERE NUM_DOC = @Id", new Hashtable { { "@Id", Id } });
            if (dt.Rows.Count == 0)
                return null;
            DataRow row = dt.Rows[0];
            Func<string, string> text = name => row[name] == DBNull.Value ? null : row[name].ToString();
            Func<string, int> number = name => row[name] == DBNull.Value ? 0 : Convert.ToInt32(row[name]);
            return new CLS_Digitalizador_Info
            {
                Id = number(F.Id), BookId = number(F.BookId), DocId = number(F.DocId), FileDataId = number(F.FileDataId),
                RFC = text(F.RFC), Descripcion = text(F.Descripcion), FileName = text(F.FileName), FileFullName = text(F.FileFullName),
                FileType = text(F.FileType), FileSizeDoc = text(F.FileSizeDoc), Observaciones = text(F.Observaciones),
                TipoArticulo = row[F.TipoArticulo] != DBNull.Value && Convert.ToBoolean(row[F.TipoArticulo])
            };
        }

        /// <summary>The file of the document (CoreFoundation's FileData row), or null.</summary>
        public byte[] GetDocumentFileFromDb(int FileDataId)
        {
            return new CoreFoundation.eBOOK.DataLayer.CLS_FileAttach() { ConnectionString = ConnectionString }.GetFileData(FileDataId);
        }

        /// <summary>Deletes the document as the books do (its NUM_DOC negated); the rows changed.</summary>
        public int Delete(int Id)
        {
            string table = TableName();
            if (string.IsNullOrEmpty(table))
                return 0;
            System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = @Id", table));
            cmd.Parameters.AddWithValue("@Id", Id);
            return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(cmd, ConnectionString);
        }
    }
}
