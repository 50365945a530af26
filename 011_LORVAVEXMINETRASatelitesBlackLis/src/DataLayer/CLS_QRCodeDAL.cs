/*
 * Reads and writes a voucher's QR code rows in a header table whose name comes from
 * CLS_MAESTRA.GetHeaderTableName for BookName, fetched again on every call. The constructor copies
 * the global system connection string into ConnectionString, and every method connects with that
 * property, so it must hold a usable value before any call. QRCodeExists counts matching rows,
 * Insert adds a row and returns its identity, Update replaces the QR bytes and stamps audit
 * columns, and DeleteQRCode runs a stored procedure that receives the table name. Rows are keyed
 * by book id, voucher id and direction.
 */
namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer
{
    using System.Data.SqlClient;
    using System.Text;
    using System;
    using LORVAVEX.EVRERA.DataAccess;

    using LORVAVEX.EVRERA;
    using System.Data;
    using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
    using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation;

    public class CLS_QRCodeDAL
    {
        string _ConnectionString;
        /// <summary>
        /// Every method passes this key to GetHeaderTableName, so changing it changes which table
        /// all four operations read and write.
        /// </summary>
        public const string BookName = "eFact_QRCode";
        public const string SPComprobanteQRCode = "usp_RPT_GetComprobanteQRCode";

        #region Constructors

        /// <summary>
        /// Constructor de la clase CLS_QRCodeDAL.
        /// </summary>
        public CLS_QRCodeDAL()
        {
            // When the global value is null or empty, the field stays null and later calls fail
            // until a caller assigns ConnectionString.
            if (!string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
            {
                this.ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
            }
            
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Propiedad para obtener y asignar cadena de conexión a base de datos.
        /// </summary>
        public string ConnectionString
        {
            get { return _ConnectionString; }
            set { _ConnectionString = value; }
        }

        #endregion

        /// <summary>
        /// Este método verifica si existe un QrCode para un Comprobante
        /// </summary>
        /// <param name="ComprobanteId"></param>
        /// <param name="ComprobanteBookId"></param>
        /// <param name="Direction"></param>
        /// <returns>True, existe un QRCode para el Comprobante
        /// False, no existe un QRCode para un Comprobante</returns>
        public bool QRCodeExists(int ComprobanteId, int ComprobanteBookId, CLS_Enums_Info.eCFDDirection Direction)
        {
            try
            {

                // The table name is resolved on each call and is not cached in a field.
                string HeaderTableName = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                // The ids and the direction's integer value are formatted straight into the SQL
                // text. COUNT(*) comes back as an int, so the unboxing cast works. The result is
                // true only for a count of exactly one, so zero rows gives false, and so would two
                // rows with the same keys.
                if ((int)SqlHelper.ExecuteScalar(string.Format(@"SELECT COUNT(*)
                                                                   FROM {0}
                                                                  WHERE ComprobanteId = {1}
                                                                    AND ComprobanteBookId = {2}
                                                                    AND Direction = {3}",
                                                                HeaderTableName, ComprobanteId, ComprobanteBookId, Convert.ToInt32(Direction)),
                                                                     ConnectionString) == 1)
                    return true;
                else
                    return false;
            }
            catch (Exception Ex)
            {
                // Any failure, including the table name lookup, is rethrown as a plain Exception
                // that keeps only the inner message.
                throw new Exception("Error al consultar si existe Qrcode para el Comprobante: " + Ex.Message);
            }
        }

        /// <summary>
        /// Este método inserta Qrcode para un Comprobante.
        /// </summary>
        /// <param name="QRCodeInfo"></param>
        /// <returns>Identity Generated</returns>
        public int Insert(CLS_QRCodeInfo QRCodeInfo)
        {
            int Result = 0;
            StringBuilder SQL = new StringBuilder();
            SqlConnection Connect = null;
            SqlCommand Command = null;
            try
            {
                // This check runs before any table lookup or connection is made, so a null
                // argument costs no database work.
                if (QRCodeInfo == null)
                    throw new Exception("Error al procesar el arreglo de la variable QRCodeInfo");

                string HeaderTableName = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                // Because the name is empty at this point, the message ends without a table name.
                if (string.IsNullOrEmpty(HeaderTableName))
                    throw new Exception("No existe en el sistema actual: " + HeaderTableName);

                // This fixed value fills the Iniciales column when there is no global user or the
                // user's initials are empty.
                string GBLIniciales = "IVB";
                if (GLOBAL.gUsuario != null)
                {
                    if (!string.IsNullOrEmpty(GLOBAL.gUsuario.Iniciales))
                        GBLIniciales = GLOBAL.gUsuario.Iniciales;
                }

                Connect = new SqlConnection(ConnectionString);
                Connect.Open();
                Command = new SqlCommand();
                Command.Connection = Connect;
                Command.CommandType = CommandType.Text;

                // The batch declares its variables, writes the book name as an SQL comment, runs
                // the insert and then reads the new identity in the same scope.
                SQL.AppendLine("-- Transact");
                SQL.AppendLine("DECLARE @IdDef INT;");
                SQL.AppendLine("DECLARE @L_Descripcion VARCHAR(8000);");
                SQL.AppendLine(string.Format(@"-- {0}", BookName));
                SQL.AppendLine(string.Empty);
                SQL.AppendLine(@"INSERT INTO " + HeaderTableName + @"
                                           (Iniciales
                                           ,ComprobanteBookId
                                           ,ComprobanteId
                                           ,Direction
                                           ,QRCode)");
                SQL.AppendLine(string.Empty);
                SQL.AppendLine(@"    VALUES(@Iniciales
                                           ,@ComprobanteBookId
                                           ,@ComprobanteId
                                           ,@Direction
                                           ,@QRCode)");
                SQL.AppendLine(string.Empty);
                // SCOPE_IDENTITY returns a decimal. Storing it in the INT variable makes the
                // selected scalar an int, which the (int) unboxing cast below requires.
                SQL.AppendLine("SET @IdDef = SCOPE_IDENTITY();");
                SQL.AppendLine("SELECT @IdDef As Id;");
                Command.CommandText = SQL.ToString();
                // Row values travel as parameters, and AddWithValue infers each SQL type from the
                // runtime type of its value.
                Command.Parameters.AddWithValue("@Iniciales", GBLIniciales);
                Command.Parameters.AddWithValue("@ComprobanteBookId", QRCodeInfo.ComprobanteBookId);
                Command.Parameters.AddWithValue("@ComprobanteId", QRCodeInfo.ComprobanteId);
                // Direction is stored as its integer value, the same form that QRCodeExists
                // compares against.
                Command.Parameters.AddWithValue("@Direction", Convert.ToInt32(QRCodeInfo.Direction));
                Command.Parameters.AddWithValue("@QRCode", QRCodeInfo.QRCode);

                try
                {
                    Result = (int)Command.ExecuteScalar();
                }
                catch (System.Exception ex)
                {
                    // The message carries the whole batch text. The outer catch then prefixes its
                    // own text, so the final message holds both.
                    throw new System.Exception(ex.Message + System.Environment.NewLine + "Query: " + SQL.ToString());
                }
            }
            catch (Exception Ex)
            {
                throw new Exception("Ocurrió un error al insertar el Qrcode. Detalle :" + Ex.Message);
            }
            finally
            {
                // Runs on success and on failure: the connection is closed, the command is
                // disposed, and then the connection is disposed.
                if (Connect != null)
                    Connect.Close();
                if (Command != null)
                    Command.Dispose();
                if (Connect != null)
                    Connect.Dispose();
            }
            // Every path that reaches this return has assigned the identity from ExecuteScalar,
            // and every other path throws.
            return Result;
        }

        /// <summary>
        /// Este método actualiza el Qrcode del comprobante.
        /// </summary>
        /// <param name="QRCodeInfo"></param>
        /// <returns>Número de filas afectadas</returns>
        public int Update(CLS_QRCodeInfo QRCodeInfo)
        {
            SqlConnection Connect = null;
            SqlCommand Command = null;
            int Result;
            try
            {
                string HeaderTableName = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                if (string.IsNullOrEmpty(HeaderTableName))
                    throw new Exception(String.Format(@"No existe {0} en el sistema actual.", HeaderTableName));

                Connect = new SqlConnection(ConnectionString);
                Connect.Open();
                Command = new SqlCommand();
                Command.Connection = Connect;
                Command.CommandType = CommandType.Text;
                // UltimaModificacion takes the server clock, while UltimoCambio embeds the
                // client's local time as a literal. That literal is formatted with invariant
                // culture down to milliseconds and followed by a fixed suffix.
                Command.CommandText = String.Format(@"UPDATE {0}
                                                         SET QRCode = @QRCode
                                                            ,UltimaModificacion = GETDATE()
                                                            ,UltimoCambio = '{1}'
                                                       WHERE ComprobanteBookId = @ComprobanteBookId
	                                                     AND ComprobanteId = @ComprobanteId
                                                         AND Direction = @Direction;",
                                            HeaderTableName, String.Format(System.Globalization.CultureInfo.InvariantCulture, @"{0:yyyy-MM-dd HH:mm:ss.fff}=TC System", DateTime.Now));

                // Each parameter is declared with an explicit type, a size and a source column
                // name, and its value is assigned further down. The source column name only
                // matters when the command is used by a data adapter.
                Command.Parameters.Add(new SqlParameter("@ComprobanteBookId", SqlDbType.Float, 50, "ComprobanteBookId"));
                Command.Parameters.Add(new SqlParameter("@ComprobanteId", SqlDbType.Float, 50, "ComprobanteId"));
                Command.Parameters.Add(new SqlParameter("@Direction", SqlDbType.Float, 50, "Direction"));
                // A size of Int32.MaxValue lets the parameter carry QR images of any length.
                Command.Parameters.Add(new SqlParameter("@QRCode", SqlDbType.VarBinary, Int32.MaxValue, "QRCode"));

                Command.Parameters["@ComprobanteBookId"].Value = QRCodeInfo.ComprobanteBookId;
                Command.Parameters["@ComprobanteId"].Value = QRCodeInfo.ComprobanteId;
                Command.Parameters["@Direction"].Value = QRCodeInfo.Direction;
                Command.Parameters["@QRCode"].Value = QRCodeInfo.QRCode;

                // ExecuteNonQuery returns the number of rows changed, which is 0 when no row
                // matches all three keys.
                Result = Command.ExecuteNonQuery();

                return Result;
            }
            catch (Exception ex)
            {
                // As in the other methods, only the inner message survives the rethrow.
                throw new Exception("Ocurrio un error al actualizar el QrCode del comprobante. Detalle" + ex.Message);
            }
            finally
            {
                if (Connect != null)
                    Connect.Close();
                if (Command != null)
                    Command.Dispose();
                if (Connect != null)
                    Connect.Dispose();
            }
        }

        /// <summary>
        /// Este método elimina Qrcode del comprobante.
        /// </summary>
        /// <param name="BookId"></param>
        /// <param name="Id"></param>
        /// <returns>1 Success , 0 Failed</returns>
        public int DeleteQRCode(int BookId, int Id)
        {
            try
            {
                string HeaderTableName = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
                StringBuilder SQL = new StringBuilder();

                // The table name goes into the EXEC text as a quoted string argument, and the two
                // ids are formatted in as numbers.
                SQL.AppendLine(string.Format(@"EXEC usp_IMP_DeleteComprobanteQrCode @TableName = '{0}',
                                               @ComprobanteId = {1}, @ComprobanteBookId = {2}", HeaderTableName, Id, BookId));
                SQL.AppendLine(string.Empty);

                SqlHelper.ExecuteNonQuery(SQL.ToString(),
                                          this.ConnectionString);
                // A result of 1 means only that no exception occurred, whatever number of rows the
                // procedure removed.
                return 1;
            }
            catch (Exception)
            {
                // Any exception, including a failed table lookup or connection, is swallowed here.
                // The caller receives 0 and no error detail.
                return 0;
            }
        }
    } //Fin de la Clase.
} //Fin del Namespace.
