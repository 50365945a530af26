/*
 * Stores SAT download sessions and the CFDI data found in them in SQL Server. Many members read or
 * update single rows of SATProcess, SATProcessCFDI and gMaestraSAT with T-SQL text run through
 * SqlHelper, and the UPDATE batches are wrapped in BEGIN TRY and BEGIN TRANSACTION with a CATCH
 * that rolls back. The instance side stages CFDIs in memory. BuildDataSATBooks appends rows to the
 * DataTables in BooksList, numbering rows and child links with the Id* counters as relative
 * offsets. InsertBooksSAT then fetches real folios, adds each base to the stored offsets and
 * bulk-copies every book. BooksList and the Id*, Cve_* and *TableName properties must be set
 * before building.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using System.Collections.Generic;
using System.Linq;

using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    /// <summary>
    /// Clase de la capa de datos para la tabla SATProcess
    /// </summary>
    public class CLS_SATProcess_DAL
    {
        #region Attributes

        /// <summary>
        /// Nombre de la tabla donde se registran los procesos de guardata-eks-sat
        /// <strong>
        /// No se debe eliminar la informacion de esta tabla
        /// </strong>
        /// </summary>
        public const string ProcessTableName = "SATProcess";

        /// <summary>
        /// Nombre de la tabla donde se registran los CFDIs hallados
        /// que contienen eventos de cancelacion
        /// <strong>
        /// No se debe eliminar la informacion de esta tabla
        /// </strong>
        /// </summary>
        public const string CANCTableName = "SATProcessCANC";

        /// <summary>
        /// Nombre de la tabla donde se registran los CFDIs hallados
        /// <strong>
        /// No se debe eliminar la informacion de esta tabla
        /// </strong>
        /// </summary>
        public const string CFDITableName = "SATProcessCFDI";

        /// <summary>
        /// Configuracion general de la aplicacion
        /// </summary>
        private CLS_GeneralConfig_Info generalConfig;

        /// <summary>
        /// Acceso a la configuracion general de la aplicacion
        /// </summary>
        private CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();

        #endregion

        #region Properties
        /// <summary>
        /// ConnectionString a la base de datos
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Tablas a insertar por bulk insert
        /// </summary>
        public List<SATBooks> BooksList { get; set; }

        /// <summary>
        /// The Id* counters are relative offsets while rows are being built. BuildDataSATBooks
        /// writes a counter's current value into a row's NUM_DOC or into a child's link column,
        /// then increments it. InsertBooksSAT passes each counter to a folio call and replaces it
        /// with the base it gets back, then adds that base to every stored offset. For example, a
        /// counter at 0 gives three gMaestraSat rows offsets 0, 1 and 2, and a base of 500 turns
        /// them into 500, 501 and 502.
        /// </summary>
        public int IdMaestra { get; set; }
        public int IdComprobante { get; set; }
        public int IdImpuestoTras { get; set; }
        public int IdImpuestoRet { get; set; }
        public int IdPago { get; set; }
        public int IdPagoDocto { get; set; }
        public int IdPagoImpuesto { get; set; }
        public int IdPagoTras { get; set; }
        public int IdPagoRet { get; set; }
        /// <summary>
        /// InsertBooksSAT fetches the gRecibosSAT folio for this counter and rebases that book.
        /// BuildDataSATBooks adds no rows to gRecibosSAT.
        /// </summary>
        public int IdRecibo { get; set; }
        /// <summary>
        /// InsertBitacoraSAT passes this to GetFolio and replaces it with the base it adds to each
        /// gBitacoraSAT row's NUM_DOC. No method here increments it.
        /// </summary>
        public int IdBitacora { get; set; }
        public int IdComercioExteriorSAT { get; set; }
        public int IdComercioExteriorMercanciaSAT { get; set; }
        public int IdMercanciaDescripcionEspecificaSAT { get; set; }
        public int IdImpuestoProducto { get; set; }
        /// <summary>
        /// Offset of the next gComprobanteSATDET row. BuildDataSATBooks writes it into IdDet and
        /// into the IdDetalle of that detail's Aud_ImpuestoProducto rows. InsertBooksSAT sets it
        /// from GetNextId rather than GetFolio and adds it to the IdDetalle values of
        /// Aud_ImpuestoProducto.
        /// </summary>
        public int IdDetalleComprobante { get; set; }
        /// <summary>
        /// Used only when IsMISATIX is true. Only then are rows staged into AddendaNumOrdenSAT and
        /// the folio fetched and added.
        /// </summary>
        public int IdnumOrden { get; set; }
        public int IdValesDeDespensa { get; set; }
        /// <summary>
        /// InsertBooksSAT overwrites this with the folio base of ValesDeDespensaSAT, so the header
        /// and detail voucher rows are rebased with the same number.
        /// </summary>
        public int IdValesDeDespensaDET { get; set; }

        /// <summary>
        /// Each Cve_* value is copied unchanged into the CVE_BLOQ column of every row staged for
        /// the matching table. Nothing in this class changes or checks these values.
        /// </summary>
        public int Cve_Maestra { get; set; }
        public int Cve_Comprobante { get; set; }
        public int Cve_ImpuestoTras { get; set; }
        public int Cve_ImpuestoRet { get; set; }
        public int Cve_Pago { get; set; }
        public int Cve_PagoDocto { get; set; }
        public int Cve_PagoImpuesto { get; set; }
        public int Cve_PagoTras { get; set; }
        public int Cve_PagoRet { get; set; }
        public int Cve_Recibo { get; set; }
        public int Cve_Bitacora { get; set; }
        public int Cve_ComercioExteriorSAT { get; set; }
        public int Cve_ComercioExteriorMercanciaSAT { get; set; }
        public int Cve_MercanciaDescripcionEspecificaSAT { get; set; }
        public int Cve_ImpuestoProducto { get; set; }
        public int Cve_numOrden { get; set; }
        public int Cve_ValesDeDespensa { get; set; }
        public int Cve_ValesDeDespensaDET { get; set; }

        /// <summary>
        /// Destination table names that InsertBooksSAT passes to BulkIns; InsertBitacoraSAT uses
        /// BitacoraTableName the same way. They are separate from the BooksList book names used to
        /// find each staged DataTable. For example, rows staged under the book "gMaestraSat" are
        /// copied to MaestraTableName.
        /// </summary>
        public string MaestraTableName { get; set; }
        public string ComprobanteTableName { get; set; }
        public string ComprobanteDETTableName { get; set; }
        public string ImpuestoTrasTableName { get; set; }
        public string ImpuestoRetTableName { get; set; }
        public string PagoTableName { get; set; }
        public string PagoDoctoTableName { get; set; }
        public string PagoImpuestoTableName { get; set; }
        public string PagoTrasTableName { get; set; }
        public string PagoRetTableName { get; set; }
        public string ReciboTableName { get; set; }
        public string BitacoraTableName { get; set; }
        public string ComercioExteriorSATTableName { get; set; }
        public string ComercioExteriorMercanciaSATTableName { get; set; }
        public string MercanciaDescripcionEspecificaSATTableName { get; set; }
        public string ImpuestoProductoTableName { get; set; }
        public string numOrdenTableName { get; set; }
        public string ValesDeDespensaTableName { get; set; }
        public string ValesDeDespensaTableNameDET { get; set; }

        /// <summary>
        /// When true, BuildDataSATBooks stages an AddendaNumOrdenSAT row for a CFDI whose addenda
        /// has a non-empty numOrden. InsertBooksSAT then fetches the IdnumOrden folio and rebases
        /// and bulk-copies that book. When false, that book is neither filled nor read, so it need
        /// not exist in BooksList.
        /// </summary>
        public bool IsMISATIX { get; set; }

        /// <summary>
        /// Settings for the fuel statement book. IsNullEstadoDeCuentaCombustible gates the folio
        /// fetch, rebase and bulk copy in InsertBooksSAT; the rebase and copy also need the general
        /// configuration flag. BuildDataSATBooks does not read IsNullEstadoDeCuentaCombustible and
        /// stages a row whenever its fuel statement argument is not null.
        /// </summary>
        public int Cve_EstadoDeCuentaCombustible { get; set; }
        public string EstadoDeCuentaCombustibleTableName { get; set; }
        public int IdEstadoDeCuentaCombustible { get; set; }
        public bool IsNullEstadoDeCuentaCombustible { get; set; }
        #endregion

        #region Methodos

        /// <summary>
        /// Obtiene la informacion de una sesion de procesos sat
        /// </summary>
        /// <param name="Id">ProcessId de la tabla SATProcess</param>
        public static CLS_SATProcess_Info GetEntiyObject(int Id)
        {
            // Reads the first matching SATProcess row over the book connection string. Errors
            // raised by SqlHelper are not caught here and reach the caller.
            DataTable dt = SqlHelper.ExecuteDatatable(
                string.Format("select top 1 * from SATProcess where ProcessId={0}",Id), GLOBAL.CONFIG.CONN_STRING_BOOK);
            // A null table or no rows both return null, so callers such as CanRetryProcess must
            // check for null before reading fields.
            if (dt != null && dt.Rows.Count > 0)
            {
                return GetEntiyObject(dt.Rows[0]);
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Construye el objeto de la sesion de procesos sat de acuerdo a la estructura de la tabla
        /// </summary>
        /// <param name="rw">Registro de la tabla SATProcess</param>
        /// <returns>Entidad CLS_SATProcess_Info con informacion de la sesion de procesos sat</returns>
        public static CLS_SATProcess_Info GetEntiyObject(DataRow rw)
        {
            // Each column is read by name and must exist in the row's table, or indexing throws. A
            // DBNull value falls back to 0, an empty string, false or DateTime.Today. Numbers and
            // dates go through ToString and Convert, so their text is parsed with the current
            // culture.
            return new CLS_SATProcess_Info()
            {
                Id = rw["ProcessId"] != DBNull.Value ? Convert.ToInt32(rw["ProcessId"].ToString()) : 0,
                ProcessUser = rw["ProcessUser"] != DBNull.Value ? rw["ProcessUser"].ToString() : string.Empty,
                InitialDate = rw["InitialDate"] != DBNull.Value ? Convert.ToDateTime(rw["InitialDate"].ToString()) : DateTime.Today,
                FinalDate = rw["FinalDate"] != DBNull.Value ? Convert.ToDateTime(rw["FinalDate"].ToString()) : DateTime.Today,
                StartOn = rw["StartOn"] != DBNull.Value ? Convert.ToDateTime(rw["StartOn"].ToString()) : DateTime.Today,
                EndOn = rw["EndOn"] != DBNull.Value ? Convert.ToDateTime(rw["EndOn"].ToString()) : DateTime.Today,
                SaveInvoice = rw["SaveInvoice"] != DBNull.Value ? Convert.ToBoolean(rw["SaveInvoice"]) : false,
                SaveReceived = rw["SaveReceived"] != DBNull.Value ? Convert.ToBoolean(rw["SaveReceived"]) : false,
                Complement = rw["Complement"] != DBNull.Value ? rw["Complement"].ToString() : string.Empty,
                SearchFinished = rw["SearchFinished"] != DBNull.Value ? Convert.ToBoolean(rw["SearchFinished"]) : false,
                DownloadFinished = rw["DownloadFinished"] != DBNull.Value ? Convert.ToBoolean(rw["DownloadFinished"]) : false,
                ImportFinished = rw["ImportFinished"] != DBNull.Value ? Convert.ToBoolean(rw["ImportFinished"]) : false,
                ImportFinished2 = rw["ImportFinished2"] != DBNull.Value ? Convert.ToBoolean(rw["ImportFinished2"]) : false,
                AmountFind = rw["AmountFind"] != DBNull.Value ? Convert.ToInt32(rw["AmountFind"].ToString()) : 0,
                AmountDownload = rw["AmountDownload"] != DBNull.Value ? Convert.ToInt32(rw["AmountDownload"].ToString()) : 0,
                AmountImport = rw["AmountImport"] != DBNull.Value ? Convert.ToInt32(rw["AmountImport"].ToString()) : 0,
                Overwrite = rw["Overwrite"] != DBNull.Value ? Convert.ToBoolean(rw["Overwrite"]) : false,
                ImportClients = rw["ImportClients"] != DBNull.Value ? Convert.ToBoolean(rw["ImportClients"]) : false,
                ImportSuppliers = rw["ImportSuppliers"] != DBNull.Value ? Convert.ToBoolean(rw["ImportSuppliers"]) : false,
                ImportEmployes = rw["ImportEmployes"] != DBNull.Value ? Convert.ToBoolean(rw["ImportEmployes"]) : false,
                ImportProducts = rw["ImportProducts"] != DBNull.Value ? Convert.ToBoolean(rw["ImportProducts"]) : false,
                ImportSuplierProduct= rw["ImportSuplierProduct"] != DBNull.Value ? Convert.ToBoolean(rw["ImportSuplierProduct"]) : false,
                ImportEmployesProduct = rw["ImportEmployesProduct"] != DBNull.Value ? Convert.ToBoolean(rw["ImportEmployesProduct"]) : false,
                Cookie = rw["Cookie"] != DBNull.Value ? rw["Cookie"].ToString() :string.Empty,
                KeepFiles = rw["KeepFiles"] != DBNull.Value ? Convert.ToBoolean(rw["KeepFiles"]) : false,
                RetryImport = rw["RetryImport"] != DBNull.Value ? Convert.ToInt32(rw["RetryImport"].ToString()) : 0,
                RetryImportReceived = rw["RetryImportReceived"] != DBNull.Value ? Convert.ToInt32(rw["RetryImportReceived"].ToString()) : 0,
                CFDIStatus = rw["CFDIStatus"] != DBNull.Value ? rw["CFDIStatus"].ToString() : string.Empty,
                CancellationStatus = rw["CancellationStatus"] != DBNull.Value ? rw["CancellationStatus"].ToString() : string.Empty
            };
        }

        /// <summary>
        /// Determina si el proceso puede ser reintentado
        /// </summary>
        /// <param name="id">ProcessId de la entidad</param>
        /// <returns>True cuando el proceso puede ser reintentado</returns>
        public static bool CanRetryProcess(int id)
        {
            // GetEntiyObject returns null when the process does not exist, which cannot be retried.
            CLS_SATProcess_Info process = GetEntiyObject(id);
            if (process == null)
                return false;
            // A process can be retried when issued CFDIs are saved and RetryImport is above 0, or
            // when received ones are saved and RetryImportReceived is above 0. For example,
            // SaveInvoice=true with RetryImport=0 fails the first test. SaveReceived=true with
            // RetryImportReceived=2 then passes the second one, so the result is true.
            if (process.SaveInvoice && process.RetryImport > 0)
            {
                return true;
            }
            else if (process.SaveReceived && process.RetryImportReceived > 0)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Realiza un insert bulk de los CFDIs hallados en una sesion de procesos sat
        /// </summary>
        /// <param name="dt">Informacion a insertar</param>
        public static void InsertCFDI(DataTable dt)
        {
            // Opens its own connection from the book connection string. No ColumnMappings are set,
            // so SqlBulkCopy matches the DataTable's columns to SATProcessCFDI by ordinal
            // position. dt must therefore list its columns in the table's order.
            using (SqlBulkCopy bulkInsert = new SqlBulkCopy(GLOBAL.CONFIG.CONN_STRING_BOOK))
            {
                try
                {
                    // A failed insert of found CFDIs reaches the caller.
                    bulkInsert.DestinationTableName = CFDITableName; //TableName of Destination  
                    bulkInsert.WriteToServer(dt);
                    bulkInsert.Close();
                }
                catch (Exception)
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Realiza un insert bulk de los CFDIs de cancelacion encontrados en una sesion de procesos sat
        /// </summary>
        /// <param name="dt">Informacion a insertar</param>
        public static void InsertCANC(DataTable dt)
        {
            // Columns are matched to SATProcessCANC by ordinal position, as in InsertCFDI. The
            // using block disposes the bulk copy whether WriteToServer finishes or throws.
            using (SqlBulkCopy bulkInsert = new SqlBulkCopy(GLOBAL.CONFIG.CONN_STRING_BOOK))
            {
                try
                {
                    // A failed insert of the cancellations reaches the caller.
                    bulkInsert.DestinationTableName = CANCTableName; //TableName of Destination  
                    bulkInsert.WriteToServer(dt);
                    bulkInsert.Close();
                }
                catch (SqlException)
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Inserta una sesion de procesos sat
        /// </summary>
        /// <param name="SATProcess">Informacion de la sesion a insertar</param>
        /// <returns>
        /// 0 cuando ocurre un error, > 0, el ProcessId de la sesion insertada
        /// </returns>
        public static int InsertProcess(CLS_SATProcess_Info SATProcess)
        {
            try
            {
                // GetProperties returns null only when reading the entity's type throws, for
                // instance for a null SATProcess, and the method then reports 0.
                PropertyInfo[] Properties = GetProperties(SATProcess);
                if (Properties == null)
                {
                    return 0;
                }

                //RECORREMOS LAS PROPIEDADES DE LA ENTIDAD PARA EL MAPEO DE LA TABLA
                string fields = string.Empty;
                string rows = string.Empty;
                // Column names and values are appended in the same pass, so they stay paired
                // whatever order GetProperties returns. Id is skipped because ProcessId comes from
                // the table's identity and is read back below.
                foreach (PropertyInfo value in Properties)
                {
                    if (value.Name != "Id")
                    {
                        // Every other property adds a column name, but only the four types tested
                        // below add a value. A property of any other type leaves the value list
                        // one entry short, so the INSERT fails and the method returns 0.
                        fields += string.Format("{0},", value.Name);

                        if (value.PropertyType == typeof(DateTime))
                        {
                            // Dates are written as quoted text. The H specifier gives an hour
                            // without a leading zero, such as 9:05:07 for a time before ten.
                            rows += string.Format("'{0}',", ((DateTime)value.GetValue(SATProcess, null)).ToString("yyyy-MM-dd H:mm:ss"));
                        }
                        if (value.PropertyType == typeof(string))
                        {
                            // A null string passes through EscapeSqlValue unchanged, and
                            // string.Format renders null as nothing. The column therefore receives
                            // an empty literal ''.
                            rows += string.Format("'{0}',", EscapeSqlValue((string)value.GetValue(SATProcess, null)));
                        }
                        if (value.PropertyType == typeof(bool))
                        {
                            // Booleans become 1 or 0 by upper-casing their text and comparing it
                            // with TRUE.
                            rows += string.Format("{0},", value.GetValue(SATProcess, null).ToString().ToUpper() == "TRUE" ? "1" : "0");
                        }
                        if (value.PropertyType == typeof(int))
                        {
                            rows += string.Format("{0},", value.GetValue(SATProcess, null));
                        }
                    }
                }

                // Drops the trailing comma from both lists. If no property besides Id exists, both
                // strings are empty, Substring throws and the catch returns 0.
                fields = fields.Substring(0, fields.Length - 1);
                rows = rows.Substring(0, rows.Length - 1);

                // The batch inserts the row, then selects @@identity, the last identity value
                // generated on that connection. ExecuteDatatable returns it as the single cell
                // read below.
                string queryString = string.Format("insert into {0} ({1}) values ({2});", ProcessTableName, fields, rows) +
                    string.Format("select @@identity;", ProcessTableName, fields, rows);

                DataTable dt = SqlHelper.ExecuteDatatable(queryString, GLOBAL.CONFIG.CONN_STRING_BOOK);

                return Convert.ToInt32(dt.Rows[0][0].ToString());
            }
            catch 
            {
                // Any failure, whether from reflection, the SQL or the conversion of the result,
                // is reported only as 0. That is why the documented contract treats 0 as an error.
                return 0;
            }
        }

        /// <summary>
        /// Realiza un insert bulk a una tabla especifica
        /// </summary>
        /// <param name="dt">Informacion a insertar</param>
        /// <param name="DestinationTable">Tabla destino del insert bulk</param>
        /// <param name="connection">Cadena de conexion para el insert bulk</param>
        public static string InsertTable(DataTable dt, string DestinationTable, ref SqlConnection connection)
        {
            // An empty string is returned both when there is nothing to do (a null table or no
            // destination name) and after a successful copy. Only a failed bulk copy returns text,
            // namely its exception message.
            if (dt == null)
            {
                return string.Empty;
            }

            if (string.IsNullOrEmpty(DestinationTable))
            {
                return string.Empty;
            }

            // The bulk copy uses the caller's SqlConnection as given, so the caller must open it
            // beforehand and keeps ownership. Closing the bulk copy does not close a connection it
            // did not open.
            using (SqlBulkCopy bulkInsert = new SqlBulkCopy(connection))
            {
                try
                {
                    bulkInsert.DestinationTableName = DestinationTable;
                    bulkInsert.WriteToServer(dt);
                    bulkInsert.Close();
                }
                catch (Exception ex)
                {
                    return ex.Message;
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// Establece el valor de la cookie que sera utilizada al momento de descargar los CFDIs
        /// </summary>
        /// <param name="ProccesId">ProcessId de la sesion en la tabla SATProcess</param>
        /// <param name="cookie">Cookie SsoPartnerIDAuth</param>
        /// <returns></returns>
        public static string SetCookieToProcces(int ProccesId, string cookie)
        {
            try
            {
                // The batch writes the cookie and reads back Comments in one transaction. When a
                // statement fails, CATCH returns a row with only a Value column. Reading Comments
                // below then throws, the catch logs it and the method returns an empty string. An
                // unknown ProcessId updates nothing, returns no rows and also yields an empty
                // string.
                DataTable dt = SqlHelper.ExecuteDatatable(
                    string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("    update {1} set Cookie = '{3}' where ProcessId = {2}; {0}", "\n", ProcessTableName, ProccesId, EscapeSqlValue(cookie)) +
                    string.Format("    select Comments from {0} where ProcessId = {1};", ProcessTableName, ProccesId) +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("  select 0 as Value {0}", "\n") +
                    string.Format("END CATCH {0}", "\n"), GLOBAL.CONFIG.CONN_STRING_BOOK);
                if (dt != null && dt.Rows.Count > 0)
                {
                    // A DBNull Comments value maps to an empty string. That is the same value
                    // returned on error or for an unknown session, so callers cannot tell those
                    // cases apart.
                    return dt.Rows[0]["Comments"] == DBNull.Value ? string.Empty : dt.Rows[0]["Comments"].ToString();
                }
                return string.Empty;
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetCookieToProcces: {0}", ex.Message));
                return string.Empty;
            }
        }

        /// <summary>
        /// Establece la sesion de procesos como finalizada
        /// </summary>
        /// <param name="ProccesId">ProcessId de la sesion en la tabla SATProcess</param>
        /// <returns>
        /// True cuando los datos se actualizaron correctamente
        /// </returns>
        public static bool SetFinishSearchToProcces(int ProccesId, string comments)
        {
            try
            {
                // Sets SearchFinished and stores the comments, capped at 100 through
                // Funciones.StringLimit with "..." before the quotes are doubled. The batch
                // selects 1 after the update even when no row has that ProcessId. True therefore
                // means the batch ran without error, not that a row changed. CATCH selects 0,
                // which Convert.ToBoolean turns into false.
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(
                    string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("    update {1} set SearchFinished = 1, Comments='{3}' where ProcessId = {2} {0}", 
                    "\n", ProcessTableName, ProccesId, EscapeSqlValue(Funciones.StringLimit(comments,100,"...")) ) +
                    string.Format("    select 1 as Value {0}", "\n") +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("  select 0 as Value {0}", "\n") +
                    string.Format("END CATCH {0}", "\n"), GLOBAL.CONFIG.CONN_STRING_BOOK));

            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetProccesAsDownloadFinished: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Establece la sesion de procesos como finalizada
        /// </summary>
        /// <param name="ProccesId">ProcessId de la sesion en la tabla SATProcess</param>
        /// <returns>
        /// True cuando los datos se actualizaron correctamente
        /// </returns>
        public static bool SetEndTimeToProcces(int ProccesId, DateTime EndTime)
        {
            try
            {
                // Sets EndOn and recounts the three totals from SATProcessCFDI in one UPDATE; that
                // table's SessionId holds the ProcessId. For example, 10 rows for the session, 8
                // with Downloaded=1 and 5 with Imported=1, store AmountFind=10, AmountDownload=8
                // and AmountImport=5. As with the other status setters, the result is true
                // whenever the batch completes, whether or not the ProcessId exists.
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(
                    string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +

                    string.Format("    update {0} set {0}.EndOn = '{2}', {1}", ProcessTableName, "\n", EndTime.ToString("yyyy-MM-dd HH:mm:ss")) +

                     string.Format("    {0}.AmountFind=(select count(p.SessionId) from {3} p where p.SessionId={1}),{2}",
                    ProcessTableName, ProccesId, "\n", CFDITableName) +

                    string.Format("    {0}.AmountDownload=(select count(p.SessionId) from {3} p where p.SessionId={1} and p.Downloaded=1),{2}",
                    ProcessTableName, ProccesId, "\n", CFDITableName) +

                     string.Format("    {0}.AmountImport=(select count(p.SessionId) from {3} p where p.SessionId={1} and p.Imported=1){2}",
                    ProcessTableName, ProccesId, "\n", CFDITableName) +

                     string.Format("    where {0}.ProcessId = {1}; {2}", ProcessTableName, ProccesId, "\n") +


                    string.Format("    select 1 as Value {0}", "\n") +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("  select 0 as Value {0}", "\n") +
                    string.Format("END CATCH {0}", "\n"), GLOBAL.CONFIG.CONN_STRING_BOOK));

            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetProccesAsDownloadFinished: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Agrega un mensaje a la sesion de procesos sat
        /// </summary>
        /// <param name="ProccesId">ProcessId de la sesion en la tabla SATProcess</param>
        /// <param name="Mssg">Mensaje</param>
        /// <returns>
        /// True cuando los datos se actualizaron correctamente
        /// </returns>
        public static bool AddMssgToProcess(int ProccesId, string Mssg)
        {
            try
            {
                // Replaces Comments instead of appending to it, so only the latest message
                // survives. The text is capped at 400 through Funciones.StringLimit before quotes
                // are doubled. The result is true when the batch completes, including when no row
                // has that ProcessId. UpdateImportSATProcess later tests whether Comments is
                // empty, so a message written here affects its branch.
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(
                    string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("    update {1} set Comments='{3}' where ProcessId = {2} {0}",
                    "\n", ProcessTableName, ProccesId, EscapeSqlValue(Funciones.StringLimit(Mssg, 400, "..."))) +
                    string.Format("    select 1 as Value {0}", "\n") +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("  select 0 as Value {0}", "\n") +
                    string.Format("END CATCH {0}", "\n"), GLOBAL.CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("AddMssgToProcess: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Determina si el proceso terminado y puede mostrar los resultados
        /// </summary>
        /// <param name="ProccesId">ProcessId de la sesion en la tabla SATProcess</param>
        /// <returns>
        /// True cuando la sesion esta terminada
        /// </returns>
        public static bool CanLaunchResult(int ProccesId)
        {
            try
            {
                // The session row counts only when SearchFinished, DownloadFinished and
                // ImportFinished are all 1. ImportFinished2, the flag SetStatusImport writes for
                // CFDI types other than 0, is not part of the test. A missing row and a query
                // error both return false.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format("select count(ProcessId) AS [id] from {0} where ProcessId={1} AND SearchFinished=1 AND DownloadFinished=1 AND ImportFinished=1",
                    ProcessTableName, ProccesId), GLOBAL.CONFIG.CONN_STRING_BOOK)) > 0;

            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Determina si la descarga de CFDIs ha finalizado
        /// </summary>
        /// <param name="ProccesId">ProcessId de la sesion en la tabla SATProcess</param>
        /// <returns>
        /// True cuando la descarga de los CFDIs termino
        /// </returns>
        public static bool IsDownloadFinished(int ProccesId)
        {
            try
            {
                // Any row with the flag set makes the count positive and returns true. An error
                // and an unknown ProcessId both give false, so false does not prove that the
                // download is still running.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format("select count(ProcessId) AS [id] from {0} where ProcessId={1} AND DownloadFinished=1;",
                    ProcessTableName, ProccesId), GLOBAL.CONFIG.CONN_STRING_BOOK)) > 0;

            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Determina si la importacion de CFDIs (Ingresos) ha finalizado
        /// </summary>
        /// <param name="ProccesId">ProcessId de la sesion en la tabla SATProcess</param>
        /// <returns>
        /// True cuando la importacion de los CFDIs terminó
        /// </returns>
        public static bool IsImportFinished(int ProccesId)
        {
            try
            {
                // Reads ImportFinished, the flag that SetStatusImport writes for CFDIType 0 and
                // UpdateImportSATProcess writes for T equal to 0. Errors and unknown sessions
                // return false.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format("select count(ProcessId) AS [id] from {0} where ProcessId={1} AND ImportFinished=1;",
                    ProcessTableName, ProccesId), GLOBAL.CONFIG.CONN_STRING_BOOK)) > 0;

            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Determina si la importacion de CFDIs (Recibidos) ha finalizado
        /// </summary>
        /// <param name="ProccesId">ProcessId de la sesion en la tabla SATProcess</param>
        /// <returns>
        /// True cuando la importacion de CFDIs recibidos terminó
        /// </returns>
        public static bool IsImportReceivedFinished(int ProccesId)
        {
            try
            {
                // Reads ImportFinished2, written by SetStatusImport for any CFDIType other than 0
                // and by UpdateImportSATProcess for any T other than 0. Errors and unknown
                // sessions return false.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(
                    string.Format("select count(ProcessId) AS [id] from {0} where ProcessId={1} AND ImportFinished2=1;",
                    ProcessTableName, ProccesId), GLOBAL.CONFIG.CONN_STRING_BOOK)) > 0;

            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Consulta los mensajes de una sesion de procesos sat
        /// </summary>
        /// <param name="ProcessId">ProcessId de la tabla SATProcess</param>
        /// <returns>Mensaje registrado con la sesion</returns>
        public static string GetCommentsProcess(int ProcessId)
        {
            string Mssg = string.Empty;

            try
            {
                // Returns the session's Comments text. A DBNull value, an unknown ProcessId and
                // any error all give an empty string.
                DataTable dt = SqlHelper.ExecuteDatatable(
                    string.Format("select comments from {0} where ProcessId={1};", ProcessTableName, ProcessId), GLOBAL.CONFIG.CONN_STRING_BOOK);
                if (dt != null && dt.Rows.Count > 0)
                {
                    Mssg = dt.Rows[0]["comments"] != DBNull.Value ? dt.Rows[0]["comments"].ToString() : string.Empty;
                }
                return Mssg;
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Consulta los estatus de descarga y finalizacion
        /// </summary>
        /// <param name="ProccesId">ProcessId de la tabla SATProcess</param>
        /// <returns>Datatable con los datos de DownloadFinished, ImportFinished e ImportFinished2</returns>
        public static DataTable GetFinishStatus(int ProccesId)
        {
            try
            {
                // Returns the three flags as one row, or an empty table when the ProcessId is
                // unknown. A query that throws returns null, so callers must check both for null
                // and for Rows.Count.
                DataTable dt = SqlHelper.ExecuteDatatable(
                    string.Format("select DownloadFinished, ImportFinished, ImportFinished2 from {0} where ProcessId={1};",
                    ProcessTableName, ProccesId), GLOBAL.CONFIG.CONN_STRING_BOOK);
                return dt;

            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Establece el estatus de descarga de un CFDI
        /// </summary>
        /// <param name="SessionId">ProcessId de la sesion en la tabla SATProcess</param>
        /// <param name="UUID">UUID del CFDI</param>
        /// <returns>
        /// True cuando los datos se actualizaron correctamente
        /// </returns>
        public static bool SetCFDIStatus(int SessionId, string UUID, string Status)
        {
            try
            {
                // Writes "Descargado:" followed by Status into URL for the session's rows not yet
                // marked Downloaded=1. A null or empty UUID leaves out the UUID filter, so every
                // such row of the session is updated. Rows whose Downloaded is NULL are skipped as
                // well, because Downloaded <> 1 is not true for NULL in SQL.
                string uuidCriteria = string.Empty;
                if (!string.IsNullOrEmpty(UUID))
                {
                    uuidCriteria = string.Format("and UUID = '{0}'", EscapeSqlValue(UUID));
                }

                // Convert.ToBoolean turns the value returned by ExecuteNonQuery into true when it
                // is not zero. The batch has no SELECT, so a statement error handled by the T-SQL
                // CATCH is rolled back and never reaches C# as an exception.
                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(
                    string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("    update {1} set URL = 'Descargado:{4}' where SessionId = {2} and Downloaded <> 1 {3} {0}", "\n", CFDITableName, SessionId, uuidCriteria, EscapeSqlValue(Status)) +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("END CATCH {0}", "\n"), GLOBAL.CONFIG.CONN_STRING_BOOK));

            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetCFDIAsDownloaded: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Obtiene los propertes de la entidad
        /// </summary>
        /// <param name="SATProcess">Entidad a construir</param>
        /// <returns>Lista con los propertes de la entidad</returns>
        private static PropertyInfo[] GetProperties(CLS_SATProcess_Info SATProcess)
        {
            try
            {
                // Type.GetProperties without binding flags returns all public properties, static
                // ones included. A null entity makes GetType throw, and the method returns null.
                return SATProcess.GetType().GetProperties();
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Duplica las comillas simples de un valor que se coloca dentro de una cadena SQL
        /// </summary>
        /// <param name="value">Valor a escapar</param>
        /// <returns>Valor escapado</returns>
        private static string EscapeSqlValue(string value)
        {
            // Doubles each single quote so the value can sit inside a '...' literal; for example,
            // a'b becomes a''b. A null value is returned unchanged as null.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Obtiene la tabla de la lista BooksList
        /// </summary>
        /// <param name="bookName">Nombre de la tabla</param>
        /// <returns>Informacion de la tabla</returns>
        private DataTable GetBookTable(string bookName)
        {
            // Returns the DataTable of the first book whose name matches exactly, with case taken
            // into account, or null when none matches. Callers call NewRow or Rows on the result,
            // so a missing book throws NullReferenceException. BuildDataSATBooks turns that
            // exception into its error message.
            return BooksList.Where(x => x.BookName == bookName)
                            .Select(x => x.DataContent)
                            .FirstOrDefault();
        }

        /// <summary>
        /// Construye la lista de BooksList apra realizar un insert bulk
        /// </summary>
        /// <param name="MaestraInfo">Maestra del CFDI</param>
        /// <param name="ComprobanteInfo">Encabezado del CFDI</param>
        /// <param name="ImpuestosTrasladados">Impuestos trasladados del CFDI</param>
        /// <param name="ImpuestosRetenidos">Impuestos retenidos del CFDI</param>
        /// <param name="Pagos">Complemento de pagos del CFDI</param>
        /// <param name="ComercioExterior">Complemento de comercio exterior del CFDI</param>
        /// <param name="AddendanumOrden">Addenda de numero de orden del CFDI</param>
        /// <param name="ValesDeDespensa">Vales de Despensa</param>
        /// <param name="EstadoDeCuentaCombustible">Estado de cuenta de combustible</param>
        /// <returns>Mensaje de error, vacio cuando la informacion se construyo correctamente</returns>
        public string BuildDataSATBooks(
            CLS_gMaestraInfo MaestraInfo,
            CLS_gComprobanteInfo ComprobanteInfo,
            List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados,
            List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos,
            List<CLS_PagoSATInfo> Pagos,
            List<CLS_ComercioExteriorSATInfo> ComercioExterior,
            CLS_AddendaNumOrden_Info AddendanumOrden,
            CLS_ValesDeDespensa_Info ValesDeDespensa,
            CLS_EstadoDeCuentaCombustibleInfo EstadoDeCuentaCombustible
        )
        {
            // Stages one CFDI into the BooksList tables without touching the database. Each staged
            // row takes a counter value as NUM_DOC and links to its parent through the parent's
            // offset, so the tree stays consistent once InsertBooksSAT adds the folio bases.
            // ImpuestosTrasladados, ImpuestosRetenidos and Pagos must not be null. Any exception
            // ends the method and returns its message, and rows already added stay in BooksList.
            try
            {
                #region generar informacion de tabla gMaestraSAT

                //REVISANDO QUE NO SE INGRESE NULL COMO VALOR DE UNA COLUMNA
                MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : string.Empty;
                MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : string.Empty;
                MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : string.Empty;
                MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : string.Empty;
                MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : string.Empty;
                MaestraInfo.AcuseCancelado = !string.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : string.Empty;
                MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : string.Empty;
                MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : string.Empty;
                MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : string.Empty;

                // When payment complements exist, the first payment's FechaPago and Monto replace
                // the master's payment date and amount. Convert.ToDateTime throws on unparsable
                // date text, which aborts this CFDI with that message. An empty Monto gives zero.
                if (Pagos.Count > 0)
                {
                    MaestraInfo.FechaPago = Convert.ToDateTime(Pagos[0].FechaPago);

                    MaestraInfo.MontoPago = !string.IsNullOrEmpty(Pagos[0].Monto)
                         ? Convert.ToDecimal(Pagos[0].Monto) : decimal.Zero;
                }

                // Formatted here, but FechaPagoSAT is written only when the date is not
                // DateTime.MinValue; see the test further down.
                string FechaPago = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");

                // NewRow only creates a detached row with the table's schema. The row is attached
                // by Rows.Add after every column is set, so a failure in between leaves no partial
                // gMaestraSat row in the book.
                DataRow row = BooksList
                           .Where(x => x.BookName == "gMaestraSat")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().NewRow();
                // CVE_BLOQ, FHA_ALTA, USUARIO and the NUMDOCPADRE, BLQPADRE and CONT_ENC constants
                // are repeated for each header row this method stages. FHA_ALTA holds the local
                // time as text, and USUARIO holds the initials from GLOBAL.gUsuario.
                row["CVE_BLOQ"] = Cve_Maestra;
                row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                row["NUMDOCPADRE"] = 0;
                row["BLQPADRE"] = 0;
                row["CONT_ENC"] = 1;
                // This is an offset only; InsertBooksSAT adds the gMaestraSat folio to it.
                // Comprobante, tax, payment and foreign-trade rows below store this same IdMaestra
                // value to point at the master.
                row["Num_doc"] = IdMaestra;
                row["UUIDSAT"] = MaestraInfo.uuid;
                row["FechaTimbradoSAT"] = MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss");
                row["FechaFacturacionSAT"] = MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss");
                row["SerieSAT"] = Funciones.StringLimit(MaestraInfo.Serie, 100, string.Empty);
                row["FolioSAT"] = Funciones.StringLimit(MaestraInfo.Folio, 100, string.Empty);
                row["OrigenSAT"] = Funciones.StringLimit(Funciones.sqlEscape(MaestraInfo.Origen), 100, string.Empty);
                row["TipoComprobanteSAT"] = Funciones.sqlEscape(MaestraInfo.TipoComprobante);
                row["AgrupacionIdSAT"] = MaestraInfo.AgrupacionId;
                row["RFCEmisorSAT"] = Funciones.StringLimit(Funciones.sqlEscape(MaestraInfo.RFCEmisor), 300, string.Empty);
                // The names, XmlSAT and AcuseCanceladoSAT are stored as given, because bulk copy
                // writes values as they are and does not undo doubled quotes.
                row["RazonSocialEmisorSAT"] = Funciones.StringLimit(MaestraInfo.RazonSocialEmisor, 500, string.Empty);
                row["RFCReceptorSAT"] = Funciones.StringLimit(Funciones.sqlEscape(MaestraInfo.RFCReceptor), 300, string.Empty);
                row["RazonSocialReceptorSAT"] = Funciones.StringLimit(MaestraInfo.RazonSocialReceptor, 500, string.Empty);
                row["SubtotalSAT"] = MaestraInfo.Subtotal;
                row["DescuentoSAT"] = MaestraInfo.Descuento;
                row["IvaSAT"] = MaestraInfo.Iva;
                row["ISHPorcentajeSAT"] = MaestraInfo.ISHPorcentaje;
                row["ISHImporteSAT"] = MaestraInfo.ISHImporte;
                row["TotalSAT"] = MaestraInfo.Total;
                row["MonedaSAT"] = Funciones.StringLimit(Funciones.sqlEscape(MaestraInfo.Moneda), 500, string.Empty);
                row["TipoCambioSAT"] = MaestraInfo.TipoDeCambio;
                row["AnioSAT"] = MaestraInfo.Año;
                row["MesSAT"] = MaestraInfo.Mes;
                row["ClaveNominaSAT"] = Funciones.StringLimit(Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)), 300, string.Empty);
                row["TipoNominaSAT"] = Funciones.StringLimit(Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)), 300, string.Empty);
                row["PeriodicidadPagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)), 300, string.Empty);
                // DateTime.MinValue has year 1. This test therefore leaves FechaPagoSAT at the new
                // row's default when neither the master nor a payment supplied a date.
                if (MaestraInfo.FechaPago.Year > 1)
                {
                    row["FechaPagoSAT"] = FechaPago;
                }
                row["CanceladoSAT"] = MaestraInfo.Cancelado ? "1" : "0";
                row["InformacionSAT"] = Funciones.sqlEscape(MaestraInfo.Informacion);
                row["IsValidSAT"] = MaestraInfo.IsValid ? "1" : "0";
                // The XML is stored only when uuid has 36 characters, the length of a hyphenated
                // GUID; otherwise XmlSAT keeps the new row's default. A null uuid throws here and
                // aborts the CFDI.
                if (MaestraInfo.uuid.Length == 36)
                {
                    row["XmlSAT"] = MaestraInfo.XML;
                }
                row["IdPDFSAT"] = MaestraInfo.IdPDF;
                row["CanceladoContabilizadoSAT"] = MaestraInfo.CanceladoContabilizado ? "1" : "0";
                row["AcuseCanceladoSAT"] = MaestraInfo.AcuseCancelado;
                row["VersionSAT"] = MaestraInfo.VersionCFDI;
                row["FormaDePagoSAT"] = MaestraInfo.FormaDePago;
                row["MetodoDePagoSAT"] = MaestraInfo.MetodoDePago;
                row["MontoPagoSAT"] = MaestraInfo.MontoPago;
                row["LugarExpedicionSAT"] = MaestraInfo.LugarExpedicion;

                BooksList.Where(x => x.BookName == "gMaestraSat")
                         .Select(x => x.DataContent)
                         .FirstOrDefault().Rows.Add(row);

                #endregion

                #region generar informacion de tablas gComprobante

                // Each CFDI gets one gComprobanteSATENC header. Its Num_Doc is the IdComprobante
                // offset, and its IdgMaestraSAT points at the master row staged above through the
                // same IdMaestra offset.
                DataRow roComprobanteSAT = BooksList
                                         .Where(x => x.BookName == "gComprobanteSATENC")
                                         .Select(x => x.DataContent)
                                         .FirstOrDefault().NewRow();
                //llenar campos de cabecero de comprobante
                roComprobanteSAT["CVE_BLOQ"] = Cve_Comprobante;
                roComprobanteSAT["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                roComprobanteSAT["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                roComprobanteSAT["NUMDOCPADRE"] = 0;
                roComprobanteSAT["BLQPADRE"] = 0;
                roComprobanteSAT["CONT_ENC"] = 1;
                roComprobanteSAT["Num_Doc"] = IdComprobante;
                roComprobanteSAT["IdgMaestraSAT"] = IdMaestra;
                roComprobanteSAT["UUIDSAT"] = Funciones.sqlEscape(ComprobanteInfo.UUID);
                roComprobanteSAT["SerieSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.Serie), 255, string.Empty);
                roComprobanteSAT["FolioSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.Folio), 255, string.Empty);
                roComprobanteSAT["FechaTimbradoSAT"] = ComprobanteInfo.FechaTimbrado;
                roComprobanteSAT["EmisorRFCSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorRFC), 500, string.Empty);
                roComprobanteSAT["EmisorRazonSocialSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), 500, string.Empty);
                roComprobanteSAT["EmisorCalleSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), 500, string.Empty);
                roComprobanteSAT["EmisorCodigoPostalSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorCodigoPostal), 300, string.Empty);
                roComprobanteSAT["EmisorColoniaSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorColonia), 500, string.Empty);
                roComprobanteSAT["EmisorEstadoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), 500, string.Empty);
                roComprobanteSAT["EmisorMunicipioSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), 500, string.Empty);
                roComprobanteSAT["EmisorNoExteriorSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior), 500, string.Empty);
                roComprobanteSAT["EmisorPaisSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.EmisorPais), 500, string.Empty);
                roComprobanteSAT["ReceptorRFCSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC), 500, string.Empty);
                roComprobanteSAT["ReceptorRazonSocialSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), 500, string.Empty);
                roComprobanteSAT["ReceptorCalleSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), 500, string.Empty);
                roComprobanteSAT["ReceptorCodigoPostalSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorCodigoPostal), 500, string.Empty);
                roComprobanteSAT["ReceptorColoniaSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia), 500, string.Empty);
                roComprobanteSAT["ReceptorEstadoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), 500, string.Empty);
                roComprobanteSAT["ReceptorMunicipioSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), 500, string.Empty);
                roComprobanteSAT["ReceptorNoExteriorSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior), 500, string.Empty);
                roComprobanteSAT["ReceptorPaisSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), 500, string.Empty);
                roComprobanteSAT["SubtotalSAT"] = ComprobanteInfo.Subtotal;
                roComprobanteSAT["DescuentoSAT"] = ComprobanteInfo.Descuento;
                roComprobanteSAT["IvaSAT"] = ComprobanteInfo.Iva;
                roComprobanteSAT["TotalSAT"] = ComprobanteInfo.Total;
                roComprobanteSAT["FormaDePagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.FormaDePago), 500, string.Empty);
                roComprobanteSAT["ConfirmacionSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.Confirmacion), 255, string.Empty);
                roComprobanteSAT["TipoRelacionSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), 255, string.Empty);
                roComprobanteSAT["CfdiRelacionadoUUIDSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID), 4000, string.Empty);
                roComprobanteSAT["ReceptorResidenciafiscalSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), 255, string.Empty);
                roComprobanteSAT["ReceptorNumRegIdTribSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), 255, string.Empty);
                roComprobanteSAT["ReceptorUsoCFDISAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI), 255, string.Empty);
                roComprobanteSAT["SelloCFDSAT"] = Funciones.sqlEscape(ComprobanteInfo.SelloCFD);
                roComprobanteSAT["SATSelloSAT"] = Funciones.sqlEscape(ComprobanteInfo.SelloSAT);
                roComprobanteSAT["SATNoCertificadoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT), 500, string.Empty);
                roComprobanteSAT["CantidadConLetraSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), 500, string.Empty);
                roComprobanteSAT["CondicionesDePagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), 255, string.Empty);

                BooksList.Where(x => x.BookName == "gComprobanteSATENC")
                         .Select(x => x.DataContent)
                         .FirstOrDefault().Rows.Add(roComprobanteSAT);

                // detalle de comprobante
                if (ComprobanteInfo.Detalle != null && ComprobanteInfo.Detalle.Count > 0)
                {
                    // Each concept of the CFDI becomes a gComprobanteSATDET row. Its tax rows are
                    // added to their book first, but they share the current IdDetalleComprobante.
                    // The counter advances only after the detail row itself is added.
                    foreach (var item in ComprobanteInfo.Detalle)
                    {
                        DataRow rowDetalle = GetBookTable("gComprobanteSATDET").NewRow();

                        // Detail rows carry their header's IdComprobante offset as NUM_DOC, so
                        // InsertBooksSAT rebases them with the same base as their header.
                        rowDetalle["NUM_DOC"] = IdComprobante;
                        rowDetalle["CVE_BLOQ"] = Cve_Comprobante;
                        rowDetalle["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        rowDetalle["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                        rowDetalle["CONT_DET"] = 1;
                        // IdDet takes the detail counter, the same value copied into each
                        // Aud_ImpuestoProducto IdDetalle below.
                        rowDetalle["IdDet"] = IdDetalleComprobante;
                        rowDetalle["Cantidad"] = item.Cantidad;
                        rowDetalle["Descripcion"] = Funciones.StringLimit(Funciones.sqlEscape(item.Descripcion), 500, string.Empty);
                        rowDetalle["Importe"] = item.Importe;
                        rowDetalle["noIdentificacion"] = Funciones.StringLimit(Funciones.sqlEscape(item.NoIdentificacion), 500, string.Empty);
                        rowDetalle["unidad"] = Funciones.StringLimit(Funciones.sqlEscape(item.Unidad), 500, string.Empty);
                        rowDetalle["valorUnitario"] = item.valorUnitario;
                        rowDetalle["ClaveProducto"] = Funciones.StringLimit(Funciones.sqlEscape(item.Clave), 500, string.Empty);
                        rowDetalle["ClaveProdServ"] = Funciones.StringLimit(Funciones.sqlEscape(item.ClaveProdServ), 500, string.Empty);
                        rowDetalle["ClaveUnidad"] = Funciones.StringLimit(Funciones.sqlEscape(item.ClaveUnidad), 500, string.Empty);
                        rowDetalle["DescuentoConcepto"] = item.DescuentoC;
                        rowDetalle["TrasladoBase"] = item.Tras_Base;
                        rowDetalle["TrasladoImpuesto"] = Funciones.StringLimit(Funciones.sqlEscape(item.Tras_Impuesto), 500, string.Empty);
                        rowDetalle["TrasladoTipoFactor"] = Funciones.StringLimit(Funciones.sqlEscape(item.Tras_TipoFactor), 500, string.Empty);
                        rowDetalle["TrasladoTasaoCuota"] = item.Tras_TasaoCuota;
                        rowDetalle["TrasladoImporte"] = item.Tras_Importe;
                        rowDetalle["IvaTraslado"] = item.Tras_Iva;
                        rowDetalle["IEPSTraslado"] = item.Tras_IEPS;
                        rowDetalle["RetencionBase"] = item.Ret_Base;
                        rowDetalle["RetencionImpuesto"] = Funciones.StringLimit(Funciones.sqlEscape(item.Ret_Impuesto), 500, string.Empty);
                        rowDetalle["RetencionTipoFactor"] = Funciones.StringLimit(Funciones.sqlEscape(item.Ret_TipoFactor), 500, string.Empty);
                        rowDetalle["RetencionTasaoCuota"] = item.Ret_TasaoCuota;
                        rowDetalle["RetencionImporte"] = item.Ret_Importe;

                        #region impuesto de producto
                        if (item.Impuesto != null && item.Impuesto.Count > 0)
                        {
                            foreach (var detImp in item.Impuesto)
                            {
                                // row, first declared for the master, is reused for every later
                                // table. Each use starts with NewRow, so no values carry over from
                                // the previous table.
                                row = GetBookTable("Aud_ImpuestoProducto").NewRow();
                                row["CVE_BLOQ"] = Cve_ImpuestoProducto;
                                row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                                row["CONT_ENC"] = 1;
                                row["NUMDOCPADRE"] = 0;
                                row["BLQPADRE"] = 0;
                                row["Num_Doc"] = IdImpuestoProducto;
                                // Links the tax to the detail row staged in this iteration.
                                // InsertBooksSAT later adds the GetNextId base to it.
                                row["IdDetalle"] = IdDetalleComprobante;
                                row["Base"] = detImp.Base;
                                row["Importe"] = detImp.Importe;
                                row["Impuesto"] = detImp.Impuesto;
                                row["TasaOCuota"] = detImp.TasaOCuota;
                                row["Tipo"] = detImp.Tipo;
                                row["TipoFactor"] = detImp.TipoFactor;

                                GetBookTable("Aud_ImpuestoProducto").Rows.Add(row);
                                IdImpuestoProducto++;
                            }
                        }
                        #endregion

                        GetBookTable("gComprobanteSATDET").Rows.Add(rowDetalle);
                        IdDetalleComprobante++;
                    }
                }
                #endregion

                #region impuestos de traslados
                // Transferred taxes belong to the master: IdComprobante holds the IdMaestra
                // offset, which InsertBooksSAT rebases with the gMaestraSat folio rather than the
                // comprobante one. A null list makes foreach throw and aborts the CFDI.
                foreach (var item in ImpuestosTrasladados)
                {
                    row = GetBookTable("Aud_ImpuestosTraslados").NewRow();

                    row["NUM_DOC"] = IdImpuestoTras;
                    row["IdComprobante"] = IdMaestra;
                    row["CVE_BLOQ"] = Cve_ImpuestoTras;
                    row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                    row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                    row["NUMDOCPADRE"] = 0;
                    row["BLQPADRE"] = 0;
                    row["CONT_ENC"] = 1;
                    row["impuesto"] = Funciones.StringLimit(Funciones.sqlEscape(item.impuesto), 250, string.Empty);
                    row["tasa"] = item.tasa;
                    row["importe"] = item.importe;

                    GetBookTable("Aud_ImpuestosTraslados").Rows.Add(row);
                    IdImpuestoTras++;
                }
                #endregion

                #region impuestos de retenciones
                // Same layout as the transferred taxes, without the rate column. The link again
                // uses the IdMaestra offset, and a null list aborts the CFDI.
                foreach (var item in ImpuestosRetenidos)
                {
                    row = GetBookTable("Aud_ImpuestosRetenciones").NewRow();

                    row["NUM_DOC"] = IdImpuestoRet;
                    row["IdComprobante"] = IdMaestra;
                    row["CVE_BLOQ"] = Cve_ImpuestoRet;
                    row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                    row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                    row["NUMDOCPADRE"] = 0;
                    row["BLQPADRE"] = 0;
                    row["CONT_ENC"] = 1;
                    row["impuesto"] = Funciones.StringLimit(Funciones.sqlEscape(item.impuesto), 250, string.Empty);
                    row["importe"] = item.importe;

                    GetBookTable("Aud_ImpuestosRetenciones").Rows.Add(row);
                    IdImpuestoRet++;
                }
                #endregion

                #region pagos
                // Payments nest three levels deep: each ComplementosPagosPago row, then its
                // related documents and tax summaries, then each summary's withholdings and
                // transfers. A child stores its parent's offset in OperacionIdSAT as the parent
                // counter minus one, because that counter is incremented right after the parent
                // row is added.
                if (Pagos.Count > 0)
                {
                    foreach (var p in Pagos)
                    {
                        row = GetBookTable("ComplementosPagosPago").NewRow();

                        row["NUM_DOC"] = IdPago;
                        // The payment points at the master through the IdMaestra offset.
                        row["OperacionIdSAT"] = IdMaestra;
                        row["CVE_BLOQ"] = Cve_Pago;
                        row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                        row["NUMDOCPADRE"] = 0;
                        row["BLQPADRE"] = 0;
                        row["CONT_ENC"] = 1;
                        row["CadPagoSAT"] = Funciones.sqlEscape(p.CadPago);
                        row["CertPagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.CertPago), 500, string.Empty);
                        row["CtaBeneficiarioSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.CtaBeneficiario), 50, string.Empty);
                        row["CtaOrdenanteSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.CtaOrdenante), 50, string.Empty);
                        // The payment row stores the raw text of p.FechaPago, whereas the master
                        // received the parsed date above.
                        row["FechaPagoSAT"] = Funciones.sqlEscape(p.FechaPago);
                        row["FormaDePagoPSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.FormaDePagoP), 50, string.Empty);
                        row["MonedaPSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.MonedaP), 50, string.Empty);
                        row["MontoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.Monto), 50, string.Empty);
                        row["NomBancoOrdExtSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.NomBancoOrdExt), 300, string.Empty);
                        row["NumOperacionSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.NumOperacion), 100, string.Empty);
                        row["RFCSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.RFC), 50, string.Empty);
                        row["RfcEmisorCtaBenSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.RfcEmisorCtaBen), 50, string.Empty);
                        row["RfcEmisorCtaOrdSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.RfcEmisorCtaOrd), 50, string.Empty);
                        row["SelloPagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.SelloPago), 500, string.Empty);
                        row["TipoCadPagoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.TipoCadPago), 50, string.Empty);
                        row["TipoCambioPSAT"] = Funciones.StringLimit(Funciones.sqlEscape(p.TipoCambioP), 50, string.Empty);

                        GetBookTable("ComplementosPagosPago").Rows.Add(row);
                        // Incremented before the children, hence IdPago - 1 below. For example,
                        // with IdPago at 4 this payment gets NUM_DOC 4, the counter becomes 5, and
                        // each related document stores 5 - 1 = 4.
                        IdPago++;

                        //revisamos los documentos relacionados
                        foreach (var pd in p.Documentos)
                        {
                            // p.Documentos must not be null; a null list throws and aborts the
                            // CFDI with that message.
                            row = GetBookTable("ComplementosPagosDoctoRelacionado").NewRow();

                            row["NUM_DOC"] = IdPagoDocto;
                            row["OperacionIdSAT"] = IdPago - 1;
                            row["CVE_BLOQ"] = Cve_PagoDocto;
                            row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                            row["NUMDOCPADRE"] = 0;
                            row["BLQPADRE"] = 0;
                            row["CONT_ENC"] = 1;
                            row["FolioSAT"] = Funciones.StringLimit(Funciones.sqlEscape(pd.Folio), 50, string.Empty);
                            row["IdDocumentoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(pd.IdDocumento), 50, string.Empty);
                            row["ImpPagadoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(pd.ImpPagado), 50, string.Empty);
                            row["ImpSaldoAntSAT"] = Funciones.StringLimit(Funciones.sqlEscape(pd.ImpSaldoAnt), 50, string.Empty);
                            row["ImpSaldoInsolutoSAT"] = Funciones.StringLimit(Funciones.sqlEscape(pd.ImpSaldoInsoluto), 50, string.Empty);
                            row["MetodoDePagoDRSAT"] = Funciones.StringLimit(Funciones.sqlEscape(pd.MetodoDePagoDR), 50, string.Empty);
                            row["MonedaDRSAT"] = Funciones.StringLimit(Funciones.sqlEscape(pd.MonedaDR), 50, string.Empty);
                            row["NumParcialidadSAT"] = Funciones.StringLimit(Funciones.sqlEscape(pd.NumParcialidad), 50, string.Empty);
                            row["SerieSAT"] = Funciones.StringLimit(Funciones.sqlEscape(pd.Serie), 50, string.Empty);
                            row["TipoCambioDRSAT"] = Funciones.StringLimit(Funciones.sqlEscape(pd.TipoCambioDR), 50, string.Empty);

                            GetBookTable("ComplementosPagosDoctoRelacionado").Rows.Add(row);
                            IdPagoDocto++;
                        }

                        //revisamos los impuestos del pago
                        if (p.Impuestos != null)
                        {
                            // Impuestos itself is optional. When it is present, each summary's
                            // Retenciones and Traslados lists must not be null, because both are
                            // iterated without a check.
                            foreach (var pi in p.Impuestos)
                            {
                                row = GetBookTable("ComplementosPagosImpuestos").NewRow();

                                row["NUM_DOC"] = IdPagoImpuesto;
                                row["OperacionIdSAT"] = IdPago - 1;
                                row["CVE_BLOQ"] = Cve_PagoImpuesto;
                                row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                                row["NUMDOCPADRE"] = 0;
                                row["BLQPADRE"] = 0;
                                row["CONT_ENC"] = 1;
                                // The tax summary totals are copied as strings with no length cap,
                                // unlike most payment fields above.
                                row["TotalImpuestosRetenidosSAT"] = Funciones.sqlEscape(pi.TotalImpuestosRetenidos);
                                row["TotalImpuestosTrasladadosSAT"] = Funciones.sqlEscape(pi.TotalImpuestosTrasladados);

                                GetBookTable("ComplementosPagosImpuestos").Rows.Add(row);
                                // Advanced before the withholdings and transfers, so both store
                                // IdPagoImpuesto - 1, the summary just added. InsertBooksSAT
                                // rebases them with the ComplementosPagosImpuestosSAT folio.
                                IdPagoImpuesto++;

                                //revisamos las retenciones del pago
                                foreach (var pr in pi.Retenciones)
                                {
                                    row = GetBookTable("ComplementosPagosRetencion").NewRow();

                                    row["NUM_DOC"] = IdPagoRet;
                                    row["OperacionIdSAT"] = IdPagoImpuesto - 1;
                                    row["CVE_BLOQ"] = Cve_PagoRet;
                                    row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                    row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                                    row["NUMDOCPADRE"] = 0;
                                    row["BLQPADRE"] = 0;
                                    row["CONT_ENC"] = 1;
                                    row["ImporteSAT"] = Funciones.sqlEscape(pr.Importe);
                                    row["ImpuestoSAT"] = Funciones.sqlEscape(pr.Impuesto);

                                    GetBookTable("ComplementosPagosRetencion").Rows.Add(row);
                                    IdPagoRet++;
                                }

                                //revisamos los traslados del pago
                                foreach (var pt in pi.Traslados)
                                {
                                    row = GetBookTable("ComplementosPagosTraslado").NewRow();

                                    row["NUM_DOC"] = IdPagoTras;
                                    row["OperacionIdSAT"] = IdPagoImpuesto - 1;
                                    row["CVE_BLOQ"] = Cve_PagoTras;
                                    row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                    row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                                    row["NUMDOCPADRE"] = 0;
                                    row["BLQPADRE"] = 0;
                                    row["CONT_ENC"] = 1;
                                    row["ImporteSAT"] = Funciones.sqlEscape(pt.Importe);
                                    row["ImpuestoSAT"] = Funciones.sqlEscape(pt.Impuesto);
                                    row["TasaOCuotaSAT"] = Funciones.sqlEscape(pt.TasaOCuota);
                                    row["TipoFactorSAT"] = Funciones.sqlEscape(pt.TipoFactor);

                                    GetBookTable("ComplementosPagosTraslado").Rows.Add(row);
                                    IdPagoTras++;
                                }
                            }
                        }
                    }
                }
                #endregion

                #region comercio exterior
                // Foreign-trade complements are optional. Each one reads Propietario, Emisor,
                // Receptor and Destinatario with their Domicilio, and Mercancias with their
                // DescripcionesEspecificas, without null checks. Any of them being missing throws
                // and aborts the CFDI.
                if (ComercioExterior != null && ComercioExterior.Count > 0)
                {
                    foreach (var ce in ComercioExterior)
                    {
                        row = GetBookTable("ComercioExteriorSAT").NewRow();

                        row["NUM_DOC"] = IdComercioExteriorSAT;
                        row["OperacionIdSAT"] = IdMaestra;
                        row["CVE_BLOQ"] = Cve_ComercioExteriorSAT;
                        row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                        row["NUMDOCPADRE"] = 0;
                        row["BLQPADRE"] = 0;
                        row["CONT_ENC"] = 1;
                        row["VersionSAT"] = Funciones.sqlEscape(ce.Version);
                        row["TipoOperacionSAT"] = Funciones.sqlEscape(ce.TipoOperacion);
                        row["ClaveDePedimentoSAT"] = Funciones.sqlEscape(ce.ClaveDePedimento);
                        row["NumCertificadoOrigenSAT"] = Funciones.sqlEscape(ce.NumCertificadoOrigen);
                        row["NumeroExportadorConfiableSAT"] = Funciones.sqlEscape(ce.NumeroExportadorConfiable);
                        row["IncotermSAT"] = Funciones.sqlEscape(ce.Incoterm);
                        row["MotivoTrasladoSAT"] = Funciones.sqlEscape(ce.MotivoTraslado);
                        // Null certificate and subdivision values are stored as 0.
                        row["CertificadoOrigenSAT"] = ce.CertificadoOrigen ?? 0;
                        row["SubdivisionSAT"] = ce.Subdivision ?? 0;
                        // A zero USD exchange rate is stored as 1.
                        row["TipoCambioUSDSAT"] = ce.TipoCambioUSD != decimal.Zero ? ce.TipoCambioUSD : decimal.One;
                        row["TotalUSDSAT"] = ce.TotalUSD != decimal.Zero ? ce.TotalUSD : decimal.Zero;
                        row["ObservacionesSAT"] = Funciones.sqlEscape(ce.Observaciones);
                        row["PropietarioNumRegIdTribSAT"] = Funciones.sqlEscape(ce.Propietario.NumRegIdTrib);
                        row["PropietarioResidenciaFiscalSAT"] = Funciones.sqlEscape(ce.Propietario.ResidenciaFiscal);
                        row["EmisorCurpSAT"] = Funciones.sqlEscape(ce.Emisor.Curp);
                        row["EmisorCalleSAT"] = Funciones.sqlEscape(ce.Emisor.Domicilio.Calle);
                        row["EmisorNumeroExteriorSAT"] = Funciones.sqlEscape(ce.Emisor.Domicilio.NumeroExterior);
                        row["EmisorNumeroInteriorSAT"] = Funciones.sqlEscape(ce.Emisor.Domicilio.NumeroInterior);
                        row["EmisorColoniaSAT"] = Funciones.sqlEscape(ce.Emisor.Domicilio.Colonia);
                        row["EmisorLocalidadSAT"] = Funciones.sqlEscape(ce.Emisor.Domicilio.Localidad);
                        row["EmisorReferenciaSAT"] = Funciones.sqlEscape(ce.Emisor.Domicilio.Referencia);
                        row["EmisorMunicipioSAT"] = Funciones.sqlEscape(ce.Emisor.Domicilio.Municipio);
                        row["EmisorEstadoSAT"] = Funciones.sqlEscape(ce.Emisor.Domicilio.Estado);
                        row["EmisorPaisSAT"] = Funciones.sqlEscape(ce.Emisor.Domicilio.Pais);
                        row["EmisorCodigoPostalSAT"] = Funciones.sqlEscape(ce.Emisor.Domicilio.CodigoPostal);
                        row["ReceptorCurpSAT"] = Funciones.sqlEscape(ce.Receptor.Curp);
                        row["ReceptorNumRegIdTribSAT"] = Funciones.sqlEscape(ce.Receptor.NumRegIdTrib);
                        row["ReceptorCalleSAT"] = Funciones.sqlEscape(ce.Receptor.Domicilio.Calle);
                        row["ReceptorNumeroExteriorSAT"] = Funciones.sqlEscape(ce.Receptor.Domicilio.NumeroExterior);
                        row["ReceptorNumeroInteriorSAT"] = Funciones.sqlEscape(ce.Receptor.Domicilio.NumeroInterior);
                        row["ReceptorColoniaSAT"] = Funciones.sqlEscape(ce.Receptor.Domicilio.Colonia);
                        row["ReceptorLocalidadSAT"] = Funciones.sqlEscape(ce.Receptor.Domicilio.Localidad);
                        row["ReceptorReferenciaSAT"] = Funciones.sqlEscape(ce.Receptor.Domicilio.Referencia);
                        row["ReceptorMunicipioSAT"] = Funciones.sqlEscape(ce.Receptor.Domicilio.Municipio);
                        row["ReceptorEstadoSAT"] = Funciones.sqlEscape(ce.Receptor.Domicilio.Estado);
                        row["ReceptorPaisSAT"] = Funciones.sqlEscape(ce.Receptor.Domicilio.Pais);
                        row["ReceptorCodigoPostalSAT"] = Funciones.sqlEscape(ce.Receptor.Domicilio.CodigoPostal);
                        row["DestinatarioCurpSAT"] = Funciones.sqlEscape(ce.Destinatario.Curp);
                        row["DestinatarioNumRegIdTribSAT"] = Funciones.sqlEscape(ce.Destinatario.NumRegIdTrib);
                        row["DestinatarioRfcSAT"] = Funciones.sqlEscape(ce.Destinatario.Rfc);
                        row["DestinatarioNombreSAT"] = Funciones.sqlEscape(ce.Destinatario.Nombre);
                        row["DestinatarioCalleSAT"] = Funciones.sqlEscape(ce.Destinatario.Domicilio.Calle);
                        row["DestinatarioNumeroExteriorSAT"] = Funciones.sqlEscape(ce.Destinatario.Domicilio.NumeroExterior);
                        row["DestinatarioNumeroInteriorSAT"] = Funciones.sqlEscape(ce.Destinatario.Domicilio.NumeroInterior);
                        row["DestinatarioColoniaSAT"] = Funciones.sqlEscape(ce.Destinatario.Domicilio.Colonia);
                        row["DestinatarioLocalidadSAT"] = Funciones.sqlEscape(ce.Destinatario.Domicilio.Localidad);
                        row["DestinatarioReferenciaSAT"] = Funciones.sqlEscape(ce.Destinatario.Domicilio.Referencia);
                        row["DestinatarioMunicipioSAT"] = Funciones.sqlEscape(ce.Destinatario.Domicilio.Municipio);
                        row["DestinatarioEstadoSAT"] = Funciones.sqlEscape(ce.Destinatario.Domicilio.Estado);
                        row["DestinatarioPaisSAT"] = Funciones.sqlEscape(ce.Destinatario.Domicilio.Pais);
                        row["DestinatarioCodigoPostalSAT"] = Funciones.sqlEscape(ce.Destinatario.Domicilio.CodigoPostal);

                        GetBookTable("ComercioExteriorSAT").Rows.Add(row);
                        // Incremented before the goods, so each goods row stores
                        // IdComercioExteriorSAT - 1, the complement just added.
                        IdComercioExteriorSAT++;

                        foreach (var mercancia in ce.Mercancias)
                        {
                            row = GetBookTable("ComercioExteriorMercanciaSAT").NewRow();

                            row["Num_Doc"] = IdComercioExteriorMercanciaSAT;
                            row["OperacionIdSAT"] = IdComercioExteriorSAT - 1;
                            row["CVE_BLOQ"] = Cve_ComercioExteriorMercanciaSAT;
                            row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                            row["NUMDOCPADRE"] = 0;
                            row["BLQPADRE"] = 0;
                            row["CONT_ENC"] = 1;
                            row["NoIdentificacionSAT"] = Funciones.sqlEscape(mercancia.NoIdentificacion);
                            row["FraccionArancelariaSAT"] = Funciones.sqlEscape(mercancia.FraccionArancelaria);
                            row["UnidadAduanaSAT"] = Funciones.sqlEscape(mercancia.UnidadAduana);
                            row["CantidadAduanaSAT"] = mercancia.CantidadAduana;
                            row["ValorUnitarioAduanaSAT"] = mercancia.ValorUnitarioAduana;
                            row["ValorDolaresSAT"] = mercancia.ValorDolares;

                            GetBookTable("ComercioExteriorMercanciaSAT").Rows.Add(row);
                            // The goods counter advances before the specific descriptions, which
                            // therefore link through IdComercioExteriorMercanciaSAT - 1.
                            IdComercioExteriorMercanciaSAT++;

                            foreach (var descripcion in mercancia.DescripcionesEspecificas)
                            {
                                row = GetBookTable("MercanciaDescripcionEspecificaSAT").NewRow();

                                row["NUM_DOC"] = IdMercanciaDescripcionEspecificaSAT;
                                row["OperacionIdSAT"] = IdComercioExteriorMercanciaSAT - 1;
                                row["CVE_BLOQ"] = Cve_MercanciaDescripcionEspecificaSAT;
                                row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                                row["NUMDOCPADRE"] = 0;
                                row["BLQPADRE"] = 0;
                                row["CONT_ENC"] = 1;
                                row["MarcaSAT"] = Funciones.sqlEscape(descripcion.Marca);
                                row["ModeloSAT"] = Funciones.sqlEscape(descripcion.Modelo);
                                row["SubModeloSAT"] = Funciones.sqlEscape(descripcion.SubModelo);
                                row["NumeroSerieSAT"] = Funciones.sqlEscape(descripcion.NumeroSerie);

                                GetBookTable("MercanciaDescripcionEspecificaSAT").Rows.Add(row);
                                IdMercanciaDescripcionEspecificaSAT++;
                            }
                        }
                    }
                }
                #endregion

                #region addendasMISATIX

                // Staged only when IsMISATIX is set and the addenda has a non-empty numOrden. The
                // row has no link column; UUIDSAT carries the addenda's own UUID.
                if (IsMISATIX && AddendanumOrden != null && !string.IsNullOrEmpty(AddendanumOrden.numOrden))
                {
                    row = GetBookTable("AddendaNumOrdenSAT").NewRow();

                    row["NUM_DOC"] = IdnumOrden;
                    row["CVE_BLOQ"] = Cve_numOrden;
                    row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                    row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                    row["NUMDOCPADRE"] = 0;
                    row["BLQPADRE"] = 0;
                    row["CONT_ENC"] = 1;
                    row["numOrdenSAT"] = AddendanumOrden.numOrden;
                    row["UUIDSAT"] = AddendanumOrden.UUID;

                    GetBookTable("AddendaNumOrdenSAT").Rows.Add(row);

                    IdnumOrden++;
                }
                #endregion

                #region Vales de Despensa

                // The voucher header is staged only when at least one detail exists. The header
                // counter advances before the detail loop.
                if (ValesDeDespensa != null && ValesDeDespensa.Detalles != null && ValesDeDespensa.Detalles.Count > 0)
                {
                    DataRow row1 = GetBookTable("ValesDeDespensaSAT").NewRow();

                    row1["NUM_DOC"] = IdValesDeDespensa;
                    row1["CVE_BLOQ"] = Cve_ValesDeDespensa;
                    row1["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                    row1["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                    row1["NUMDOCPADRE"] = 0;
                    row1["BLQPADRE"] = 0;
                    row1["CONT_ENC"] = 1;
                    row1["versionSAT"] = ValesDeDespensa.version;
                    row1["tipoOperacionSAT"] = ValesDeDespensa.tipoOperacion;
                    row1["registroPatronalSAT"] = ValesDeDespensa.registroPatronal;
                    row1["numeroDeCuentaSAT"] = ValesDeDespensa.numeroDeCuenta;
                    row1["totalSAT"] = ValesDeDespensa.total;
                    row1["UUIDSAT"] = ValesDeDespensa.UUID;

                    GetBookTable("ValesDeDespensaSAT").Rows.Add(row1);

                    IdValesDeDespensa++;

                    foreach (CLS_ValesDeDespensaDET_Info D in ValesDeDespensa.Detalles)
                    {
                        row1 = GetBookTable("ValesDeDespensaSATDET").NewRow();

                        row1["NUM_DOC"] = IdValesDeDespensaDET;
                        row1["Num_Doc"] = IdValesDeDespensa - 1;
                        row1["CVE_BLOQ"] = Cve_ValesDeDespensaDET;
                        row1["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        row1["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                        row1["CONT_DET"] = 1;
                        row1["identificadorSAT"] = Funciones.sqlEscape(D.identificador);
                        row1["fechaSAT"] = D.fecha;
                        row1["rfcSAT"] = Funciones.sqlEscape(D.rfc);
                        row1["curpSAT"] = Funciones.sqlEscape(D.curp);
                        row1["nombreSAT"] = Funciones.sqlEscape(D.nombre);
                        row1["numSeguridadSocialSAT"] = Funciones.sqlEscape(D.numSeguridadSocial);
                        row1["importeSAT"] = D.importe;

                        GetBookTable("ValesDeDespensaSATDET").Rows.Add(row1);

                        IdValesDeDespensaDET++;
                    }
                }
                #endregion

                #region Estado de Cuenta Combustble
                // Staged whenever the object is not null, regardless of
                // IsNullEstadoDeCuentaCombustible and the configuration flag. InsertBooksSAT
                // uploads the row only when both allow it.
                if (EstadoDeCuentaCombustible != null)
                {
                    row = GetBookTable("EstadoDeCuentaCombustibleSAT").NewRow();

                    row["NUM_DOC"] = IdEstadoDeCuentaCombustible;
                    row["CVE_BLOQ"] = Cve_EstadoDeCuentaCombustible;
                    row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                    row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                    row["NUMDOCPADRE"] = 0;
                    row["BLQPADRE"] = 0;
                    row["CONT_ENC"] = 1;
                    // Fuel statement values are copied as given. The row carries its own UUID and
                    // has no link column to the master.
                    row["TipoOperacion"] = EstadoDeCuentaCombustible.TipoOperacion;
                    row["NumeroDeCuenta"] = EstadoDeCuentaCombustible.NumeroDeCuenta;
                    row["SubTotal"] = EstadoDeCuentaCombustible.SubTotal;
                    row["Total"] = EstadoDeCuentaCombustible.Total;
                    row["UUID"] = EstadoDeCuentaCombustible.UUID;

                    GetBookTable("EstadoDeCuentaCombustibleSAT").Rows.Add(row);

                    IdEstadoDeCuentaCombustible++;
                }
                #endregion

                // The master and comprobante counters advance once per CFDI, and only when nothing
                // above threw. The next CFDI's headers and all their children then link to the new
                // values.
                IdMaestra++;
                IdComprobante++;

                return string.Empty;
            }
            catch (Exception ex)
            {
                // The message is the only failure signal. An empty return means the CFDI was
                // staged completely.
                return ex.Message;
            }
        }

        /// <summary>
        /// Guarda los registros de las bitacoras por cada archivo creado en una importacion
        /// </summary>
        /// <param name="Mssg">Mensaje de informacion del movimiento realizado</param>
        public void InsertBitacoraSAT(string Mssg)
        {
            try
            {
                // Rebases the staged gBitacoraSAT rows and uploads them. GetFolio supplies the
                // NUM_DOC base. GetFolioOnly on gMaestraSat supplies LastNumDoc, from which the
                // master each log row refers to is derived. Any error, including a missing
                // gBitacoraSAT book or a failed bulk copy, is swallowed by the empty catch, so
                // callers get no signal.
                CLS_gMaestraSAT_DAL Folios = new CLS_gMaestraSAT_DAL();
                IdBitacora = Folios.GetFolio("gBitacoraSAT", IdBitacora);

                //Este valor se utilizara paa asignar el IdgMaestra hasta el momento en que se inserten
                int LastNumDoc = Folios.GetFolioOnly("gMaestraSat");

                //Por cada comprobante realizamos varios registros de encabezado
                int countReg = BooksList.Where(x => x.BookName == "gBitacoraSAT")
                            .Select(x => x.DataContent)
                            .FirstOrDefault().Rows.Count;

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "gBitacoraSAT")
                            .Select(x => x.DataContent)
                            .FirstOrDefault().Rows)
                {
                    //Cuando es un valor negativo, se conserva y en la inserccion se invierte
                    int IdgMaestra = rw["IdgMaestraSAT"] != DBNull.Value ? Convert.ToInt32(rw["IdgMaestraSAT"].ToString()) : 0;

                    // countReg starts at the row count and drops by one per row. With Mssg "OK"
                    // the rows therefore get LastNumDoc - n, LastNumDoc - n + 1, and so on: for 3
                    // rows and LastNumDoc 120 that is 117, 118 and 119. Any other Mssg writes 0.
                    rw["NUM_DOC"] = IdBitacora + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    // An existing non-empty MessageSAT is kept; Mssg fills only the null or empty
                    // ones.
                    rw["MessageSAT"] = (rw["MessageSAT"] != DBNull.Value && !string.IsNullOrEmpty(rw["MessageSAT"].ToString()))
                                        ? rw["MessageSAT"] : Mssg;
                    // The comparison with "OK" is exact and case-sensitive, so "ok" gives 0.
                    rw["IdgMaestraSAT"] = Mssg == "OK" ? LastNumDoc - countReg : 0;

                    //Si el valor es - se resta y se convierte a +
                    if (IdgMaestra < 0)
                    {
                        rw["IdgMaestraSAT"] = IdgMaestra * -1;
                    }

                    countReg--;
                }

                //Hacemos el bulk insert
                BulkIns(BitacoraTableName, BooksList
                            .Where(x => x.BookName == "gBitacoraSAT")
                            .Select(x => x.DataContent)
                            .FirstOrDefault());
            }
            catch { }
        }

        /// <summary>
        /// Guarda los registros de los CFDIs en base a los datos de la lista BooksList
        /// </summary>
        /// <returns>Mensaje de exito o error</returns>
        public string InsertBooksSAT()
        {
            // Turns the staged offsets into final keys and uploads every book. Folios are fetched
            // first. Then each table's NUM_DOC and link columns are increased by the matching
            // base, and finally BulkIns runs table by table. A second call on the same BooksList
            // would add the bases again, so each filled BooksList is inserted once.
            try
            {
                //OBTENEMOS LOS IDENTIFICADORES DEFINITIVOS
                CLS_gMaestraSAT_DAL Folios = new CLS_gMaestraSAT_DAL();
                // Each counter is passed to GetFolio and replaced by the base it returns. From
                // here on the Id* properties hold bases, not offsets.
                IdMaestra = Folios.GetFolio("gMaestraSat", IdMaestra);
                IdComprobante = Folios.GetFolio("gComprobanteSATENC", IdComprobante);
                // The detail base comes from GetNextId on the detail table name that CLS_MAESTRA
                // gives for gComprobanteSATENC, not from GetFolio. The staged counter value is not
                // passed to it.
                IdDetalleComprobante = Folios.GetNextId(new CLS_MAESTRA()
                                                                 .GetDetailTableName("gComprobanteSATENC")
                                                               );
                IdImpuestoProducto = Folios.GetFolio("Aud_ImpuestoProducto", IdImpuestoProducto);
                IdImpuestoTras = Folios.GetFolio("Aud_ImpuestosTraslados", IdImpuestoTras);
                IdImpuestoRet = Folios.GetFolio("Aud_ImpuestosRetenciones", IdImpuestoRet);
                IdPago = Folios.GetFolio("ComplementosPagosPagoSAT", IdPago);
                IdPagoDocto = Folios.GetFolio("ComplementosPagosDoctoRelacionadoSAT", IdPagoDocto);
                IdPagoImpuesto = Folios.GetFolio("ComplementosPagosImpuestosSAT", IdPagoImpuesto);
                IdPagoTras = Folios.GetFolio("ComplementosPagosTrasladoSAT", IdPagoTras);
                IdPagoRet = Folios.GetFolio("ComplementosPagosRetencionSAT", IdPagoRet);
                IdRecibo = Folios.GetFolio("gRecibosSAT", IdRecibo);
                IdComercioExteriorSAT = Folios.GetFolio("ComercioExteriorSAT", IdComercioExteriorSAT);
                IdComercioExteriorMercanciaSAT = Folios.GetFolio("ComercioExteriorMercanciaSAT", IdComercioExteriorMercanciaSAT);
                IdMercanciaDescripcionEspecificaSAT = Folios.GetFolio("MercanciaDescripcionEspecificaSAT", IdMercanciaDescripcionEspecificaSAT);

                #region addendasMISATIX

                // The addenda folio is fetched only when IsMISATIX is set, matching the rebase and
                // upload further down.
                if (IsMISATIX)
                {
                    IdnumOrden = Folios.GetFolio("AddendaNumOrdenSAT", IdnumOrden);
                }
                #endregion

                #region Vales de Despensa

                // Header and detail vouchers share one base. Only the ValesDeDespensaSAT folio is
                // requested, and the detail counter is overwritten with it.
                IdValesDeDespensa = Folios.GetFolio("ValesDeDespensaSAT", IdValesDeDespensa);
                IdValesDeDespensaDET = IdValesDeDespensa;
                #endregion

                #region Estado de Cuenta Combustible
                // The fuel statement folio is skipped when IsNullEstadoDeCuentaCombustible is set.
                // The rebase and upload below additionally need the configuration flag.
                if (!IsNullEstadoDeCuentaCombustible)
                {
                    IdEstadoDeCuentaCombustible = Folios.GetFolio("EstadoDeCuentaCombustibleSAT", IdEstadoDeCuentaCombustible);
                }
                #endregion

                //ACTUALIZACAOMOS LA PRIMARY KEY DE CADA REGISTRO POR SU NUMERO DE DOCUMENTO
                foreach (DataRow rw in BooksList.Where(x => x.BookName == "gMaestraSat")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    // gMaestraSat offsets become final numbers; for example, offset 2 with base
                    // 500 becomes 502. Every link to the master below is rebased with this same
                    // base, so children keep pointing at the same row. Every book read here
                    // without a condition must exist in BooksList, or FirstOrDefault yields null
                    // and Rows throws.
                    rw["Num_doc"] = IdMaestra + Convert.ToInt32(rw["Num_doc"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "gComprobanteSATENC")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    // The header's Num_Doc uses the comprobante base, while its link to the master
                    // uses the master base.
                    rw["Num_Doc"] = IdComprobante + Convert.ToInt32(rw["Num_Doc"].ToString());
                    rw["IdgMaestraSAT"] = IdMaestra + Convert.ToInt32(rw["IdgMaestraSAT"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "gComprobanteSATDET")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    // Detail rows hold their header's offset, so the comprobante base keeps them
                    // under the right header.
                    rw["NUM_DOC"] = IdComprobante + Convert.ToInt32(rw["NUM_DOC"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "Aud_ImpuestoProducto")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["Num_Doc"] = IdImpuestoProducto + Convert.ToInt32(rw["Num_Doc"].ToString());
                    // IdDetalle, the link to a detail row, is rebased with the GetNextId base.
                    rw["IdDetalle"] = IdDetalleComprobante + Convert.ToInt32(rw["IdDetalle"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "Aud_ImpuestosTraslados")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdImpuestoTras + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    // Tax rows link to the master, so IdComprobante takes the master base here.
                    rw["IdComprobante"] = IdMaestra + Convert.ToInt32(rw["IdComprobante"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "Aud_ImpuestosRetenciones")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdImpuestoRet + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    rw["IdComprobante"] = IdMaestra + Convert.ToInt32(rw["IdComprobante"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "ComplementosPagosPago")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdPago + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    // Payments link to the master. Related documents and summaries below link to a
                    // payment and use the payment base.
                    rw["OperacionIdSAT"] = IdMaestra + Convert.ToInt32(rw["OperacionIdSAT"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "ComplementosPagosDoctoRelacionado")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdPagoDocto + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    rw["OperacionIdSAT"] = IdPago + Convert.ToInt32(rw["OperacionIdSAT"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "ComplementosPagosImpuestos")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdPagoImpuesto + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    rw["OperacionIdSAT"] = IdPago + Convert.ToInt32(rw["OperacionIdSAT"].ToString());
                }

                foreach (DataRow rw in BooksList
                           .Where(x => x.BookName == "ComplementosPagosTraslado")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdPagoTras + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    // Transfers and withholdings link to a tax summary and use the
                    // ComplementosPagosImpuestosSAT base.
                    rw["OperacionIdSAT"] = IdPagoImpuesto + Convert.ToInt32(rw["OperacionIdSAT"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "ComplementosPagosRetencion")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdPagoRet + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    rw["OperacionIdSAT"] = IdPagoImpuesto + Convert.ToInt32(rw["OperacionIdSAT"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "gRecibosSAT")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdRecibo + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    // Receipt rows link through ComprobanteIdSAT to a comprobante header and use
                    // the comprobante base.
                    rw["ComprobanteIdSAT"] = IdComprobante + Convert.ToInt32(rw["ComprobanteIdSAT"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "ComercioExteriorSAT")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdComercioExteriorSAT + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    // Foreign-trade rows link to the master. Goods rows below link to a complement
                    // and use the complement base.
                    rw["OperacionIdSAT"] = IdMaestra + Convert.ToInt32(rw["OperacionIdSAT"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "ComercioExteriorMercanciaSAT")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["Num_Doc"] = IdComercioExteriorMercanciaSAT + Convert.ToInt32(rw["Num_Doc"].ToString());
                    rw["OperacionIdSAT"] = IdComercioExteriorSAT + Convert.ToInt32(rw["OperacionIdSAT"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "MercanciaDescripcionEspecificaSAT")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdMercanciaDescripcionEspecificaSAT + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    // Specific descriptions were built with a goods offset, so they are rebased with
                    // the goods base.
                    rw["OperacionIdSAT"] = IdComercioExteriorMercanciaSAT + Convert.ToInt32(rw["OperacionIdSAT"].ToString());
                }

                #region addendasMISATIX

                if (IsMISATIX)
                {
                    foreach (DataRow rw in BooksList.Where(x => x.BookName == "AddendaNumOrdenSAT")
                               .Select(x => x.DataContent)
                               .FirstOrDefault().Rows)
                    {
                        // A DBNull NUM_DOC counts as offset 0 here. In the other loops, DBNull
                        // gives an empty string and Convert.ToInt32 throws.
                        rw["NUM_DOC"] = IdnumOrden + (rw["NUM_DOC"] != DBNull.Value ? Convert.ToInt32(rw["NUM_DOC"].ToString()) : 0);
                    }
                }
                #endregion

                #region Vales de Despensa

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "ValesDeDespensaSAT")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    rw["NUM_DOC"] = IdValesDeDespensa + Convert.ToInt32(rw["NUM_DOC"].ToString());
                }

                foreach (DataRow rw in BooksList.Where(x => x.BookName == "ValesDeDespensaSATDET")
                           .Select(x => x.DataContent)
                           .FirstOrDefault().Rows)
                {
                    // Detail voucher rows are rebased with the header folio, because
                    // IdValesDeDespensaDET was set to it above.
                    rw["Num_Doc"] = IdValesDeDespensaDET + Convert.ToInt32(rw["Num_Doc"].ToString());
                }
                #endregion

                #region Estado de Cuenta Combustible
                // The general configuration is read on every call and kept in generalConfig. Its
                // EstadoDeCuentaCombustible flag, together with IsNullEstadoDeCuentaCombustible,
                // decides whether the fuel statement rows are rebased and uploaded. When the flag
                // is off, staged fuel rows are not inserted.
                generalConfig = generalConfigBAL.GetGeneralConfigInfo();

                if (generalConfig.EstadoDeCuentaCombustible && !IsNullEstadoDeCuentaCombustible)
                {
                    foreach (DataRow rw in BooksList.Where(x => x.BookName == "EstadoDeCuentaCombustibleSAT")
                               .Select(x => x.DataContent)
                               .FirstOrDefault().Rows)
                    {
                        rw["NUM_DOC"] = IdEstadoDeCuentaCombustible + Convert.ToInt32(rw["NUM_DOC"].ToString());
                    }
                }
                #endregion

                //HACEMOS EL BULK INSERT
                BulkIns(MaestraTableName, BooksList.Where(x => x.BookName == "gMaestraSat")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                // Each BulkIns call, like the master copy just before this one, opens its own
                // connection and commits on its own, with no shared transaction. When one call
                // throws, the tables copied before it stay inserted and the method returns the
                // message. Parents are copied before their children in this sequence.
                BulkIns(ComprobanteTableName, BooksList.Where(x => x.BookName == "gComprobanteSATENC")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(ComprobanteDETTableName, BooksList.Where(x => x.BookName == "gComprobanteSATDET")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(ImpuestoProductoTableName, BooksList.Where(x => x.BookName == "Aud_ImpuestoProducto")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(ImpuestoTrasTableName, BooksList.Where(x => x.BookName == "Aud_ImpuestosTraslados")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(ImpuestoRetTableName, BooksList.Where(x => x.BookName == "Aud_ImpuestosRetenciones")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(PagoTableName, BooksList.Where(x => x.BookName == "ComplementosPagosPago")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(PagoDoctoTableName, BooksList.Where(x => x.BookName == "ComplementosPagosDoctoRelacionado")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(PagoImpuestoTableName, BooksList.Where(x => x.BookName == "ComplementosPagosImpuestos")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(PagoTrasTableName, BooksList.Where(x => x.BookName == "ComplementosPagosTraslado")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(PagoRetTableName, BooksList.Where(x => x.BookName == "ComplementosPagosRetencion")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(ReciboTableName, BooksList.Where(x => x.BookName == "gRecibosSAT")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(ComercioExteriorSATTableName, BooksList.Where(x => x.BookName == "ComercioExteriorSAT")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(ComercioExteriorMercanciaSATTableName, BooksList.Where(x => x.BookName == "ComercioExteriorMercanciaSAT")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                BulkIns(MercanciaDescripcionEspecificaSATTableName, BooksList.Where(x => x.BookName == "MercanciaDescripcionEspecificaSAT")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());

                #region addendasMISATIX

                // The addenda book is uploaded only with IsMISATIX, so numOrdenTableName and that
                // book are needed only then.
                if (IsMISATIX)
                {
                    BulkIns(numOrdenTableName, BooksList.Where(X => X.BookName == "AddendaNumOrdenSAT")
                                                .Select(x => x.DataContent)
                                                .FirstOrDefault());
                }
                #endregion

                #region Vales de Despensa
                // The voucher books are uploaded without a condition. They must exist in BooksList
                // even when empty, because BulkIns reads dt.Rows and a null table throws.
                BulkIns(ValesDeDespensaTableName, BooksList.Where(x => x.BookName == "ValesDeDespensaSAT")
                                                        .Select(x => x.DataContent)
                                                        .FirstOrDefault());
                BulkIns(ValesDeDespensaTableNameDET, BooksList.Where(x => x.BookName == "ValesDeDespensaSATDET")
                                                        .Select(x => x.DataContent)
                                                        .FirstOrDefault());
                #endregion

                #region Estado de Cuenta Combustible
                if (generalConfig.EstadoDeCuentaCombustible && !IsNullEstadoDeCuentaCombustible)
                {
                    BulkIns(EstadoDeCuentaCombustibleTableName, BooksList.Where(x => x.BookName == "EstadoDeCuentaCombustibleSAT")
                                                        .Select(x => x.DataContent)
                                                        .FirstOrDefault());
                }
                #endregion

                // An empty string reports that every book was rebased and uploaded.
                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// Realiza un insert a las tablas de la sesion actual
        /// </summary>
        /// <param name="tableName">Tabla para la insercion</param>
        /// <param name="dt">Informacion a insertar</param>
        public void BulkIns(string tableName, DataTable dt)
        {
            // Copies dt to tableName in a single batch of all its rows, with a 9999-second
            // timeout. The connection is opened from the global book connection string, not from
            // the ConnectionString property. Columns are matched by ordinal position because no
            // ColumnMappings are set, and errors are not caught here. An empty table gives
            // BatchSize 0, which SqlBulkCopy treats as one batch for everything.
            using (SqlBulkCopy bulkInsert = new SqlBulkCopy(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK))
            {
                bulkInsert.DestinationTableName = tableName; //TableName of Destination  
                bulkInsert.BatchSize = dt.Rows.Count;
                bulkInsert.BulkCopyTimeout = 9999;
                bulkInsert.WriteToServer(dt);
                bulkInsert.Close();
            }
        }

        /// <summary>
        /// Establece el importar como verdadero a un CFDI
        /// </summary>
        /// <param name="SessionId">ProcessId de la tabla udssat_procesos_sesion</param>
        /// <param name="UUIDs">UUIDs de los CFDIs separados por comas</param>
        /// <param name="Status">Status de los CFDIs</param>
        /// <returns>
        /// True cuando la importacion se guardó correctamente
        /// </returns>
        public bool SetCFDIStatusByUUIDs(int SessionId, string UUIDs, bool Status, string Mssg)
        {
            try
            {
                // Marks a set of the session's CFDIs as imported or not, and appends an Importado
                // marker to their URL. Input that is empty, or that yields no UUIDs, returns true
                // without touching the database.
                if (string.IsNullOrEmpty(UUIDs))
                {
                    return true;
                }

                // Accepts "a,b" as well as "'a','b'". SplitUUIDs strips the quotes and
                // GetUUIDsAsString quotes and escapes again, so both inputs produce IN ('a','b').
                List<string> uuidList = SplitUUIDs(UUIDs);
                if (uuidList.Count == 0)
                {
                    return true;
                }

                string uuidCriteria = string.Format(" and UUID in ({0})", GetUUIDsAsString(uuidList));

                // The marker is appended rather than replaced. With Mssg empty it is
                // "|Importado:OK"; otherwise it is "|Importado:" plus Mssg, capped at 100 with
                // "...".
                if (string.IsNullOrEmpty(Mssg))
                {
                    Mssg = "|Importado:OK";
                }
                else
                {
                    Mssg = Funciones.StringLimit("|Importado:" + Mssg, 100, "...");
                }

                // Imported takes Status, but the marker is added either way. GetDownloadedCFDIs
                // skips any URL containing Importado:, so a CFDI marked false also leaves the
                // pending batch. Under SQL Server's default setting, NULL concatenated with text
                // is NULL, so a NULL URL stays NULL.
                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(
                    string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("    update {1} set Imported={5}, URL = URL + '{4}' where SessionId = {2} {3} {0}", "\n", CFDITableName, SessionId, uuidCriteria, EscapeSqlValue(Mssg), Status ? 1 : 0) +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("END CATCH {0}", "\n"), GLOBAL.CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetCFDIStatusByUUIDs: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Recupera los UUIDs de los CFDIs que estan listos para importacion
        /// </summary>
        /// <param name="SessionId">ProcessId de la tabla udssat_procesos_sesion</param>
        /// <param name="CFDIType">Tipo de CFDI a recuperar Emitidos o Recibidos</param>
        /// <param name="Top">Numero de registros a recuperar</param>
        /// <returns>Datatable con informacion de los UUIDs listos para importacion</returns>
        public DataTable GetDownloadedCFDIs(int SessionId, int CFDIType, int Top)
        {
            try
            {
                // Returns up to Top CFDIs of the session and type that are downloaded, not
                // imported and carry no Importado: marker. NOT LIKE is not true for NULL, so a row
                // with a NULL URL is not returned. No ORDER BY is given, so SQL Server chooses
                // which rows fill the Top. Errors return null.
                return SqlHelper.ExecuteDatatable(
                    string.Format("select top {3} UUID, Cancelled, DateCancellation from {0} where SessionId = {1} and CFDIType = {2} and Downloaded = 1 and Imported=0 and URL not like '%Importado:%';",
                    CFDITableName, SessionId, CFDIType, Top), GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Recupera el UUID de un CFDI descargado
        /// </summary>
        /// <param name="SessionId">ProcessId de la tabla udssat_procesos_sesion</param>
        /// <param name="CFDIType">Tipo de CFDI a recuperar Emitidos o Recibidos</param>
        /// <param name="UUID">UUID del CFDI</param>
        /// <returns>Datatable con informacion del UUID descargado</returns>
        public DataTable GetDownloadedCFDIsByUUID(int SessionId, int CFDIType, string UUID)
        {
            try
            {
                // Matches the UUID exactly among the session's downloaded CFDIs of that type,
                // whatever their import state. An empty result means the UUID was not found.
                return SqlHelper.ExecuteDatatable(
                    string.Format("select UUID from {0} where SessionId = {1} and CFDIType = {2} and Downloaded = 1 and UUID='{3}';",
                    CFDITableName, SessionId, CFDIType, EscapeSqlValue(UUID)), GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex)
            {
                // The new exception carries only the original message text; the original exception
                // is not kept as InnerException.
                throw new Exception(string.Format("GetFoundedCFDIs: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Permite obtener los UUIDs de los CFDIs Emitidos/Recibidos de acuerdo al rango de fecha de facturacion
        /// </summary>
        /// <param name="fhaini">Fecha de inicio</param>
        /// <param name="fhafin">Fecha de fin</param>
        /// <param name="IsReceived">Si es CFDI Recibido este valor sera True</param>
        /// <returns>Datatable con los UUIDs insertados</returns>
        public DataTable GetCFDIsInserted(DateTime fhaini, DateTime fhafin, bool IsReceived)
        {
            try
            {
                CLS_MAESTRA _t = new CLS_MAESTRA();
                string gMaestraSAT = _t.GetHeaderTableName("gMaestraSAT");

                // dateadd(dd, datediff(dd, 0, x), 0) cuts a datetime to midnight, so the range
                // covers whole days with both ends included: fhaini at 10:30 and fhafin at 08:00
                // still cover all of both days. Received CFDIs are those with OrigenSAT
                // 'Proveedores', and issued ones are those with any other value. A NULL OrigenSAT
                // matches neither, and NUM_DOC must be positive.
                return SqlHelper.ExecuteDatatable(
                string.Format("select UUIDSAT from {0} where dateadd(dd, datediff(dd, 0, FechaFacturacionSAT), 0) >= dateadd(dd, datediff(dd, 0, '{1}'), 0) AND dateadd(dd, datediff(dd, 0, FechaFacturacionSAT), 0) <= dateadd(dd, datediff(dd, 0, '{2}'), 0) AND NUM_DOC > 0 AND OrigenSAT {3} 'Proveedores' ;", gMaestraSAT, fhaini.ToString("yyyy-MM-ddTHH:mm:ss"), fhafin.ToString("yyyy-MM-ddTHH:mm:ss"), IsReceived ? "=" : "<>"), LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetCFDIsInserted: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Verifica la existencia de un cfdi en tabla gMaestraSAT
        /// </summary>
        /// <param name="UUID">UUID del CFDI</param>
        /// <returns>True when UUID exist in table gMaestraSAT</returns>
        public bool ExistgMaestra(string UUID)
        {
            try
            {
                // Matches UUIDSAT exactly in gMaestraSAT, named literally. A null table from
                // SqlHelper becomes an exception rather than false, so false means only that the
                // query returned no rows.
                string queryString = string.Format("select UUIDSAT from gMaestraSAT where UUIDSAT='{0}';", EscapeSqlValue(UUID));

                DataTable dt = SqlHelper.ExecuteDatatable(queryString, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);

                if (dt == null)
                {
                    throw new Exception("Error en la consulta");
                }

                return dt.Rows.Count > 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetCFDIsInserted: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene el idmaestra de un cfdi en tabla gMaestraSAT
        /// </summary>
        /// <param name="UUID">UUID del CFDI</param>
        /// <returns>Retorna el idmaestra del CFDI</returns>
        public int GetIdMaestra(string UUID)
        {
            try
            {
                // Returns NUM_DOC of the first matching master row. The value 0 stands for a null
                // table, no row or a NULL value, while query errors are rethrown with the
                // GetIdMaestra prefix.
                string queryString = string.Format("select NUM_DOC from gMaestraSAT where UUIDSAT='{0}';", EscapeSqlValue(UUID));

                DataTable dt = SqlHelper.ExecuteDatatable(queryString, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);

                if (dt == null)
                {
                    return 0;
                }

                if (dt.Rows.Count == 0)
                {
                    return 0;
                }

                if (dt.Rows[0]["NUM_DOC"] == DBNull.Value)
                {
                    return 0;
                }

                return Convert.ToInt32(dt.Rows[0]["NUM_DOC"].ToString());
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetIdMaestra: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Verifica la existencia del xml de un cfdi en tabla gMaestraSAT
        /// </summary>
        /// <param name="UUID">UUID del CFDI</param>
        /// <returns>True when UUID exist in table gMaestraSAT with XML</returns>
        public static bool ExistXMLgMaestraSAT(string UUID)
        {
            try
            {
                // True only when the first matching row has a non-empty XMLSAT. BuildDataSATBooks
                // stores XML only for 36-character UUIDs, so masters it staged with another UUID
                // length start without XML and give false here.
                string queryString = string.Format("select XMLSAT from gMaestraSAT where UUIDSAT='{0}';", EscapeSqlValue(UUID));

                DataTable dt = SqlHelper.ExecuteDatatable(queryString, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);

                if (dt == null)
                {
                    return false;
                }

                if (dt.Rows.Count == 0)
                {
                    return false;
                }

                if (dt.Rows[0]["XMLSAT"] == DBNull.Value)
                {
                    return false;
                }

                if (string.IsNullOrEmpty(dt.Rows[0]["XMLSAT"].ToString()))
                {
                    return false;
                }

                return true;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExistXMLgMaestraSAT: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Actualiza el estatus de una lista de UUIDs a Cancelado
        /// </summary>
        /// <param name="UUIDs">Lista con UUID y fecha de cancelacion a actualizar</param>
        /// <returns>True cuando los datos se actualizaron correctamente</returns>
        public static bool SetStatusByUUIDs(List<string[]> UUIDs, string Mssg)
        {
            try
            {
                // Each item is [UUID, cancellation date]. An item with fewer than two entries, or
                // a null list, throws and returns false before any SQL runs. All updates go into
                // one transaction, so a failing statement rolls back the whole list in CATCH.
                if (UUIDs.Count == 0)
                {
                    return true;
                }

                string queryString = string.Empty;
                queryString += string.Format("BEGIN TRY {0}", "\n");
                queryString += string.Format("  BEGIN TRANSACTION {0}", "\n");
                foreach (string[] UUIDItem in UUIDs)
                {
                    // With a date, FechaCancelacionSAT is set from it. Whitespace alone adds no
                    // date clause and keeps the stored value. Text that Convert.ToDateTime cannot
                    // parse throws and stops the whole method with false.
                    if (!string.IsNullOrEmpty(UUIDItem[1]))
                    {
                        string FechaCancelacion = UUIDItem[1].ToString().Trim() == "" ? "" :
                            string.Format(", FechaCancelacionSAT = '{0}'", Convert.ToDateTime(UUIDItem[1].ToString().Trim()).ToString("yyyy-MM-dd H:mm:ss"));

                        // LIKE 'uuid%' also matches stored UUIDSAT values that begin with the
                        // given text and continue past it. FECHACAMBIOESTATUSSAT is written only
                        // while it is still NULL, so the first status change time survives
                        // repeated calls. INFORMACIONSAT takes Mssg.
                        queryString += string.Format(
                                "    UPDATE GMAESTRASAT SET CANCELADOSAT=1, INFORMACIONSAT='{2}', FECHACAMBIOESTATUSSAT=CASE WHEN FECHACAMBIOESTATUSSAT IS NULL THEN '{1}' ELSE FECHACAMBIOESTATUSSAT END{3} WHERE UUIDSAT LIKE '{0}%';\n",
                                EscapeSqlValue(UUIDItem[0]), DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"),
                                EscapeSqlValue(Mssg), FechaCancelacion
                            );
                    }
                    else
                    {
                        // Without a date, the cancellation date is cleared to NULL and
                        // ObservacionesSat1 records that SAT returned none.
                        queryString += string.Format(
                                "    UPDATE GMAESTRASAT SET CANCELADOSAT=1, INFORMACIONSAT='{2}', FECHACAMBIOESTATUSSAT=CASE WHEN FECHACAMBIOESTATUSSAT IS NULL THEN '{1}' ELSE FECHACAMBIOESTATUSSAT END,FECHACANCELACIONSAT=NULL,ObservacionesSat1='No se devolvio la fecha de cancelacion por el SAT' WHERE UUIDSAT LIKE '{0}%';\n",
                                EscapeSqlValue(UUIDItem[0]), DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"),
                                EscapeSqlValue(Mssg)
                            );
                    }
                }
                queryString += string.Format("  COMMIT TRANSACTION {0}", "\n") + string.Format("END TRY {0}", "\n")
                                                + string.Format("BEGIN CATCH {0}", "\n")
                                                + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                                                + string.Format("END CATCH {0}", "\n");

                // This call passes 900 as a third argument, which the other SqlHelper calls in
                // this class leave out. The returned value becomes true when it is not zero.
                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(queryString, GLOBAL.CONFIG.CONN_STRING_BOOK, 900));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetCFDIStatusByUUIDs: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Actualiza el estatus de una lista de UUIDs a Cancelado
        /// </summary>
        /// <param name="dt">Datatable con columnas UUIDs a actualizar</param>
        /// <returns>True cuando los datos se actualizaron correctamente</returns>

        public static bool SetStatusByUUID(DataTable dt)
        {
            try
            {
                //VERIFICAMOS QUE LA LISTA CONTENGA Items
                if (dt.Rows.Count == 0)
                {
                    return true;
                }

                // Expects UUID and FechaCancelacion columns in dt. A null table throws and returns
                // false, as does a row whose date is DBNull, since Convert.ToDateTime cannot
                // convert DBNull; in both cases no SQL runs.
                string queryString = string.Empty;
                queryString += string.Format("BEGIN TRY {0}", "\n");
                queryString += string.Format("  BEGIN TRANSACTION {0}", "\n");

                foreach (DataRow rw in dt.Rows)
                {
                    //Validamos que no venga la fecha default del SAT
                    string FechaCancelacion = " FechaCancelacionSAT=null ";

                    // A date whose year is 1, meaning DateTime.MinValue, keeps the NULL clause
                    // above instead of storing a date.
                    if (Convert.ToDateTime(rw["FechaCancelacion"]).Year > 1)
                    {
                        FechaCancelacion = string.Format(" FechaCancelacionSAT='{0}' ", Convert.ToDateTime(rw["FechaCancelacion"]).ToString("yyyy-MM-dd H:mm:ss"));
                    }

                    // InformacionSAT is fixed to 'Cancelado'. Matching is by prefix and
                    // FechaCambioEstatusSAT keeps its first value, as in SetStatusByUUIDs. The
                    // table is named literally rather than resolved through CLS_MAESTRA.
                    queryString += string.Format("    update {0} set CanceladoSAT=1, InformacionSAT='Cancelado', {2}, FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{3}' else FechaCambioEstatusSAT end where UUIDSAT like '{1}%'; \n",
                                                "gMaestraSAT",
                                                EscapeSqlValue(rw["UUID"].ToString()),
                                                FechaCancelacion,
                                                DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"));
                }

                queryString += string.Format("  COMMIT TRANSACTION {0}", "\n") + string.Format("END TRY {0}", "\n")
                                                + string.Format("BEGIN CATCH {0}", "\n")
                                                + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                                                + string.Format("END CATCH {0}", "\n");

                // One failing statement undoes the updates for every row of dt. Convert.ToBoolean
                // turns the returned value into true when it is not zero.
                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(queryString, GLOBAL.CONFIG.CONN_STRING_BOOK));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetStatusByUUID: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Convierte una lista de UUIDs de string a un formato entendible por SQL
        /// </summary>
        /// <param name="ls">Lista de UUIDs</param>
        /// <returns>String con formato de UUIDs entendible por SQL</returns>
        private static string GetUUIDsAsString(List<string> ls)
        {
            // Builds a list with a leading comma and then drops the first character: ["a","b"]
            // goes ",'a'", then ",'a','b'", and returns "'a','b'". An empty list returns an empty
            // string; SetCFDIStatusByUUIDs returns before calling it in that case.
            string result = string.Empty;

            if (ls.Count == 0)
            {
                return string.Empty;
            }

            foreach (string lsItem in ls)
            {
                result = string.Format("{0},'{1}'", result, EscapeSqlValue(lsItem));
            }

            return result.Substring(1, result.Length - 1);
        }

        /// <summary>
        /// Separa una cadena de UUIDs separados por comas (con o sin comillas simples) en una lista
        /// </summary>
        /// <param name="UUIDs">UUIDs separados por comas</param>
        /// <returns>Lista de UUIDs</returns>
        private static List<string> SplitUUIDs(string UUIDs)
        {
            // Splits only on commas, so a UUID cannot contain one. Each piece is trimmed; a fully
            // quoted piece loses its outer quotes and has doubled quotes turned back into single
            // ones; empty pieces are dropped. For example, " 'a' , b ,," gives a and b.
            List<string> ls = new List<string>();
            foreach (string item in UUIDs.Split(','))
            {
                string value = item.Trim();
                if (value.Length >= 2 && value.StartsWith("'") && value.EndsWith("'"))
                {
                    value = value.Substring(1, value.Length - 2).Replace("''", "'");
                }
                if (value.Length > 0)
                {
                    ls.Add(value);
                }
            }
            return ls;
        }

        /// <summary>
        /// Determina si la importacion a terminado
        /// </summary>
        /// <param name="CFDIType">Tipo de factura</param>
        /// <param name="ProcessId">ProcessId de la sesion en la tabla udssat_procesos_sesion</param>
        /// <param name="estatus">False = En proceso, True = Terminado</param>
        public static void SetStatusImport(int CFDIType, int ProcessId, bool estatus)
        {
            try
            {
                // CFDIType 0 sets ImportFinished and any other value sets ImportFinished2;
                // Comments is cleared in the same update. The CATCH selects nothing and the C#
                // catch only logs, so callers never see a failure.
                SqlHelper.ExecuteScalar(
                    string.Empty +
                    string.Format("BEGIN TRY {0}", "\n") +
                    string.Format("  BEGIN TRANSACTION {0}", "\n") +
                    string.Format("    update {0} set {1} = {2}, Comments=''", ProcessTableName, CFDIType == 0 ? "ImportFinished" : "ImportFinished2", estatus ? 1 : 0) +
                    string.Format("    where ProcessId = {0};", ProcessId) +
                    string.Format("  COMMIT TRANSACTION {0}", "\n") +
                    string.Format("END TRY {0}", "\n") +
                    string.Format("BEGIN CATCH {0}", "\n") +
                    string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n") +
                    string.Format("END CATCH {0}", "\n"), LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetStatusImport: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene las maestras y los xml's de la base de datos.
        /// </summary>
        /// <param name="anio">Año.</param>
        /// <param name="mes">Mes.</param>
        /// <returns>DataTable (NUM_DOC, RFCEMISORSAT, RFCRECEPTORSAT, TOTALSAT, UUIDSAT, XMLSAT)</returns>
        public DataTable getDataXML(int anio, int mes)
        {
            // A mes of 0 selects the whole year; any other value selects that month of the year.
            // Cancelled masters are left out, with a NULL CANCELADOSAT counted as not cancelled,
            // and so are UUIDSAT values longer than 36 characters. There is no try/catch here, so
            // errors from SqlHelper reach the caller.
            string queryString = string.Empty;
            queryString += string.Format("BEGIN TRY {0}", "\n");
            queryString += string.Format("  BEGIN TRANSACTION {0}", "\n");
            queryString += string.Format("   Select NUM_DOC,RFCEMISORSAT,RFCRECEPTORSAT,TOTALSAT,UUIDSAT,XMLSAT FROM GMAESTRASAT", "\n");
            if (mes == 0)
            {
                queryString += string.Format("    where year(FECHATIMBRADOSAT) = {0} and ISNULL(CANCELADOSAT,0)=0 AND LEN(UUIDSAT)<=36;", anio);
            }
            else
            {
                queryString += string.Format("    where year(FECHATIMBRADOSAT) = {0} and  month(FECHATIMBRADOSAT) = {1} and ISNULL(CANCELADOSAT,0)=0 AND LEN(UUIDSAT)<=36;", anio, mes);
            }
            queryString += string.Format("  COMMIT TRANSACTION {0}", "\n");
            queryString += string.Format("END TRY {0}", "\n");
            queryString += string.Format("BEGIN CATCH {0}", "\n");
            queryString += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
            queryString += string.Format("END CATCH {0}", "\n");
            return SqlHelper.ExecuteDatatable(queryString, GLOBAL.CONFIG.CONN_STRING_BOOK);
        }

        /// <summary>
        /// Carga los estatus del proceso
        /// </summary>
        /// <param name="SesionId">Identificador del proceso realizado.</param>
        /// <returns>Datatable con la informacion</returns>
        public DataTable CargarStatusProcesos(int SesionId)
        {
            try
            {
                // Uses the ConnectionString property rather than the global book connection, so
                // that property must be set first. Any error returns an empty DataTable without
                // columns, and callers reading a column by name then fail. An unknown SesionId
                // returns the columns with no rows.
                return SqlHelper.ExecuteDatatable(
                    string.Format(
                        "SELECT" +
                            " SearchFinished" +
                            ",DownloadFinished" +
                            ",ImportClients" +
                            ",ImportSuppliers" +
                            ",ImportProducts" +
                            ",ImportEmployes" +
                            ",ImportSuplierProduct" +
                            ",ImportEmployesProduct" +
                            ",Overwrite" +
                            ",InitialDate" +
                            ",FinalDate" +
                            ",KeepFiles" +
                        " FROM {0} WHERE ProcessId={1}", ProcessTableName, SesionId), ConnectionString);
            }
            catch
            {
                return new DataTable();

            }
        }

        /// <summary>
        /// Upda la maestra de los cfdi si estan cancelados.
        /// </summary>
        /// <param name="SesionId">Identificador del proceso realizado.</param>
        /// <param name="UUIDs">UUID a buscar</param>
        /// <param name="TipoFecha">Busqueda por Fecha de Cancelacion</param>
        public void UpdatagMaestraCancelado(int SesionId, List<string[]> UUIDs, string TipoFecha = "Fecha de Facturación")
        {
            try
            {
                // Marks each listed UUID as cancelled in the master table that CLS_MAESTRA names,
                // all in one transaction. Matching is exact on UUIDSAT, unlike the prefix LIKE
                // used by SetStatusByUUIDs and SetStatusByUUID. A null or empty list returns
                // without running a query.
                if (UUIDs == null || UUIDs.Count < 1)
                {
                    return;
                }
                string fechaTipo = string.Empty;
                fechaTipo = TipoFecha.Equals("Fecha de Facturación") ? "FechaFacturacionSAT" : "FechaTimbradoSAT";

                string queryString = string.Empty;
                // The header table name is resolved with the same ConnectionString that later runs
                // the batch.
                string gMaestraSAT = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName("gMaestraSAT");
                queryString += string.Format("BEGIN TRY {0}", "\n");
                queryString += string.Format("  BEGIN TRANSACTION {0}", "\n");

                foreach (string[] UUIDItem in UUIDs)
                {
                    // An empty or unparsable date leaves FechaCancelacionSAT unchanged. This
                    // differs from SetStatusByUUIDs, which sets it to null.
                    DateTime fechaCancelacion;
                    string FechaCancelacion = (UUIDItem.Length < 2 || string.IsNullOrEmpty(UUIDItem[1]) || !DateTime.TryParse(UUIDItem[1].Trim(), out fechaCancelacion)) ? "" :
                        string.Format(", FechaCancelacionSAT = '{0}'", fechaCancelacion.ToString("yyyy-MM-dd H:mm:ss"));
                    // FechaCambioEstatusSAT keeps its first value, and InformacionSAT is set to
                    // 'Cancelado'.
                    queryString += string.Format("      UPDATE {0} SET CanceladoSAT=1,InformacionSAT='Cancelado', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{4}' else FechaCambioEstatusSAT end {6} " +
                                                " WHERE UUIDSAT='{5}' {3}", gMaestraSAT,
                                                    fechaTipo,
                                                    SesionId,
                                                    "\n",
                                                    DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"),
                                                    EscapeSqlValue(UUIDItem[0]), FechaCancelacion);
                }

                queryString += string.Format("  COMMIT TRANSACTION {0}", "\n") + string.Format("END TRY {0}", "\n")
                                            + string.Format("BEGIN CATCH {0}", "\n")
                                            + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                                            + string.Format("END CATCH {0}", "\n");

                // Uses the ConnectionString property. Errors outside the batch (e.g. the connection)
                // are passed on to the caller; a statement error inside it is rolled back by its
                // CATCH and not reported.
                SqlHelper.ExecuteNonQuery(queryString, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("UpdatagMaestraCancelado: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Upda la informacion de importacion en la tabla SATProcess.
        /// </summary>
        /// <param name="EstatusImportacion">Estatus de la importacion (Finalizada, Cancelada)</param>
        /// <param name="T">Tipo de CFDI 0-Emitido, 1-Recibido </param>
        /// <param name="ErrorMessage">Mensaje de error</param>
        /// <returns></returns>
        public void UpdateImportSATProcess(int EstatusImportacion, int T, string ErrorMessage)
        {
            try
            {
                int SesionId = EstatusImportacion;
                // T equal to 0 selects ImportFinished and RetryImport; any other value selects
                // ImportFinished2 and RetryImportReceived. The batch runs on the ConnectionString
                // property.
                string T2 = T == 0 ? "ImportFinished" : "ImportFinished2";
                string RetryAmount = T == 0 ? "RetryImport" : "RetryImportReceived";

                string queryString = string.Empty;
                queryString += string.Format("BEGIN TRY {0}", "\n");
                queryString += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // Without an error message, the flag is written and that side's retry counter is
                // reset to 0. This removes that side from the test in CanRetryProcess.
                if (string.IsNullOrEmpty(ErrorMessage))
                {
                    queryString += string.Format("    UPDATE {0} SET {4}={1}, {5}=0 where ProcessId={2} {3}",
                                                        ProcessTableName, EstatusImportacion, SesionId, "\n",
                                                        T2, RetryAmount);
                }
                else
                {
                    queryString += string.Format("  DECLARE @SEARCH AS BIT {0}", "\n");
                    queryString += string.Format("  DECLARE @DOWNLOAD AS BIT {0}", "\n");
                    queryString += string.Format("  DECLARE @COMMENTS AS NVARCHAR(4000) {0}", "\n");
                    // With an error message, the batch first reads the session's SearchFinished,
                    // DownloadFinished and Comments into variables.
                    queryString += string.Format("  SELECT TOP 1" +
                                                    " @SEARCH = SearchFinished, @DOWNLOAD=DownloadFinished, @COMMENTS=Comments" +
                                                    " FROM {0} WHERE ProcessId = {1} {2} ",
                                                        ProcessTableName,
                                                        SesionId, "\n"
                                                    );
                    // If search and download are finished and Comments is empty, only the flag is
                    // written and the retry counter keeps its value, so a counter above 0 keeps
                    // CanRetryProcess true. Otherwise the counter is also reset to 0. A message
                    // left by AddMssgToProcess therefore ends retries, while SetStatusImport
                    // clears Comments.
                    queryString += string.Format("  IF @SEARCH=1 AND @DOWNLOAD=1 AND ISNULL(@COMMENTS,'')='' BEGIN {0}", "\n");
                    queryString += string.Format("      UPDATE {0} SET {4}={1} where ProcessId={2} {3}",
                                                        ProcessTableName, EstatusImportacion, SesionId, "\n",
                                                        T2);
                    queryString += string.Format("  END ELSE BEGIN {0}", "\n");
                    queryString += string.Format("      UPDATE {0} SET {4}={1}, {5}=0 where ProcessId={2} {3}",
                                                        ProcessTableName, EstatusImportacion, SesionId, "\n",
                                                        T2, RetryAmount);
                    queryString += string.Format("  END {0}", "\n");
                }

                queryString += string.Format("  COMMIT TRANSACTION {0}", "\n") + string.Format("END TRY {0}", "\n")
                                            + string.Format("BEGIN CATCH {0}", "\n")
                                            + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n")
                                            + string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(queryString, ConnectionString);
            }
            catch (Exception ex)
            {
                // Errors outside the batch are wrapped with the UpdateSATProcess prefix and
                // rethrown. A statement error handled by the T-SQL CATCH is rolled back without
                // reaching C#.
                throw new Exception(string.Format("UpdateSATProcess: {0}", ex.Message));
            }
        }

        #endregion
        #region SubClass
        /// <summary>
        /// Clase para manejar las tablas a insertar
        /// </summary>
        public struct SATBooks
        {
            /// <summary>
            /// Nombre de la tabla temporal y de la tabla definitiva
            /// </summary>
            public string BookName;

            /// <summary>
            /// Informacion de la tabla
            /// </summary>
            public DataTable DataContent;

            /// <summary>
            /// PrimaryKey para la T_TEMP y los datos que seran insertados en la tabla DataContent
            /// </summary>
            public int GenericNumDoc;

            /// <summary>
            /// PrimaryKey para la T_TEMP
            /// </summary>
            public int CurrentNumDoc;

            /// <summary>
            /// Siguiente PrimaryKey que sera insertada en la tabla definitiva empresa
            /// </summary>
            public int NextNumDoc;
        }
        #endregion
    }
}
