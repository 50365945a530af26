/*
 * Installs database stored procedures and registers report definitions for the reporting module.
 * The Verify* methods take SQL scripts from Resources and replace placeholder tokens with table
 * names resolved through CLS_MAESTRA. When verifyIfStoredExists finds the procedure they turn
 * CREATE PROCEDURE into ALTER PROCEDURE, then run the script on ConnectionString. Each report
 * method looks up a definition by name through CLS_ReportBAL, overwrites its name, description,
 * type and SQL, rebuilds its filter list, saves it when ActualizarPorChk is true and returns its
 * id. Eleven of them also store a bundled .rpt layout as an attachment. CreateProductsCube builds
 * on getOrCreateReportProducts, and GetOrCreateReportHelp supplies the help id used by the two
 * product reports.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using PROCNASA = LORVAVEX.EVRERA.GLOBAL;
using EBOOK = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using EBOOKBLL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using EBOOKEO = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The only instance state is ConnectionString, and every method builds its own helper objects,
    /// so the methods can be called in any order as far as this class goes. A saved definition that
    /// executes a procedure still needs that procedure to exist when the report is run. For
    /// example, getCreateReportPaper stores a statement that executes SP_Audi_ReportesPaper, which
    /// is the name VerifyDefaultProceduresPaper checks and installs.
    /// </summary>
    public class CLS_Reports_BAL
    {

        /// <summary>
        /// VerifyTruncateTableSP passes this name to verifyIfStoredExists to choose between CREATE
        /// and ALTER. Because it is public, other code can refer to the procedure by the same
        /// literal.
        /// </summary>
        public const string TruncateTableSpName = "usp_TruncateTable";
        /// <summary>
        /// GetOrCreateUpdatePaymentId looks up and saves its definition under this name. Code that
        /// needs to open that report by name can use this constant and stay in step with it.
        /// </summary>
        public const string UpdatePaymentIdReportName = "AuditaNet_ActualizarIdPago";
        /// <summary>
        /// GetOrCreateResumenMensualCancelados uses this as its report name, so any lookup
        /// elsewhere that uses the constant reaches the same stored record.
        /// </summary>
        public const string ResumenMensualCanceladosReportName = "AuditaNET_ResumenMensualCancelados";
        /// <summary>
        /// Takes no arguments; the only setup is reading the global connection string.
        /// </summary>
        public CLS_Reports_BAL()
        {
            // The global value is read once here. Strings are immutable, so a later change to
            // PROCNASA.CONFIG.SystemConnectionString does not reach an instance that already
            // exists unless ConnectionString is assigned again.
            this.ConnectionString = PROCNASA.CONFIG.SystemConnectionString;
           
        }

        /// <summary>
        /// Read only by verifyIfStoredExists and by the ExecuteNonQuery calls in the Verify*
        /// methods. The CLS_ReportBAL, CLS_FileAttach, CLS_OLAPCube and help objects built
        /// elsewhere in this class are not handed this value.
        /// </summary>
        public string ConnectionString
        {
            get;
            set;
        }

        /// <summary>
        /// Answers whether a database object with the given name exists. It runs a small T-SQL
        /// batch that selects 1 when sysobjects has a row with that name and 0 otherwise, and
        /// converts that scalar to bool. The match is on name only, so an object of any type with
        /// that name counts as existing.
        /// </summary>
        private bool verifyIfStoredExists(string StoredName)
        {
            try
            {
                StringBuilder sbSQL = new StringBuilder();
                // Single quotes are doubled so the name stays inside the string literal; a name
                // written as A'B becomes A''B in the query. The null-coalescing step turns a null
                // name into an empty string, so the Replace call does not throw
                // NullReferenceException.
                sbSQL.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + (StoredName ?? string.Empty).Replace("'", "''") + "') BEGIN");
                sbSQL.AppendLine("SELECT 1");
                sbSQL.AppendLine("END");
                sbSQL.AppendLine("ELSE BEGIN");
                sbSQL.AppendLine("SELECT 0");
                sbSQL.AppendLine("END");


                // ExecuteScalar returns the value of whichever SELECT ran, and Convert.ToBoolean
                // maps 1 to true and 0 to false. The scalar comes back as an int boxed as object,
                // which Convert.ToBoolean accepts.
                return System.Convert.ToBoolean(SqlHelper.ExecuteScalar(
                        sbSQL.ToString(),
                        this.ConnectionString));
            }
            catch (Exception ex)
            {
                // Any failure, from opening the connection or running the batch, reaches the
                // caller as a new System.Exception with the same message text. Callers therefore
                // catch Exception here rather than SqlException.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Installs or refreshes each stored procedure the reports rely on, one region per
        /// procedure. Each region reads the script from Resources, replaces its table tokens,
        /// switches CREATE to ALTER if the checked name already exists, and executes the script.
        /// The regions run in sequence and none of them catches errors. A failing script therefore
        /// stops the remaining ones and leaves the earlier procedures already applied.
        /// </summary>
        public void VerifyDefaultProcedures()
        {
            //Obtenemos el nombre de la tabla  y el detalle dependiendo del tipo de comprobante.
            CLS_MAESTRA _classMaestras = new CLS_MAESTRA();
            // All table names are resolved before any script runs and are then reused by the
            // regions below. For example, _gMaestraSATTableName goes into the payments,
            // invoices-by-payment and consolidated scripts.
            string _gComprobanteSATENCTableName = _classMaestras.GetHeaderTableName("gComprobanteSATENC");
            string _gComprobanteSATDETTableName = _classMaestras.GetDetailTableName("gComprobanteSATENC");

            #region ComplementosPagos
            // These two names replace the PAGDOCRELSAT and PAGPAGSAT tokens, both in the payments
            // script and in the invoices-by-payment script further down.
            string pagosDoctoRelSATTableName = _classMaestras.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            string pagosPagoSATTableName = _classMaestras.GetHeaderTableName("ComplementosPagosPagoSAT");
            #endregion

            string _gMaestraSATTableName = _classMaestras.GetHeaderTableName("gMaestraSAT");
            string _gMaestraSAPTableName = _classMaestras.GetHeaderTableName("MaestraSAP");
            string _gMaestraB2BTableName = _classMaestras.GetHeaderTableName("MaestraB2B");
            // Substituted for the dbQRCode token in the QR code procedure script.
            string _gMaestraQRCodeTableName = _classMaestras.GetHeaderTableName("eFact_QRCode");

            // _gComEx replaces dbCOMEXT and _gComExm replaces dbMERC in the foreign trade script.
            string _gComEx = _classMaestras.GetHeaderTableName("ComercioExteriorSAT");
            string _gComExm = _classMaestras.GetHeaderTableName("ComercioExteriorMercanciaSAT");

            // _gTablaRetSAT replaces the Aud_IR token in the withholdings script.
            string _gTablaRetSAT = _classMaestras.GetHeaderTableName("Aud_ImpuestosRetenciones");
            string _gTablaMovimientosSAT = _classMaestras.GetHeaderTableName("gMaestra");

            #region Procedimiento que obtiene los datos de la empresa del usuario
            // No tokens are replaced in this script. The switch to ALTER matters on every run
            // after the first, because SQL Server raises an error when CREATE PROCEDURE names a
            // procedure that already exists.
            string strSP_Company_Info = Resources.SP_get_Company_Info;
            // String.Replace is ordinal and case-sensitive, so the switch happens only if the
            // resource spells the keywords exactly as "CREATE PROCEDURE". It also rewrites every
            // such occurrence in the script, not just the first one.
            if (verifyIfStoredExists("usp_AUDITANET_GET_COMPANY_INFO"))
                strSP_Company_Info = strSP_Company_Info.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            // The whole script is sent as one command. SQL Server requires CREATE or ALTER
            // PROCEDURE to be the first statement of its batch, and SqlClient does not split text
            // on GO, so the resource cannot carry other statements before the procedure header.
            SqlHelper.ExecuteNonQuery(strSP_Company_Info,
                                        this.ConnectionString);
            #endregion

            #region Procedimiento que obtiene informacion de los impuestos por comprobante
            // Same install steps as the previous region. The existence check uses
            // SP_AUD_GETIMPUESTOSXCOMPROBANTE, and no table tokens are substituted.
            string strSP_GetImpuestosXComprobante = Resources.SP_AUD_GETIMPUESTOSXCOMPROBANTE;
            if (verifyIfStoredExists("SP_AUD_GETIMPUESTOSXCOMPROBANTE"))
                strSP_GetImpuestosXComprobante = strSP_GetImpuestosXComprobante.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(strSP_GetImpuestosXComprobante,
                                        this.ConnectionString);
            #endregion

            #region Procedimiento que obtiene informacion del comprobante de nómina 1.2
            // The script is used as stored; only the CREATE/ALTER keyword may change.
            string strSP_GetReciboNomina = Resources.RPT_USP_GetReciboNomina;
            // In each region the CREATE or ALTER choice depends only on the literal passed to
            // verifyIfStoredExists. That literal has to be the name the script defines; otherwise
            // a rerun sends CREATE for a procedure that is already there.
            if (verifyIfStoredExists("RPT_USP_GetReciboAuditaNET"))
                strSP_GetReciboNomina = strSP_GetReciboNomina.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(strSP_GetReciboNomina,
                                        this.ConnectionString);
            #endregion

            #region Procedimiento que obtiene informacion de las percepciones del comprobante de nómina 1.2
            // This region and the deducciones region that follows differ only in the resource read
            // and the name checked. Neither substitutes table names.
            string strSP_GetPercepciones = Resources.RPT_USP_GetPercepcionesAuditaNET;
            if (verifyIfStoredExists("RPT_USP_GetPercepcionesAuditaNET"))
                strSP_GetPercepciones = strSP_GetPercepciones.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(strSP_GetPercepciones,
                                        this.ConnectionString);
            #endregion

            #region Procedimiento que obtiene informacion de las deducciones del comprobante de nómina 1.2
            string strSP_GetDeducciones = Resources.RPT_USP_GetDeduccionesAuditaNET;
            if (verifyIfStoredExists("RPT_USP_GetDeduccionesAuditaNET"))
                strSP_GetDeducciones = strSP_GetDeducciones.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(strSP_GetDeducciones,
                                        this.ConnectionString);
            #endregion

            #region Procedimiento que obtiene informacion del QRCode
            // Every occurrence of dbQRCode is replaced, including one inside a longer identifier.
            // The token therefore must not appear in the script as part of a name that has to stay
            // unchanged.
            string strSP_GetQRCode = Resources.SP_GetQRCode.Replace("dbQRCode", _gMaestraQRCodeTableName);
            if (verifyIfStoredExists("RPT_USP_GetQRCode"))
                strSP_GetQRCode = strSP_GetQRCode.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(strSP_GetQRCode,
                                        this.ConnectionString);
            #endregion

            #region Procedimiento que obtiene informacion de los pagos
            // Three chained replacements: PAGDOCRELSAT, then PAGPAGSAT, then gMaestraSAT. Each
            // step scans the text produced by the previous ones. So if a payment table name
            // inserted in the first two steps contained gMaestraSAT, the third step would rewrite
            // that part of it as well.
            string strSP_GetPagos = Resources.usp_RPT_GET_PAGOSSAT.Replace("PAGDOCRELSAT", pagosDoctoRelSATTableName);
            strSP_GetPagos = strSP_GetPagos.Replace("PAGPAGSAT", pagosPagoSATTableName);
            strSP_GetPagos = strSP_GetPagos.Replace("gMaestraSAT", _gMaestraSATTableName);
            if (verifyIfStoredExists("usp_RPT_GET_PAGOSSAT"))
                strSP_GetPagos = strSP_GetPagos.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(strSP_GetPagos, this.ConnectionString);
            #endregion

            #region Procedimiento que obtiene informacion de las facturas relacionadas con el pago
            string strSP_GetFacturasByPago = Resources.usp_RPT_GET_FACTURABYPAGOSSAT.Replace("PAGDOCRELSAT", pagosDoctoRelSATTableName);
            strSP_GetFacturasByPago = strSP_GetFacturasByPago.Replace("PAGPAGSAT", pagosPagoSATTableName);
            // This script's token is the upper-case GMAESTRASAT, while the payments script uses
            // gMaestraSAT. Because Replace is case-sensitive, each resource must keep exactly the
            // spelling its region replaces.
            strSP_GetFacturasByPago = strSP_GetFacturasByPago.Replace("GMAESTRASAT", _gMaestraSATTableName);
            if (verifyIfStoredExists("usp_RPT_GET_FACTURABYPAGOSSAT"))
                strSP_GetFacturasByPago = strSP_GetFacturasByPago.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(strSP_GetFacturasByPago, this.ConnectionString);
            #endregion

            #region Se verifica si existe el procedimiento que se va a utilizar para generar el consolidado
            // gMSA becomes the gMaestraSAT table name and gComp becomes the gComprobanteSATENC
            // header table name. Neither token contains the other, so for the tokens themselves
            // the order of the two steps does not change the result.
            string _InputFile = Resources.SP_RPT_AuditaNET_Comprobantes;
            _InputFile = _InputFile.Replace("gMSA", _gMaestraSATTableName);
            _InputFile = _InputFile.Replace("gComp", _gComprobanteSATENCTableName);
            if (verifyIfStoredExists("SP_RPT_AuditaNET_Comprobantes"))
                _InputFile = _InputFile.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(_InputFile, this.ConnectionString);
            #endregion

            #region Procedimiento que obtiene informacion del comercio exterior
            // dbCOMEXT is replaced before dbMERC. The tokens do not overlap, so only text inserted
            // by the first step could be touched by the second.
            string strSP_GetComercioExterior = Resources.usp_RPT_GET_COMERCIOEXTERIORSAT.Replace("dbCOMEXT", _gComEx);
            strSP_GetComercioExterior = strSP_GetComercioExterior.Replace("dbMERC", _gComExm);
            if (verifyIfStoredExists("usp_RPT_GET_COMERCIOEXTERIORSAT"))
                strSP_GetComercioExterior = strSP_GetComercioExterior.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(strSP_GetComercioExterior, this.ConnectionString);
            #endregion

            #region Procedimiento que obtiene informacion de las retenciones
            // This script has a single token, and the name it receives comes from the
            // Aud_ImpuestosRetenciones lookup.
            string _Retenciones_InputFile = Resources.usp_RPT_AuditanetRetenciones.Replace("Aud_IR", _gTablaRetSAT);
            if (verifyIfStoredExists("usp_RPT_AuditanetRetenciones"))
                _Retenciones_InputFile = _Retenciones_InputFile.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            
            SqlHelper.ExecuteNonQuery(_Retenciones_InputFile,  this.ConnectionString);
            #endregion

            #region Procedimiento que inserta filas en diferentes tablas
            // This is the last region, and its script takes no tokens. The existence check
            // compares sysobjects.name with =, so whether the upper-case name matches a procedure
            // created with different casing depends on the database collation.
            var script = Resources.SP_BulkInsertToTables;
            if (verifyIfStoredExists("SP_BULKINSERTTOTABLES"))
                script = script.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(script, this.ConnectionString);
            #endregion

        }

        /// <summary>
        /// Registers the customer sales 80-20 report and returns its id. It reads any stored
        /// definition by name, or starts a blank one when the lookup finds nothing with a positive
        /// Id. It then overwrites name, description, type and SQL, rebuilds two required date
        /// filters, and saves when ActualizarPorChk is true. The stored Id takes precedence as the
        /// return value. When the definition was saved, the Ventas_Cliente_80_20 layout bytes are
        /// stored as its attachment as well.
        /// </summary>
        public int getOrCreateReportVentasCliente8020()
        {
            // Stays 0 when the definition is neither saved in this call nor already stored with a
            // positive Id, and that 0 is what the caller receives.
            int idRpt = 0;

            //Inicializamos el query.
            String query = "EXEC [DBO].[usp_AUDITANET_GET_VENTAS_POR_CLIENTE] @FechaInicial = @FechaInicial,@FechaFinal = @FechaFinal";

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "GetVentasCliente80-20";
            // The lookup uses the exact repName string. Renaming it makes the next call miss the
            // stored definition and start from a blank one, which creates a second report.
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            // A null result and a record whose Id is 0 or less are handled alike. Both start from
            // a new CLS_ReportInfo, so the later Id > 0 test fails and the id can only come from
            // Save.
            if (repInfo == null || repInfo.Id <= 0)
            {
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();
            }

            // These values are assigned whether or not a stored definition was found, so each run
            // brings the in-memory definition in line with the values in this method.
            // ActualizarPorChk is read only after these assignments.
            repInfo.Name = repName;
            repInfo.Description = "Formato de impresion";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            // The right-hand @FechaInicial and @FechaFinal in the EXEC text share their names with
            // the FilterName values set below. Keep the two spelled alike when editing either one.
            repInfo.SQLStatement = query;

            // The filter list is rebuilt from scratch on every call and handed to Save with
            // repInfo. No stored filters are read back here.
            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            EBOOKEO.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            // The required start date uses >=, and the end date below pairs it with <=.
            filter.FilterName = "@FechaInicial";
            filter.FilterPrompt = "Fecha de Inicio";
            filter.FieldType = "FECHA";
            filter.CompareOperator = ">=";
            filter.Obligatorio = true;
            //Insertamos el primer filtro.
            _filters.Add(filter);

            // A new object is created rather than the first one being reused. Reusing it would add
            // the same instance to the list twice, and these assignments would overwrite the start
            // date filter.
            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@FechaFinal";
            filter.FilterPrompt = "Fecha Final";
            filter.FieldType = "FECHA";
            filter.CompareOperator = "<=";
            filter.Obligatorio = true;
            //Insertamos el segundo filtro.
            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
            {
                // When the stored record already had a positive Id, that Id is returned even if
                // Save returned a different value. For a record that was new, the result is Save's
                // return value, unless Save also set repInfo.Id.
                idRpt = repInfo.Id;
            }

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.Ventas_Cliente_80_20;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                // The attachment is keyed by the pair dbCONF_REPORTES and idRpt, so this lookup
                // has to come after idRpt is settled above. If idRpt were still 0, both the lookup
                // and a new record would use IdSec 0.
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                // When no attachment is found (null or Id <= 0), a new one is built. Otherwise the
                // found object is reused and keeps its Id, so the Save below receives the existing
                // record instead of a second one.
                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                // ProgramSec and IdSec are set again on a reused attachment too, which keeps the
                // record tied to the current report id.
                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                // AttachDate takes the local time of this save. FileData is replaced by the
                // embedded resource bytes, so a layout edited in the database is overwritten
                // whenever this branch runs.
                _FileAttachInfo.AttachDate = DateTime.Now;
                _FileAttachInfo.FileName = "Ventas_Cliente_80_20.rpt";
                _FileAttachInfo.FileData = _InputFile;

                // Runs under the same ActualizarPorChk test that guards the definition save, so
                // the layout file is written in the calls that save the definition.
                _FileAttachBLL.Save(_FileAttachInfo);
            }


            return idRpt;
        }

        /// <summary>
        /// Same flow as getOrCreateReportVentasCliente8020. The differences are the report name
        /// GetComprasProveedor80-20, the supplier purchases procedure in the EXEC text, and the
        /// Compras_Proveedores_80_20 layout stored as Compras_Proveedores_80_20.rpt.
        /// </summary>
        public int getOrCreateReportComprasProveedor8020()
        {
            int idRpt = 0;

            //Inicializamos el query.
            String query = "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_POR_PROVEEDOR] @FechaInicial = @FechaInicial,@FechaFinal = @FechaFinal";

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "GetComprasProveedor80-20";
            // Matched by the literal name only, so a definition stored under any other spelling is
            // not found.
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            // A missing or unsaved definition starts blank, leaving Save as the only source of the
            // id.
            if (repInfo == null || repInfo.Id <= 0)
            {
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();
            }

            repInfo.Name = repName;
            repInfo.Description = "Formato de impresion";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            EBOOKEO.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@FechaInicial";
            filter.FilterPrompt = "Fecha de Inicio";
            filter.FieldType = "FECHA";
            filter.CompareOperator = ">=";
            filter.Obligatorio = true;
            //Insertamos el primer filtro.
            _filters.Add(filter);

            // A separate instance for the end date, so the list holds two distinct filters.
            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@FechaFinal";
            filter.FilterPrompt = "Fecha Final";
            filter.FieldType = "FECHA";
            filter.CompareOperator = "<=";
            filter.Obligatorio = true;
            //Insertamos el segundo filtro.
            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
            {
                // The idRpt settled here also becomes the IdSec of the layout attachment written
                // below.
                idRpt = repInfo.Id;
            }

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.Compras_Proveedores_80_20;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                // The attachment lookup uses the dbCONF_REPORTES key and this report's id, not the
                // file name.
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                _FileAttachInfo.AttachDate = DateTime.Now;
                _FileAttachInfo.FileName = "Compras_Proveedores_80_20.rpt";
                _FileAttachInfo.FileData = _InputFile;

                // The layout save happens only after the definition save in this method and uses
                // the same id.
                _FileAttachBLL.Save(_FileAttachInfo);
            }


            return idRpt;
        }
        public int getOrCreateReportVentasTotales()
        {

            int idRpt = 0;
            //Inicializamos el query.
            String query = "EXEC [DBO].[usp_AUDITANET_GET_VENTAS_TOTALES] @ANIO = @ANIO";

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "GetVentasAnual";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Formato de impresion";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            EBOOKEO.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            // In the EXEC text "@ANIO = @ANIO", this FilterName is the right-hand side.
            filter.FilterName = "@ANIO";
            filter.FilterPrompt = "Año";
            filter.FieldType = "NUMERO";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            //Insertamos el primer filtro.
            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);


            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
            {
                // A positive stored Id replaces whatever Save returned.
                idRpt = repInfo.Id;
            }

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.Ventas_Totales03;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                // A reused attachment keeps its Id, so the layout replaces the earlier file rather
                // than adding one.
                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                _FileAttachInfo.AttachDate = DateTime.Now;
                // The name recorded with the attachment; it can be changed without affecting how
                // the attachment is found.
                _FileAttachInfo.FileName = "Ventas_Totales.rpt";
                _FileAttachInfo.FileData = _InputFile;

                _FileAttachBLL.Save(_FileAttachInfo);
            }


            return idRpt;
        }

        /// <summary>
        /// Annual summary report whose SQL is the scr_ResumenAnual script itself rather than an
        /// EXEC call. Unlike the 80-20 and totals methods, it attaches no layout, so only the
        /// definition and its three required filters are saved.
        /// </summary>
        public int GetOrCreateResumenAnual()
        {
            int idRpt = 0;
            #region Resumen Anual 
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            // No Replace runs on this text, so any object names in it are used exactly as written
            // in the resource.
            string query = Resources.scr_ResumenAnual;

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "AuditaNet_ResumenAnual";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte resumen anual de comprobantes descargados del SAT.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            // Three required filters are added in this order: @ANIO typed NUMERO, @ORIGEN typed
            // TEXTO and @INICIALES typed CLAVE, each compared with =.
            filter.FilterName = "@ANIO";
            filter.FilterPrompt = "Año";
            filter.FieldType = "NUMERO";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            _filters.Add(filter);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro2 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro2.FilterName = "@ORIGEN";
            filtro2.FilterPrompt = "Origen";
            filtro2.FieldType = "TEXTO";
            filtro2.CompareOperator = "=";
            filtro2.Obligatorio = true;
            _filters.Add(filtro2);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro3 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro3.FilterName = "@INICIALES";
            filtro3.FilterPrompt = "Iniciales";
            filtro3.FieldType = "CLAVE";
            filtro3.CompareOperator = "=";
            filtro3.Obligatorio = true;
            _filters.Add(filtro3);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;


            #endregion
            // The result is the stored Id when positive, else Save's result if the definition was
            // saved in this call, else 0.
            return idRpt;
        }

        public int GetOrCreateResumenAnualPagos()
        {
            int idRpt = 0;
            #region GetOrCreateResumenAnualPagosString
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string query = Resources.scr_ResumenAnualPagos;
            string _gConfigTable = _classMaestras.GetHeaderTableName("gGeneralConfig");
            // Passing null as the new value makes String.Replace delete every occurrence of the
            // token, and an empty name would do the same. The guard leaves the token in the SQL
            // instead of producing text with the table name removed.
            if (!string.IsNullOrEmpty(_gConfigTable))
                query = query.Replace("gGeneralConfigTableName", _gConfigTable);

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "AuditaNet_ResumenAnualPagos";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte resumen anual de Pagos descargados del SAT.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@ANIO";
            filter.FilterPrompt = "Año";
            filter.FieldType = "NUMERO";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            _filters.Add(filter);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro2 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro2.FilterName = "@ORIGEN";
            filtro2.FilterPrompt = "Origen";
            filtro2.FieldType = "TEXTO";
            filtro2.CompareOperator = "=";
            filtro2.Obligatorio = true;
            _filters.Add(filtro2);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro3 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro3.FilterName = "@INICIALES";
            filtro3.FilterPrompt = "Iniciales";
            filtro3.FieldType = "CLAVE";
            filtro3.CompareOperator = "=";
            filtro3.Obligatorio = true;
            _filters.Add(filtro3);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro4 = new EBOOKEO.CLS_ReportQuestionInfo();
            // @FECHAPAGO is typed TEXTO and not FECHA, unlike the date filters of the range-based
            // reports in this class, so its value is handled as text.
            filtro4.FilterName = "@FECHAPAGO";
            filtro4.FilterPrompt = "FechaPago";
            filtro4.FieldType = "TEXTO";
            filtro4.CompareOperator = "=";
            filtro4.Obligatorio = true;
            _filters.Add(filtro4);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;

            #endregion
            return idRpt;
        }
        /// <summary>
        /// Matches GetOrCreateResumenAnualPagos except for the script (scr_ResumenAnualPagos2), the
        /// report name and the description. Because the names differ, the two are stored as
        /// separate reports.
        /// </summary>
        public int GetOrCreateResumenAnualPagos2()
        {
            int idRpt = 0;
            #region GetOrCreateResumenAnualPagos2String
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string query = Resources.scr_ResumenAnualPagos2;
            string _gConfigTable = _classMaestras.GetHeaderTableName("gGeneralConfig");
            // With no configured table, the gGeneralConfigTableName token stays in this script as
            // written.
            if (!string.IsNullOrEmpty(_gConfigTable))
                query = query.Replace("gGeneralConfigTableName", _gConfigTable);

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "AuditaNet_ResumenAnualPagos2";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte resumen anual de Pagos descargados del SAT. 2";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@ANIO";
            filter.FilterPrompt = "Año";
            filter.FieldType = "NUMERO";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            _filters.Add(filter);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro2 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro2.FilterName = "@ORIGEN";
            filtro2.FilterPrompt = "Origen";
            filtro2.FieldType = "TEXTO";
            filtro2.CompareOperator = "=";
            filtro2.Obligatorio = true;
            _filters.Add(filtro2);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro3 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro3.FilterName = "@INICIALES";
            filtro3.FilterPrompt = "Iniciales";
            filtro3.FieldType = "CLAVE";
            filtro3.CompareOperator = "=";
            filtro3.Obligatorio = true;
            _filters.Add(filtro3);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro4 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro4.FilterName = "@FECHAPAGO";
            filtro4.FilterPrompt = "FechaPago";
            filtro4.FieldType = "TEXTO";
            filtro4.CompareOperator = "=";
            filtro4.Obligatorio = true;
            _filters.Add(filtro4);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;

            #endregion
            return idRpt;
        }
        public int GetOrCreateResumenMensual()
        {
            int idRpt = 0;
            #region Resumen Mensual 
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string query = Resources.scr_AuditaNet_ResumenMensual;

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "AuditaNet_ResumenMensual";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte resumen mensual de comprobantes descargados del SAT.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro1 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro1.FilterName = "@ANIO";
            filtro1.FilterPrompt = "Año";
            filtro1.FieldType = "NUMERO";
            filtro1.CompareOperator = "=";
            filtro1.Obligatorio = true;
            _filters.Add(filtro1);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro2 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro2.FilterName = "@MES";
            filtro2.FilterPrompt = "Mes";
            filtro2.FieldType = "NUMERO";
            filtro2.CompareOperator = "=";
            filtro2.Obligatorio = true;
            _filters.Add(filtro2);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro2bis = new EBOOKEO.CLS_ReportQuestionInfo();
            // A required numeric @CANCELADOS filter. The separate cancelled-receipts summary
            // method has no such filter and uses its own script.
            filtro2bis.FilterName = "@CANCELADOS";
            filtro2bis.FilterPrompt = "Cancelados";
            filtro2bis.FieldType = "NUMERO";
            filtro2bis.CompareOperator = "=";
            filtro2bis.Obligatorio = true;
            _filters.Add(filtro2bis);
            
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro3 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro3.FilterName = "@ORIGEN";
            filtro3.FilterPrompt = "Origen";
            filtro3.FieldType = "TEXTO";
            filtro3.CompareOperator = "=";
            filtro3.Obligatorio = true;
            _filters.Add(filtro3);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro4 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro4.FilterName = "@INICIALES";
            filtro4.FilterPrompt = "Iniciales";
            filtro4.FieldType = "CLAVE";
            filtro4.CompareOperator = "=";
            filtro4.Obligatorio = true;
            _filters.Add(filtro4);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;


               
            #endregion
            // Returns 0 when there is neither a saved nor a stored id.
            return idRpt;
        }

        public int GetOrCreateResumenMensualCancelados()
        {
            int idRpt = 0;
            #region Resumen Mensual Cancelados
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string query = Resources.scr_AuditaNET_ResumenMensualCancelados;

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = ResumenMensualCanceladosReportName;
            // The lookup key is the public constant, so code that opens the report through
            // ResumenMensualCanceladosReportName reaches the record saved here.
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte resumen mensual de comprobantes cancelados descargados del SAT.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro1 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro1.FilterName = "@ANIO";
            filtro1.FilterPrompt = "Año";
            filtro1.FieldType = "NUMERO";
            filtro1.CompareOperator = "=";
            filtro1.Obligatorio = true;
            _filters.Add(filtro1);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro2 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro2.FilterName = "@MES";
            filtro2.FilterPrompt = "Mes";
            filtro2.FieldType = "NUMERO";
            filtro2.CompareOperator = "=";
            filtro2.Obligatorio = true;
            _filters.Add(filtro2);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro3 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro3.FilterName = "@ORIGEN";
            filtro3.FilterPrompt = "Origen";
            filtro3.FieldType = "TEXTO";
            filtro3.CompareOperator = "=";
            filtro3.Obligatorio = true;
            _filters.Add(filtro3);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro4 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro4.FilterName = "@INICIALES";
            filtro4.FilterPrompt = "Iniciales";
            filtro4.FieldType = "CLAVE";
            filtro4.CompareOperator = "=";
            filtro4.Obligatorio = true;
            _filters.Add(filtro4);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;



            #endregion
            return idRpt;
        }
        public int GetOrCreateReporteAuditoria()
        {
            int idRpt = 0;
            #region Resumen Mensual 
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string gMaestraSAT = _classMaestras.GetHeaderTableName("gMaestraSAT");
            string gMaestra = _classMaestras.GetHeaderTableName("gMaestra");
            // Both placeholders are wrapped in @ on each side, so @gMaestra@ is not found inside
            // @gMaestraSAT@, where "gMaestra" is followed by "S" rather than "@". The two Replace
            // calls would give the same result in either order.
            string query = Resources.scr_Auditar.Replace("@gMaestraSAT@", gMaestraSAT).Replace("@gMaestra@", gMaestra);

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "AuditaNet_Auditoria";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte principal de auditoria de comprobantes.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro1 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro1.FilterName = "@ANIO";
            filtro1.FilterPrompt = "Año";
            filtro1.FieldType = "NUMERO";
            filtro1.CompareOperator = "=";
            filtro1.Obligatorio = true;
            _filters.Add(filtro1);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro2 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro2.FilterName = "@MES";
            filtro2.FilterPrompt = "Mes";
            filtro2.FieldType = "NUMERO";
            filtro2.CompareOperator = "=";
            filtro2.Obligatorio = true;
            _filters.Add(filtro2);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro3 = new EBOOKEO.CLS_ReportQuestionInfo();
            // A required filter typed NUMERO and compared with =, used alongside year and month.
            filtro3.FilterName = "@PORFECHATIMBRADO";
            filtro3.FilterPrompt = "Por Fecha de Timbrado";
            filtro3.FieldType = "NUMERO";
            filtro3.CompareOperator = "=";
            filtro3.Obligatorio = true;
            _filters.Add(filtro3);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro4 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro4.FilterName = "@ORIGEN";
            filtro4.FilterPrompt = "Origen";
            filtro4.FieldType = "TEXTO";
            filtro4.CompareOperator = "=";
            filtro4.Obligatorio = true;
            _filters.Add(filtro4);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;



            #endregion
            return idRpt;
        }

        public int GetOrCreateReporteAuditoria2()
        {
            int idRpt = 0;
            #region Resumen Mensual 
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string gMaestraSAT = _classMaestras.GetHeaderTableName("gMaestraSAT");
            string gMaestra = _classMaestras.GetHeaderTableName("gMaestra");
            string query = Resources.scr_Auditar2.Replace("@gMaestraSAT@", gMaestraSAT).Replace("@gMaestra@", gMaestra);

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "AuditaNet_Auditoria2";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte principal de auditoria de comprobantes 2.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            // Both date filters store = as their operator, not the >= and <= pair that the 80-20
            // reports use.
            filter.FilterName = "@FINI";
            filter.FilterPrompt = "Fecha Inicio";
            filter.FieldType = "FECHA";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@FFIN";
            filter.FilterPrompt = "Fecha Fin";
            filter.FieldType = "FECHA";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            _filters.Add(filter);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro3 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro3.FilterName = "@PORFECHATIMBRADO";
            filtro3.FilterPrompt = "Por Fecha de Timbrado";
            filtro3.FieldType = "NUMERO";
            filtro3.CompareOperator = "=";
            filtro3.Obligatorio = true;
            _filters.Add(filtro3);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro4 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro4.FilterName = "@ORIGEN";
            filtro4.FilterPrompt = "Origen";
            filtro4.FieldType = "TEXTO";
            filtro4.CompareOperator = "=";
            filtro4.Obligatorio = true;
            _filters.Add(filtro4);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;



            #endregion
            return idRpt;
        }

        /// <summary>
        /// Annual purchases totals with the same shape as getOrCreateReportVentasTotales. When
        /// saved, the Compras_Totales02 resource is stored as Compras_Totales.rpt.
        /// </summary>
        public int getOrCreateReportComprasTotales()
        {

            int idRpt = 0;
            //Inicializamos el query.
            String query = "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_TOTALES] @ANIO = @ANIO";

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "GetComprasAnual";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Formato de impresion";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@ANIO";
            filter.FilterPrompt = "Año";
            filter.FieldType = "NUMERO";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
            {
                idRpt = repInfo.Id;
            }

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.Compras_Totales02;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                // Uses the same attachment key as the other report layouts, with the id settled
                // above.
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                _FileAttachInfo.AttachDate = DateTime.Now;
                _FileAttachInfo.FileName = "Compras_Totales.rpt";
                _FileAttachInfo.FileData = _InputFile;

                _FileAttachBLL.Save(_FileAttachInfo);
            }


            return idRpt;
        }

        public int getOrCreateReportIngresosVsEgresos()
        {

            int idRpt = 0;
            //Inicializamos el query.
            String query = "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_TOTALES] @ANIO = @ANIO";

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "IngresoVsEgresoAnual";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Formato de impresion";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@ANIO";
            filter.FilterPrompt = "Año";
            filter.FieldType = "NUMERO";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
            {
                idRpt = repInfo.Id;
            }

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.ResumenIngresoVsEgreso01;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                _FileAttachInfo.AttachDate = DateTime.Now;
                _FileAttachInfo.FileName = "ResumenIngresoVsEgreso.rpt";
                _FileAttachInfo.FileData = _InputFile;

                _FileAttachBLL.Save(_FileAttachInfo);
            }


            return idRpt;
        }
        /// <summary>
        /// Product sales 80-20 report. It has the same structure as the customer 80-20 method, with
        /// the product sales procedure and a layout stored as Ventas_Producto_80_20.rpt.
        /// </summary>
        public int getOrCreateReportVentasProducto8020()
        {
            int idRpt = 0;

            //Inicializamos el query.
            String query = "EXEC [DBO].[usp_AUDITANET_GET_VENTAS_POR_PRODUCTO] @FechaInicial = @FechaInicial,@FechaFinal = @FechaFinal";

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "GetVentasProducto80-20";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
            {
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();
            }

            repInfo.Name = repName;
            repInfo.Description = "Formato de impresion";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            EBOOKEO.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@FechaInicial";
            filter.FilterPrompt = "Fecha de Inicio";
            filter.FieldType = "FECHA";
            filter.CompareOperator = ">=";
            filter.Obligatorio = true;
            //Insertamos el primer filtro.
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@FechaFinal";
            filter.FilterPrompt = "Fecha Final";
            filter.FieldType = "FECHA";
            filter.CompareOperator = "<=";
            filter.Obligatorio = true;
            //Insertamos el segundo filtro.
            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
            {
                // The stored Id wins over Save's result, as in the other report methods.
                idRpt = repInfo.Id;
            }

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.Ventas_producto_80_20;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                _FileAttachInfo.AttachDate = DateTime.Now;
                _FileAttachInfo.FileName = "Ventas_Producto_80_20.rpt";
                _FileAttachInfo.FileData = _InputFile;

                _FileAttachBLL.Save(_FileAttachInfo);
            }


            return idRpt;
        }
        /// <summary>
        /// Product purchases 80-20 report with the same two required date filters. When saved, the
        /// Compras_Producto_80_20_04 layout is stored under a file name matching that resource.
        /// </summary>
        public int getOrCreateReportComprasProducto8020()
        {
            int idRpt = 0;

            //Inicializamos el query.
            String query = "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_POR_PRODUCTO] @FechaInicial = @FechaInicial,@FechaFinal = @FechaFinal";
            
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "GetComprasProducto80-20";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
            {
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();
            }

            repInfo.Name = repName;
            repInfo.Description = "Formato de impresion";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            EBOOKEO.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@FechaInicial";
            filter.FilterPrompt = "Fecha de Inicio";
            filter.FieldType = "FECHA";
            filter.CompareOperator = ">=";
            filter.Obligatorio = true;
            //Insertamos el primer filtro.
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@FechaFinal";
            filter.FilterPrompt = "Fecha Final";
            filter.FieldType = "FECHA";
            filter.CompareOperator = "<=";
            filter.Obligatorio = true;
            //Insertamos el segundo filtro.
            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
            {
                idRpt = repInfo.Id;
            }

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.Compras_Producto_80_20_04;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                // The attachment written below is keyed to the id settled above.
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                _FileAttachInfo.AttachDate = DateTime.Now;
                _FileAttachInfo.FileName = "Compras_Producto_80_20_04.rpt";
                _FileAttachInfo.FileData = _InputFile;

                _FileAttachBLL.Save(_FileAttachInfo);
            }


            return idRpt;
        }

        public int getOrCreateReportComparativoClient()
        {
            int idRpt = 0;
            //Inicializamos el query.

            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string _gComprobanteSATENCTableName = _classMaestras.GetHeaderTableName("gComprobanteSATENC");
            // The same resource is the starting text for getOrCreateReportComparativoSupplier, so
            // edits to it affect both reports. If the table lookup returns null, Replace deletes
            // the @ComprobanteENC token instead of throwing.
            String query = Resources.ReporteComparativo_Cliente_Proveedor.Replace("@ComprobanteENC", _gComprobanteSATENCTableName);

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "ReporteComparativoClientes";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte comparativo entre periodos de las ventas realizadas a clientes.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            EBOOKEO.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            // Filters are added as period one start, period one end, period two start, period two
            // end. Each start uses >= and each end uses <=, and all four are required.
            filter.FilterName = "@pInit1";
            filter.FilterPrompt = "Fecha de Inicio de Primer Periodo";
            filter.FieldType = "FECHA";
            filter.CompareOperator = ">=";
            filter.Obligatorio = true;
            //Insertamos el primer filtro.
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@pFin1";
            filter.FilterPrompt = "Fecha Final de Primer Periodo";
            filter.FieldType = "FECHA";
            filter.CompareOperator = "<=";
            filter.Obligatorio = true;
            //Insertamos el segundo filtro.
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@pInit2";
            filter.FilterPrompt = "Fecha de Inicio de Segundo Periodo";
            filter.FieldType = "FECHA";
            filter.CompareOperator = ">=";
            filter.Obligatorio = true;
            //Insertamos el tercer filtro.

            _filters.Add(filter);
            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@pFin2";
            filter.FilterPrompt = "Fecha Final de Segundo Periodo";
            filter.FieldType = "FECHA";
            filter.CompareOperator = "<=";
            filter.Obligatorio = true;
            //Insertamos el cuarto filtro.

            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.ReportComparativoClientes;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                _FileAttachInfo.AttachDate = DateTime.Now;
                _FileAttachInfo.FileName = "ReporteComparativoClientes.rpt";
                _FileAttachInfo.FileData = _InputFile;

                _FileAttachBLL.Save(_FileAttachInfo);
            }


            return idRpt;
        }
        /// <summary>
        /// Builds the supplier comparison out of the client script by text substitution. After the
        /// receipts table goes in, lower-case "clientes" becomes "proveedores", "rfcreceptorsat"
        /// becomes "rfcemisorsat", and "eclient" becomes the eSupplier table name. Filters match
        /// the client comparison, and the ReportComparativoSuppliers layout is attached when saved.
        /// </summary>
        public int getOrCreateReportComparativoSupplier()
        {
            int idRpt = 0;
            //Inicializamos el query.

            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string _gComprobanteSATENCTableName = _classMaestras.GetHeaderTableName("gComprobanteSATENC");
            String query = Resources.ReporteComparativo_Cliente_Proveedor.Replace("@ComprobanteENC", _gComprobanteSATENCTableName);

            // The swaps are ordinal and case-sensitive, so "Clientes" or "RFCReceptorSAT" would
            // stay as they are. Because "clientes" is swapped first, a token written "eclientes"
            // turns into "eproveedores" and no longer matches "eclient" in the next step.
            query = query.Replace("clientes", "proveedores").Replace("rfcreceptorsat", "rfcemisorsat");

            // If this lookup returns null, every "eclient" in the query is removed rather than
            // replaced.
            string _eClientTableName = _classMaestras.GetHeaderTableName("eSupplier");
            query = query.Replace("eclient", _eClientTableName);

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "ReporteComparativoSupplier";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
            {
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();
            }

            repInfo.Name = repName;
            repInfo.Description = "Reporte comparativo entre periodos de las compras realizadas a proveedores.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            EBOOKEO.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@pInit1";
            filter.FilterPrompt = "Fecha de Inicio de Primer Periodo";
            filter.FieldType = "FECHA";
            filter.CompareOperator = ">=";
            filter.Obligatorio = true;
            //Insertamos el primer filtro.
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@pFin1";
            filter.FilterPrompt = "Fecha Final de Primer Periodo";
            filter.FieldType = "FECHA";
            filter.CompareOperator = "<=";
            filter.Obligatorio = true;
            //Insertamos el segundo filtro.
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@pInit2";
            filter.FilterPrompt = "Fecha de Inicio de Segundo Periodo";
            filter.FieldType = "FECHA";
            filter.CompareOperator = ">=";
            filter.Obligatorio = true;
            //Insertamos el tercer filtro.

            _filters.Add(filter);
            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@pFin2";
            filter.FilterPrompt = "Fecha Final de Segundo Periodo";
            filter.FieldType = "FECHA";
            filter.CompareOperator = "<=";
            filter.Obligatorio = true;
            //Insertamos el cuarto filtro.

            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.ReportComparativoSuppliers;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                _FileAttachInfo.AttachDate = DateTime.Now;
                _FileAttachInfo.FileName = "ReporteComparativoProveedores.rpt";
                // This file name differs from the report name ReporteComparativoSupplier, which is
                // harmless because the attachment is located by ProgramSec and IdSec.
                _FileAttachInfo.FileData = _InputFile;

                _FileAttachBLL.Save(_FileAttachInfo);
            }


            return idRpt;
        }

        public int getOrCreateReportProducts()
        {
            int idRpt = 0;

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "GetProductosAnual";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Formato de impresion";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            // The script text is assigned directly, with no placeholder replacement.
            repInfo.SQLStatement = Resources.aud_query_productosanual;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            //Parametro Anio
            EBOOKEO.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@ANIO";
            filter.FilterPrompt = "AÑO";
            filter.FieldType = "NUMERO";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            _filters.Add(filter);

            //Parametro de origen 
            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@ORIGEN";
            filter.FilterPrompt = "ORIGEN";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            // GetOrCreateReportHelp runs on every call, before ActualizarPorChk is read. It can
            // therefore insert the help record even in a call that does not save this definition.
            filter.HelpId = GetOrCreateReportHelp();
            filter.Obligatorio = true;
            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;


            return idRpt;
        }

        /// <summary>
        /// Returns the id of the help entry described as AYUDA-OrigenComprobante, inserting one
        /// when FindBy finds none. When the gOrigen table name resolves to null or empty, nothing
        /// is searched or inserted and 0 is returned, so the calling filter gets HelpId 0.
        /// </summary>
        private int GetOrCreateReportHelp()
        {
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book bookBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book();

            int idOrigen = bookBAL.GetBookId("gOrigen");

            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string _origenTableName = _classMaestras.GetHeaderTableName("gOrigen");
            
            int idAyuda = 0;

            // Every lookup and insert below depends on the origin table being configured.
            if (!String.IsNullOrEmpty(_origenTableName))
            {
                LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_HELP _HELP = new LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_HELP();
                CLS_TabEstInfo _tabEst = new CLS_TabEstInfo() { Description = "AYUDA-OrigenComprobante" };

                // The search example has only Description set. If several entries match, the first
                // one in the returned list is used.
                List<CLS_TabEstInfo> _lstHelp = _HELP.FindBy(_tabEst);

                if (_lstHelp != null && _lstHelp.Count >0)
                {
                    // An existing entry is reused, so repeated calls do not add more entries while
                    // one is found.
                    idAyuda = _lstHelp[0].Id;
                }
                else
                {
                    // The same _tabEst used as the search example is filled in and inserted, so
                    // the new record carries the searched Description. Its Code joins "AF4-" with
                    // the book id found for the table; a book id of 12 would give "AF4-12".
                    _tabEst.Field1 = "Nombre";
                    _tabEst.Field2 = "Descripcion";
                    _tabEst.Code = string.Format("AF4-{0}",_classMaestras.GetBookIdbyTableName(_origenTableName));
                    _tabEst.Header1 = "Nombre";
                    _tabEst.Header2 = "Descripcion";
                    _tabEst.TableName = _origenTableName;

                    // Insert's return value is taken as the new record's Id and becomes the
                    // method's result.
                    _tabEst.Id = _HELP.Insert(_tabEst);

                    idAyuda = _tabEst.Id;
                }

            }

            // Either the found id, the inserted id, or 0 when no origin table is configured.
            return idAyuda;
        }

        /// <summary>
        /// Creates the ResumenAnualProductos cube once. If FindBy finds a cube with that name,
        /// nothing changes, so later edits to the layout resource are not applied to an existing
        /// cube. On creation it registers the products report first, saves the cube with that
        /// report as ReportSourceId, then stores the layout attachment keyed by the new cube id.
        /// </summary>
        public void CreateProductsCube()
        {
            try
            {
                CLS_OLAPCubeInfo _OLAPCubeInfo = new CLS_OLAPCubeInfo();
                _OLAPCubeInfo.Name = "ResumenAnualProductos";

                CLS_OLAPCube _OLAPCubeBAL = new CLS_OLAPCube();

                List<CLS_OLAPCubeInfo> _lstOLAPs = _OLAPCubeBAL.FindBy(_OLAPCubeInfo);

                // A null result and an empty list both count as absent; in every other case the
                // method ends without changes.
                if (_lstOLAPs == null || _lstOLAPs.Count <= 0)
                {
                    #region Add Auditanet Report Query

                    int r = 0;

                    _OLAPCubeInfo = new CLS_OLAPCubeInfo();
                    _OLAPCubeInfo.Name = "ResumenAnualProductos";
                    _OLAPCubeInfo.Description = _OLAPCubeInfo.Name;
                    // If getOrCreateReportProducts returns 0 because the report was neither saved
                    // nor stored, the cube is saved with ReportSourceId 0.
                    _OLAPCubeInfo.ReportSourceId = getOrCreateReportProducts();
                    _OLAPCubeInfo.AllowExportExcel = true;
                    _OLAPCubeInfo.AllowPrintPreview = true;

                    // Save's return value is copied into Id and used as IdSec of the layout, which
                    // ties the attachment to the cube just saved.
                    r = _OLAPCubeBAL.Save(_OLAPCubeInfo);
                    _OLAPCubeInfo.Id = r;

                    CLS_FileAttach _FileAttachBLL = new CLS_FileAttach();
                    // The report layouts are byte resources, but the cube layout is a string
                    // resource, so it is encoded to bytes as UTF-8 here. It is stored under
                    // ProgramSec OlapCubeLayout with the FileName "layout".
                    CLS_FileAttachInfo _FileAttachInfo = new CLS_FileAttachInfo() { ProgramSec = "OlapCubeLayout", IdSec = r, AttachDate = DateTime.Now, FileName = "layout", FileData = System.Text.Encoding.UTF8.GetBytes(Resources.CuboProductos) };

                    _FileAttachBLL.Save(_FileAttachInfo);

                    #endregion
                }
            }
            catch (Exception ex)
            {
                // A failure anywhere in the try block, including inside getOrCreateReportProducts
                // or the attachment save, surfaces as "CLS_ReportsBAl.CreateProductsCube: "
                // followed by the original message. If the failure happens at the attachment step,
                // the cube has already been saved.
                string message = String.Format("CLS_ReportsBAl.CreateProductsCube: {0}", ex.Message);
                throw new Exception(message);
            }
        }

        public int getOrCreateReportProductsAnual()
        {
            int idRpt = 0;
            //Inicializamos el query.
            String query = "EXEC [DBO].[SP_AUD_RESUMENPRODUCTOSANUAL] @ORIGEN=@ORIGEN, @ANIO = @ANIO";

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "GetProductosAnual2";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "GetProductosAnual2";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            //Parametro de origen 
            EBOOKEO.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@ORIGEN";
            filter.FilterPrompt = "Origen";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            // The help lookup, or the insert when no help entry is found, happens here on every
            // call, before the save decision below.
            filter.HelpId = GetOrCreateReportHelp();
            _filters.Add(filter);

            //Parametro Anio
            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@ANIO";
            filter.FilterPrompt = "Año";
            filter.FieldType = "NUMERO";
            filter.CompareOperator = "=";
            filter.Obligatorio = true;
            _filters.Add(filter);




            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
            {
                idRpt = repInfo.Id;
            }

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.rpt_aud_products01_0_2;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                _FileAttachInfo.AttachDate = DateTime.Now;
                _FileAttachInfo.FileName = "rpt_aud_products01_0_2.rpt";
                _FileAttachInfo.FileData = _InputFile;

                _FileAttachBLL.Save(_FileAttachInfo);
            }

            return idRpt;
        }


        public int getCreateReportPaper()
        {
            int idRpt = 0;

            //Inicializamos el query.
            string query = "EXEC [DBO].[SP_Audi_ReportesPaper] @FHAINI=@FHAINI,@FHAFIN=@FHAFIN,@CampoFecha=@CampoFecha,@RFCBusqueda=@RFCBusqueda,@UUIDBusqueda=@UUIDBusqueda,@NumRegistroBusqueda=@NumRegistroBusqueda,@Tipo=@Tipo,@Usuario=@Usuario,@TIPOUUID=@TIPOUUID,@TIPOREGBUS=@TIPOREGBUS";
                
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "ReportePaper";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "ReportePaper";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filter = new EBOOKEO.CLS_ReportQuestionInfo();
            // None of the ten filters sets Obligatorio, so each keeps the default of
            // CLS_ReportQuestionInfo. All are typed TEXTO and compared with =, including the two
            // date bounds @FHAINI and @FHAFIN.
            filter.FilterName = "@FHAINI";
            filter.FilterPrompt = "FechaInicio";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@FHAFIN";
            filter.FilterPrompt = "FechaFin";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@CampoFecha";
            filter.FilterPrompt = "CampoFecha";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@RFCBusqueda";
            filter.FilterPrompt = "RFC";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@UUIDBusqueda";
            filter.FilterPrompt = "UUID";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@NumRegistroBusqueda";
            filter.FilterPrompt = "NumRegistroBusqueda";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@Tipo";
            filter.FilterPrompt = "TipoReporte";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@Usuario";
            filter.FilterPrompt = "NombreUsuario";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@TIPOUUID";
            filter.FilterPrompt = "TipoUUID";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            _filters.Add(filter);

            filter = new EBOOKEO.CLS_ReportQuestionInfo();
            filter.FilterName = "@TIPOREGBUS";
            filter.FilterPrompt = "TipoNumeroReferencia";
            filter.FieldType = "TEXTO";
            filter.CompareOperator = "=";
            _filters.Add(filter);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
            {
                idRpt = repInfo.Id;
            }

            // Si el reporte acaba de actualizarse sus archivos se tienen que actualizar tambien
            if (repInfo.ActualizarPorChk)
            {
                //Obtenemos el contenido del archivo.
                byte[] _InputFile = Resources.RPT_Paper14;

                //Obtenemos el conector que nos proporciona la biblioteca de eBook4 como control de acceso a todos los metodos correspondientes para obtener y guardar datos de los reportes.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach _FileAttachBLL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo _FileAttachInfo = _FileAttachBLL.GetFileAttach("dbCONF_REPORTES", idRpt, false);

                if (_FileAttachInfo == null || _FileAttachInfo.Id <= 0)
                    _FileAttachInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() { ProgramSec = "dbCONF_REPORTES", IdSec = idRpt };

                _FileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                _FileAttachInfo.IdSec = idRpt;
                _FileAttachInfo.AttachDate = DateTime.Now;
                _FileAttachInfo.FileName = "RPT_Paper14.rpt";
                _FileAttachInfo.FileData = _InputFile;

                _FileAttachBLL.Save(_FileAttachInfo);
            }


            return idRpt;
        }

        /// <summary>
        /// Installs SP_Audi_ReportesPaper from Get_ReportePaper after substituting payment,
        /// gMaestraSAT, MaestraSAP and MaestraB2B table names. It uses the same CREATE/ALTER switch
        /// as VerifyDefaultProcedures, and any error from the lookups or the execution goes
        /// straight to the caller.
        /// </summary>
        public void VerifyDefaultProceduresPaper()
        {
            //Obtenemos el nombre de la tabla  y el detalle dependiendo del tipo de comprobante.
            CLS_MAESTRA _classMaestras = new CLS_MAESTRA();

            #region ComplementosPagos
            string pagosDoctoRelSATTableName = _classMaestras.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            string pagosPagoSATTableName = _classMaestras.GetHeaderTableName("ComplementosPagosPagoSAT");
            #endregion            

            //Procedimeito de reportes de paper
            string _gMaestraSATTableName = _classMaestras.GetHeaderTableName("gMaestraSAT");
            string _gMaestraSAPTableName = _classMaestras.GetHeaderTableName("MaestraSAP");
            string _gMaestraB2BTableName = _classMaestras.GetHeaderTableName("MaestraB2B");

            #region Procedimiento que obtiene informacion del reporte de paper
            string strSP_GetReportePaper = Resources.Get_ReportePaper;
            // The replacements run in order: gMaestraSAT, DocRel, PagosPago, TEMP_B2BPaper,
            // TEMP_MaestraPaper. Each later step scans the text produced so far. So a gMaestraSAT
            // table name containing "DocRel" would have that part replaced by the payments table
            // name in the next step.
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("gMaestraSAT", _gMaestraSATTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("DocRel", pagosDoctoRelSATTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("PagosPago", pagosPagoSATTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("TEMP_B2BPaper", _gMaestraB2BTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("TEMP_MaestraPaper", _gMaestraSAPTableName);

            // The CREATE/ALTER choice depends on the name SP_Audi_ReportesPaper, the same name
            // getCreateReportPaper's statement executes.
            if (verifyIfStoredExists("SP_Audi_ReportesPaper"))
                strSP_GetReportePaper = strSP_GetReportePaper.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");


            SqlHelper.ExecuteNonQuery(strSP_GetReportePaper,
                                    this.ConnectionString);
            #endregion
        }

        /// <summary>
        /// Installs SP_Aud_PaperComparativo02 from Get_ReportePaper02. It resolves its table names
        /// and reads the company RFC, then writes those values and an enum name into the script
        /// through a fixed chain of replacements before choosing between CREATE and ALTER.
        /// </summary>
        public void VerifyDefaultProcedurePaper02()
        {
            //Obtenemos el nombre de la tabla  y el detalle dependiendo del tipo de comprobante.
            CLS_MAESTRA _classMaestras = new CLS_MAESTRA();

            #region ComplementosPagos
            string pagosDoctoRelSATTableName = _classMaestras.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            string pagosPagoSATTableName = _classMaestras.GetHeaderTableName("ComplementosPagosPagoSAT");
            #endregion            

            //Procedimeito de reportes de paper
            string _gMaestraSATTableName = _classMaestras.GetHeaderTableName("gMaestraSAT");
            string _gMaestraSAPTableName = _classMaestras.GetHeaderTableName("MaestraSAP");
            string _gMaestraConfigTableName = _classMaestras.GetHeaderTableName("Config_Paper");
            string _gMaestraEmailTableName = _classMaestras.GetHeaderTableName("OutBoxIPaper");

            string _gDirConTableName = _classMaestras.GetHeaderTableName("PContacto");
            string _gCatProvTableName = _classMaestras.GetHeaderTableName("PProveedor");

            //Tabla Comprobantes
            string _gComprobanteSATENCTableName = _classMaestras.GetHeaderTableName("gComprobanteSATENC");

            //Tabla Errores
            string _gErroresTableName = _classMaestras.GetHeaderTableName("Errores_Paper");

            //Tabla Error en Excluir Complementos
            string _gBookExcluirTableName = _classMaestras.GetHeaderTableName("ExcluirComplementosPaper");

            //Tabla Relacion con Error
            string _gExcProvErrorPaperTableName = _classMaestras.GetHeaderTableName("ExcluirProveedoresAndErrores");

            CLS_CompaniaBAL _CompaniaBAL = new CLS_CompaniaBAL();
            CLS_CompaniaInfo _CompaniaInfo = new CLS_CompaniaInfo();

            // The company record is read before any replacement runs. If GetCompaniaInfo returns
            // null, reading Rfc on the next line throws NullReferenceException and no script is
            // executed.
            _CompaniaInfo = _CompaniaBAL.GetCompaniaInfo();

            // This RFC is fixed into the installed procedure text at the end of the replacement
            // chain.
            string _RFCComp = _CompaniaInfo.Rfc;

            #region Procedimiento que obtiene informacion del comparativo de paper
            string strSP_GetReportePaper = Resources.Get_ReportePaper02;
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("gMaestraSAT", _gMaestraSATTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("DocRel", pagosDoctoRelSATTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("PagosPP", pagosPagoSATTableName);
            // This step does not touch the gMaestraSAT name inserted earlier: "gMaestraSAT" ends
            // in SAT, and the token here is MaestraSAP.
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("MaestraSAP", _gMaestraSAPTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("ConfigP", _gMaestraConfigTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("EmailPaper", _gMaestraEmailTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("DirCon", _gDirConTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("CatProv", _gCatProvTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("CompSAT", _gComprobanteSATENCTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("Errores_P", _gErroresTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("BookExcluir", _gBookExcluirTableName);
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("ExcProvError", _gExcProvErrorPaperTableName);
            // Enum.ToString yields the member name, so @ValorExclusion is replaced by the text
            // ExcluirProveedor rather than a numeric value.
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("@ValorExclusion", CLS_ExcluirProveedoresAndErrores_Info.TipoExclusionPaper.ExcluirProveedor.ToString());
            // Comp_RFC goes last and is replaced by the company RFC; a null Rfc would delete the
            // token instead. Because the value is fixed into the procedure, a change of company
            // RFC takes effect in the database only after this method runs again.
            strSP_GetReportePaper = strSP_GetReportePaper.Replace("Comp_RFC", _RFCComp);

            if (verifyIfStoredExists("SP_Aud_PaperComparativo02"))
                strSP_GetReportePaper = strSP_GetReportePaper.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");


            SqlHelper.ExecuteNonQuery(strSP_GetReportePaper,
                                    this.ConnectionString);
            #endregion
        }

        /// <summary>
        /// Installs the procedure named by TruncateTableSpName from Resources.usp_TruncateTable
        /// with no substitutions, switching to ALTER when that name already exists.
        /// </summary>
        public void VerifyTruncateTableSP()
        {
            var script = Resources.usp_TruncateTable;
            if (verifyIfStoredExists(TruncateTableSpName))
                script = script.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");

            SqlHelper.ExecuteNonQuery(script, this.ConnectionString);
        }

        public int GetOrCreateUpdatePaymentId()
        {
            int idRpt = 0;
            #region GetOrCreateUpdatePaymentId
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string query = Resources.scr_CorreccionPagosId;

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = UpdatePaymentIdReportName;
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Proceso para corregir los Ids de Pagos.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            // Object initializers set the same properties that the other methods assign line by
            // line, so the filter that results is the same kind.
            var paramFechaInicial = new EBOOKEO.CLS_ReportQuestionInfo() { FilterName = "@FHA_ALTA_INIPARAM", FilterPrompt = "Fecha Inicial", FieldType = "FECHA", 
                CompareOperator = "=", Obligatorio = true};
            _filters.Add(paramFechaInicial);

            var paramFechaFinal = new EBOOKEO.CLS_ReportQuestionInfo()
            {
                FilterName = "@FHA_ALTA_FINPARAM",
                FilterPrompt = "Fecha Final",
                FieldType = "FECHA",
                CompareOperator = "=",
                Obligatorio = true
            };
            _filters.Add(paramFechaFinal);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion 
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;

            #endregion
            return idRpt;
        }

        /// <summary>
        /// Third audit variant. It fills scr_Auditar3 with six resolved table names and registers
        /// the same four required filters as GetOrCreateReporteAuditoria, with no layout
        /// attachment.
        /// </summary>
        public int GetOrCreateReporteAuditoria3()
        {
            int idRpt = 0;
            #region Resumen Mensual 
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string gMaestraSAT = _classMaestras.GetHeaderTableName("gMaestraSAT");
            string gMaestra = _classMaestras.GetHeaderTableName("gMaestra");
            string gRecibos = _classMaestras.GetHeaderTableName("gRecibos");
            string gRecibosSAT = _classMaestras.GetHeaderTableName("gRecibosSAT");
            string gComprobanteENC = _classMaestras.GetHeaderTableName("gComprobanteENC");
            string gComprobanteSATENC = _classMaestras.GetHeaderTableName("gComprobanteSATENC");
            // The placeholders are @-delimited, so pairs such as @gRecibos@ and @gRecibosSAT@, or
            // @gComprobanteENC@ and @gComprobanteSATENC@, cannot match inside each other. The
            // order of the chain does not change the result for the tokens themselves.
            string query = Resources.scr_Auditar3.Replace("@gMaestraSAT@", gMaestraSAT)
                .Replace("@gMaestra@", gMaestra).Replace("@gComprobanteSATENC@", gComprobanteSATENC)
                .Replace("@gRecibosSAT@", gRecibosSAT).Replace("@gComprobanteENC@", gComprobanteENC)
                .Replace("@gRecibos@", gRecibos);

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "AuditaNet_Auditoria3";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte principal de auditoria de comprobantes 3.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro1 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro1.FilterName = "@ANIO";
            filtro1.FilterPrompt = "Año";
            filtro1.FieldType = "NUMERO";
            filtro1.CompareOperator = "=";
            filtro1.Obligatorio = true;
            _filters.Add(filtro1);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro2 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro2.FilterName = "@MES";
            filtro2.FilterPrompt = "Mes";
            filtro2.FieldType = "NUMERO";
            filtro2.CompareOperator = "=";
            filtro2.Obligatorio = true;
            _filters.Add(filtro2);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro3 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro3.FilterName = "@PORFECHATIMBRADO";
            filtro3.FilterPrompt = "Por Fecha de Timbrado";
            filtro3.FieldType = "NUMERO";
            filtro3.CompareOperator = "=";
            filtro3.Obligatorio = true;
            _filters.Add(filtro3);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro4 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro4.FilterName = "@ORIGEN";
            filtro4.FilterPrompt = "Origen";
            filtro4.FieldType = "TEXTO";
            filtro4.CompareOperator = "=";
            filtro4.Obligatorio = true;
            _filters.Add(filtro4);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;
            #endregion
            return idRpt;
        }
        
        /// <summary>
        /// Registers the modifications log report. Its SQL comes from ScriptsBitacoraModificaciones
        /// on CLS_Bitacora_UpdateAndExclude_PaperBAL, which is called on every run before the save
        /// decision. The report has six filters, none marked required, and no layout attachment.
        /// </summary>
        public int getOrCreateReportBitacoraModificaciones()
        {
            int idRpt = 0;
            CLS_Bitacora_UpdateAndExclude_PaperBAL classBitacora = new CLS_Bitacora_UpdateAndExclude_PaperBAL();
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "BitacoradeModificacionesInterfaseSAP";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Bitacora de Modificaciones de registros SAP Paper";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            // The script is produced by another business class and not by Resources, so changes to
            // this report's SQL are made there.
            repInfo.SQLStatement = classBitacora.ScriptsBitacoraModificaciones();

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            // All six filter objects are created first, then filled and added one by one. The list
            // order is @FHAINI, @FHAFIN, @CFDINUM, @PAYMENTNUM, @FXFECHAS, @UUID.
            EBOOKEO.CLS_ReportQuestionInfo filter1 = new EBOOKEO.CLS_ReportQuestionInfo();
            EBOOKEO.CLS_ReportQuestionInfo filter2 = new EBOOKEO.CLS_ReportQuestionInfo();
            EBOOKEO.CLS_ReportQuestionInfo filter3 = new EBOOKEO.CLS_ReportQuestionInfo();
            EBOOKEO.CLS_ReportQuestionInfo filter4 = new EBOOKEO.CLS_ReportQuestionInfo();
            EBOOKEO.CLS_ReportQuestionInfo filter5 = new EBOOKEO.CLS_ReportQuestionInfo();
            EBOOKEO.CLS_ReportQuestionInfo filter6 = new EBOOKEO.CLS_ReportQuestionInfo();

            filter1.FilterName = "@FHAINI";
            filter1.FilterPrompt = "Fecha Inicial";
            filter1.FieldType = "FECHA";
            // CompareOperator holds a phrase here ("Mayor Igual a", "Menor Igual a", "Igual a")
            // where the other reports use symbols such as >=; the value is stored exactly as
            // given.
            filter1.CompareOperator = "Mayor Igual a";

            _filters.Add(filter1);

            filter2.FilterName = "@FHAFIN";
            filter2.FilterPrompt = "Fecha Final";
            filter2.FieldType = "FECHA";
            filter2.CompareOperator = "Menor Igual a";

            _filters.Add(filter2);

            filter3.FilterName = "@CFDINUM";
            filter3.FilterPrompt = "CfdiNumRegistroSAP";
            filter3.FieldType = "TEXTO";
            filter3.CompareOperator = "Igual a";

            _filters.Add(filter3);

            filter4.FilterName = "@PAYMENTNUM";
            filter4.FilterPrompt = "PaymentNumRegistroSAP";
            filter4.FieldType = "TEXTO";
            filter4.CompareOperator = "Igual a";

            _filters.Add(filter4);

            filter5.FilterName = "@FXFECHAS";
            filter5.FilterPrompt = "Filtrar por Fechas (S ó N)";
            filter5.FieldType = "TEXTO";
            filter5.CompareOperator = "Igual a";
            // @FXFECHAS is the only one of the six with a DefaultValue, "S", and its prompt offers
            // S or N.
            filter5.DefaultValue = "S";

            _filters.Add(filter5);

            filter6.FilterName = "@UUID";
            filter6.FilterPrompt = "CfdiUUID";
            filter6.FieldType = "TEXTO";
            filter6.CompareOperator = "Igual a";

            _filters.Add(filter6);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;

            return idRpt;
        }

        /// <summary>
        /// Same six filters and the same "S" default as getOrCreateReportBitacoraModificaciones.
        /// Only the report name, the description and the script, taken from
        /// ScriptsBitacoraExclusiones, differ.
        /// </summary>
        public int getOrCreateReportBitacoraExclusiones()
        {
            int idRpt = 0;
            CLS_Bitacora_UpdateAndExclude_PaperBAL classBitacora = new CLS_Bitacora_UpdateAndExclude_PaperBAL();
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "ReporteBitacoraExclusiones";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Bitacora de Exclusiones de Pagos Paper";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            // Called on every run, whether or not the definition is saved afterwards.
            repInfo.SQLStatement = classBitacora.ScriptsBitacoraExclusiones();

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();

            EBOOKEO.CLS_ReportQuestionInfo filter1 = new EBOOKEO.CLS_ReportQuestionInfo();
            EBOOKEO.CLS_ReportQuestionInfo filter2 = new EBOOKEO.CLS_ReportQuestionInfo();
            EBOOKEO.CLS_ReportQuestionInfo filter3 = new EBOOKEO.CLS_ReportQuestionInfo();
            EBOOKEO.CLS_ReportQuestionInfo filter4 = new EBOOKEO.CLS_ReportQuestionInfo();
            EBOOKEO.CLS_ReportQuestionInfo filter5 = new EBOOKEO.CLS_ReportQuestionInfo();
            EBOOKEO.CLS_ReportQuestionInfo filter6 = new EBOOKEO.CLS_ReportQuestionInfo();

            filter1.FilterName = "@FHAINI";
            filter1.FilterPrompt = "Fecha Inicial";
            filter1.FieldType = "FECHA";
            filter1.CompareOperator = "Mayor Igual a";

            _filters.Add(filter1);

            filter2.FilterName = "@FHAFIN";
            filter2.FilterPrompt = "Fecha Final";
            filter2.FieldType = "FECHA";
            filter2.CompareOperator = "Menor Igual a";

            _filters.Add(filter2);

            filter3.FilterName = "@CFDINUM";
            filter3.FilterPrompt = "CfdiNumRegistroSAP";
            filter3.FieldType = "TEXTO";
            filter3.CompareOperator = "Igual a";

            _filters.Add(filter3);

            filter4.FilterName = "@PAYMENTNUM";
            filter4.FilterPrompt = "PaymentNumRegistroSAP";
            filter4.FieldType = "TEXTO";
            filter4.CompareOperator = "Igual a";

            _filters.Add(filter4);

            filter5.FilterName = "@FXFECHAS";
            filter5.FilterPrompt = "Filtrar por Fechas (S ó N)";
            filter5.FieldType = "TEXTO";
            filter5.CompareOperator = "Igual a";
            filter5.DefaultValue = "S";

            _filters.Add(filter5);

            filter6.FilterName = "@UUID";
            filter6.FilterPrompt = "CfdiUUID";
            filter6.FieldType = "TEXTO";
            filter6.CompareOperator = "Igual a";

            _filters.Add(filter6);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;

            return idRpt;
        }
                public int GetOrCreateReporteAuditoriaFenreVik()
        {
            int idRpt = 0;
            #region Resumen Mensual 
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string gMaestraSAT = _classMaestras.GetHeaderTableName("gMaestraSAT");
            string gMaestra = _classMaestras.GetHeaderTableName("gMaestra");
            string gMaestraObservaciones = _classMaestras.GetHeaderTableName("gMaestraObservaciones".ToString());

            // Order matters here: @Observ_gMaestra is replaced before @Observ because @Observ is
            // its prefix. In the reverse order, "@Observ_gMaestra" would become
            // "gMaestraObservaciones_gMaestra" and the table-name step would never match. @Observ
            // receives the literal text gMaestraObservaciones, not a resolved table name.
            string query = Resources.scr_Auditar_FenreVik.Replace("@gMaestraSAT@", gMaestraSAT).Replace("@gMaestra@", gMaestra).
                Replace("@Observ_gMaestra", gMaestraObservaciones).Replace("@Observ", "gMaestraObservaciones".ToString());

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "AuditaNet_Auditoria_FenreVik";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte principal de auditoria de comprobantes FenreVik.";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro1 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro1.FilterName = "@ANIO";
            filtro1.FilterPrompt = "Año";
            filtro1.FieldType = "NUMERO";
            filtro1.CompareOperator = "=";
            filtro1.Obligatorio = true;
            _filters.Add(filtro1);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro2 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro2.FilterName = "@MES";
            filtro2.FilterPrompt = "Mes";
            filtro2.FieldType = "NUMERO";
            filtro2.CompareOperator = "=";
            filtro2.Obligatorio = true;
            _filters.Add(filtro2);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro3 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro3.FilterName = "@PORFECHATIMBRADO";
            filtro3.FilterPrompt = "Por Fecha de Timbrado";
            filtro3.FieldType = "NUMERO";
            filtro3.CompareOperator = "=";
            filtro3.Obligatorio = true;
            _filters.Add(filtro3);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro4 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro4.FilterName = "@ORIGEN";
            filtro4.FilterPrompt = "Origen";
            filtro4.FieldType = "TEXTO";
            filtro4.CompareOperator = "=";
            filtro4.Obligatorio = true;
            _filters.Add(filtro4);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;



            #endregion
            return idRpt;
        }

        /// <summary>
        /// Detailed receipts report. It substitutes four upper-case tokens in
        /// scr_ComprobantesDetalladoSAT, then registers a required date range, required origin and
        /// type filters with help lists, and two optional RFC filters. No layout is attached.
        /// </summary>
        public int GetOrCreateReporteComprobantesDetalladoSAT()
        {
            int idRpt = 0;
            #region Reporte comprobantes detallado SAT
            EBOOK.CLS_MAESTRA _classMaestras = new EBOOK.CLS_MAESTRA();
            string gMaestraSAT = _classMaestras.GetHeaderTableName("gMaestraSAT");
            string gComprobanteSATENC = _classMaestras.GetHeaderTableName("gComprobanteSATENC");
            string gComprobanteSATDET = _classMaestras.GetDetailTableName("gComprobanteSATENC");
            string gComplementosPagoPagoSAT = _classMaestras.GetHeaderTableName("ComplementosPagosPagoSAT");

            // The tokens are GMAESTRASAT, GCOMPROBANTESATENC, GCOMPROBANTESATDET and
            // COMPLEMENTOSPAGOSPAGOSAT; none contains another, so the chain order does not matter
            // for them. GCOMPROBANTESATDET receives the name from GetDetailTableName, the only
            // detail-table lookup among the report methods.
            string query = Resources.scr_ComprobantesDetalladoSAT.Replace("GMAESTRASAT", gMaestraSAT)
                .Replace("GCOMPROBANTESATENC", gComprobanteSATENC)
                .Replace("GCOMPROBANTESATDET", gComprobanteSATDET)
                .Replace("COMPLEMENTOSPAGOSPAGOSAT", gComplementosPagoPagoSAT);

            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();

            //Obtenemos el reporte
            string repName = "Comprobantes_Con_Detalle_SAT";
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo repInfo = reportBAL.GetReport(repName);

            if (repInfo == null || repInfo.Id <= 0)
                repInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            repInfo.Name = repName;
            repInfo.Description = "Reporte con detalles SAT";
            repInfo.ReportType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Crystal;
            repInfo.SQLStatement = query;

            List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo> _filters = new List<EBOOKEO.CLS_ReportQuestionInfo>();
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro1 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro1.FilterName = "@FHAINI";
            filtro1.FilterPrompt = "FECHA INICIO";
            filtro1.FieldType = "FECHA";
            filtro1.CompareOperator = ">=";
            filtro1.Obligatorio = true;
            _filters.Add(filtro1);
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro2 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro2.FilterName = "@FHAFIN";
            filtro2.FilterPrompt = "FECHA FINAL";
            filtro2.FieldType = "FECHA";
            filtro2.CompareOperator = "<=";
            filtro2.Obligatorio = true;
            _filters.Add(filtro2);
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro4 = new EBOOKEO.CLS_ReportQuestionInfo();

            filtro4.FilterName = "@ORIGEN";
            filtro4.FilterPrompt = "ORIGEN";
            filtro4.FieldType = "CLAVE";
            filtro4.CompareOperator = "=";
            // HelpId comes from GetOrCreateHelp on CLS_gOrigen rather than from this class's
            // GetOrCreateReportHelp. Like the @TIPO lookup below, it runs on each call before
            // ActualizarPorChk is checked.
            filtro4.HelpId = new Facturak.Business.CLS_gOrigen().GetOrCreateHelp();
            filtro4.Obligatorio = true;
            _filters.Add(filtro4);

            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro5 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro5.FilterName = "@TIPO";
            filtro5.FilterPrompt = "TIPO";
            filtro5.FieldType = "CLAVE";
            filtro5.CompareOperator = "=";

            filtro5.HelpId = new Facturak.Business.CLS_gTipoComprobante().GetOrCreateHelp();
            filtro5.Obligatorio = true;
            _filters.Add(filtro5);
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro6 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro6.FilterName = "@RFC_EMISOR";
            filtro6.FilterPrompt = "EMISOR";
            filtro6.FieldType = "CLAVE";
            filtro6.CompareOperator = "=";

            // The two RFC filters are the only ones in this report marked not required, and
            // neither sets a HelpId.
            filtro6.Obligatorio = false;
            _filters.Add(filtro6);
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo filtro7 = new EBOOKEO.CLS_ReportQuestionInfo();
            filtro7.FilterName = "@RFC_RECEPTOR";
            filtro7.FilterPrompt = "RECEPTOR";
            filtro7.FieldType = "CLAVE";
            filtro7.CompareOperator = "=";

            filtro7.Obligatorio = false;
            _filters.Add(filtro7);

            // Si el reporte tiene cambios se actualiza en la base de datos
            if (repInfo.ActualizarPorChk)
                idRpt = reportBAL.Save(repInfo, _filters);

            // Si el reporte existe en la base de datos se usa para la visualizacion del cubo
            if (repInfo.Id > 0)
                idRpt = repInfo.Id;


            #endregion
            return idRpt;
        }
    }
}
