/*
 * Imports cancelled SAT invoices into the gMaestraSAT master book and provides related folio,
 * bulk-load and payment helpers. Save4 handles each row of the DataTable with its own T-SQL batch.
 * If a master row already has the invoice's UUID, the batch updates it and marks it cancelled.
 * Otherwise it inserts a new row whose NUM_DOC is the next folio, taken under lock from the
 * dbconf_bloq counter, and then advances that counter. The outcome of each row is then written to
 * SATProcessCFDI through UpdateProcessCFDI.
 */
using System;
using System.Linq;
using System.Text;
using System.Data;
using System.Globalization;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using System.Data.SqlClient;
using System.Collections;
using System.Runtime.Remoting.Lifetime;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using System.Web.Services.Description;
using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.MINETRA.Satelites.Facturak.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Datos de la Maestra de Facturas SAT
    /// </summary>
    public class CLS_gMaestraSAT_DAL : global::LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_gMaestraDAL
    {
        #region Propiedades
        /// <summary>
        /// Nombre del Libro
        /// </summary>
        override public string BookName
        {
            // Used in Save4 as the des_bloq key that selects this book's folio counter in
            // dbconf_bloq, and in GetFacturasPagosGeneric to resolve the SAT master table name.
            get { return "gMaestraSAT"; }
        }
        #endregion

        #region Metodos

        #region MetodosDAL
        /// <summary>
        /// Guardar comprobantes cancelados
        /// </summary>
        /// <param name="dtCancelados">Datatable con facturas a guardar</param>
        public void Save4(DataTable dtCancelados)
        {
            // One builder serves every row; it is cleared at the start of each iteration so that
            // each batch holds only one invoice's SQL.
            StringBuilder sbSql = new StringBuilder();
            CLS_gMaestraSATFieldNames FieldsSAT = new CLS_gMaestraSATFieldNames();

            // Each row needs the columns UUID, FechaEmision, FechaTimbrado, FechaCancelacion,
            // EmisorRS, ReceptorRS, EmisorRFC, ReceptorRFC, Total and TipoComprobante. A failure
            // on one row is recorded for that UUID and does not stop the loop.
            foreach (DataRow dr in dtCancelados.Rows)
            {
                sbSql.Clear();
                try
                {
                    sbSql.AppendLine("declare @IdMaestra numeric(9,0); declare @Id numeric(9,0); declare @BookId numeric(9,0); declare @IdComprobante numeric(9,0); declare @cve_enc numeric(9,0); ");
                    // The transaction is opened before the TRY block so that both the COMMIT and
                    // the CATCH's ROLLBACK refer to it.
                    sbSql.AppendLine("begin tran");
                    sbSql.AppendLine("begin try");


                    // When no master row has this UUID, @IdMaestra stays NULL, "NULL > 0" is not
                    // true, and the batch takes the insert branch below.
                    sbSql.AppendLine(string.Format("select @IdMaestra = isnull(num_doc, 0) from gMaestraSAT where uuidSAT = '{0}' and num_doc > 0", LORVAVEX.EVRERA.Funciones.sqlEscape(dr["UUID"].ToString())));
                    sbSql.AppendLine("if (@IdMaestra > 0)");
                    sbSql.AppendLine("begin");

                    // Convert.ToDateTime throws on a DBNull or an unparsable value; the catch
                    // below records that as a failed import for the UUID.
                    string mes = GetMonthName(Convert.ToDateTime(dr["FechaEmision"]).Month);
                    sbSql.AppendLine(" UPDATE gMaestraSat SET ");
                    sbSql.AppendLine(string.Format("{0} = '{1}',", FieldsSAT.FechaTimbrado, Convert.ToDateTime(dr["FechaTimbrado"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sbSql.Append(string.Format("{0} = '{1}',", FieldsSAT.FechaFacturacion, Convert.ToDateTime(dr["FechaEmision"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sbSql.Append(string.Format("{0} = '{1}',", FieldsSAT.RazonSocialEmisor, LORVAVEX.EVRERA.Funciones.sqlEscape(dr["EmisorRS"].ToString())));
                    sbSql.Append(string.Format("{0} = '{1}',", FieldsSAT.RazonSocialReceptor, LORVAVEX.EVRERA.Funciones.sqlEscape(dr["ReceptorRS"].ToString())));
                    sbSql.Append(string.Format("{0} = '{1}',", FieldsSAT.RFCEmisor, LORVAVEX.EVRERA.Funciones.sqlEscape(dr["EmisorRFC"].ToString())));
                    sbSql.Append(string.Format("{0} = '{1}',", FieldsSAT.RFCReceptor, LORVAVEX.EVRERA.Funciones.sqlEscape(dr["ReceptorRFC"].ToString())));
                    // Total is parsed and written with the invariant culture so the decimal
                    // separator is always a point, for example 1234.5 becomes the bare numeric
                    // literal 1234.5.
                    sbSql.Append(string.Format("{0} = {1},", FieldsSAT.Total, Convert.ToDecimal(dr["Total"], CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)));
                    sbSql.Append(string.Format("{0} = '{1}',", FieldsSAT.TipoComprobante, LORVAVEX.EVRERA.Funciones.sqlEscape(dr["TipoComprobante"].ToString())));
                    // Compared in lower case, so "Ingreso" or "INGRESO" gives grouping 10 and any
                    // other type, such as "Egreso", gives 12. The insert applies the same rule.
                    sbSql.Append(string.Format("{0} = {1},", FieldsSAT.AgrupacionId, dr["TipoComprobante"].ToString().ToLower() == "ingreso" ? 10 : 12));
                    sbSql.Append(string.Format("{0} = '{1}',", FieldsSAT.Mes, mes));
                    sbSql.Append(string.Format("{0} = {1},", FieldsSAT.Cancelado, 1));
                    sbSql.Append(string.Format("{0} = '{1}',", FieldsSAT.FechaCancelacion, Convert.ToDateTime(dr["FechaCancelacion"]).ToString("yyyy-MM-dd H:mm:ss")));
                    // FechaCambioEstatus is filled only while it is NULL, so a value from an
                    // earlier status change is kept.
                    sbSql.Append(string.Format("{0} = case when {0} is null then '{1}' else {0} end,", FieldsSAT.FechaCambioEstatus, DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")));
                    sbSql.Append(string.Format("FHA_CAMBIO='{0}', ULTIMOUSR='{1}' ", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), PROCNASA.GLOBAL.gUsuario.Iniciales));
                    // Targets the master row whose num_doc was found by the UUID lookup above.
                    sbSql.AppendLine(string.Format("WHERE {0} = @IdMaestra", FieldsSAT.ID));

                    sbSql.AppendLine("end");
                    sbSql.AppendLine("else");
                    sbSql.AppendLine("begin");

                    // UPDLOCK with HOLDLOCK keeps this book's counter row locked until the
                    // transaction ends, so concurrent batches cannot read the same FOL_ACT. The
                    // current folio becomes the new row's NUM_DOC.
                    sbSql.AppendLine(string.Format("select @BookId = cve_bloq, @IdMaestra = FOL_ACT from dbconf_bloq with (updlock, holdlock) where des_bloq = '{0}' and estatus = 'A'", this.BookName));

                    //Insertar la cabecera
                    sbSql.AppendLine("INSERT INTO gMaestraSat ( ");
                    // The order of this column list must match the order of the VALUES built
                    // below; a mismatch puts data in the wrong columns.
                    sbSql.Append(FieldsSAT.FechaTimbrado + "," + FieldsSAT.RazonSocialEmisor + ",");
                    sbSql.Append(FieldsSAT.RazonSocialReceptor + "," + FieldsSAT.RFCEmisor + "," + FieldsSAT.RFCReceptor + ",");
                    sbSql.Append(FieldsSAT.Total + "," + FieldsSAT.uuid + "," + FieldsSAT.TipoComprobante + ",");
                    sbSql.Append(FieldsSAT.Año + "," + FieldsSAT.Mes + "," + FieldsSAT.Cancelado + ",");
                    sbSql.Append(FieldsSAT.FechaFacturacion + ",");
                    sbSql.Append(FieldsSAT.AgrupacionId + ",");
                    sbSql.Append(FieldsSAT.Origen + ",");
                    sbSql.Append(FieldsSAT.FechaCancelacion + ",");
                    sbSql.Append(FieldsSAT.FechaCambioEstatus + ",");
                    sbSql.Append("CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,NUM_DOC");
                    sbSql.AppendLine(")VALUES(");
                    sbSql.Append(string.Format("'{0}','{1}',", Convert.ToDateTime(dr["FechaTimbrado"]).ToString("yyyy-MM-dd H:mm:ss"), LORVAVEX.EVRERA.Funciones.sqlEscape(dr["EmisorRS"].ToString())));
                    sbSql.Append(string.Format("'{0}','{1}','{2}',", LORVAVEX.EVRERA.Funciones.sqlEscape(dr["ReceptorRS"].ToString()), LORVAVEX.EVRERA.Funciones.sqlEscape(dr["EmisorRFC"].ToString()), LORVAVEX.EVRERA.Funciones.sqlEscape(dr["ReceptorRFC"].ToString())));
                    sbSql.Append(string.Format("{0}, '{1}','{2}',", Convert.ToDecimal(dr["Total"], CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture), LORVAVEX.EVRERA.Funciones.sqlEscape(dr["UUID"].ToString()), LORVAVEX.EVRERA.Funciones.sqlEscape(dr["TipoComprobante"].ToString())));
                    // Año is the unquoted year of FechaEmision, followed by the Spanish month name
                    // and Cancelado set to '1'.
                    sbSql.Append(string.Format("{0},'{1}','1',", Convert.ToDateTime(dr["FechaEmision"]).ToString("yyyy"), mes));
                    sbSql.Append(string.Format("'{0}',", Convert.ToDateTime(dr["FechaEmision"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sbSql.Append(string.Format("{0},", dr["TipoComprobante"].ToString().ToLower() == "ingreso" ? 10 : 12));
                    // Inserted rows always carry the origin 'Proveedores'.
                    sbSql.Append(string.Format("'{0}',", "Proveedores"));
                    sbSql.Append(string.Format("'{0}',", Convert.ToDateTime(dr["FechaCancelacion"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sbSql.Append(string.Format("'{0}',", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")));
                    // CVE_BLOQ and NUM_DOC come from the locked counter row; NUMDOCPADRE and
                    // BLQPADRE are set to 0.
                    sbSql.Append(string.Format("@BookId,'{0}','{1}',0,0,@IdMaestra", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), PROCNASA.GLOBAL.gUsuario.Iniciales));
                    sbSql.AppendLine(")");

                    // Advances the counter only after the insert. For example, FOL_ACT 500 gives
                    // the row NUM_DOC 500 and leaves the counter at 501.
                    sbSql.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                    sbSql.AppendLine("End");
                    // Outside CATCH, ERROR_MESSAGE() is NULL, so success returns one row with an
                    // empty ErrorMessage.
                    sbSql.AppendLine("SELECT ISNULL(ERROR_MESSAGE(),'') AS ErrorMessage");
                    sbSql.AppendLine("commit tran");
                    sbSql.AppendLine("end try");
                    sbSql.AppendLine("begin catch");
                    // On an error, the message is selected before the rollback, so failure also
                    // returns one ErrorMessage row.
                    sbSql.AppendLine("SELECT ERROR_MESSAGE() AS ErrorMessage");
                    sbSql.AppendLine("rollback tran");
                    sbSql.AppendLine("end catch");

                    DataTable Result = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sbSql.ToString(), this.ConnectionString, 0);
                    sbSql.Clear();

                    // A null result or an empty result is treated as success.
                    string errorMessage = (Result != null && Result.Rows.Count > 0) ? Result.Rows[0]["ErrorMessage"].ToString() : string.Empty;
                    // A non-empty message marks the UUID as not imported and stores the escaped
                    // message, cut to 100 characters.
                    if (errorMessage.Length > 0)
                        UpdateProcessCFDI(false, PROCNASA.Funciones.StringLimit(PROCNASA.Funciones.sqlEscape(errorMessage), 100, ""), dr["UUID"].ToString());
                    else
                        UpdateProcessCFDI(true, PROCNASA.Funciones.StringLimit("OK", 100, ""), dr["UUID"].ToString());
                }
                catch (Exception ex)
                {
                    // Client-side errors, such as conversions or connection failures, are recorded
                    // the same way as SQL errors.
                    UpdateProcessCFDI(false, PROCNASA.Funciones.StringLimit(PROCNASA.Funciones.sqlEscape(ex.Message), 100, ""), dr["UUID"].ToString());
                }
            }
        }

        /// <summary>
        /// Obtener el nombre del mes en español seleccionado
        /// </summary>
        /// <param name="MM">Número de mes</param>
        /// <returns></returns>
        private string GetMonthName(int MM)
        {
            // Maps 1–12 to Spanish month names and any other number to an empty string. A DateTime
            // month is always in the range 1–12.
            switch (MM)
            {
                case 1:
                    return "Enero";
                case 2:
                    return "Febrero";
                case 3:
                    return "Marzo";
                case 4:
                    return "Abril";
                case 5:
                    return "Mayo";
                case 6:
                    return "Junio";
                case 7:
                    return "Julio";
                case 8:
                    return "Agosto";
                case 9:
                    return "Septiembre";
                case 10:
                    return "Octubre";
                case 11:
                    return "Noviembre";
                case 12:
                    return "Diciembre";
                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// Obtener el Folio por cantidad de fcaturas cargadas, para evitar código duplicado
        /// que a su vez no puede subirse de forma rápida
        /// </summary>
        /// <param name="BookName"></param>
        /// <param name="numdoc"></param>
        /// <returns>int</returns>
        public int GetFolio(string BookName, int numdoc)
        {
            string sql = "";
            // Reserves numdoc consecutive folios in one transaction: it reads fol_act under an
            // update lock, adds numdoc and returns the previous value. For example, fol_act 100
            // with numdoc 25 returns 100, leaves 125, and the caller owns 100 to 124.
            sql = "begin tran declare @fol as int SELECT TOP 1 @fol = fol_act FROM dbconf_bloq WITH (UPDLOCK, HOLDLOCK) where des_bloq = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(BookName) + "' and estatus = 'A' \r\n                   update dbconf_bloq set fol_act = (fol_act + " + numdoc.ToString() + ") where des_bloq = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(BookName) + "' and estatus = 'A' select @fol commit tran";
            return (int)LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sql, this.ConnectionString, 999);
        }

        /// <summary>
        /// Obtener el Folio por libro (SOLO OBTIENE)
        /// </summary>
        /// <param name="BookName">Libro</param>
        /// <returns></returns>
        public int GetFolioOnly(string BookName)
        {
            string sql = "";
            // Only reads the counter. Unlike GetFolio it takes no update lock and does not advance
            // the value, so another process can claim the returned folio.
            sql = "begin tran declare @fol as int SELECT TOP 1 @fol = fol_act FROM dbconf_bloq where des_bloq = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(BookName) + "' and estatus = 'A' \r\n                   select @fol commit tran";
            return (int)LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sql, this.ConnectionString, 999);
        }

        /// <summary>
        /// Copiado masivo de datos a las tablas correspondientes, encapsula la libreria System.Data.SqlClient.SqlBulkCopy    
        /// </summary>
        /// <param name="BookName"></param>
        /// <param name="tipo"></param>
        /// <param name="dt"></param>
        public void BulkIns(string BookName, string tipo, DataTable dt)
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            string dest = "";
            // "1" targets the book's header table, "2" its detail table, and any other value uses
            // BookName itself as the table name.
            switch (tipo)
            {
                case "1":
                    dest = maestra.GetHeaderTableName(BookName);
                    break;
                case "2":
                    dest = maestra.GetDetailTableName(BookName);
                    break;
                case "3":
                    dest = BookName;
                    break;
                default:
                    dest = BookName;
                    break;
            }

            // No column mappings are set, so SqlBulkCopy maps columns by ordinal position; dt's
            // column order must match the destination table.
            using (SqlBulkCopy bulkCopy = new SqlBulkCopy(this.ConnectionString))
            {
                //Nombre de la tabla de SQL Destino
                bulkCopy.DestinationTableName = dest;
                // Rows are sent in batches of 300, and the timeout is 9999 seconds.
                bulkCopy.BatchSize = 300;
                bulkCopy.BulkCopyTimeout = 9999;
                bulkCopy.WriteToServer(dt);
                bulkCopy.Close();
            }
        }
    /// <summary>
    /// Actualizar tabla de control de folios
    /// </summary>
    /// <param name="BookName">Nombre de libro</param>
    /// <param name="tipo">Tipo de prefijo 1=H/2=D/3= OTRO</param>
    public void Updbloq(string BookName, string tipo)
    {
        CLS_MAESTRA maestra = new CLS_MAESTRA();
        string dest = "";
        // Uses the same tipo-to-table mapping as BulkIns.
        switch (tipo)
        {
            case "1":
                dest = maestra.GetHeaderTableName(BookName);
                break;
            case "2":
                dest = maestra.GetDetailTableName(BookName);
                break;
            case "3":
                dest = BookName;
                break;
            default:
                dest = BookName;
                break;
        }

        string sql = "";
        // Fills CVE_BLOQ only on rows that still hold 0, using the active book's key from
        // dbconf_bloq; rows that already have a key are left unchanged.
        sql = "update " + dest + " set CVE_BLOQ = (SELECT TOP 1 CVE_BLOQ FROM dbconf_bloq where des_bloq = '" + LORVAVEX.EVRERA.Funciones.sqlEscape(BookName) + "' and estatus = 'A') where CVE_BLOQ = 0";
        // The receipts book also carries the key of the gComprobanteSATENC book, which is filled
        // in the same way.
        if (BookName == "gRecibosSAT")
        {
            sql = sql + " update " + dest + " set ComprobanteBookIdSAT = (SELECT TOP 1 CVE_BLOQ FROM dbconf_bloq where des_bloq = 'gComprobanteSATENC' and estatus = 'A') where ComprobanteBookIdSAT = 0";
        }
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sql, this.ConnectionString, 999);
    }

    /// <summary>
    /// Truncar el valor al tamaño del campo
    /// </summary>
    /// <param name="value"></param>
    /// <param name="maxLength"></param>
    /// <returns></returns>
    public string Truncate(string value, int maxLength)
        {
            // Null and empty strings are returned unchanged. For example, "ABCDEF" with maxLength
            // 4 gives "ABCD"; a negative maxLength makes Substring throw.
            if (string.IsNullOrEmpty(value)) return value;
            return value.Length <= maxLength ? value : value.Substring(0, maxLength);
        }

        /// <summary>
        /// Ejecutable NonQuery
        /// </summary>
        /// <param name="sql"></param>
        public void ExecImport(string sql)
        {
            try
            {
                // Runs the given SQL as it is; any exception is rethrown with its original stack
                // trace.
                SqlHelper.ExecuteScalar(sql, this.ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// Datatable de facturas canceladas.
        /// </summary>
        /// <param name="SessionId"></param>
        /// <returns>DataTable con facturas canceladas</returns>
        public DataTable GetComprobanteCancelado(int SessionId)
        {
            string Cadena = string.Empty;
            DataTable Result = new DataTable();

            //Obtenemos las cancelaciones de la SessionID en proceso cuyas UUID aún no se han importado
            Cadena = string.Format("Select Canc.* from SATProcessCanc Canc inner join SATProcessCFDI Cfdi on Canc.UUID = Cfdi.UUID Where Canc.SessionId = {0} and Cfdi.Imported<>1", SessionId);
            Result = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Cadena, this.ConnectionString);
            // The same table is returned whether or not it has rows.
            if (Result != null)
                if (Result.Rows.Count > 0)
                    return Result;
            return Result;
        }
        /// <summary>
        /// Actualiza proceso con datos necesarios
        /// </summary>
        /// <param name="EstatusImportacion"></param>
        /// <param name="Mensaje"></param>
        /// <param name="UUIDACT"></param>
        public void UpdateProcessCFDI(bool EstatusImportacion, string Mensaje, string UUIDACT)
        {
            string Cadena = string.Empty;

            Cadena += string.Format("BEGIN TRY {0}", "\n");
            Cadena += string.Format("  BEGIN TRANSACTION {0}", "\n");


            // Mensaje is embedded as given, so the caller escapes it, as Save4 does. The message
            // is appended to URL after "|Importado:"; under SQL Server's default NULL
            // concatenation, a NULL URL stays NULL.
            Cadena += string.Format("    UPDATE {0} SET Imported={1}, URL=(URL + '|Importado:{2}') where UUID='{3}' {4}", "SATProcessCFDI", EstatusImportacion ? 1 : 0, Mensaje, LORVAVEX.EVRERA.Funciones.sqlEscape(UUIDACT), "\n");

            Cadena += string.Format("  COMMIT TRANSACTION {0}", "\n");
            Cadena += string.Format("END TRY {0}", "\n");
            Cadena += string.Format("BEGIN CATCH {0}", "\n");
            // The CATCH rolls back without rethrowing, so an SQL error inside the TRY reaches the
            // caller as no exception.
            Cadena += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
            Cadena += string.Format("END CATCH {0}", "\n");

            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(Cadena, this.ConnectionString);
        }

        /// <summary>
        /// Actualiza la tabla de pagos de complemento, cuenta Beneficiario con el ID
        /// relacionado en la maestra, en el rango de fechas indicado
        /// </summary>
        /// <param name="FhaIni"></param>
        /// <param name="FhaFin"></param>
        /// <returns></returns>
        public bool UpdatePaymentId(DateTime FhaIni, DateTime FhaFin)
        {
            try
            {
                string Query = string.Empty;
                Hashtable Params = null;

                // The correction script comes from the project resources; both dates are passed as
                // MM/dd/yyyy strings.
                Query = Properties.Resources.scr_CorreccionPagosId;

                Params = new Hashtable();
                Params.Add("@FHA_ALTA_INIPARAM", FhaIni.ToString("MM/dd/yyyy"));
                Params.Add("@FHA_ALTA_FINPARAM", FhaFin.ToString("MM/dd/yyyy"));

                SqlHelper.ExecuteDatatable(Query, Params, this.ConnectionString, 0);
                return true;
            }
            catch (Exception exe)
            {
                // Any failure, including one while loading the script, is reported only as false.
                return false;
            }
        }

    /// <summary>
    /// Runs a stored procedure on the system connection rather than this book's connection, adding
    /// the current user's initials to the year, origin and payment date.
    /// </summary>
    public DataTable GetResumenAnualPagosG(int Anio, string Origen, string FechaPago)
    {
        Hashtable tbl = new Hashtable();
        tbl.Add("@Anio", Anio);
        tbl.Add("@Origen", Origen);
        tbl.Add("@Iniciales", PROCNASA.GLOBAL.gUsuario.Iniciales);
        tbl.Add("@FechaPago", FechaPago);


        return LORVAVEX.EVRERA.DataAccess.SqlHelper.GetTableFromStoredProcedure("usp_RPT_Guardata_ResumenAnualPagos", tbl, PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
    }
    ///<summary>
    /// Para identificar la relacion entre un folio de un P_I_T que a su vez se ve 
    /// relacionado a n folios en el complemento de pago en tres tablas:
    /// 
    /// UPC_01(Tabla del complemento con UUID del DoctoRelacionado)
    /// UP_01 (Tabla del complemento con UUID del complemento)
    /// UUP_01(Tabla del complemento con UUID principal)
    /// </summary>
    /// <param name="satellite"></param>
    /// <param name="UUID"></param>
    /// <param name="FieldsPagosPago"></param>
    /// <param name="FieldsDocRel"></param>
    /// <param name="FieldsMaestra"></param>
    /// <returns></returns>
    public DataTable GetFacturasPagosGeneric(int satellite, string UUID, CLS_Pago.FieldNames FieldsPagosPago, CLS_DoctoRelacionado.FieldNames FieldsDocRel, CLS_gMaestraInfo.FieldNames FieldsMaestra)
    {
        DataTable Result;

        CLS_MAESTRA Maestra = new CLS_MAESTRA();
        Maestra.ConnectionString = base.ConnectionString;

        string TablaMaestra = string.Empty;
        string TablaPago = string.Empty;
        string TablaDocRel = string.Empty;

        // Satellite 0 reads the non-SAT master and payment complement tables; any other value
        // reads this book and the "SAT" variants.
        if (satellite == 0)
        {
            TablaMaestra = Maestra.GetHeaderTableName("gMaestra");
            TablaPago = Maestra.GetHeaderTableName("ComplementosPagosPago");
            TablaDocRel = Maestra.GetHeaderTableName("ComplementosPagosDoctoRelacionado");
        }
        else
        {
            TablaMaestra = Maestra.GetHeaderTableName(this.BookName);
            TablaPago = Maestra.GetHeaderTableName("ComplementosPagosPago" + "SAT");
            TablaDocRel = Maestra.GetHeaderTableName("ComplementosPagosDoctoRelacionado" + "SAT");
        }


        System.Text.StringBuilder strSql = new System.Text.StringBuilder();
        // Master rows join payments on OperacionId = master NUM_DOC, then related documents on
        // OperacionId = payment NUM_DOC, giving one row per related document. Because the joins
        // are outer joins, a master row without payments yields one row with null Folio, Serie and
        // IdDocumento.
        strSql.AppendLine($@"select DR.{FieldsDocRel.Folio} as Folio , dr.{FieldsDocRel.Serie} as Serie , dr.{FieldsDocRel.IdDocumento} as IdDocumento,'' as Mensaje  from {TablaMaestra} MG");
        strSql.AppendLine($@"left outer join {TablaPago} PP on PP.{FieldsPagosPago.OperacionId} = MG.NUM_DOC ");
        strSql.AppendLine($@"left outer join {TablaDocRel} DR on DR.{FieldsDocRel.OperacionId} = PP.NUM_DOC ");
        // An unknown UUID yields an empty table.
        strSql.AppendLine($@"where MG.{FieldsMaestra.uuid} ='{LORVAVEX.EVRERA.Funciones.sqlEscape(UUID)}'");


        Result = SqlHelper.ExecuteDatatable(strSql.ToString(), base.ConnectionString);

        return Result;
    }

    public bool SetCodeToProduct()
    {
        try {
            CLS_MAESTRA Maestra = new CLS_MAESTRA();
            string TablaMaestra = Maestra.GetHeaderTableName("eProduct");
            string TablaDetalle = Maestra.GetDetailTableName("gComprobanteSATENC");
            
            System.Text.StringBuilder sbSql = new System.Text.StringBuilder();
            sbSql.AppendLine($@"UPDATE {TablaMaestra}");
            // Each product whose CLAVE is 'Sin clasificar' gets 'SC_' plus the NUM_DOC of a
            // product with the same DESCRIPCION, for example NUM_DOC 37 gives "SC_37". When
            // several products share a description, one of them supplies the number.
            sbSql.AppendLine($@"SET CLAVE = 'SC_' + CAST( NUEVASCLAVES.NUEVACLAVE AS NVARCHAR(100))");
            sbSql.AppendLine($@"FROM {TablaMaestra} P, (SELECT NC.DESCRIPCION, NC.NUM_DOC AS NUEVACLAVE FROM {TablaMaestra} NC WHERE NC.NUM_DOC>0 ) NUEVASCLAVES");
            sbSql.AppendLine($@"WHERE P.DESCRIPCION = NUEVASCLAVES.DESCRIPCION AND P.CLAVE='Sin clasificar';");
            // This runs after the product update in the same batch, so detail rows still marked
            // 'Sin clasificar' receive the new SC_ keys, matched by DESCRIPCION.
            sbSql.AppendLine($@"UPDATE {TablaDetalle}");
            sbSql.AppendLine($@"SET {TablaDetalle}.NOIDENTIFICACION = P.CLAVE ");
            sbSql.AppendLine($@"FROM {TablaDetalle} CD, {TablaMaestra} P WHERE CD.DESCRIPCION=P.DESCRIPCION AND CD.NOIDENTIFICACION='Sin clasificar';");
            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sbSql.ToString(),ConnectionString);
            return true;
        }
        catch(Exception ex)
        {
            // Any exception is reported only as false.
            return false;

        }
    }
    #endregion

    #endregion
}
}
