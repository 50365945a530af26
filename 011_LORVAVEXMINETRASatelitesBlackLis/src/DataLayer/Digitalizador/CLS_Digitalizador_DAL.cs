/*
 * Reads, inserts, updates and deletes digitized-document records, and attaches a file to a record.
 * Every method except GetDocumentFileFromDb first resolves the record table's real name through
 * CLS_MAESTRA under the key "BookNameOfDigitalization". When that name comes back empty, the
 * method skips the database work and returns null, 0, an empty table or int.MinValue, depending on
 * the method. GetEntityObject(DataRow) is the single mapping from a result row to
 * CLS_Digitalizador_Info, and the id lookup uses it. Callers can replace ConnectionString before
 * any call; caught exceptions are rethrown as new plain Exception objects built from the original
 * text.
 */
using System;
using System.IO;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Digitalizador;
using LORVAVEX.EVRERA.DataAccess;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using static LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.CLS_Enums_Info;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Digitalizador
{
    /// <summary>
    /// Manejador de Documentos Digitalizados
    /// </summary>
    public class CLS_Digitalizador_DAL{
        #region [ Declaraciones ]
        /// <summary>
        /// Nombre de la Biblioteca
        /// </summary>
        public const string BookName = "Digitalizador_Articulo69";
        /// <summary>
        /// Backing store for ConnectionString; it holds a connection string, not a database name.
        /// </summary>
        private string _dataBase;
        /// <summary>
        /// Insert, Update, Delete and GetDocumentosDigitalizados reassign this on each call, so it
        /// only reflects the most recent table-name lookup; GetEntityObject(int) uses its own local
        /// instead.
        /// </summary>
        private string strTable = string.Empty;
        #endregion
        #region [ Constructores ]
        /// <summary>
        /// Constructor por omisión de la clase
        /// </summary>
        public CLS_Digitalizador_DAL()
        {
            // The global value is copied only when it is non-empty; otherwise ConnectionString
            // stays null until a caller sets it.
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
        }
        #endregion
        #region [ Propiedades ]
        /// <summary>
        /// Cadena de Conexión
        /// </summary>
        public string ConnectionString
        {
            get { return _dataBase; }
            set { _dataBase = value; }
        }
        #endregion
        #region [ Métodos ]
        /// <summary>
        /// Obtiene los Datos de un Renglón en un Objeto
        /// </summary>
        /// <param name="row">Renglón donde se Encuentra la Información</param>
        /// <returns>Objeto con la Información</returns>
        public CLS_Digitalizador_Info GetEntityObject(DataRow row)
        {
            // Each column except Llave is checked for DBNull, so a null column leaves that
            // property at its default. The row must contain every named column, or the indexer
            // throws and the catch rewraps the error.
            var ret = default(CLS_Digitalizador_Info);
            try
            {
                CLS_Digitalizador_Info DigitalizadorInfo = new CLS_Digitalizador_Info();
                if (row["Id"] != System.DBNull.Value)
                    DigitalizadorInfo.Id = Convert.ToInt32(row["Id"]);
                if (row["Descripcion"] != System.DBNull.Value)
                    DigitalizadorInfo.Descripcion = row["Descripcion"].ToString();
                if (row["FileFullName"] != System.DBNull.Value)
                    DigitalizadorInfo.FileFullName = row["FileFullName"].ToString();
                if (row["FileDataId"] != System.DBNull.Value)
                    DigitalizadorInfo.FileDataId = Convert.ToInt32(row["FileDataId"]);
                if (row["FileSizeDoc"] != System.DBNull.Value)
                    DigitalizadorInfo.FileSizeDoc = row["FileSizeDoc"].ToString();
                if (row["RFC"] != System.DBNull.Value)
                    DigitalizadorInfo.RFC = row["RFC"].ToString();
                if (row["Tipo_Articulo"] != System.DBNull.Value)
                    DigitalizadorInfo.TipoArticulo = Convert.ToBoolean(row["Tipo_Articulo"].ToString());
                if (row["Observaciones"] != System.DBNull.Value)
                    DigitalizadorInfo.Observaciones = row["Observaciones"].ToString();
                if (row["DocId"] != DBNull.Value)
                    DigitalizadorInfo.DocId = Convert.ToInt32(row["DocId"]);
                if (row["BookId"] != DBNull.Value)
                    DigitalizadorInfo.BookId = Convert.ToInt32(row["BookId"]);
                if (row["FileName"] != DBNull.Value)
                    DigitalizadorInfo.FileName = row["FileName"].ToString();
                if (row["FileType"] != DBNull.Value)
                    DigitalizadorInfo.FileType = row["FileType"].ToString();
                // Llave has no DBNull check; DBNull.ToString() returns an empty string, so a null
                // key becomes "".
                DigitalizadorInfo.Llave = row["Llave"].ToString().Trim();
                ret = DigitalizadorInfo;
            }
            catch (Exception objExcep)
            {
                // Only the message is kept; the original exception type and stack are not passed
                // on.
                throw new Exception(objExcep.Message);
            }
            return ret;
        }
        /// <summary>
        /// Obtiene los Datos de un Registro en un Objeto
        /// </summary>
        /// <param name="id">Id del Registro a Cargar</param>
        /// <returns>Objeto con los Datos o Nulo</returns>
        public CLS_Digitalizador_Info GetEntityObject(int id)
        {
            var ret = default(CLS_Digitalizador_Info);
            try
            {
                var objBll = new CLS_Digitalizador_Info();
                var objHeader = new CLS_MAESTRA { ConnectionString = ConnectionString };
                // This local shadows the strTable field, so this lookup leaves the field
                // unchanged.
                var strTable = objHeader.GetHeaderTableName("BookNameOfDigitalization");
                if (!string.IsNullOrEmpty(strTable))
                {
                    // id is an int, so only digits reach the SQL text. Only the first matching row
                    // is mapped.
                    var ds = SqlHelper.ExecuteDatatable(string.Format("SELECT A.* FROM {0} A WHERE A.Id = {1}", strTable, id), ConnectionString);
                    // The result is null when the table name is empty, when no table comes back,
                    // or when no row matches.
                    if (ds != null)
                        if (ds.Rows.Count > 0)
                            ret = GetEntityObject(ds.Rows[0]);
                        else
                            ret = null;
                }
            }
            catch (Exception objExcep)
            {
                throw new Exception(objExcep.Message);
            }
            return ret;
        }
        /// <summary>
        /// Inserta un Objeto
        /// </summary>
        /// <param name="DigitalizadorInfo">DigitalizadorInfo a usar de base</param>
        /// <returns>Id Insertado</returns>
        public int Insert(CLS_Digitalizador_Info DigitalizadorInfo)
        {
            // Returns 0 when the argument is null or the table name does not resolve; otherwise
            // returns whatever Functions.InsertinBook returns.
            var ret = 0;
            try
            {
                if (DigitalizadorInfo != null)
                {
                    // Id is not in the list because the insert produces it. Numeric values are
                    // tagged Valores and text values CADENA.
                    var columns = new List<CLS_FieldValues>();
                    columns.Add(new CLS_FieldValues("Descripcion", DigitalizadorInfo.Descripcion, FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileFullName", DigitalizadorInfo.FileFullName, FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileSizeDoc", DigitalizadorInfo.FileSizeDoc, FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileDataId", DigitalizadorInfo.FileDataId.ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("RFC", DigitalizadorInfo.RFC, FieldType.CADENA));
                    // Stores the flag as 0 or 1: true gives "1" and false gives "0".
                    columns.Add(new CLS_FieldValues("Tipo_Articulo", Convert.ToInt32(DigitalizadorInfo.TipoArticulo).ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("Observaciones", DigitalizadorInfo.Observaciones, FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("DocId", DigitalizadorInfo.DocId.ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("BookId", DigitalizadorInfo.BookId.ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("FileName", DigitalizadorInfo.FileName, FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileType", DigitalizadorInfo.FileType, FieldType.CADENA));
                    var objHeader = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    // The resolved name only gates the insert; InsertinBook receives the lookup
                    // key, not the table name.
                    strTable = objHeader.GetHeaderTableName("BookNameOfDigitalization");
                    if (!string.IsNullOrEmpty(strTable))
                        ret = Functions.InsertinBook("BookNameOfDigitalization", columns, null, ConnectionString);
                }
            }
            catch (Exception objExcep)
            {
                throw new Exception(objExcep.Message);
            }
            return ret;
        }
        public int Insert(DataRow nRow)
        {
            var ret = 0;
            try
            {
                // Same columns as the object overload, read from a DataRow. A DBNull in a text or
                // numeric column becomes "" through ToString().
                if (nRow != null)
                {
                    var columns = new List<CLS_FieldValues>();
                    columns.Add(new CLS_FieldValues("Descripcion", nRow["Descripcion"].ToString(), FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileFullName", nRow["FileFullName"].ToString(), FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileSizeDoc", nRow["FileSizeDoc"].ToString(), FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileDataId", nRow["FileDataId"].ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("RFC", nRow["RFC"].ToString(), FieldType.CADENA));
                    // Convert.ToBoolean(object) turns an int 1 into true and the string "True"
                    // into true. It throws on DBNull or on a string like "1", and the catch
                    // rewraps that error.
                    columns.Add(new CLS_FieldValues("Tipo_Articulo", Convert.ToInt32(Convert.ToBoolean(nRow["Tipo_Articulo"])).ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("Observaciones", nRow["Observaciones"].ToString(), FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("DocId", nRow["DocId"].ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("BookId", nRow["BookId"].ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("FileName", nRow["FileName"].ToString(), FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileType", nRow["FileType"].ToString(), FieldType.CADENA));
                    var objHeader = new CLS_MAESTRA();
                    objHeader.ConnectionString = ConnectionString;
                    strTable = objHeader.GetHeaderTableName("BookNameOfDigitalization");
                    if (!string.IsNullOrEmpty(strTable))
                        ret = Functions.InsertinBook("BookNameOfDigitalization", columns, null, ConnectionString);
                }
            }
            catch (Exception objExcep)
            {
                throw new Exception(objExcep.Message);
            }
            return ret;
        }
        /// <summary>
        /// Actualiza un Objeto
        /// </summary>
        /// <param name="DigitalizadorInfo">DigitalizadorInfo a usar de base</param>
        /// <returns>Número de Filas Actualizadas</returns>
        public int Update( CLS_Digitalizador_Info DigitalizadorInfo)
        {
            // int.MinValue marks a null argument or an unresolved table, which keeps those cases
            // apart from an update that touched 0 rows.
            var ret = 0;
            try
            {
                if (DigitalizadorInfo != null)
                {
                    var columns = new List<CLS_FieldValues>();
                    columns.Add(new CLS_FieldValues("Descripcion", DigitalizadorInfo.Descripcion, FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileFullName", DigitalizadorInfo.FileFullName, FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileSizeDoc", DigitalizadorInfo.FileSizeDoc.ToString(), FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileDataId", DigitalizadorInfo.FileDataId.ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("RFC", DigitalizadorInfo.RFC, FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("Tipo_Articulo", Convert.ToInt32(DigitalizadorInfo.TipoArticulo).ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("Observaciones", DigitalizadorInfo.Observaciones, FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("DocId", DigitalizadorInfo.DocId.ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("BookId", DigitalizadorInfo.BookId.ToString(), FieldType.Valores));
                    columns.Add(new CLS_FieldValues("FileName", DigitalizadorInfo.FileName, FieldType.CADENA));
                    columns.Add(new CLS_FieldValues("FileType", DigitalizadorInfo.FileType, FieldType.CADENA));
                    var objHeader = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    strTable = objHeader.GetHeaderTableName("BookNameOfDigitalization");
                    if (!string.IsNullOrEmpty(strTable))
                        ret = Functions.UpdateinBook("BookNameOfDigitalization", columns, null, DigitalizadorInfo.Id, ConnectionString);
                    else
                        ret = int.MinValue;
                }
                else
                    ret = int.MinValue;
            }
            catch (Exception objExcep)
            {
                throw new Exception(objExcep.Message);
            }
            return ret;
        }
        /// <summary>
        /// Regresa el Numero de Filas borradas
        /// </summary>
        /// <param name="id"> que se eliminará </param>
        /// <returns> numero de filas </returns>
        public int Delete(int id)
        {
            // Returns the number of deleted rows, or int.MinValue when the table name does not
            // resolve.
            var ret = 0;
            try
            {
                var objHeader = new CLS_MAESTRA { ConnectionString = ConnectionString };
                strTable = objHeader.GetHeaderTableName("BookNameOfDigitalization");
                if (!string.IsNullOrEmpty(strTable))
                    ret = Convert.ToInt32( SqlHelper.ExecuteScalar(string.Format("DELETE {0} WHERE Id = {1}; SELECT @@ROWCOUNT", strTable, id), ConnectionString));
                else
                    ret = int.MinValue;
            }
            catch (Exception objExcep)
            {
                throw new Exception(objExcep.Message);
            }
            return ret;
        }
        public DataTable GetDocumentosDigitalizados(string RFC, int BookId, int DocId, ArticleType TipoArticulo)
        {
            // Starts as an empty table, so an unresolved table name returns no rows instead of
            // null.
            var ret = new DataTable();
            try
            {
                var objHeader = new CLS_MAESTRA { ConnectionString = ConnectionString };
                strTable = objHeader.GetHeaderTableName("BookNameOfDigitalization");
                if (!string.IsNullOrEmpty(strTable))
                    ret = SqlHelper.ExecuteDatatable(string.Format("SELECT Id, BookId, DocId, RFC, Tipo_Articulo, Descripcion, FileData, FileName, FileFullName,FileType, FileSizeDoc, Observaciones "
                        + " FROM {0} WHERE RFC = '{1}' AND BookId = {2} AND DocId = {3} AND Tipo_Articulo = {4}", new object[] { strTable, (RFC ?? string.Empty).Replace("'", "''"), BookId, DocId, Convert.ToInt32(TipoArticulo) }), ConnectionString);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
            return ret;
        }
        public int AttachFile(CLS_Digitalizador_Info DigitalDocumentsInfo)
        {
            #region Manejo de Errores
            try
            {
                // This local shadows the BookName constant. Attachments are looked up and stored
                // under this program name together with the record Id.
                var BookName = "DocumentosAdjuntosDigitalizacion";
                var DocId = DigitalDocumentsInfo.Id;
                var FilePath = DigitalDocumentsInfo.FileFullName;
                if (DocId > 0)
                {
                    // A null FileFullName makes Trim() throw NullReferenceException, and the catch
                    // below reports it as an attach error.
                    if (!string.IsNullOrEmpty(FilePath.Trim()))
                    {
                        var objFile = new FileInfo(FilePath.Trim());
                        // The method returns 0 without touching storage when Id is not positive,
                        // when the path is blank, or when the file does not exist.
                        if (objFile.Exists)
                        {
                            int idInserted = 0;
                            var lstFileAttachInfo = new List<CLS_FileAttachInfo>();
                            var DocInfo = new CLS_FileAttachInfo();
                            var objBLL = new CLS_FileAttach();
                            DocInfo.IdSec = DocId;
                            DocInfo.ProgramSec = BookName;
                            // Finds any attachment already linked to this record, so the code
                            // below can replace it instead of adding a second one.
                            lstFileAttachInfo = objBLL.SimpleHelpFindBy(DocInfo);
                            // The file's existence is already checked above, so OpenOrCreate here
                            // just opens it for reading.
                            using (FileStream objfilestream = new System.IO.FileStream(objFile.FullName, FileMode.OpenOrCreate, FileAccess.Read))
                            {
                            // The buffer is sized to the whole file and filled with one Read call.
                            byte[] bytes = new byte[objfilestream.Length];
                            int intBytes = Convert.ToInt32(objfilestream.Length);
                            objfilestream.Read(bytes, 0, intBytes);
                            // The limit is 5 × 1024 × 1024 = 5242880 bytes and is checked after
                            // the read. A 6 MB file is read fully, then rejected with this
                            // exception.
                            if (objfilestream.Length > 5242880)
                                throw new Exception("Dispositivo no admitido, la dimension no puede ser mayor a 5 MB");
                            DocInfo.FileName = objFile.Name;
                            DocInfo.FileData = bytes;
                            // Extension includes the dot, so report.pdf stores ".pdf" as
                            // ContentType.
                            DocInfo.ContentType = objFile.Extension;
                            DocInfo.AttachDate = System.DateTime.Today;
                            objfilestream.Close();
                            }
                            // Only the first existing match is deleted before the new row is
                            // inserted; any further matches stay.
                            if (lstFileAttachInfo != null && lstFileAttachInfo.Count > 0 && lstFileAttachInfo[0].Id > 0)
                            {
                                idInserted = lstFileAttachInfo[0].Id;
                                objBLL.Delete(idInserted);
                                idInserted = objBLL.Insert(DocInfo);
                            }
                            else
                                idInserted = objBLL.Insert(DocInfo);
                            // A negative id from Insert is reported as 0, the same value as the
                            // no-file cases.
                            return (idInserted >= 0 ? (int)idInserted : 0);
                        }
                    }
                }
                return 0;
            }
            catch (System.Exception ex)
            {
                // The message is prefixed, written to the console and rethrown, so callers see the
                // text but not the original exception.
                var msg = string.Format("Error al ligar o actualizar el documento: {0}.", ex.Message);
                System.Console.WriteLine(msg);
                throw new System.Exception(msg);
            }
            #endregion
        }
        public byte[] GetDocumentFileFromDb(int Folio)
        {
            #region Manejo de Errores
            try
            {
                // Reads from the fixed table corStaDigitalizador, not from the name resolved
                // through CLS_MAESTRA. WITH(NOLOCK) reads without shared locks and can return
                // uncommitted data.
                var ds = SqlHelper.ExecuteDatatable(string.Format("SELECT FileData FROM corStaDigitalizador WITH(NOLOCK) WHERE Id = {0}", Folio), ConnectionString);
                if (ds.Rows.Count > 0)
                {
                    // A null FileData prints as "" and returns null; a byte array prints its type
                    // name, so it passes this test.
                    if (!string.IsNullOrEmpty(ds.Rows[0]["FileData"].ToString()))
                    {
                        // The cast assumes FileData holds a byte array; any other stored type
                        // throws InvalidCastException, which the catch rewraps.
                        var bytes = (byte[])ds.Rows[0]["FileData"];
                        if (bytes != null)
                            try { return bytes; }
                            catch (System.Exception) { }
                    }
                }
                return null;
            }
            catch (System.Exception ex)
            {
                // Unlike the other methods, the new message is ex.ToString(), which includes the
                // exception type and stack trace.
                throw new System.Exception(ex.ToString());
            }
            #endregion
        }
        #endregion
    }
}
