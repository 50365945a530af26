/*
 * Writes cancelled invoice rows into gMaestraSat and supports the import process around them. For
 * each row of a DataTable, SaveCancelados or Save4 builds one T-SQL batch that updates the master
 * record matching the row's UUID or, if none exists, inserts one numbered from the dbconf_bloq
 * folio counter. The batch runs through ExecuteWithParameters, and UpdateProcessCFDI then records
 * the outcome against that UUID in SATProcessCFDI. The other methods read or reserve folios,
 * bulk-copy tables, backfill CVE_BLOQ keys, list pending cancellations and run fixed update
 * scripts. All of them work through the class's ConnectionString, and several use its BookName.
 */
using System;
using System.Collections;
using System.Data;
using System.Linq;
using System.Text;
using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using System.Data.SqlClient;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Guardado Cancelados
        /// </summary>
        /// <param name="dtCancelados"></param>
        public void SaveCancelados(DataTable dtCancelados)
        {
            CLS_gMaestraInfo objInfo = new CLS_gMaestraInfo();
            // Supplies the grouping id through GetAgrupacionId("Proveedores", lowercased type); it
            // is called once for the update branch and once for the insert branch.
            BusinessLayer.SATProcess.Importacion.CLS_LoaderDataSet loaderCls = new BusinessLayer.SATProcess.Importacion.CLS_LoaderDataSet();
            // One builder serves every row; it is cleared after each execution and in the catch,
            // so a failed row's partial batch never prefixes the next row's SQL.
            var sb = new StringBuilder();
            // Supplies only column names, which are spliced into the SQL text; values go in as
            // parameters or quoted literals.
            CLS_gMaestraSATFieldNames sql = new CLS_gMaestraSATFieldNames();
            // Each row gets its own batch, transaction and status update, so one failing row does
            // not stop the loop.
            foreach (DataRow row in dtCancelados.Rows)
            {
                try
                {
                    // Text fields are bound as parameters by ExecuteWithParameters, while dates,
                    // month name and grouping id are formatted straight into the SQL text.
                    Hashtable parametros = new Hashtable();
                    parametros.Add("@UUID", row["UUID"].ToString());
                    parametros.Add("@EmisorRS", row["EmisorRS"].ToString());
                    parametros.Add("@ReceptorRS", row["ReceptorRS"].ToString());
                    parametros.Add("@EmisorRFC", row["EmisorRFC"].ToString());
                    parametros.Add("@ReceptorRFC", row["ReceptorRFC"].ToString());
                    // Passed as the raw cell object so the parameter type follows the column type;
                    // a DBNull cell is passed as is.
                    parametros.Add("@Total", row["Total"]);
                    parametros.Add("@TipoComprobante", row["TipoComprobante"].ToString());
                    // The lowercased copy is used only in the INSERT; the UPDATE writes
                    // @TipoComprobante with its original casing, so "Ingreso" is stored as
                    // "ingreso" on insert but as "Ingreso" on update.
                    parametros.Add("@TipoComprobanteMin", row["TipoComprobante"].ToString().ToLower());
                    // @IdMaestra later holds either the existing document number or, in the insert
                    // branch, the folio just read.
                    sb.AppendLine("declare @IdMaestra numeric(9,0); declare @Id numeric(9,0); declare @BookId numeric(9,0); declare @IdComprobante numeric(9,0); declare @cve_enc numeric(9,0); ");
                    // The update-or-insert and the counter increment share one transaction inside
                    // TRY, so an error rolls back both the row write and the folio advance.
                    sb.AppendLine("begin tran");
                    sb.AppendLine("begin try");
                    // If no row with this UUID has num_doc > 0, @IdMaestra stays NULL, the test
                    // below is not true and the ELSE (insert) branch runs.
                    sb.AppendLine("select @IdMaestra = isnull(num_doc, 0) from gMaestraSAT where uuidSAT = @UUID and num_doc > 0");
                    sb.AppendLine("if (@IdMaestra > 0)");
                    sb.AppendLine("begin");

                    // The month name comes from FechaEmision, so an emission date in month 3 gives
                    // "Marzo"; it is written to Mes in both branches.
                    var mes = this.GetMonthName(Convert.ToDateTime(row["FechaEmision"]).Month);
                    sb.AppendLine(" UPDATE gMaestraSat SET ");
                    // Dates are embedded as quoted "yyyy-MM-dd H:mm:ss" literals, where H is the
                    // 24-hour hour without a leading zero (e.g. "9:05:07"); a DBNull or unparsable
                    // date makes Convert.ToDateTime throw, and the catch marks the row failed.
                    sb.AppendLine(string.Format("{0} = '{1}',", sql.FechaTimbrado, Convert.ToDateTime(row["FechaTimbrado"]).ToString("yyyy-MM-dd H:mm:ss")));
                    // Each assignment ends in a comma; the audit-column clause that follows must
                    // stay last because it has no trailing comma before WHERE.
                    sb.Append(string.Format("{0} = '{1}',", sql.FechaFacturacion, Convert.ToDateTime(row["FechaEmision"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sb.Append(string.Format("{0} = @EmisorRS,", sql.RazonSocialEmisor));
                    sb.Append(string.Format("{0} = @ReceptorRS,", sql.RazonSocialReceptor));
                    sb.Append(string.Format("{0} = @EmisorRFC,", sql.RFCEmisor));
                    sb.Append(string.Format("{0} = @ReceptorRFC,", sql.RFCReceptor));
                    sb.Append(string.Format("{0} = @Total,", sql.Total));
                    sb.Append(string.Format("{0} = @TipoComprobante,", sql.TipoComprobante));
                    // Grouping id comes from the loader for origin "Proveedores" and the
                    // lowercased voucher type.
                    sb.Append(string.Format("{0} = {1},", sql.AgrupacionId, loaderCls.GetAgrupacionId("Proveedores", row["TipoComprobante"].ToString().ToLower())));
                    sb.Append(string.Format("{0} = '{1}',", sql.Mes, mes));
                    // Setting Cancelado to 1 is what flags the existing record as cancelled.
                    sb.Append(string.Format("{0} = {1},", sql.Cancelado, 1));
                    sb.Append(string.Format("{0} = '{1}',", sql.Origen, "Proveedores"));
                    sb.Append(string.Format("{0} = '{1}',", sql.FechaCancelacion, Convert.ToDateTime(row["FechaCancelacion"]).ToString("yyyy-MM-dd H:mm:ss")));
                    // Only fills FechaCambioEstatus while it is null, so re-importing the same
                    // cancellation keeps the first status-change timestamp.
                    sb.Append(string.Format("{0} = case when {0} is null then '{1}' else {0} end,", sql.FechaCambioEstatus, DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")));
                    // Audit columns receive the current local time and the initials of the global
                    // current user.
                    sb.Append(string.Format("FHA_CAMBIO='{0}', ULTIMOUSR='{1}' ", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), GLOBAL.gUsuario.Iniciales));
                    // Matches the key column named by sql.ID against the num_doc value found by
                    // the lookup above.
                    sb.AppendLine(string.Format("WHERE {0} = @IdMaestra", sql.ID));
                    sb.AppendLine("end");
                    sb.AppendLine("else");
                    sb.AppendLine("begin");
                    // UPDLOCK with HOLDLOCK keeps the book's dbconf_bloq row locked until commit,
                    // so two concurrent batches cannot read the same FOL_ACT before it is
                    // incremented below.
                    sb.AppendLine(string.Format("select @BookId = cve_bloq, @IdMaestra = FOL_ACT from dbconf_bloq with (updlock, holdlock) where des_bloq = '{0}' and estatus = 'A'", BookName));
                    // The column list order must match the VALUES order below item by item; adding
                    // a column means adding its value at the same position.
                    sb.AppendLine(string.Format("INSERT INTO gMaestraSat ( "));
                    sb.Append(sql.FechaTimbrado + "," + sql.RazonSocialEmisor + ",");
                    sb.Append(sql.RazonSocialReceptor + "," + sql.RFCEmisor + "," + sql.RFCReceptor + ",");
                    sb.Append(sql.Total + "," + sql.uuid + "," + sql.TipoComprobante + ",");
                    sb.Append(sql.Año + "," + sql.Mes + "," + sql.Cancelado + ",");
                    sb.Append(sql.FechaFacturacion + ",");
                    sb.Append(sql.AgrupacionId + ",");
                    sb.Append(sql.Origen + ",");
                    sb.Append(sql.FechaCancelacion + ",");
                    sb.Append(sql.FechaCambioEstatus + ",");
                    // These receive @BookId, the current time, the user's initials, 0, 0 and the
                    // folio held in @IdMaestra, in that order.
                    sb.Append("CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,NUM_DOC");
                    sb.AppendLine(")VALUES(");
                    sb.Append(String.Format("'{0}',@EmisorRS,", Convert.ToDateTime(row["FechaTimbrado"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sb.Append("@ReceptorRS,@EmisorRFC,@ReceptorRFC,");
                    sb.Append("@Total, @UUID,@TipoComprobanteMin,");
                    // Año gets the bare four-digit year, Mes the month name, Cancelado the string
                    // '1'.
                    sb.Append(string.Format("{0},'{1}','1',", Convert.ToDateTime(row["FechaEmision"]).ToString("yyyy"), mes));
                    sb.Append(string.Format("'{0}',", Convert.ToDateTime(row["FechaEmision"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sb.Append(string.Format("{0},", loaderCls.GetAgrupacionId("Proveedores", row["TipoComprobante"].ToString().ToLower())));
                    sb.Append(string.Format("'{0}',", "Proveedores"));
                    sb.Append(string.Format("'{0}',", Convert.ToDateTime(row["FechaCancelacion"]).ToString("yyyy-MM-dd H:mm:ss")));
                    // Unlike the update branch, an insert always sets FechaCambioEstatus to the
                    // current time.
                    sb.Append(string.Format("'{0}',", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")));
                    // NUM_DOC takes the folio read above, so the new record's document number is
                    // the counter's value before increment.
                    sb.Append(String.Format("@BookId,'{0}','{1}',0,0,@IdMaestra", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), GLOBAL.gUsuario.Iniciales));
                    sb.AppendLine(")");
                    // Advances the counter after use; with FOL_ACT 500 this record gets NUM_DOC
                    // 500 and the counter becomes 501.
                    sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                    sb.AppendLine("End");
                    // On success the batch's first result set is one empty string, which
                    // ExecuteScalar returns and the caller treats as success.
                    sb.AppendLine("SELECT ISNULL(ERROR_MESSAGE(),'') AS ErrorMessage");
                    sb.AppendLine("commit tran");
                    sb.AppendLine("end try");
                    sb.AppendLine("begin catch");
                    // On failure the first result set carries the error text, and it is selected
                    // before the rollback.
                    sb.AppendLine("SELECT ERROR_MESSAGE() AS ErrorMessage");
                    sb.AppendLine("rollback tran");
                    sb.AppendLine("end catch");
                    // An empty string means success; anything else is the SQL error text.
                    string errorMessage = ExecuteWithParameters(sb.ToString(), parametros);
                    sb.Clear();
                    // The message is escaped and cut to 100 characters because UpdateProcessCFDI
                    // embeds it in a SQL string literal.
                    if (errorMessage.Length > 0)
                        UpdateProcessCFDI(false, Funciones.StringLimit(Funciones.sqlEscape(errorMessage), 100), row["UUID"].ToString());
                    else
                        UpdateProcessCFDI(true, Funciones.StringLimit("OK", 100), row["UUID"].ToString());
                }
                catch (Exception e)
                {
                    // Client-side errors (bad dates, connection or command failures) also clear
                    // the builder and record a failure for this UUID, and the loop goes on.
                    sb.Clear();
                    UpdateProcessCFDI(false, Funciones.StringLimit(Funciones.sqlEscape(e.Message), 100), row["UUID"].ToString());
                }
            }

        }
        /// <summary>
        /// Guardado Cancelados
        /// </summary>
        /// <param name="dtCancelados"></param>
        public void Save4(DataTable dtCancelados)
        {
            // Builds the same per-row batch as SaveCancelados with three differences: the grouping
            // id is computed inline instead of through the loader, @TipoComprobante is lowercased
            // for both branches, and the update branch leaves Origen unchanged.
            CLS_gMaestraInfo objInfo = new CLS_gMaestraInfo();

            var sb = new StringBuilder();
            CLS_gMaestraSATFieldNames sql = new CLS_gMaestraSATFieldNames();
            foreach (DataRow row in dtCancelados.Rows)
            {
                try
                {
                    Hashtable parametros = new Hashtable();
                    parametros.Add("@UUID", row["UUID"].ToString());
                    parametros.Add("@EmisorRS", row["EmisorRS"].ToString());
                    parametros.Add("@ReceptorRS", row["ReceptorRS"].ToString());
                    parametros.Add("@EmisorRFC", row["EmisorRFC"].ToString());
                    parametros.Add("@ReceptorRFC", row["ReceptorRFC"].ToString());
                    parametros.Add("@Total", row["Total"]);
                    // Lowercased here, so both update and insert store the type in lowercase.
                    parametros.Add("@TipoComprobante", row["TipoComprobante"].ToString().ToLower());
                    sb.AppendLine("declare @IdMaestra numeric(9,0); declare @Id numeric(9,0); declare @BookId numeric(9,0); declare @IdComprobante numeric(9,0); declare @cve_enc numeric(9,0); ");
                    sb.AppendLine("begin tran");
                    sb.AppendLine("begin try");
                    sb.AppendLine("select @IdMaestra = isnull(num_doc, 0) from gMaestraSAT where uuidSAT = @UUID and num_doc > 0");
                    sb.AppendLine("if (@IdMaestra > 0)");
                    sb.AppendLine("begin");

                    var mes = this.GetMonthName(Convert.ToDateTime(row["FechaEmision"]).Month);
                    sb.AppendLine(" UPDATE gMaestraSat SET ");
                    sb.AppendLine(string.Format("{0} = '{1}',", sql.FechaTimbrado, Convert.ToDateTime(row["FechaTimbrado"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sb.Append(string.Format("{0} = '{1}',", sql.FechaFacturacion, Convert.ToDateTime(row["FechaEmision"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sb.Append(string.Format("{0} = @EmisorRS,", sql.RazonSocialEmisor));
                    sb.Append(string.Format("{0} = @ReceptorRS,", sql.RazonSocialReceptor));
                    sb.Append(string.Format("{0} = @EmisorRFC,", sql.RFCEmisor));
                    sb.Append(string.Format("{0} = @ReceptorRFC,", sql.RFCReceptor));
                    sb.Append(string.Format("{0} = @Total,", sql.Total));
                    sb.Append(string.Format("{0} = @TipoComprobante,", sql.TipoComprobante));
                    // The grouping id is 10 when the lowercased type equals "ingreso" and 12
                    // otherwise; e.g. "Ingreso" gives 10 and "Egreso" gives 12.
                    sb.Append(string.Format("{0} = {1},", sql.AgrupacionId, ((row["TipoComprobante"].ToString().ToLower()) == "ingreso" ? 10 : 12)));
                    sb.Append(string.Format("{0} = '{1}',", sql.Mes, mes));
                    sb.Append(string.Format("{0} = {1},", sql.Cancelado, 1));
                    // No Origen assignment in this update, so an existing record keeps its origin.
                    sb.Append(string.Format("{0} = '{1}',", sql.FechaCancelacion, Convert.ToDateTime(row["FechaCancelacion"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sb.Append(string.Format("{0} = case when {0} is null then '{1}' else {0} end,", sql.FechaCambioEstatus, DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")));
                    sb.Append(string.Format("FHA_CAMBIO='{0}', ULTIMOUSR='{1}' ", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), GLOBAL.gUsuario.Iniciales));
                    sb.AppendLine(string.Format("WHERE {0} = @IdMaestra", sql.ID));
                    sb.AppendLine("end");
                    sb.AppendLine("else");
                    sb.AppendLine("begin");
                    // Same locked folio read as in SaveCancelados, released at commit or rollback.
                    sb.AppendLine(string.Format("select @BookId = cve_bloq, @IdMaestra = FOL_ACT from dbconf_bloq with (updlock, holdlock) where des_bloq = '{0}' and estatus = 'A'", BookName));
                    sb.AppendLine(string.Format("INSERT INTO gMaestraSat ( "));
                    sb.Append(sql.FechaTimbrado + "," + sql.RazonSocialEmisor + ",");
                    sb.Append(sql.RazonSocialReceptor + "," + sql.RFCEmisor + "," + sql.RFCReceptor + ",");
                    sb.Append(sql.Total + "," + sql.uuid + "," + sql.TipoComprobante + ",");
                    sb.Append(sql.Año + "," + sql.Mes + "," + sql.Cancelado + ",");
                    sb.Append(sql.FechaFacturacion + ",");
                    sb.Append(sql.AgrupacionId + ",");
                    sb.Append(sql.Origen + ",");
                    sb.Append(sql.FechaCancelacion + ",");
                    sb.Append(sql.FechaCambioEstatus + ",");
                    sb.Append("CVE_BLOQ,FHA_ALTA,USUARIO,NUMDOCPADRE,BLQPADRE,NUM_DOC");
                    sb.AppendLine(")VALUES(");

                    sb.Append(String.Format("'{0}',@EmisorRS,", Convert.ToDateTime(row["FechaTimbrado"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sb.Append("@ReceptorRS,@EmisorRFC,@ReceptorRFC,");
                    sb.Append("@Total, @UUID,@TipoComprobante,");
                    sb.Append(string.Format("{0},'{1}','1',", Convert.ToDateTime(row["FechaEmision"]).ToString("yyyy"), mes));
                    sb.Append(string.Format("'{0}',", Convert.ToDateTime(row["FechaEmision"]).ToString("yyyy-MM-dd H:mm:ss")));
                    // Uses the same 10/12 rule as the update branch.
                    sb.Append(string.Format("{0},", ((row["TipoComprobante"].ToString().ToLower()) == "ingreso" ? 10 : 12)));
                    sb.Append(string.Format("'{0}',", "Proveedores"));
                    sb.Append(string.Format("'{0}',", Convert.ToDateTime(row["FechaCancelacion"]).ToString("yyyy-MM-dd H:mm:ss")));
                    sb.Append(string.Format("'{0}',", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")));
                    sb.Append(String.Format("@BookId,'{0}','{1}',0,0,@IdMaestra", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), GLOBAL.gUsuario.Iniciales));
                    sb.AppendLine(")");
                    // Advances the folio counter by one within the same transaction as the insert.
                    sb.AppendLine("update dbconf_bloq set fol_act = fol_act + 1 where cve_bloq = @BookId");
                    sb.AppendLine("End");
                    sb.AppendLine("SELECT ISNULL(ERROR_MESSAGE(),'') AS ErrorMessage");
                    sb.AppendLine("commit tran");
                    sb.AppendLine("end try");
                    sb.AppendLine("begin catch");
                    sb.AppendLine("SELECT ERROR_MESSAGE() AS ErrorMessage");
                    sb.AppendLine("rollback tran");
                    sb.AppendLine("end catch");
                    // An empty result means success; the builder is cleared right after so the
                    // next row starts from an empty batch.
                    string errorMessage = ExecuteWithParameters(sb.ToString(), parametros);
                    sb.Clear();
                    if (errorMessage.Length > 0)
                        UpdateProcessCFDI(false, Funciones.StringLimit(Funciones.sqlEscape(errorMessage), 100), row["UUID"].ToString());
                    else
                        UpdateProcessCFDI(true, Funciones.StringLimit("OK", 100), row["UUID"].ToString());
                }
                catch (Exception e)
                {
                    sb.Clear();
                    // Any exception is recorded as a failed import for this UUID instead of ending
                    // the loop.
                    UpdateProcessCFDI(false, Funciones.StringLimit(Funciones.sqlEscape(e.Message), 100), row["UUID"].ToString());
                }
            }

        }
        /// <summary>
        /// Opens a new connection for each call and binds each Hashtable entry as a parameter named
        /// by its key; AddWithValue infers the SQL type from the .NET value, and a null value
        /// becomes DBNull.
        /// </summary>
        private string ExecuteWithParameters(string sqlText, Hashtable parametros)
        {
            using (var connection = new SqlConnection(ConnectionString))
            using (var command = new SqlCommand(sqlText, connection))
            {
                // A timeout of 0 lets the command run without a time limit.
                command.CommandTimeout = 0;
                foreach (DictionaryEntry p in parametros)
                {
                    command.Parameters.AddWithValue((string)p.Key, p.Value ?? DBNull.Value);
                }
                connection.Open();
                // Returns the first column of the first row; Convert.ToString turns a null or
                // DBNull result into an empty string, which callers read as success.
                return Convert.ToString(command.ExecuteScalar());
            }
        }
        /// <summary>
        /// Maps 1 to 12 onto Spanish month names; any other number yields an empty string, which
        /// would be stored as an empty Mes.
        /// </summary>
        private string GetMonthName(int MM)
        {
            switch (MM)
            {
                case 01:
                    return "Enero";
                case 02:
                    return "Febrero";
                case 03:
                    return "Marzo";
                case 04:
                    return "Abril";
                case 05:
                    return "Mayo";
                case 06:
                    return "Junio";
                case 07:
                    return "Julio";
                case 08:
                    return "Agosto";
                case 09:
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
        /// The BookName parameter hides the member of the same name. Returns the highest iddet in
        /// that table plus one, e.g. 41 gives 42; an empty table gives a null result and so 1.
        /// </summary>
        public int GetNextId(string BookName)
        {
            try
            {
                // NULL iddet values sort last in descending order, so isnull only yields 0, and a
                // result of 1, when every iddet is null.
                var result = SqlHelper.ExecuteScalar(String.Format("select top 1 isnull(iddet,0) from {0} order by iddet desc ", BookName), ConnectionString);
                if (result == null || result == DBNull.Value)
                {
                    return 1;
                }
                else
                {
                    return Convert.ToInt32(result) + 1;
                }
            }
            catch (Exception ex)
            {
                // Errors are rethrown with a "GetNextId:" prefix, carrying only the original
                // message.
                throw new Exception(String.Format("GetNextId: {0}", ex.Message));
            }
        }
        public int GetFolio(String BookName, int numdoc)
        {
            return (int)SqlHelper.ExecuteScalar("begin tran declare @fol as int SELECT TOP 1 @fol = fol_act FROM dbconf_bloq WITH (UPDLOCK, HOLDLOCK) where des_bloq = '" + Funciones.sqlEscape(BookName) + "' and estatus = 'A' " +
                    "update dbconf_bloq set fol_act = (fol_act + " + numdoc.ToString() + ") where des_bloq = '" + Funciones.sqlEscape(BookName) + "' and estatus = 'A' select @fol commit tran", ConnectionString);
        }

        /// <summary>
        /// Same reservation, run on the caller's connection and transaction; the ref parameters are
        /// passed through to SqlHelper and not reassigned here.
        /// </summary>
        public int GetFolio(String BookName, int numdoc, ref SqlConnection connection, ref SqlTransaction transaction)
        {
            return (int)SqlHelper.ExecuteScalar("begin tran declare @fol as int SELECT TOP 1 @fol = fol_act FROM dbconf_bloq WITH (UPDLOCK, HOLDLOCK) where des_bloq = '" + Funciones.sqlEscape(BookName) + "' and estatus = 'A' " +
                    "update dbconf_bloq set fol_act = (fol_act + " + numdoc.ToString() + ") where des_bloq = '" + Funciones.sqlEscape(BookName) + "' and estatus = 'A' select @fol commit tran", connection, transaction);
        }

        /// <summary>
        /// Returns the current folio without reserving it: there is no lock hint and no update, so
        /// the counter is unchanged.
        /// </summary>
        public int GetFolioOnly(String BookName)
        {
            return (int)SqlHelper.ExecuteScalar("begin tran declare @fol as int SELECT TOP 1 @fol = fol_act FROM dbconf_bloq where des_bloq = '" + Funciones.sqlEscape(BookName) + "' and estatus = 'A' " +
                    "select @fol commit tran", ConnectionString);
        }

        /// <summary>
        /// Read-only folio lookup, as above, on the caller's connection and transaction.
        /// </summary>
        public int GetFolioOnly(String BookName, ref SqlConnection connection, ref SqlTransaction transaction)
        {
            return (int)SqlHelper.ExecuteScalar("begin tran declare @fol as int SELECT TOP 1 @fol = fol_act FROM dbconf_bloq where des_bloq = '" + Funciones.sqlEscape(BookName) + "' and estatus = 'A' " +
                    "select @fol commit tran", connection, transaction);
        }

        /// <summary>
        /// Type "1" targets the book's header table and "2" its detail table; any other value uses
        /// BookName itself as the table name.
        /// </summary>
        public void BulkIns(String BookName, String tipo, DataTable dt)
        {
            CLS_MAESTRA objMaestral = new CLS_MAESTRA();
            string tablename = "";
            switch (tipo)
            {
                case "1": tablename = objMaestral.GetHeaderTableName(BookName); break;
                case "2": tablename = objMaestral.GetDetailTableName(BookName); break;
                case "3": tablename = BookName; break;
                default: tablename = BookName; break;
            }
            // No column mappings are set, so SqlBulkCopy maps DataTable columns to table columns
            // by position; rows are sent in batches of 300 with a 9999-second timeout.
            using (var bulkCopy = new SqlBulkCopy(ConnectionString))
            {
                bulkCopy.DestinationTableName = tablename;
                bulkCopy.BatchSize = 300;
                bulkCopy.BulkCopyTimeout = 9999;

                bulkCopy.WriteToServer(dt);
                bulkCopy.Close();
            }
        }
        /// <summary>
        /// Resolves the table the same way as BulkIns, then sets CVE_BLOQ to the active book key on
        /// rows still at 0, such as rows just bulk-copied.
        /// </summary>
        public void Updbloq(String BookName, String tipo)
        {
            CLS_MAESTRA objMaestral = new CLS_MAESTRA();
            string tablename = "";
            switch (tipo)
            {
                case "1": tablename = objMaestral.GetHeaderTableName(BookName); break;
                case "2": tablename = objMaestral.GetDetailTableName(BookName); break;
                case "3": tablename = BookName; break;
                default: tablename = BookName; break;
            }
            string sql = "";
            // If the book has no active dbconf_bloq row, the subquery yields NULL and those rows
            // get NULL instead of 0.
            sql = "update " + tablename + " set CVE_BLOQ = (SELECT TOP 1 CVE_BLOQ FROM dbconf_bloq where des_bloq = '" + Funciones.sqlEscape(BookName) + "' and estatus = 'A') where CVE_BLOQ = 0";
            if (BookName == "gRecibosSAT")
            {
                // gRecibosSAT also has ComprobanteBookIdSAT rows at 0 filled with the key of the
                // active gComprobanteSATENC book.
                sql = sql + " update " + tablename + " set ComprobanteBookIdSAT = (SELECT TOP 1 CVE_BLOQ FROM dbconf_bloq where des_bloq = 'gComprobanteSATENC' and estatus = 'A') where ComprobanteBookIdSAT = 0";
            }
            SqlHelper.ExecuteScalar(sql, ConnectionString);
        }
        public string Truncate(string value, int maxLength)
        {
            // Null or empty input comes back unchanged; "ABCDEF" with maxLength 3 gives "ABC", and
            // a negative maxLength on non-empty input makes Substring throw.
            if (string.IsNullOrEmpty(value)) return value;
            return value.Length <= maxLength ? value : value.Substring(0, maxLength);
        }
        public void ExecImport(String sql)
        {
            try
            {
                // Runs the given text as is; the catch rethrows unchanged, so every error reaches
                // the caller.
                SqlHelper.ExecuteScalar(sql, ConnectionString);
            }
            catch (Exception)
            {
                throw;
            }
        }

        public DataTable GetComprobanteCancelado(int SessionId)
        {
            var dtResult = new DataTable();
            // The inner join keeps only cancellations of this session that have a SATProcessCFDI
            // row with Imported not equal to 1; a NULL Imported also fails that test and is
            // excluded.
            dtResult = SqlHelper.ExecuteDatatable(string.Format("Select Canc.* from SATProcessCanc Canc inner join SATProcessCFDI Cfdi on Canc.UUID = Cfdi.UUID Where Canc.SessionId = {0} and Cfdi.Imported<>1", SessionId), ConnectionString);

            // Both branches return the same value, so a null from ExecuteDatatable reaches the
            // caller.
            if (dtResult != null)
            {
                return dtResult;
            }
            else
            {
                return dtResult;
            }
        }

        /// <summary>
        /// Sets Imported to 1 or 0 and appends "|Importado:" plus the message to URL for every row
        /// with this UUID; e.g. URL "a" with "OK" becomes "a|Importado:OK". The UUID is escaped
        /// here, while Mensaje is embedded as given, so callers escape it first.
        /// </summary>
        public void UpdateProcessCFDI(bool EstatusImportacion, string Mensaje, string UUIDACT)
        {
            var sqlUpd = string.Empty;
            sqlUpd += string.Format("BEGIN TRY {0}", "\n");
            sqlUpd += string.Format("  BEGIN TRANSACTION {0}", "\n");
            // If URL is NULL, the concatenation yields NULL under SQL Server's default null
            // handling, so the status text is not kept.
            sqlUpd += string.Format("    UPDATE {0} SET Imported={1}, URL=(URL + '|Importado:{2}') where UUID='{3}' {4}", new Object[] { "SATProcessCFDI", EstatusImportacion ? "1" : "0", Mensaje, Funciones.sqlEscape(UUIDACT), "\n" });
            sqlUpd += string.Format("  COMMIT TRANSACTION {0}", "\n");
            sqlUpd += string.Format("END TRY {0}", "\n");
            sqlUpd += string.Format("BEGIN CATCH {0}", "\n");
            // Errors are rolled back and swallowed inside the batch, so a failed status update
            // raises nothing to the caller.
            sqlUpd += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
            sqlUpd += string.Format("END CATCH {0}", "\n");
            SqlHelper.ExecuteNonQuery(sqlUpd, ConnectionString);
        }
        /// <summary>
        /// Metodo para el Update de Id de Pagos
        /// </summary>
        /// <param name="FhaIni"></param>
        /// <param name="FhaFin"></param>
        /// <returns></returns>
        public bool UpdatePaymentId(DateTime FhaIni, DateTime FhaFin)
        {
            // Runs the scr_CorreccionPagosId script from resources; it returns true once the
            // script completes and false on any exception.
            try
            {
                //Carga del Query de Actualización
                string Sqlcmd = Resources.scr_CorreccionPagosId;
                Hashtable parametros = new Hashtable();
                // The dates are passed as MM/dd/yyyy strings, so the script receives text and any
                // conversion happens on the SQL side.
                parametros.Add("@FHA_ALTA_INIPARAM", FhaIni.ToString("MM/dd/yyyy"));
                parametros.Add("@FHA_ALTA_FINPARAM", FhaFin.ToString("MM/dd/yyyy"));
                SqlHelper.ExecuteDatatable(Sqlcmd, parametros, ConnectionString, 0);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public DataTable GetResumenAnualPagosG(int Anio, string Origen, string FechaPago)
        {
            // The stored procedure runs on GLOBAL.CONFIG.SystemConnectionString rather than this
            // class's ConnectionString, and the current user's initials are added as a parameter.
            Hashtable hashtable = new Hashtable();
            hashtable.Add("@Anio", Anio);
            hashtable.Add("@Origen", Origen);
            hashtable.Add("@Iniciales", GLOBAL.gUsuario.Iniciales);
            hashtable.Add("@FechaPago", FechaPago);
            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_Guardata_ResumenAnualPagos", hashtable, GLOBAL.CONFIG.SystemConnectionString);
        }
        public DataTable GetFacturasPagosGeneric(Int32 satellite, String UUID, CLS_Pago.FieldNames FieldsPagosPago, CLS_DoctoRelacionado.FieldNames FieldsDocRel, CLS_gMaestraInfo.FieldNames FieldsMaestra)
        {
            CLS_MAESTRA clsMaestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };
            String maestraTableName = string.Empty;
            String pagosTableName = string.Empty;
            String docTableName = string.Empty;
            // Satellite 0 uses the gMaestra and base payment tables; any other value uses this
            // class's BookName and the payment tables with the SAT suffix.
            if (satellite == 0)
            {
                maestraTableName = clsMaestra.GetHeaderTableName("gMaestra");
                pagosTableName = clsMaestra.GetHeaderTableName("ComplementosPagosPago");
                docTableName = clsMaestra.GetHeaderTableName("ComplementosPagosDoctoRelacionado");

            }
            else
            {
                maestraTableName = clsMaestra.GetHeaderTableName(this.BookName);
                pagosTableName = clsMaestra.GetHeaderTableName(string.Format("{0}SAT", "ComplementosPagosPago"));
                docTableName = clsMaestra.GetHeaderTableName(string.Format("{0}SAT", "ComplementosPagosDoctoRelacionado"));
            }
            var sbSql = new StringBuilder();
            // Returns folio, series and related document id for each related document, plus an
            // empty Mensaje column for the caller to fill.
            sbSql.AppendLine(string.Format("select DR.{0} as Folio , dr.{1} as Serie , dr.{2} as IdDocumento,'' as Mensaje " +
                " from {3} MG", FieldsDocRel.Folio, FieldsDocRel.Serie, FieldsDocRel.IdDocumento, maestraTableName));
            // Payments join on OperacionId = master NUM_DOC, then related documents on OperacionId
            // = payment NUM_DOC; the left joins still return one all-null row for a master record
            // with no payments.
            sbSql.AppendLine(string.Format("left outer join {0} PP on PP.{1} = MG.NUM_DOC ", pagosTableName, FieldsPagosPago.OperacionId));
            sbSql.AppendLine(string.Format("left outer join {0} DR on DR.{1} = PP.NUM_DOC ", docTableName, FieldsDocRel.OperacionId));
            // The UUID is escaped before embedding, while table and field names are inserted as
            // given.
            sbSql.AppendLine(string.Format("where MG.{0} ='{1}'", FieldsMaestra.uuid, Funciones.sqlEscape(UUID)));
            return SqlHelper.ExecuteDatatable(sbSql.ToString(), ConnectionString);
        }
        public bool SetCodeToProduct()
        {
            try
            {
                #region SQL Commands
                // Product codes live in the header table of eProduct; the codes are copied into
                // the detail table of gComprobanteSATENC.
                CLS_MAESTRA MaestraBook = new CLS_MAESTRA();
                String pTableName = MaestraBook.GetHeaderTableName("eProduct");
                String dTableName = MaestraBook.GetDetailTableName(@"gComprobanteSATENC");
                var sb = new StringBuilder();

                // For products whose CLAVE is 'Sin clasificar', sets CLAVE to 'SC_' plus the
                // NUM_DOC of a product with the same DESCRIPCION and NUM_DOC > 0, e.g. NUM_DOC 57
                // gives 'SC_57'.
                sb.AppendLine(string.Format(
                    "UPDATE {0}", pTableName
                    ));
                sb.AppendLine(string.Format(
                    "SET CLAVE = 'SC_' + CAST( NUEVASCLAVES.NUEVACLAVE AS NVARCHAR(100))"
                ));
                sb.AppendLine(string.Format(
                    "FROM {0} P, (SELECT NC.DESCRIPCION, NC.NUM_DOC AS NUEVACLAVE FROM {0} NC WHERE NC.NUM_DOC>0 ) NUEVASCLAVES", pTableName
                ));
                sb.AppendLine(string.Format(
                    "WHERE P.DESCRIPCION = NUEVASCLAVES.DESCRIPCION AND P.CLAVE='Sin clasificar';"
                ));
                // Then copies the product's CLAVE into NOIDENTIFICACION of detail rows with the
                // same DESCRIPCION that are still 'Sin clasificar'; this depends on the first
                // statement having run.
                sb.AppendLine(string.Format(
                    "UPDATE {0}", dTableName
                    ));
                sb.AppendLine(string.Format(
                    "SET {0}.NOIDENTIFICACION = P.CLAVE ", dTableName
                ));
                sb.AppendLine(string.Format(
                    "FROM {0} CD, {1} P WHERE CD.DESCRIPCION=P.DESCRIPCION AND CD.NOIDENTIFICACION='Sin clasificar';", dTableName, pTableName
                ));
                #endregion
                // Both statements run in one call; any exception makes the method return false.
                SqlHelper.ExecuteNonQuery(sb.ToString(), ConnectionString);
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }            
        }
    }
}
