/*
 * Reads, writes and soft-deletes records of the HistorialVerificacionArticulo69 book, which holds
 * verification counts and totals for suppliers, clients and invoices. Every operation first asks
 * CLS_MAESTRA for the physical table mapped to BookName, and returns a fallback value without
 * touching the data when no table comes back. Rows are turned into
 * CLS_HistorialVerificacionArticulo69Info objects by GetEntityObject(DataRow), which both the
 * lookup by id and GetLastHistorial call. Writes go through the eBOOK Functions helpers as lists
 * of field values. Deletion negates NUM_DOC, and every read here filters on num_doc > 0, so
 * deleted rows stop showing up.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;

using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Common;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLogic.Articulo69;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69
{
    /// <summary>
    /// Description: Manages DAO for eBooks Core
    /// Related Table: HistorialVerificacionArticulo69
    /// Creation Date: 16/03/2017
    /// Last Updated: 16/03/2017
    /// </summary>
    public class CLS_HistorialVerificacionArticulo69DAL
    {
        /// <summary>
        /// Key passed to CLS_MAESTRA.GetHeaderTableName to find the real table name, and passed as
        /// the book name to InsertinBook and UpdateinBook.
        /// </summary>
        public const string BookName = "HistorialVerificacionArticulo69";
        /// <summary>
        /// Indicator of the connection to the data base.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Holds the table name from the most recent lookup done by Insert, Update, Delete,
        /// GetHistorialSucursales or GetLastHistorial; each of them overwrites it before use, while
        /// GetEntityObject(int) uses a local instead.
        /// </summary>
        private string HeaderTableName = string.Empty;
        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="CLS_HistorialVerificacionArticulo69DAL"/>
        /// </summary>
        public CLS_HistorialVerificacionArticulo69DAL()
        {
            // When the global connection string is null or empty, ConnectionString stays null and
            // callers must set it before calling any data method.
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }
        #endregion

        #region SpecificFunctions
        /// <summary>
        /// Método para obtener el objeto
        /// </summary>
        /// <param name="row"></param>
        /// <returns></returns>
        public CLS_HistorialVerificacionArticulo69Info GetEntityObject(DataRow row)
        {
            // Each column is read by name, so the row must contain every column listed here;
            // DataRow throws for a missing column even when the value would be DBNull.
            try
            {
                CLS_HistorialVerificacionArticulo69Info Historial69Info = new CLS_HistorialVerificacionArticulo69Info();
                // A DBNull column is skipped, leaving that property at whatever the new Info
                // object starts with.
                if (row["NUM_DOC"] != DBNull.Value)
                    Historial69Info.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["FechaVerificacion"] != DBNull.Value)
                {
                    // Separates a non-null but empty date value, which becomes DateTime.MinValue,
                    // from DBNull, which leaves the property untouched.
                    if (!string.IsNullOrEmpty(row["FechaVerificacion"].ToString()))
                        Historial69Info.FechaVerificacion = Convert.ToDateTime(row["FechaVerificacion"]);
                    else
                        Historial69Info.FechaVerificacion = DateTime.MinValue;
                }
                if (row["TotalVericacion"] != DBNull.Value)
                    Historial69Info.TotalVericacion = Convert.ToInt32(row["TotalVericacion"]);
                if (row["CantidadEncontrados"] != DBNull.Value)
                    Historial69Info.CantidadEncontrados = Convert.ToInt32(row["CantidadEncontrados"]);
                if (row["CantidadRFCProveedores"] != DBNull.Value)
                    Historial69Info.CantidadRFCProveedores = Convert.ToInt32(row["CantidadRFCProveedores"]);
                if (row["TotalComprobantesProveedores"] != DBNull.Value)
                    Historial69Info.TotalComprobantesProveedores = Convert.ToInt32(row["TotalComprobantesProveedores"]);
                // Money columns are read as double, while counts are read as Int32.
                if (row["MontoTotalProveedores"] != DBNull.Value)
                    Historial69Info.MontoTotalProveedores = Convert.ToDouble(row["MontoTotalProveedores"]);
                if (row["CantidadRFCClientes"] != DBNull.Value)
                    Historial69Info.CantidadRFCClientes = Convert.ToInt32(row["CantidadRFCClientes"]);
                if (row["TotalComprobantesClientes"] != DBNull.Value)
                    Historial69Info.TotalComprobantesClientes = Convert.ToInt32(row["TotalComprobantesClientes"]);
                if (row["MontoTotalClientes"] != DBNull.Value)
                    Historial69Info.MontoTotalClientes = Convert.ToDouble(row["MontoTotalClientes"]);
                if (row["TotalComprobantes"] != DBNull.Value)
                    Historial69Info.TotalComprobantes = Convert.ToInt32(row["TotalComprobantes"]);
                if (row["MontoTotalFacturas"] != DBNull.Value)
                    Historial69Info.MontoTotalFacturas = Convert.ToDouble(row["MontoTotalFacturas"]);
                if (row["Articulo"] != DBNull.Value)
                    Historial69Info.Articulo = row["Articulo"].ToString();
                if (row["Message"] != DBNull.Value)
                    Historial69Info.Message = row["Message"].ToString();
                if (row["Accion"] != DBNull.Value)
                    Historial69Info.Accion = row["Accion"].ToString();
                return Historial69Info;
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a plain Exception that keeps only the original
                // message.
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Method to obtain the object
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public CLS_HistorialVerificacionArticulo69Info GetEntityObject(int id)
        {
            try
            {
                // The book's table name is resolved on every call, with this instance's
                // connection.
                CLS_MAESTRA Maestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string BookTableName = Maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(BookTableName))
                {
                    // The num_doc > 0 filter hides soft-deleted rows, so an id of zero or below,
                    // or an id whose row was negated by Delete, yields no row. For example, after
                    // Delete(15) the row holds -15 and this returns null for 15.
                    DataTable dtLibro = SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", BookTableName, id), ConnectionString);
                    if (dtLibro != null && dtLibro.Rows.Count > 0)
                    {
                        // Only the first row is mapped; NUM_DOC is expected to identify a single
                        // record.
                        return (GetEntityObject(dtLibro.Rows[0]));
                    }
                    else { return null; }
                }
                else { return null; }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Método insert en la base de datos
        /// </summary>
        public int Insert(CLS_HistorialVerificacionArticulo69Info Historial69Info)
        {
            try
            {
                // A null argument skips all work and falls through to return 0.
                if (Historial69Info != null)
                {
                    List<CLS_FieldValues> values = new List<CLS_FieldValues>();

                    // Values are sent as text; DateTime.ToString() and double.ToString() follow
                    // the current thread culture, so the text written depends on it.
                    values.Add(new CLS_FieldValues("FechaVerificacion", Historial69Info.FechaVerificacion.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._DATE));
                    values.Add(new CLS_FieldValues("TotalVericacion", Historial69Info.TotalVericacion.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("CantidadEncontrados", Historial69Info.CantidadEncontrados.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("CantidadRFCProveedores", Historial69Info.CantidadRFCProveedores.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("TotalComprobantesProveedores", Historial69Info.TotalComprobantesProveedores.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("MontoTotalProveedores", Historial69Info.MontoTotalProveedores.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("CantidadRFCClientes", Historial69Info.CantidadRFCClientes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("TotalComprobantesClientes", Historial69Info.TotalComprobantesClientes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("MontoTotalClientes", Historial69Info.MontoTotalClientes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("TotalComprobantes", Historial69Info.TotalComprobantes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("MontoTotalFacturas", Historial69Info.MontoTotalFacturas.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    // Articulo, Message and Accion must be non-null, since calling ToString() on a
                    // null reference throws and the exception is rewrapped by the catch.
                    values.Add(new CLS_FieldValues("Articulo", Historial69Info.Articulo.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._STRING));
                    values.Add(new CLS_FieldValues("Message", Historial69Info.Message.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._STRING));
                    values.Add(new CLS_FieldValues("Accion", Historial69Info.Accion.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._STRING));
                    CLS_MAESTRA Maestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                    // The lookup only checks that a table is mapped; InsertinBook itself receives
                    // BookName, not the resolved table name.
                    HeaderTableName = Maestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                        return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Reached when the argument is null or no table is mapped, so 0 means nothing was
            // inserted.
            return 0;
        }
        /// <summary>
        /// Método update en la base de datos
        /// </summary>
        public int Update(CLS_HistorialVerificacionArticulo69Info Historial69Info)
        {
            try
            {
                if (Historial69Info != null)
                {
                    // Builds the same fourteen field values as Insert, in the same order and with
                    // the same types; a column added to one list needs to be added to the other.
                    List<CLS_FieldValues> values = new List<CLS_FieldValues>();

                    values.Add(new CLS_FieldValues("FechaVerificacion", Historial69Info.FechaVerificacion.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._DATE));
                    values.Add(new CLS_FieldValues("TotalVericacion", Historial69Info.TotalVericacion.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("CantidadEncontrados", Historial69Info.CantidadEncontrados.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("CantidadRFCProveedores", Historial69Info.CantidadRFCProveedores.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("TotalComprobantesProveedores", Historial69Info.TotalComprobantesProveedores.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("MontoTotalProveedores", Historial69Info.MontoTotalProveedores.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("CantidadRFCClientes", Historial69Info.CantidadRFCClientes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("TotalComprobantesClientes", Historial69Info.TotalComprobantesClientes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("MontoTotalClientes", Historial69Info.MontoTotalClientes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("TotalComprobantes", Historial69Info.TotalComprobantes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("MontoTotalFacturas", Historial69Info.MontoTotalFacturas.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._NUMERIC4));
                    values.Add(new CLS_FieldValues("Articulo", Historial69Info.Articulo.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._STRING));
                    values.Add(new CLS_FieldValues("Message", Historial69Info.Message.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._STRING));
                    values.Add(new CLS_FieldValues("Accion", Historial69Info.Accion.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._STRING));
                    CLS_MAESTRA Maestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                    HeaderTableName = Maestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, values, null, Historial69Info.Id, ConnectionString);
                }
                // Unlike Insert, which returns 0, Update returns int.MinValue when the argument is
                // null or no table is mapped.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Method to delete the register of the data base
        /// </summary>
        /// <param name="id">The identifier of the register to delete</param>
        public int Delete(int id)
        {
            try
            {
                CLS_MAESTRA Maestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                HeaderTableName = Maestra.GetHeaderTableName(BookName);
                // Soft delete: multiplying by -1 keeps the row but moves it out of the positive
                // range that every read here requires. For example, deleting 15 stores -15, and
                // SELECT @@ROWCOUNT then returns 1, or 0 if no row had NUM_DOC 15.
                if (!string.IsNullOrEmpty(HeaderTableName))
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@ROWCOUNT;", HeaderTableName, id), ConnectionString));
                // Returns int.MinValue when no table is mapped for the book. Otherwise the result
                // is the number of rows changed by the UPDATE.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// MÉTODO PARA OBTENER EL HISTORIAL DE LAS SUCURSALES
        /// </summary>
        /// <param name="ConexionSucursales">Conexión de la Base de Datos de las Sucursales.</param>
        /// <param name="Empresa">Empresa correspondiente según la Base De Datos de la Sucursal</param>
        /// <param name="Division">División correspondiente según la Base De Datos de la Sucursal</param>
        /// <param name="articulo">Artículo correspondiente a verificar</param>
        /// <returns>DataTable con los datos del último historial de la sucursal</returns>
        public DataTable GetHistorialSucursales(string ConexionSucursales, string Empresa, string Division, string articulo)
        {
            // An empty DataTable is returned when no table is mapped in the branch database.
            DataTable dt = new DataTable();
            StringBuilder Query = new StringBuilder();
            try
            {
                // Both the table lookup and the query run against the branch connection passed in,
                // not this instance's ConnectionString.
                CLS_MAESTRA Maestra = new CLS_MAESTRA() { ConnectionString = ConexionSucursales };
                HeaderTableName = Maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Only top 1 is taken, and after the ORDER BY on FHA_ALTA desc that is the
                    // newest live record for the article.
                    Query.AppendLine("select top 1 num_doc,USUARIO,FechaVerificacion,TotalVericacion,CantidadEncontrados,CantidadRFCProveedores,TotalComprobantesProveedores,MontoTotalProveedores,");
                    // Empresa and Division are echoed as constant text columns, so each returned
                    // row carries the company and division it was read for; both are escaped
                    // before being placed in the quoted literal.
                    Query.AppendLine(string.Format("CantidadRFCClientes,TotalComprobantesClientes,MontoTotalClientes,TotalComprobantes,MontoTotalFacturas,Message,Accion,'{0}' as Empresa,'{1}' as Division", EscapeSqlLiteral(Empresa), EscapeSqlLiteral(Division)));
                    Query.AppendLine(string.Format("from {0}", HeaderTableName));
                    // The select list includes USUARIO but not Articulo, and
                    // GetEntityObject(DataRow) reads Articulo, so rows from this table can't be
                    // mapped through it.
                    Query.AppendLine(string.Format("where num_doc > 0 and Articulo='{0}' order by FHA_ALTA desc", EscapeSqlLiteral(articulo)));
                    // The assignment to dt and the return are one step; the result is whatever
                    // SqlHelper.ExecuteDatatable returns.
                    return dt = SqlHelper.ExecuteDatatable(Query.ToString(), ConexionSucursales);
                }
                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Método para obtener el último artículo 69
        /// </summary>
        /// <param name="ArticleType"></param>
        /// <returns></returns>
        public CLS_HistorialVerificacionArticulo69Info GetLastHistorial(string ArticleType)
        {
            try
            {
                DataTable dt = new DataTable();
                StringBuilder Query = new StringBuilder();
                // Returns null without querying when the article type is null or empty.
                if (string.IsNullOrEmpty(ArticleType))
                {
                    return null;
                }
                CLS_MAESTRA Maestra = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                HeaderTableName = Maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Same newest-live-record pattern as GetHistorialSucursales, but selecting all
                    // columns, so the row can go through GetEntityObject(DataRow).
                    Query.AppendLine(string.Format("select top 1 * from {0} where num_doc > 0  and Articulo = '{1}' order by FHA_ALTA desc", HeaderTableName, EscapeSqlLiteral(ArticleType)));
                    // Runs the query through PROCNASA.DataAccess.SqlHelper with this instance's
                    // ConnectionString.
                    dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return (GetEntityObject(dt.Rows[0]));
                    }
                }
                // Null covers all three misses: no mapped table, a null result, or no live record
                // for that article.
                return null;
            }
            catch (Exception ex)
            {
                // The message is prefixed with the method name, unlike the other methods, which
                // pass the message through unchanged.
                throw new Exception(string.Format("GetLastHistorial: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a single-quoted SQL literal; null
        /// becomes an empty string. For example, a'b becomes a''b.
        /// </summary>
        private static string EscapeSqlLiteral(string value)
        {
            return (value ?? string.Empty).Replace("'", "''");
        }
        #endregion
    }
}
