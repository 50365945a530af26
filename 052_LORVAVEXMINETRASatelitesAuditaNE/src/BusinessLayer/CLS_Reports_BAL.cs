/*
 * Registers the program's built-in reports and database procedures. Each public method does one of
 * two things. It either runs a DDL script taken from an embedded resource against
 * ConnectionString, or it looks up a report definition by name through CLS_ReportBAL, refills its
 * SQL, description and question list, and saves it. Most scripts carry fixed tokens that are
 * replaced by plain string substitution with the physical table names CLS_MAESTRA resolves from
 * book names, and a CREATE PROCEDURE script becomes ALTER PROCEDURE when verifyIfStoredExists
 * finds an object with that name. A stored report is rewritten only while its ActualizarPorChk
 * flag is set, and many report methods then attach a layout file under the program key
 * dbCONF_REPORTES and the report id. Instances share only ConnectionString and ReportsGBAL, but
 * some outputs refer by name to procedures or reports built by other methods here, such as the
 * tipo-relación reports and the 80/20 ventas/compras summaries.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper;
using System.Linq;
using System.Text.RegularExpressions;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.EVRERA.Security;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.DefaultOptions;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    // these names stand in two of the referenced namespaces: the one this file means
    using CLS_Book = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book;
    using CLS_FileAttach = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach;
    using CLS_HELP = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP;

    /// <summary>
    /// Facade over the report, help, procedure and file-attachment objects. Every method creates
    /// its own CLS_ReportBAL, CLS_MAESTRA or helper instances per call, so calls do not depend on
    /// each other through instance state. The only instance state is the connection string used for
    /// direct SQL and the CLS_ReportsBAL that a few methods forward to.
    /// </summary>
    public class CLS_Reports_BAL
    {
        #region variables

        /// <summary>
        /// A different type from this class and from CLS_ReportBAL.
        /// GetOrCreateGroupReportsDashboardVisorSAT, CreateGroupReportsDashboardVisoresSAT and
        /// CreateGroupHelpers forward to it. It is assigned only in the constructor.
        /// </summary>
        private CLS_ReportsBAL ReportsGBAL;

        /// <summary>
        /// VerifyTruncateTableSP passes this name to verifyIfStoredExists to choose between CREATE
        /// and ALTER for the usp_TruncateTable script.
        /// </summary>
        public const string TruncateTableSpName = "usp_TruncateTable";
        /// <summary>
        /// GetOrCreateUpdatePaymentId stores the payment-id correction script under this report
        /// name.
        /// </summary>
        public const string UpdatePaymentIdReportName = "AuditaNet_ActualizarIdPago";
        /// <summary>
        /// GetOrCreateResumenMensualCancelados looks up and saves its report under this name.
        /// </summary>
        public const string ResumenMensualCanceladosReportName = "AuditaNET_ResumenMensualCancelados";
        /// <summary>
        /// This and the next four names are both the lookup key passed to CLS_ReportBAL.GetReport
        /// and, with the prefix usp_RPT_, the StoredProcedure value of the matching report. For
        /// example, RPT_AN_USO_CFDI_COMMON becomes usp_RPT_RPT_AN_USO_CFDI_COMMON. Two of them also
        /// serve as index-name suffixes in the BuildIndex methods.
        /// </summary>
        public const string ReportAnalisisDescargado = "ANALISIS_DESCARGADO_MAESTRA";
        public const string ReportDashboardCFDIParcialidades = "RPT_AN_CFDI_PARCIALIDADES";
        public const string ReportDashboardUsoCFDI = "RPT_AN_USO_CFDI_COMMON";
        public const string ReportDashboardClaveProdServ = "RPT_AN_CLAVEPRODUCTOSERVICIO";
        public const string ReportDashboardERPvsAuditaNET = "RPT_AN_PAGOSERPVSAUDITANET";
        /// <summary>
        /// These two codes identify the procedure records saved by
        /// GetOrCreateProcedureTipoRelacionMainCommon and
        /// GetOrCreateProcedureTipoRelacionDetCommon. GetOrCreateReportTipoRelacionSAT puts usp_ in
        /// front of them to build its EXECUTE statement, for example
        /// usp_PROC_AN_TIPO_RELA_MAIN_COMMON.
        /// </summary>
        public const string ProcedureTipoRelCommonMain = "PROC_AN_TIPO_RELA_MAIN_COMMON";
        public const string ProcedureTipoRelCommonDet = "PROC_AN_TIPO_RELA_DET_COMMON";
        /// <summary>
        /// GetOrCreateReportTipoRelacionSAT picks one of these four report names from its
        /// (typeReport, origin) pair: main or detail, combined with clientes or proveedores.
        /// </summary>
        public const string ReportSubsetTipoRelClienteMain = "RPT_AN_TIPO_RELA_MAIN_CLIENTE";
        public const string ReportSubsetTipoRelClienteDet = "RPT_AN_TIPO_RELA_DETAIL_CLIENTE";
        public const string ReportSubsetTipoRelProveedorMain = "RPT_AN_TIPO_RELA_MAIN_PROVEEDOR";
        public const string ReportSubsetTipoRelProveedorDet = "RPT_AN_TIPO_RELA_DETAIL_PROVEEDOR";
        /// <summary>
        /// This name is passed to CLS_ReportsDAL.GetOrCreateReport for the gMetadatos visor report.
        /// </summary>
        public const string ReportDashboardMetaSAT = "RPT_GMETADATOS_SAT";
        /// <summary>
        /// This is the base ventas/compras report. The three 80/20 summaries declared below have
        /// scripts that are rewritten to call usp_RPT_ plus this name, which is
        /// usp_RPT_RPT_VENTAS_COMPRAS_CLAVEPRODSERV.
        /// </summary>
        public const string ReportDashboardVentasCompras = "RPT_VENTAS_COMPRAS_CLAVEPRODSERV";
        public const string ReportDashboardVentasComprasEdos8020 = "RPT_VENTAS_COMPRAS_SUMMARY_ESTADOS_80_20";
        public const string ReportDashboardVentasComprasRFC8020 = "RPT_VENTAS_COMPRAS_SUMMARY_RFC_80_20";
        public const string ReportDashboardVentasComprasDescripcion8020 = "RPT_VENTAS_COMPRAS_SUMMARY_DESCRIPCION_80_20";
        /// <summary>
        /// These are the names of the two advanced-search reports. The constant without SAT in its
        /// identifier holds the value ending in SATGuardata, and
        /// GetOrCreateBusquedaAvanzadaGuardata uses it.
        /// </summary>
        public const string BusquedaAvanzadaComprobantesImportadosSAT = "BusquedaAvanzadaComprobantesImportadosSAT";
        public const string BusquedaAvanzadaComprobantesImportados = "BusquedaAvanzadaComprobantesImportadosSATGuardata";

        #endregion
        
        #region constructors

        /// <summary>
        /// Reads the system connection string once at construction. Assigning ConnectionString
        /// later redirects only the direct SqlHelper calls in this class. The report, help and
        /// attachment objects created by the methods are constructed without it.
        /// </summary>
        public CLS_Reports_BAL()
        {
            this.ConnectionString = CONFIG.SystemConnectionString;

            // general guardata stuff
            this.ReportsGBAL = new CLS_ReportsBAL();
        }

        #endregion

        #region properties

        /// <summary>
        /// This is the target of verifyIfStoredExists and of every SqlHelper.ExecuteNonQuery issued
        /// by the Verify methods. The report-registration methods do not read it.
        /// </summary>
        public string ConnectionString { get; set; }

        #endregion

        #region methods

        /// <summary>
        /// Builds a small T-SQL batch that selects 1 when sysobjects holds any object with the
        /// given name and 0 otherwise. Single quotes in the name are doubled, so a name such as
        /// ab'c is searched as 'ab''c'. The match is by name only, not by object type, so a table
        /// or view named like the procedure also counts as existing and leads the caller to emit
        /// ALTER PROCEDURE.
        /// </summary>
        private Boolean verifyIfStoredExists(String StoredName)
        {
            try
            {
                StringBuilder qryExists = new StringBuilder();
                // Whether the name comparison is case-sensitive depends on the database collation,
                // because the name is compared inside SQL Server.
                qryExists.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + StoredName?.Replace("'", "''") + "') BEGIN");
                qryExists.AppendLine("SELECT 1");
                qryExists.AppendLine("END");
                qryExists.AppendLine("ELSE BEGIN");
                qryExists.AppendLine("SELECT 0");
                qryExists.AppendLine("END");

                // ExecuteScalar returns the selected 1 or 0, and Convert.ToBoolean turns 1 into
                // true and 0 into false. A null scalar would convert to false.
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(qryExists.ToString(), ConnectionString));
            }
            catch (Exception ex)
            {
                // Any failure, from the connection or the query, is wrapped in a plain Exception
                // that carries only the original message text.
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Installs or updates eleven procedures from embedded scripts, in a fixed sequence. Each
        /// step follows the same recipe: read the resource text, substitute the table tokens,
        /// switch every CREATE PROCEDURE to ALTER PROCEDURE when the name already exists, and
        /// execute. Each script is a separate ExecuteNonQuery call, so an exception from one stops
        /// the method there and the scripts after it are not run.
        /// </summary>
        public void VerifyDefaultProcedures()
        {
            var bookH = new CLS_MAESTRA();

            String SAT_ENCONTRADO = bookH.GetHeaderTableName("gComprobanteSATENC");
            String SAT_DET = bookH.GetDetailTableName("gComprobanteSATENC");

            // Each physical table name is resolved from CLS_MAESTRA by its book name and is
            // spliced later into a script in place of a fixed token. If a lookup gave null,
            // string.Replace with a null replacement would delete the token instead.
            String nombreVirtualTablaComplementosDocRelSAT = bookH.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            String nombreVirtualTablaComplementosPagosSAT = bookH.GetHeaderTableName("ComplementosPagosPagoSAT");
            String nombreTablaMaestraSAT = bookH.GetHeaderTableName("gMaestraSAT");
            String nombreTablaMaestraSAP = bookH.GetHeaderTableName("MaestraSAP");
            String nombreTablaB2B = bookH.GetHeaderTableName("MaestraB2B");
            String dbQRCode = bookH.GetHeaderTableName("eFact_QRCode");
            String comercioExterior = bookH.GetHeaderTableName("ComercioExteriorSAT");
            String comExtMercancias = bookH.GetHeaderTableName("ComercioExteriorMercanciaSAT");

            String AuditaNETRetenciones = bookH.GetHeaderTableName("Aud_ImpuestosRetenciones");

            String nombreTablaMaestra = bookH.GetHeaderTableName("gMaestra");
            String query = "";

            // The company-info script has no table tokens. Only the CREATE/ALTER switch is applied
            // before it runs.
            query = Properties.Resources.SP_get_Company_Info; 

            // Replace is case-sensitive and changes every occurrence. The script must therefore
            // spell CREATE PROCEDURE exactly this way for an existing procedure to be altered; SQL
            // Server rejects a CREATE for a procedure name that already exists.
            if (verifyIfStoredExists("usp_AUDITANET_GET_COMPANY_INFO"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, ConnectionString);

            // The tax-per-document script is checked under the same name as its resource.
            query = Properties.Resources.SP_AUD_GETIMPUESTOSXCOMPROBANTE;

            if (verifyIfStoredExists("SP_AUD_GETIMPUESTOSXCOMPROBANTE"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, ConnectionString);

            // The resource name and the checked name differ here. The RPT_USP_GetReciboNomina
            // script is switched to ALTER only when an object named RPT_USP_GetReciboAuditaNET
            // exists.
            query = Properties.Resources.RPT_USP_GetReciboNomina;

            if (verifyIfStoredExists("RPT_USP_GetReciboAuditaNET"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);

            // The payroll perceptions and deductions scripts take no substitutions and are checked
            // under their own resource names.
            query = Properties.Resources.RPT_USP_GetPercepcionesAuditaNET;

            if (verifyIfStoredExists("RPT_USP_GetPercepcionesAuditaNET"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);

            query = Properties.Resources.RPT_USP_GetDeduccionesAuditaNET;

            if (verifyIfStoredExists("RPT_USP_GetDeduccionesAuditaNET"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);

            // The token dbQRCode in the script is replaced by the eFact_QRCode table name before
            // the existence check and execution.
            query = Properties.Resources.SP_GetQRCode.Replace("dbQRCode", dbQRCode);

            if (verifyIfStoredExists("RPT_USP_GetQRCode"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);

            // Three substitutions are made for the payments script: PAGDOCRELSAT, PAGPAGSAT and
            // gMaestraSAT become the resolved table names. Replace works on raw substrings, so a
            // longer identifier in the script that contains gMaestraSAT would be rewritten as
            // well.
            query = Properties.Resources.usp_RPT_GET_PAGOSSAT.Replace("PAGDOCRELSAT", nombreVirtualTablaComplementosDocRelSAT);
            query = query.Replace("PAGPAGSAT", nombreVirtualTablaComplementosPagosSAT);
            query = query.Replace("gMaestraSAT", nombreTablaMaestraSAT);

            if (verifyIfStoredExists("usp_RPT_GET_PAGOSSAT"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);

            // This script uses the same tokens as the previous one, except that the master token
            // is spelled GMAESTRASAT. Because Replace is case-sensitive, the spelling here must
            // match the resource exactly.
            query = Properties.Resources.usp_RPT_GET_FACTURABYPAGOSSAT.Replace("PAGDOCRELSAT", nombreVirtualTablaComplementosDocRelSAT);
            query = query.Replace("PAGPAGSAT", nombreVirtualTablaComplementosPagosSAT);
            query = query.Replace("GMAESTRASAT", nombreTablaMaestraSAT);

            if (verifyIfStoredExists("usp_RPT_GET_FACTURABYPAGOSSAT"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);

            // dbCOMEXT receives the foreign-trade header table and dbMERC the foreign-trade goods
            // table.
            query = Properties.Resources.usp_RPT_GET_COMERCIOEXTERIORSAT.Replace("dbCOMEXT", comercioExterior);
            query = query.Replace("dbMERC", comExtMercancias);

            if (verifyIfStoredExists("usp_RPT_GET_COMERCIOEXTERIORSAT"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);

            // The token Aud_IR is replaced by the table resolved for the Aud_ImpuestosRetenciones
            // book.
            query = Properties.Resources.usp_RPT_AuditanetRetenciones.Replace("Aud_IR", AuditaNETRetenciones);

            if (verifyIfStoredExists("usp_RPT_AuditanetRetenciones"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);

            // The bulk-insert procedure is checked under the upper-case name
            // SP_BULKINSERTTOTABLES. Under a case-insensitive database collation, this also
            // matches a procedure created in mixed case.
            query = Properties.Resources.SP_BulkInsertToTables;

            if (verifyIfStoredExists("SP_BULKINSERTTOTABLES"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, this.ConnectionString);
        }
        /// <summary>
        /// Creates or refreshes the report GetVentasCliente80-20 and attaches its
        /// Ventas_Cliente_80_20 layout. The report's SQL is a fixed EXEC of
        /// usp_AUDITANET_GET_VENTAS_POR_CLIENTE with two mandatory date questions. The method
        /// returns the stored report id, or 0 when the report is not stored and nothing was saved.
        /// Most getOrCreate methods below repeat this get-modify-save recipe.
        /// </summary>
        public int getOrCreateReportVentasCliente8020()
        {
            int currentReportId = 0;

            // Each named argument receives the report parameter with the same name. The question
            // list below must therefore use the same @FechaInicial and @FechaFinal tokens.
            string sqlSource = "EXEC [DBO].[usp_AUDITANET_GET_VENTAS_POR_CLIENTE] @FechaInicial = @FechaInicial,@FechaFinal = @FechaFinal";

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "GetVentasCliente80-20";

            // A null result or a non-positive Id both mean the report is not stored yet, and a
            // fresh CLS_ReportInfo is used instead.
            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            // These fields are overwritten on the in-memory object on every call. They reach the
            // database only through the Save guarded by ActualizarPorChk, so with the flag off an
            // existing report keeps its stored name, SQL and questions.
            reportInfo.Name = reportName;
            reportInfo.Description = "Formato de impresion";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            // The compare operator >= for the start date and <= for the end date are stored with
            // the questions. The EXEC passes the raw values to the procedure.
            repQuest.FilterName = "@FechaInicial";
            repQuest.FilterPrompt = "Fecha de Inicio";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = ">=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuestSAID = new CLS_ReportQuestionInfo();

            repQuestSAID.FilterName = "@FechaFinal";
            repQuestSAID.FilterPrompt = "Fecha Final";
            repQuestSAID.FieldType = "FECHA";
            repQuestSAID.CompareOperator = "<=";
            repQuestSAID.Obligatorio = true;
            listRepQuest.Add(repQuestSAID);

            // ActualizarPorChk decides whether the definition and its questions are written. This
            // method never sets the flag, so for a new CLS_ReportInfo the outcome depends on the
            // value the object has as constructed.
            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            // A positive Id on the info takes precedence over the value returned by Save. For an
            // existing report this is its stored id whether or not Save ran. Example: stored
            // report 57 with the flag off returns 57, while a report that does not exist yet and
            // was not saved returns 0.
            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            // The layout is refreshed under the same flag, so a report with the flag off also
            // keeps its stored .rpt file.
            if (reportInfo.ActualizarPorChk)
            {
                // The layout bytes are embedded in the assembly. The attachment is identified by
                // the program key dbCONF_REPORTES together with the report id.
                byte[] layoutFile = Properties.Resources.Ventas_Cliente_80_20;
                CLS_FileAttach fileAttach = new CLS_FileAttach();
                // Fetches the current attachment for this report so that its Id is kept when
                // saving. A null result or a non-positive Id means none exists yet, and a new
                // attachment bound to the report is created.
                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)
                {
                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };
                }

                // ProgramSec and IdSec are set again even on a found attachment, so the record
                // stays bound to this report id. AttachDate is reset to the current time on every
                // refresh.
                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                fileAttachInfo.IdSec = currentReportId;
                fileAttachInfo.AttachDate = DateTime.Now;
                fileAttachInfo.FileName = "Ventas_Cliente_80_20.rpt";
                fileAttachInfo.FileData = layoutFile;
                fileAttach.Save(fileAttachInfo);
            }

            return currentReportId;
        }
        /// <summary>
        /// Creates or refreshes GetComprasProveedor80-20, the purchases-by-supplier counterpart of
        /// the ventas-por-cliente report. It uses the same two date questions, calls
        /// usp_AUDITANET_GET_COMPRAS_POR_PROVEEDOR and attaches Compras_Proveedores_80_20.rpt.
        /// </summary>
        public int getOrCreateReportComprasProveedor8020()
        {
            int currentReportId = 0;

            string sqlSource = "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_POR_PROVEEDOR] @FechaInicial = @FechaInicial,@FechaFinal = @FechaFinal";

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "GetComprasProveedor80-20";

            // Lookup is by exact report name. Renaming the string would create a second report
            // instead of updating the old one.
            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Formato de impresion";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@FechaInicial";
            repQuest.FilterPrompt = "Fecha de Inicio";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = ">=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuestSAID = new CLS_ReportQuestionInfo();

            repQuestSAID.FilterName = "@FechaFinal";
            repQuestSAID.FilterPrompt = "Fecha Final";
            repQuestSAID.FieldType = "FECHA";
            repQuestSAID.CompareOperator = "<=";
            repQuestSAID.Obligatorio = true;
            listRepQuest.Add(repQuestSAID);

            // With the flag off, Save is skipped and the result is either the stored id or 0.
            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            if (reportInfo.ActualizarPorChk)
            {
                byte[] layoutFile = Properties.Resources.Compras_Proveedores_80_20;
                CLS_FileAttach fileAttach = new CLS_FileAttach();
                // The attachment is looked up by the id just determined, so on first creation it
                // is keyed by the id returned from Save.
                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)
                {
                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };
                }

                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                fileAttachInfo.IdSec = currentReportId;
                fileAttachInfo.AttachDate = DateTime.Now;
                fileAttachInfo.FileName = "Compras_Proveedores_80_20.rpt";
                fileAttachInfo.FileData = layoutFile;
                fileAttach.Save(fileAttachInfo);
            }

            return currentReportId;
        }
        public int getOrCreateReportVentasTotales()
        {
            int currentReportId = 0;

            string sqlSource = "EXEC [DBO].[usp_AUDITANET_GET_VENTAS_TOTALES] @ANIO = @ANIO";

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "GetVentasAnual";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Formato de impresion";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            // The year is a numeric question compared with =, and the EXEC passes it to the
            // procedure as @ANIO.
            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            if (reportInfo.ActualizarPorChk)
            {
                // The stored FileName is independent of the resource name. Replacing the embedded
                // layout changes the bytes but keeps the name Ventas_Totales.rpt.
                byte[] layoutFile = Properties.Resources.Ventas_Totales03;
                CLS_FileAttach fileAttach = new CLS_FileAttach();
                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)
                {
                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };
                }

                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                fileAttachInfo.IdSec = currentReportId;
                fileAttachInfo.AttachDate = DateTime.Now;
                fileAttachInfo.FileName = "Ventas_Totales.rpt";
                fileAttachInfo.FileData = layoutFile;
                fileAttach.Save(fileAttachInfo);
            }

            return currentReportId;
        }

        /// <summary>
        /// Registers AuditaNet_ResumenAnual. Its SQL is the scr_ResumenAnual resource stored
        /// verbatim, with no table tokens replaced, and it has three mandatory questions: year,
        /// origin and initials. No layout file is attached, so only the definition and its
        /// questions depend on ActualizarPorChk.
        /// </summary>
        public int GetOrCreateResumenAnual()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            // The script is stored as the report's SQL and is not executed here, so any error in
            // it shows up only when the report runs.
            string sqlSource = Properties.Resources.scr_ResumenAnual;

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "AuditaNet_ResumenAnual";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte resumen anual de comprobantes descargados del SAT.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuest2 = new CLS_ReportQuestionInfo();

            repQuest2.FilterName = "@ORIGEN";
            repQuest2.FilterPrompt = "Origen";
            repQuest2.FieldType = "TEXTO";
            repQuest2.CompareOperator = "=";
            repQuest2.Obligatorio = true;
            listRepQuest.Add(repQuest2);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            // CLAVE is a fourth field type next to FECHA, NUMERO and TEXTO. The type string is
            // stored as written.
            repQuest3.FilterName = "@INICIALES";
            repQuest3.FilterPrompt = "Iniciales";
            repQuest3.FieldType = "CLAVE";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);


            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }
        public int GetOrCreateResumenAnualPagos()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            string sqlSource = Properties.Resources.scr_ResumenAnualPagos;
            string configTable = bookH.GetHeaderTableName("gGeneralConfig");

            // The token gGeneralConfigTableName is replaced only when the config table resolves to
            // a non-empty name. Otherwise the token stays in the SQL as written, and the report
            // text refers to that literal name.
            if(!String.IsNullOrEmpty(configTable))
                sqlSource = sqlSource.Replace("gGeneralConfigTableName", configTable);

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "AuditaNet_ResumenAnualPagos";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte resumen anual de Pagos descargados del SAT.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuest2 = new CLS_ReportQuestionInfo();

            repQuest2.FilterName = "@ORIGEN";
            repQuest2.FilterPrompt = "Origen";
            repQuest2.FieldType = "TEXTO";
            repQuest2.CompareOperator = "=";
            repQuest2.Obligatorio = true;
            listRepQuest.Add(repQuest2);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            repQuest3.FilterName = "@INICIALES";
            repQuest3.FilterPrompt = "Iniciales";
            repQuest3.FieldType = "CLAVE";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            // FECHAPAGO is declared TEXTO rather than FECHA, so the value is stored and passed as
            // typed text.
            repQuest4.FilterName = "@FECHAPAGO";
            repQuest4.FilterPrompt = "FechaPago";
            repQuest4.FieldType = "TEXTO";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }
            return currentReportId;
        }

        /// <summary>
        /// Same as GetOrCreateResumenAnualPagos except for the report name, the description and the
        /// scr_ResumenAnualPagos2 script. The two reports are stored side by side under different
        /// names.
        /// </summary>
        public int GetOrCreateResumenAnualPagos2()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            string sqlSource = Properties.Resources.scr_ResumenAnualPagos2;
            string configTable = bookH.GetHeaderTableName("gGeneralConfig");

            // The same config-table guard applies as in the first payments summary. An unresolved
            // name leaves the token in the SQL.
            if (!String.IsNullOrEmpty(configTable))
                sqlSource = sqlSource.Replace("gGeneralConfigTableName", configTable);

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "AuditaNet_ResumenAnualPagos2";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte resumen anual de Pagos descargados del SAT. 2";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuest2 = new CLS_ReportQuestionInfo();

            repQuest2.FilterName = "@ORIGEN";
            repQuest2.FilterPrompt = "Origen";
            repQuest2.FieldType = "TEXTO";
            repQuest2.CompareOperator = "=";
            repQuest2.Obligatorio = true;
            listRepQuest.Add(repQuest2);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            repQuest3.FilterName = "@INICIALES";
            repQuest3.FilterPrompt = "Iniciales";
            repQuest3.FieldType = "CLAVE";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            repQuest4.FilterName = "@FECHAPAGO";
            repQuest4.FilterPrompt = "FechaPago";
            repQuest4.FieldType = "TEXTO";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }
            return currentReportId;
        }

        /// <summary>
        /// Monthly counterpart of the annual summary, registered as AuditaNet_ResumenMensual. It
        /// has four mandatory questions (year and month as NUMERO, origin and initials), and its
        /// SQL is scr_AuditaNet_ResumenMensual without substitutions.
        /// </summary>
        public int GetOrCreateResumenMensual()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            string sqlSource = Properties.Resources.scr_AuditaNet_ResumenMensual;

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "AuditaNet_ResumenMensual";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte resumen mensual de comprobantes descargados del SAT.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuest2 = new CLS_ReportQuestionInfo();

            // The month is numeric with an equality comparison. The questions are stored in the
            // order year, month, origin, initials.
            repQuest2.FilterName = "@MES";
            repQuest2.FilterPrompt = "Mes";
            repQuest2.FieldType = "NUMERO";
            repQuest2.CompareOperator = "=";
            repQuest2.Obligatorio = true;
            listRepQuest.Add(repQuest2);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            repQuest3.FilterName = "@ORIGEN";
            repQuest3.FilterPrompt = "Origen";
            repQuest3.FieldType = "TEXTO";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            repQuest4.FilterName = "@INICIALES";
            repQuest4.FilterPrompt = "Iniciales"; 
            repQuest4.FieldType = "CLAVE";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }
        /// <summary>
        /// Registers the cancelled-documents monthly summary under the public constant
        /// ResumenMensualCanceladosReportName. It has the same four questions as the monthly
        /// summary and stores scr_AuditaNET_ResumenMensualCancelados without substitutions.
        /// </summary>
        public int GetOrCreateResumenMensualCancelados()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            string sqlSource = Properties.Resources.scr_AuditaNET_ResumenMensualCancelados;

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = ResumenMensualCanceladosReportName;

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte resumen mensual de comprobantes cancelados descargados del SAT.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuest2 = new CLS_ReportQuestionInfo();

            repQuest2.FilterName = "@MES";
            repQuest2.FilterPrompt = "Mes";
            repQuest2.FieldType = "NUMERO";
            repQuest2.CompareOperator = "=";
            repQuest2.Obligatorio = true;
            listRepQuest.Add(repQuest2);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            repQuest3.FilterName = "@ORIGEN";
            repQuest3.FilterPrompt = "Origen";
            repQuest3.FieldType = "TEXTO";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            repQuest4.FilterName = "@INICIALES";
            repQuest4.FilterPrompt = "Iniciales";
            repQuest4.FieldType = "CLAVE";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }

        public int GetOrCreateReporteAuditoria()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            string sqlSource = Properties.Resources.scr_Auditar4;

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "AuditaNet_Auditoria";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte principal de auditoria de comprobantes.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuest2 = new CLS_ReportQuestionInfo();

            repQuest2.FilterName = "@MES";
            repQuest2.FilterPrompt = "Mes";
            repQuest2.FieldType = "NUMERO";
            repQuest2.CompareOperator = "=";
            repQuest2.Obligatorio = true;
            listRepQuest.Add(repQuest2);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            // @PORFECHATIMBRADO is declared as a number with an equality comparison. How its value
            // changes the query is defined inside the stored script.
            repQuest3.FilterName = "@PORFECHATIMBRADO";
            repQuest3.FilterPrompt = "Por Fecha de Timbrado";
            repQuest3.FieldType = "NUMERO";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            repQuest4.FilterName = "@ORIGEN";
            repQuest4.FilterPrompt = "Origen";
            repQuest4.FieldType = "TEXTO";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }
        public int GetOrCreateReporteAuditoria2()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();


            String tablaGMaestraSAT = bookH.GetHeaderTableName("gMaestraSAT");
            String tablaGMaestra = bookH.GetHeaderTableName("gMaestra");

            // The closing @ keeps the tokens distinct: @gMaestra@ is not a substring of
            // @gMaestraSAT@, so the two Replace calls cannot disturb each other.
            string sqlSource = Properties.Resources.scr_Auditar2.Replace("@gMaestraSAT@", tablaGMaestraSAT).Replace("@gMaestra@", tablaGMaestra);

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "AuditaNet_Auditoria2";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte principal de auditoria de comprobantes 2.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@FINI";
            repQuest.FilterPrompt = "Fecha Inicio";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuestSAID = new CLS_ReportQuestionInfo();

            repQuestSAID.FilterName = "@FFIN";
            repQuestSAID.FilterPrompt = "Fecha Fin";
            repQuestSAID.FieldType = "FECHA";
            repQuestSAID.CompareOperator = "=";
            repQuestSAID.Obligatorio = true;
            listRepQuest.Add(repQuestSAID);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            repQuest3.FilterName = "@PORFECHATIMBRADO";
            repQuest3.FilterPrompt = "Por Fecha de Timbrado";
            repQuest3.FieldType = "NUMERO";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            repQuest4.FilterName = "@ORIGEN";
            repQuest4.FilterPrompt = "Origen";
            repQuest4.FieldType = "TEXTO";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);


            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }
        /// <summary>
        /// Registers the payroll audit report AuditaNet_AuditoriaNomina, which covers a mandatory
        /// start and end date.
        /// </summary>
        public int GetOrCreateReporteAuditoriaNomina()
        {
            int currentReportId = 0;


            var bookH = new CLS_MAESTRA();

            string gMaestraSAT = bookH.GetHeaderTableName("gMaestraSAT");

            String gComprobanteSATENC = bookH.GetHeaderTableName("gComprobanteSATENC");
            String gRecibosSAT = bookH.GetHeaderTableName("gRecibosSAT");

            // The script's tokens @gComprobanteSATENC@ and @gRecibosSAT@ receive the SAT
            // document-header and SAT payroll-receipt tables. These are the two substitutions made
            // here.
            string sqlSource = Properties.Resources.scr_AuditarNomina.Replace("@gComprobanteSATENC@", gComprobanteSATENC).Replace("@gRecibosSAT@", gRecibosSAT);

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "AuditaNet_AuditoriaNomina";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte de auditoria de comprobantes de nómina.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@FINI";
            repQuest.FilterPrompt = "Fecha Inicio";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuestSAID = new CLS_ReportQuestionInfo();

            repQuestSAID.FilterName = "@FFIN";
            repQuestSAID.FilterPrompt = "Fecha Fin";
            repQuestSAID.FieldType = "FECHA";
            repQuestSAID.CompareOperator = "=";
            repQuestSAID.Obligatorio = true;
            listRepQuest.Add(repQuestSAID);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }
        /// <summary>
        /// Registers AuditaNet_AuditoriaConImpuestos, the audit report that includes taxes. It asks
        /// the same four questions as AuditaNet_Auditoria and has the same description text, but
        /// uses its own name and the scr_AuditarConImpuestos script, stored without substitutions.
        /// </summary>
        public int GetOrCreateReporteAuditoriaConImpuestos()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            string sqlSource = Properties.Resources.scr_AuditarConImpuestos;

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "AuditaNet_AuditoriaConImpuestos";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte principal de auditoria de comprobantes.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuest2 = new CLS_ReportQuestionInfo();

            repQuest2.FilterName = "@MES";
            repQuest2.FilterPrompt = "Mes";
            repQuest2.FieldType = "NUMERO";
            repQuest2.CompareOperator = "=";
            repQuest2.Obligatorio = true;
            listRepQuest.Add(repQuest2);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            repQuest3.FilterName = "@PORFECHATIMBRADO";
            repQuest3.FilterPrompt = "Por Fecha de Timbrado";
            repQuest3.FieldType = "NUMERO";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            repQuest4.FilterName = "@ORIGEN";
            repQuest4.FilterPrompt = "Origen";
            repQuest4.FieldType = "TEXTO";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }

        /// <summary>
        /// Registers the yearly purchases report GetComprasAnual over
        /// usp_AUDITANET_GET_COMPRAS_TOTALES. The Compras_Totales02 layout is saved under the file
        /// name Compras_Totales.rpt.
        /// </summary>
        public int getOrCreateReportComprasTotales()
        {
            int currentReportId = 0;

            string sqlSource = "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_TOTALES] @ANIO = @ANIO";

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "GetComprasAnual";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Formato de impresion";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            if (reportInfo.ActualizarPorChk)
            {
                byte[] layoutFile = Properties.Resources.Compras_Totales02;
                CLS_FileAttach fileAttach = new CLS_FileAttach();
                // The attachment is reused when one already exists for this report id, so repeated
                // calls refresh its bytes and date in place.
                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)
                {
                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };
                }

                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                fileAttachInfo.IdSec = currentReportId;
                fileAttachInfo.AttachDate = DateTime.Now;
                fileAttachInfo.FileName = "Compras_Totales.rpt";
                fileAttachInfo.FileData = layoutFile;
                fileAttach.Save(fileAttachInfo);
            }

            return currentReportId;
        }

        public int getOrCreateReportIngresosVsEgresos()
        {
            int currentReportId = 0;

            string sqlSource = "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_TOTALES] @ANIO = @ANIO";

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "IngresoVsEgresoAnual";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Formato de impresion";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            if (reportInfo.ActualizarPorChk)
            {
                byte[] layoutFile = Properties.Resources.ResumenIngresoVsEgreso01;
                CLS_FileAttach fileAttach = new CLS_FileAttach();
                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)
                {
                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };
                }

                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                fileAttachInfo.IdSec = currentReportId;
                fileAttachInfo.AttachDate = DateTime.Now;
                fileAttachInfo.FileName = "ResumenIngresoVsEgreso.rpt";
                fileAttachInfo.FileData = layoutFile;
                fileAttach.Save(fileAttachInfo);
            }

            return currentReportId;
        }
        /// <summary>
        /// Registers GetVentasProducto80-20, the product 80/20 sales report calling
        /// usp_AUDITANET_GET_VENTAS_POR_PRODUCTO with a start and end date. The
        /// Ventas_producto_80_20 layout is stored as Ventas_Producto_80_20.rpt.
        /// </summary>
        public int getOrCreateReportVentasProducto8020()
        {
            int currentReportId = 0;

            string sqlSource = "EXEC [DBO].[usp_AUDITANET_GET_VENTAS_POR_PRODUCTO] @FechaInicial = @FechaInicial,@FechaFinal = @FechaFinal";

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "GetVentasProducto80-20";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Formato de impresion";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@FechaInicial";
            repQuest.FilterPrompt = "Fecha de Inicio";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = ">=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuestSAID = new CLS_ReportQuestionInfo();

            repQuestSAID.FilterName = "@FechaFinal";
            repQuestSAID.FilterPrompt = "Fecha Final";
            repQuestSAID.FieldType = "FECHA";
            repQuestSAID.CompareOperator = "<=";
            repQuestSAID.Obligatorio = true;
            listRepQuest.Add(repQuestSAID);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            if (reportInfo.ActualizarPorChk)
            {
                byte[] layoutFile = Properties.Resources.Ventas_producto_80_20;
                CLS_FileAttach fileAttach = new CLS_FileAttach();
                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)
                {
                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };
                }

                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                fileAttachInfo.IdSec = currentReportId;
                fileAttachInfo.AttachDate = DateTime.Now;
                fileAttachInfo.FileName = "Ventas_Producto_80_20.rpt";
                fileAttachInfo.FileData = layoutFile;
                fileAttach.Save(fileAttachInfo);
            }

            return currentReportId;
        }
        /// <summary>
        /// Purchases counterpart, GetComprasProducto80-20, calling
        /// usp_AUDITANET_GET_COMPRAS_POR_PRODUCTO. The stored layout file name keeps the _04 suffix
        /// of the resource.
        /// </summary>
        public int getOrCreateReportComprasProducto8020()
        {
            int currentReportId = 0;

            string sqlSource = "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_POR_PRODUCTO] @FechaInicial = @FechaInicial,@FechaFinal = @FechaFinal";

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "GetComprasProducto80-20";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Formato de impresion";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@FechaInicial";
            repQuest.FilterPrompt = "Fecha de Inicio";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = ">=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuestSAID = new CLS_ReportQuestionInfo();

            repQuestSAID.FilterName = "@FechaFinal";
            repQuestSAID.FilterPrompt = "Fecha Final";
            repQuestSAID.FieldType = "FECHA";
            repQuestSAID.CompareOperator = "<=";
            repQuestSAID.Obligatorio = true;
            listRepQuest.Add(repQuestSAID);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            if (reportInfo.ActualizarPorChk)
            {
                byte[] layoutFile = Properties.Resources.Compras_Producto_80_20_04;
                CLS_FileAttach fileAttach = new CLS_FileAttach();
                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)
                {
                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };
                }

                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                fileAttachInfo.IdSec = currentReportId;
                fileAttachInfo.AttachDate = DateTime.Now;
                fileAttachInfo.FileName = "Compras_Producto_80_20_04.rpt";
                fileAttachInfo.FileData = layoutFile;
                fileAttach.Save(fileAttachInfo);
            }

            return currentReportId;
        }
        public int getOrCreateReportComparativoClient()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();


            // Resolved from the gComprobanteSATENC book; this value replaces @ComprobanteENC.
            String tablaGMaestraSAT = bookH.GetHeaderTableName("gComprobanteSATENC");

            string sqlSource = Properties.Resources.ReporteComparativo_Cliente_Proveedor.Replace("@ComprobanteENC", tablaGMaestraSAT);

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "ReporteComparativoClientes";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte comparativo entre periodos de las ventas realizadas a clientes.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@pInit1";
            repQuest.FilterPrompt = "Fecha de Inicio de Primer Periodo";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = ">=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);


            // repQuest is set to a fresh object before each Add. Reusing one instance would put
            // the same object in the list several times, all showing the last values assigned.
            repQuest = new CLS_ReportQuestionInfo();
            repQuest.FilterName = "@pFin1";
            repQuest.FilterPrompt = "Fecha Final de Primer Periodo";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = "<=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);


            repQuest = new CLS_ReportQuestionInfo();
            repQuest.FilterName = "@pInit2";
            repQuest.FilterPrompt = "Fecha de Inicio de Segundo Periodo";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = ">=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();
            repQuest.FilterName = "@pFin2";
            repQuest.FilterPrompt = "Fecha Final de Segundo Periodo";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = "<=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            if (reportInfo.ActualizarPorChk)
            {
                // The four period questions are saved with the definition only under the flag,
                // like the layout below.
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            if (reportInfo.ActualizarPorChk)
            {
                byte[] layoutFile = Properties.Resources.ReportComparativoClientes;
                CLS_FileAttach fileAttach = new CLS_FileAttach();
                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)
                {
                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };
                }

                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                fileAttachInfo.IdSec = currentReportId;
                fileAttachInfo.AttachDate = DateTime.Now;
                fileAttachInfo.FileName = "ReporteComparativoClientes.rpt";
                fileAttachInfo.FileData = layoutFile;
                fileAttach.Save(fileAttachInfo);
            }

            return currentReportId;
        }
        /// <summary>
        /// Supplier comparison built from the customer script by text rewriting. It is stored as
        /// ReporteComparativoSupplier with its own layout.
        /// </summary>
        public int getOrCreateReportComparativoSupplier()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();


            String tablaGMaestraSAT = bookH.GetHeaderTableName("gComprobanteSATENC");

            string sqlSource = Properties.Resources.ReporteComparativo_Cliente_Proveedor.Replace("@ComprobanteENC", tablaGMaestraSAT);

            // Case-sensitive substring swaps turn the customer query into the supplier query:
            // clientes becomes proveedores, and rfcreceptorsat becomes rfcemisorsat. Spellings
            // with other letter cases in the script, such as RFCReceptorSAT, are not changed by
            // these calls.
            sqlSource = sqlSource.Replace("clientes", "proveedores").Replace("rfcreceptorsat", "rfcemisorsat");

            string nombreTablaEclient = bookH.GetHeaderTableName("eSupplier");

            // This runs after the clientes swap. A token like eclientes has therefore already
            // become eproveedores and no longer matches, so only occurrences of eclient not
            // followed by es receive the supplier table name.
            sqlSource = sqlSource.Replace("eclient", nombreTablaEclient);


            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "ReporteComparativoSupplier";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte comparativo entre periodos de las compras realizadas a proveedores.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@pInit1";
            repQuest.FilterPrompt = "Fecha de Inicio de Primer Periodo";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = ">=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);


            repQuest = new CLS_ReportQuestionInfo();
            repQuest.FilterName = "@pFin1";
            repQuest.FilterPrompt = "Fecha Final de Primer Periodo";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = "<=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);


            repQuest = new CLS_ReportQuestionInfo();
            repQuest.FilterName = "@pInit2";
            repQuest.FilterPrompt = "Fecha de Inicio de Segundo Periodo";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = ">=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();
            repQuest.FilterName = "@pFin2";
            repQuest.FilterPrompt = "Fecha Final de Segundo Periodo";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = "<=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            if (reportInfo.ActualizarPorChk)
            {
                // The layout comes from a separate resource, so the customer and supplier reports
                // can differ in presentation while sharing the rewritten query.
                byte[] layoutFile = Properties.Resources.ReportComparativoSuppliers;
                CLS_FileAttach fileAttach = new CLS_FileAttach();
                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)
                {
                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };
                }

                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                fileAttachInfo.IdSec = currentReportId;
                fileAttachInfo.AttachDate = DateTime.Now;
                fileAttachInfo.FileName = "ReporteComparativoProveedores.rpt";
                fileAttachInfo.FileData = layoutFile;
                fileAttach.Save(fileAttachInfo);
            }

            return currentReportId;
        }
        /// <summary>
        /// Registers the yearly products report GetProductosAnual, with its SQL taken from
        /// aud_query_productosanual and two mandatory questions. The origin question is bound to
        /// the help found or created by GetOrCreateReportHelp. The returned id is what
        /// CreateProductsCube stores as the cube's report source.
        /// </summary>
        public int getOrCreateReportProducts()
        {
            int currentReportId = 0;

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "GetProductosAnual";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Formato de impresion";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = Properties.Resources.aud_query_productosanual;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "AÑO";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ORIGEN";
            repQuest.FilterPrompt = "ORIGEN";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            // GetOrCreateReportHelp runs while the list is built, before the ActualizarPorChk
            // check. It can therefore insert a help record even when the report itself is not
            // saved.
            repQuest.HelpId = this.GetOrCreateReportHelp();
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }

        /// <summary>
        /// Finds the help whose Description is AYUDA-OrigenComprobante and returns the id of the
        /// first match. If none exists, it inserts one over the gOrigen table that shows the Nombre
        /// and Descripcion columns. Returns 0 when the gOrigen book resolves to no table name, in
        /// which case no help is searched for or created.
        /// </summary>
        private int GetOrCreateReportHelp()
        {
            var book = new CLS_Book();
            Int32 bookId = book.GetBookId("gOrigen");


            // Entity Book from HeaderTableName
            var bookH = new CLS_MAESTRA();

            //Declarando Tablas
            string nombreTablaOrigen = bookH.GetHeaderTableName("gOrigen");

            int helpProv = 0;
            if (!string.IsNullOrEmpty(nombreTablaOrigen))
            {
                CLS_HELP dataHelp = new CLS_HELP();
                CLS_TabEstInfo entityHelpP = new CLS_TabEstInfo();
                entityHelpP.Description = "AYUDA-OrigenComprobante";

                // FindBy receives only the Description, so any help with that description counts.
                // When several exist, the first in the returned list is used.
                var helpSerie = dataHelp.FindBy(entityHelpP);

                if (helpSerie != null && helpSerie.Count > 0)
                {
                    helpProv = helpSerie[0].Id;
                }
                else
                {
                    entityHelpP.Field1 = "Nombre";
                    entityHelpP.Field2 = "Descripcion";
                    // The code is AF4- followed by the book id resolved from the origin table
                    // name. For example, a book id of 12 gives AF4-12.
                    entityHelpP.Code = $"AF4-{bookH.GetBookIdbyTableName(nombreTablaOrigen)}";
                    entityHelpP.Header1 = "Nombre";
                    entityHelpP.Header2 = "Descripcion";
                    entityHelpP.TableName = nombreTablaOrigen;
                    // Inserts the help and keeps the new id for the caller.
                    entityHelpP.Id = dataHelp.Insert(entityHelpP);
                    // The id returned by Insert is stored on the entity and returned, so the first
                    // call and later lookups yield the same help id.
                    helpProv = entityHelpP.Id;
                }
            }

            return helpProv;
        }

         
        /// <summary>
        /// Creates the OLAP cube ResumenAnualProductos once; if a cube with that name is found,
        /// nothing is changed or refreshed. On first creation it registers the products report as
        /// the source, saves the cube, and attaches the CuboProductos layout text as UTF-8 bytes
        /// under OlapCubeLayout with the new cube id. Any failure is rethrown with the prefix
        /// CLS_ReportsBAl.CreateProductsCube followed by the original message.
        /// </summary>
        public void CreateProductsCube()
        {
            try
            {
                 
                CLS_OLAPCubeInfo entity = new CLS_OLAPCubeInfo();
                entity.Name = "ResumenAnualProductos";

                CLS_OLAPCube bal = new CLS_OLAPCube();
                var list = bal.FindBy(entity);

                // A null list and an empty list both mean the cube does not exist yet.
                if (list == null || list.Count <= 0)
                {
                    int cubeId = 0;

                    // A new entity is built instead of reusing the search object, so only the
                    // fields set here are saved.
                    entity = new CLS_OLAPCubeInfo();
                    entity.Name = "ResumenAnualProductos";
                    entity.Description = entity.Name;
                    // Evaluating the source id runs getOrCreateReportProducts, which may save the
                    // report and create the origin help as side effects before the cube exists.
                    entity.ReportSourceId = this.getOrCreateReportProducts();
                    entity.AllowExportExcel = true;
                    entity.AllowPrintPreview = true;
                    cubeId = bal.Save(entity);

                    entity.Id = cubeId;

                    CLS_FileAttach fileAttach = new CLS_FileAttach();
                    // In this branch the attachment is built from scratch without a lookup,
                    // because the cube was created just above. The layout text is converted to
                    // UTF-8 bytes before saving.
                    CLS_FileAttachInfo fileAttachInfo = new CLS_FileAttachInfo {
                        ProgramSec = "OlapCubeLayout",
                        IdSec = cubeId,
                        AttachDate = DateTime.Now,
                        FileName = "layout",
                        FileData = Encoding.UTF8.GetBytes(Properties.Resources.CuboProductos) };
                    fileAttach.Save(fileAttachInfo);
                                        
                }
            }
            catch (System.Exception ex)
            {
                throw new System.Exception($"CLS_ReportsBAl.CreateProductsCube: {ex.Message}");
            }

        }
         
        /// <summary>
        /// Registers the second products report GetProductosAnual2, which calls
        /// SP_AUD_RESUMENPRODUCTOSANUAL with origin and then year, both mandatory. The origin
        /// question uses the same help as GetProductosAnual, and the rpt_aud_products01_0_2 layout
        /// is attached under the flag.
        /// </summary>
        public int getOrCreateReportProductsAnual()

        {
            int currentReportId = 0;

            string sqlSource = "EXEC [DBO].[SP_AUD_RESUMENPRODUCTOSANUAL] @ORIGEN=@ORIGEN, @ANIO = @ANIO";

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "GetProductosAnual2";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "GetProductosAnual2";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ORIGEN";
            repQuest.FilterPrompt = "Origen";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            // As in getOrCreateReportProducts, the help lookup or insert happens before the flag
            // is checked.
            repQuest.HelpId = this.GetOrCreateReportHelp();
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            if (reportInfo.ActualizarPorChk)

            {

                byte[] layoutFile = Properties.Resources.rpt_aud_products01_0_2;

                CLS_FileAttach fileAttach = new CLS_FileAttach();

                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)

                {

                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };

                }

                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";

                fileAttachInfo.IdSec = currentReportId;

                fileAttachInfo.AttachDate = DateTime.Now;

                fileAttachInfo.FileName = "rpt_aud_products01_0_2.rpt";

                fileAttachInfo.FileData = layoutFile;

                fileAttach.Save(fileAttachInfo);

            }

            return currentReportId;

        }


        /// <summary>
        /// Registers ReportePaper, which passes ten text questions straight to
        /// SP_Audi_ReportesPaper and attaches RPT_Paper14.rpt. None of its questions sets
        /// Obligatorio, so each keeps the value CLS_ReportQuestionInfo has as constructed.
        /// </summary>
        public int getCreateReportPaper()
        {
            int currentReportId = 0;

            // Each named argument takes the question with the same name, and dates and the
            // date-column selector arrive as text. VerifyDefaultProceduresPaper is the method here
            // that checks for and writes a procedure under this name.
            string sqlSource = "EXEC [DBO].[SP_Audi_ReportesPaper] @FHAINI=@FHAINI,@FHAFIN=@FHAFIN,@CampoFecha=@CampoFecha,@RFCBusqueda=@RFCBusqueda,@UUIDBusqueda=@UUIDBusqueda,@NumRegistroBusqueda=@NumRegistroBusqueda,@Tipo=@Tipo,@Usuario=@Usuario,@TIPOUUID=@TIPOUUID,@TIPOREGBUS=@TIPOREGBUS";

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "ReportePaper";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "ReportePaper";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            // The start and end dates are declared TEXTO, so whatever format the caller types is
            // passed unchanged to @FHAINI and @FHAFIN.
            repQuest.FilterName = "@FHAINI";
            repQuest.FilterPrompt = "FechaInicio";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@FHAFIN";
            repQuest.FilterPrompt = "FechaFin";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@CampoFecha";
            repQuest.FilterPrompt = "CampoFecha";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@RFCBusqueda";
            repQuest.FilterPrompt = "RFC";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@UUIDBusqueda";
            repQuest.FilterPrompt = "UUID";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@NumRegistroBusqueda";
            repQuest.FilterPrompt = "NumRegistroBusqueda";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@Tipo";
            repQuest.FilterPrompt = "TipoReporte";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@Usuario";
            repQuest.FilterPrompt = "NombreUsuario";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@TIPOUUID";
            repQuest.FilterPrompt = "TipoUUID";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            listRepQuest.Add(repQuest);

            repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@TIPOREGBUS";
            repQuest.FilterPrompt = "TipoNumeroReferencia";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            listRepQuest.Add(repQuest);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            if (reportInfo.ActualizarPorChk)
            {
                byte[] layoutFile = Properties.Resources.RPT_Paper14;
                CLS_FileAttach fileAttach = new CLS_FileAttach();
                CLS_FileAttachInfo fileAttachInfo = fileAttach.GetFileAttach("dbCONF_REPORTES", currentReportId, false);

                if (fileAttachInfo == null || fileAttachInfo.Id <= 0)
                {
                    fileAttachInfo = new CLS_FileAttachInfo { ProgramSec = "dbCONF_REPORTES", IdSec = currentReportId };
                }

                fileAttachInfo.ProgramSec = "dbCONF_REPORTES";
                fileAttachInfo.IdSec = currentReportId;
                fileAttachInfo.AttachDate = DateTime.Now;
                fileAttachInfo.FileName = "RPT_Paper14.rpt";
                fileAttachInfo.FileData = layoutFile;
                fileAttach.Save(fileAttachInfo);
            }

            return currentReportId;
        }

        /// <summary>
        /// Creates or alters SP_Audi_ReportesPaper from the Get_ReportePaper script after replacing
        /// five tokens with table names: gMaestraSAT, DocRel, PagosPago, TEMP_B2BPaper and
        /// TEMP_MaestraPaper.
        /// </summary>
        public void VerifyDefaultProceduresPaper()
        {
            var bookH = new CLS_MAESTRA();

            String nombreVirtualTablaComplementosDocRelSAT = bookH.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            String nombreVirtualTablaComplementosPagosSAT = bookH.GetHeaderTableName("ComplementosPagosPagoSAT");
            String nombreTablaMaestraSAT = bookH.GetHeaderTableName("gMaestraSAT");
            String nombreTablaMaestraSAP = bookH.GetHeaderTableName("MaestraSAP");
            String nombreTablaB2B = bookH.GetHeaderTableName("MaestraB2B");
            String query = "";

            query = Properties.Resources.Get_ReportePaper.Replace("gMaestraSAT", nombreTablaMaestraSAT);
            // Each replacement works on the output of the one before it. A table name inserted
            // earlier that contained a later token would therefore be rewritten too.
            query = query.Replace("DocRel", nombreVirtualTablaComplementosDocRelSAT);
            query = query.Replace("PagosPago", nombreVirtualTablaComplementosPagosSAT);
            // The TEMP_ tokens receive the B2B and SAP master tables, so the script refers to the
            // real books rather than to those temporary names.
            query = query.Replace("TEMP_B2BPaper", nombreTablaB2B);
            query = query.Replace("TEMP_MaestraPaper", nombreTablaMaestraSAP);

            if (verifyIfStoredExists("SP_Audi_ReportesPaper"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, ConnectionString);

        }

        /// <summary>
        /// Builds SP_Aud_PaperComparativo02 from Get_ReportePaper02 by replacing twelve table
        /// tokens, the exclusion-type token and the company RFC, then creates or alters it. The
        /// company RFC is read through CLS_CompaniaBAL at call time and written as literal text
        /// into the procedure body. A change of the company RFC therefore reaches the procedure
        /// only when this method runs again.
        /// </summary>
        public void VerifyDefaultProcedurePaper02()
        {
            var bookH = new CLS_MAESTRA();

            String nombreVirtualTablaComplementosDocRelSAT = bookH.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            String nombreVirtualTablaComplementosPagosSAT = bookH.GetHeaderTableName("ComplementosPagosPagoSAT");
            String nombreTablaMaestraSAT = bookH.GetHeaderTableName("gMaestraSAT");
            String nombreTablaMaestraSAP = bookH.GetHeaderTableName("MaestraSAP");
            String nombreTablaDirContacto = bookH.GetHeaderTableName("PContacto");
            String nombreTablaProveedor = bookH.GetHeaderTableName("PProveedor");
            String nombreTablaConfigPaper = bookH.GetHeaderTableName("Config_Paper");
            String nombreTablaEmail = bookH.GetHeaderTableName("OutBoxIPaper");
            String nombreTablaComprobanteSAT = bookH.GetHeaderTableName("gComprobanteSATENC");
            String nombreTablaERRORS = bookH.GetHeaderTableName("Errores_Paper");
            String nombreTablaBookExcluir = bookH.GetHeaderTableName("ExcluirComplementosPaper");
            String nombreTablaExcluirProvyError = bookH.GetHeaderTableName("ExcluirProveedoresAndErrores");

            var bookCompania = new CLS_CompaniaBAL();
            var objCompania = new CLS_CompaniaInfo();
            // The RFC comes from the company record returned by GetCompaniaInfo and replaces the
            // token Comp_RFC further down.
            String rfcCompania = bookCompania.GetCompaniaInfo().Rfc;
            String query = "";

            query = Properties.Resources.Get_ReportePaper02.Replace("gMaestraSAT", nombreTablaMaestraSAT);
            query = query.Replace("DocRel", nombreVirtualTablaComplementosDocRelSAT);
            query = query.Replace("PagosPP", nombreVirtualTablaComplementosPagosSAT);
            // MaestraSAP is replaced after gMaestraSAT. MaestraSAP is not a substring of
            // gMaestraSAT, so the earlier swap cannot be undone or overlapped by this one.
            query = query.Replace("MaestraSAP", nombreTablaMaestraSAP);
            query = query.Replace("ConfigP", nombreTablaConfigPaper);
            query = query.Replace("EmailPaper", nombreTablaEmail);
            query = query.Replace("DirCon", nombreTablaDirContacto);
            query = query.Replace("CatProv", nombreTablaProveedor);
            query = query.Replace("CompSAT", nombreTablaComprobanteSAT);
            query = query.Replace("Errores_P", nombreTablaERRORS);
            query = query.Replace("BookExcluir", nombreTablaBookExcluir);
            query = query.Replace("ExcProvError", nombreTablaExcluirProvyError);
            // An enum's ToString gives the member name, so the token @ValorExclusion becomes the
            // text ExcluirProveedor. Renaming that enum member changes the generated procedure
            // body.
            query = query.Replace("@ValorExclusion", CLS_ExcluirProveedoresAndErrores_Info.TipoExclusionPaper.ExcluirProveedor.ToString());
            query = query.Replace("Comp_RFC", rfcCompania);

            if (verifyIfStoredExists("SP_Aud_PaperComparativo02"))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }

            SqlHelper.ExecuteNonQuery(query, ConnectionString);

        }
        /// <summary>
        /// Creates or alters usp_TruncateTable from its embedded script. The checked name is the
        /// public TruncateTableSpName constant, so callers can refer to the procedure by the same
        /// constant.
        /// </summary>
        public void VerifyTruncateTableSP()
        {
            string query = Properties.Resources.usp_TruncateTable;

            if (verifyIfStoredExists(TruncateTableSpName))
            {
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }
            SqlHelper.ExecuteNonQuery(query, ConnectionString);
        }

        /// <summary>
        /// Stores the scr_CorreccionPagosId script as a report named AuditaNet_ActualizarIdPago,
        /// with two mandatory date questions and no layout. The script is stored, not executed, so
        /// the correction happens only when the report is run.
        /// </summary>
        public int GetOrCreateUpdatePaymentId()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            string sqlSource = Properties.Resources.scr_CorreccionPagosId;

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = UpdatePaymentIdReportName;

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Proceso para corregir los Ids de Pagos.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            // The parameter names carry the suffix PARAM and must match the tokens used inside the
            // correction script.
            repQuest.FilterName = "@FHA_ALTA_INIPARAM";
            repQuest.FilterPrompt = "Fecha Inicial";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuestSAID = new CLS_ReportQuestionInfo();

            repQuestSAID.FilterName = "@FHA_ALTA_FINPARAM";
            repQuestSAID.FilterPrompt = "Fecha Final";
            repQuestSAID.FieldType = "FECHA";
            repQuestSAID.CompareOperator = "=";
            repQuestSAID.Obligatorio = true;
            listRepQuest.Add(repQuestSAID);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }


        /// <summary>
        /// Third audit variant, AuditaNet_Auditoria3. Six tokens in scr_Auditar3 are replaced by
        /// the SAT and internal master, payroll-receipt and document-header tables. Its questions
        /// match those of AuditaNet_Auditoria.
        /// </summary>
        public int GetOrCreateReporteAuditoria3()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            String tablaGMaestraSAT = bookH.GetHeaderTableName("gMaestraSAT");
            String tablaGMaestra = bookH.GetHeaderTableName("gMaestra");
            String tablaGRecibos = bookH.GetHeaderTableName("gRecibos");
            String gRecibosSAT = bookH.GetHeaderTableName("gRecibosSAT");
            String gComprobanteENC = bookH.GetHeaderTableName("gComprobanteENC");
            String gComprobanteSATENC = bookH.GetHeaderTableName("gComprobanteSATENC");


            // Each pair of tokens, such as @gRecibosSAT@ and @gRecibos@, is kept apart by its
            // closing @. The chained Replace calls therefore work in any order without one token
            // overlapping another.
            string sqlSource = Properties.Resources.scr_Auditar3.Replace("@gMaestraSAT@", tablaGMaestraSAT).Replace("@gMaestra@", tablaGMaestra).Replace("@gComprobanteSATENC@", gComprobanteSATENC).Replace("@gRecibosSAT@", gRecibosSAT).Replace("@gComprobanteENC@", gComprobanteENC).Replace("@gRecibos@", tablaGRecibos);

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "AuditaNet_Auditoria3";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte principal de auditoria de comprobantes 3.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuest2 = new CLS_ReportQuestionInfo();

            repQuest2.FilterName = "@MES";
            repQuest2.FilterPrompt = "Mes";
            repQuest2.FieldType = "NUMERO";
            repQuest2.CompareOperator = "=";
            repQuest2.Obligatorio = true;
            listRepQuest.Add(repQuest2);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            repQuest3.FilterName = "@PORFECHATIMBRADO";
            repQuest3.FilterPrompt = "Por Fecha de Timbrado";
            repQuest3.FieldType = "NUMERO";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            repQuest4.FilterName = "@ORIGEN";
            repQuest4.FilterPrompt = "Origen";
            repQuest4.FieldType = "TEXTO";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }


        
        /// <summary>
        /// Registers BitacoradeModificacionesInterfaseSAP, the SAP modification-log report. Its SQL
        /// is produced by CLS_Bitacora_UpdateAndExclude_PaperBAL.ScriptsBitacoraModificaciones
        /// rather than taken from a resource. Its six questions use worded operators (Mayor Igual
        /// a, Menor Igual a, Igual a) and leave Obligatorio at its constructed value.
        /// </summary>
        public int getOrCreateReportBitacoraModificaciones()
        {
            int currentReportId = 0;
            

            Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_Bitacora_UpdateAndExclude_PaperBAL data = new Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_Bitacora_UpdateAndExclude_PaperBAL();

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "BitacoradeModificacionesInterfaseSAP";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Bitacora de Modificaciones de registros SAP Paper";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            // The script is generated on every call, before the ActualizarPorChk check, even when
            // the result is not saved.
            reportInfo.SQLStatement = data.ScriptsBitacoraModificaciones();

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQueFechaIni = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo repQueFechaFin = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo repQuecfdinum = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo repQuePaymentNum = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo repQuesfxfecha = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo repQueuuid = new CLS_ReportQuestionInfo();


            repQueFechaIni.FilterName = "@FHAINI";
            repQueFechaIni.FilterPrompt = "Fecha Inicial";
            repQueFechaIni.FieldType = "FECHA";
            repQueFechaIni.CompareOperator = "Mayor Igual a";
            listRepQuest.Add(repQueFechaIni);

            repQueFechaFin.FilterName = "@FHAFIN";
            repQueFechaFin.FilterPrompt = "Fecha Final";
            repQueFechaFin.FieldType = "FECHA";
            repQueFechaFin.CompareOperator = "Menor Igual a";
            listRepQuest.Add(repQueFechaFin);

            repQuecfdinum.FilterName = "@CFDINUM";
            repQuecfdinum.FilterPrompt = "CfdiNumRegistroSAP";
            repQuecfdinum.FieldType = "TEXTO";
            repQuecfdinum.CompareOperator = "Igual a";
            listRepQuest.Add(repQuecfdinum);

            repQuePaymentNum.FilterName = "@PAYMENTNUM";
            repQuePaymentNum.FilterPrompt = "PaymentNumRegistroSAP";
            repQuePaymentNum.FieldType = "TEXTO";
            repQuePaymentNum.CompareOperator = "Igual a";
            listRepQuest.Add(repQuePaymentNum);

            repQuesfxfecha.FilterName = "@FXFECHAS";
            repQuesfxfecha.FilterPrompt = "Filtrar por Fechas (S ó N)";
            repQuesfxfecha.FieldType = "TEXTO";
            repQuesfxfecha.CompareOperator = "Igual a";
            // @FXFECHAS is pre-filled with S, and the prompt asks the user to answer S or N for
            // filtering by dates.
            repQuesfxfecha.DefaultValue = "S";
            listRepQuest.Add(repQuesfxfecha);

            repQueuuid.FilterName = "@UUID";
            repQueuuid.FilterPrompt = "CfdiUUID";
            repQueuuid.FieldType = "TEXTO";
            repQueuuid.CompareOperator = "Igual a";
            listRepQuest.Add(repQueuuid);


            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }



        /// <summary>
        /// Registers ReporteBitacoraExclusiones, the payment-exclusion log. It has the same six
        /// questions as the modification log, and its SQL comes from ScriptsBitacoraExclusiones.
        /// </summary>
        public int getOrCreateReportBitacoraExclusiones()
        {
            int currentReportId = 0;

            Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_Bitacora_UpdateAndExclude_PaperBAL data = new Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_Bitacora_UpdateAndExclude_PaperBAL();

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "ReporteBitacoraExclusiones";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Bitacora de Exclusiones de Pagos Paper";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            // Like the modification log, the SQL is rebuilt by the Paper business object each time
            // this method runs.
            reportInfo.SQLStatement = data.ScriptsBitacoraExclusiones();

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQueFechaIni = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo repQueFechaFin = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo repQuecfdinum = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo repQuePaymentNum = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo repQuesfxfecha = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo repQueuuid = new CLS_ReportQuestionInfo();


            repQueFechaIni.FilterName = "@FHAINI";
            repQueFechaIni.FilterPrompt = "Fecha Inicial";
            repQueFechaIni.FieldType = "FECHA";
            repQueFechaIni.CompareOperator = "Mayor Igual a";
            listRepQuest.Add(repQueFechaIni);

            repQueFechaFin.FilterName = "@FHAFIN";
            repQueFechaFin.FilterPrompt = "Fecha Final";
            repQueFechaFin.FieldType = "FECHA";
            repQueFechaFin.CompareOperator = "Menor Igual a";
            listRepQuest.Add(repQueFechaFin);

            repQuecfdinum.FilterName = "@CFDINUM";
            repQuecfdinum.FilterPrompt = "CfdiNumRegistroSAP";
            repQuecfdinum.FieldType = "TEXTO";
            repQuecfdinum.CompareOperator = "Igual a";
            listRepQuest.Add(repQuecfdinum);

            repQuePaymentNum.FilterName = "@PAYMENTNUM";
            repQuePaymentNum.FilterPrompt = "PaymentNumRegistroSAP";
            repQuePaymentNum.FieldType = "TEXTO";
            repQuePaymentNum.CompareOperator = "Igual a";
            listRepQuest.Add(repQuePaymentNum);

            repQuesfxfecha.FilterName = "@FXFECHAS";
            repQuesfxfecha.FilterPrompt = "Filtrar por Fechas (S ó N)";
            repQuesfxfecha.FieldType = "TEXTO";
            repQuesfxfecha.CompareOperator = "Igual a";
            repQuesfxfecha.DefaultValue = "S";
            listRepQuest.Add(repQuesfxfecha);

            repQueuuid.FilterName = "@UUID";
            repQueuuid.FilterPrompt = "CfdiUUID";
            repQueuuid.FieldType = "TEXTO";
            repQueuuid.CompareOperator = "Igual a";
            listRepQuest.Add(repQueuuid);


            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }

        /// <summary>
        /// Registers AuditaNet_Auditoria_FenreVik, an audit variant whose script also refers to an
        /// observations book. Its questions match those of AuditaNet_Auditoria.
        /// </summary>
        public int GetOrCreateReporteAuditoriaFenreVik()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            String tablaGMaestraSAT = bookH.GetHeaderTableName("gMaestraSAT");
            String tablaGMaestra = bookH.GetHeaderTableName("gMaestra");
            String gMaestraObservaciones = bookH.GetHeaderTableName("gMaestraObservaciones");

            // The order of replacements matters here. @Observ_gMaestra is replaced by the
            // observations table name first, and any remaining @Observ then becomes the literal
            // text gMaestraObservaciones. Done the other way round, @Observ_gMaestra would turn
            // into gMaestraObservaciones_gMaestra and never receive the table name.
            string sqlSource = Properties.Resources.scr_Auditar_FenreVik.Replace("@gMaestraSAT@", tablaGMaestraSAT).Replace("@gMaestra@", tablaGMaestra).Replace("@Observ_gMaestra", gMaestraObservaciones).Replace("@Observ", "gMaestraObservaciones");

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "AuditaNet_Auditoria_FenreVik";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte principal de auditoria de comprobantes fenreVik.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@ANIO";
            repQuest.FilterPrompt = "Año";
            repQuest.FieldType = "NUMERO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuest2 = new CLS_ReportQuestionInfo();

            repQuest2.FilterName = "@MES";
            repQuest2.FilterPrompt = "Mes";
            repQuest2.FieldType = "NUMERO";
            repQuest2.CompareOperator = "=";
            repQuest2.Obligatorio = true;
            listRepQuest.Add(repQuest2);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            repQuest3.FilterName = "@PORFECHATIMBRADO";
            repQuest3.FilterPrompt = "Por Fecha de Timbrado";
            repQuest3.FieldType = "NUMERO";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            repQuest4.FilterName = "@ORIGEN";
            repQuest4.FilterPrompt = "Origen";
            repQuest4.FieldType = "TEXTO";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }


        /// <summary>
        /// Static method, callable without an instance. It registers
        /// AuditaNet_ReporteDevoluciónIVASAT with five table tokens in rpt_aud_DevolucionIVASAT and
        /// two mandatory date questions.
        /// </summary>
        public static int GetOrCreateReportedevoluciónIVASAT()
        {
            string _sqlSource = "";
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();
            // This variable receives the PagosERP table, which replaces @PagosERP@. The other four
            // tokens take the payment related-document, ContaNET policies, payment and SAT
            // document-header tables.
            String tablaGMaestraSAT = bookH.GetHeaderTableName("PagosERP");
            String tablaGComprobanteSATP = bookH.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            String tablGPolizasContaNet = bookH.GetHeaderTableName("ContaNET_NewPolizasSAT");
            String tablaCompPagosPago = bookH.GetHeaderTableName("ComplementosPagosPagoSAT");
            String tablaComprobanteENC = bookH.GetHeaderTableName("gComprobanteSATENC");
            _sqlSource = Properties.Resources.rpt_aud_DevolucionIVASAT.Replace("@PagosERP@", tablaGMaestraSAT).Replace("@PagosDoctoRelacionado@", tablaGComprobanteSATP).Replace("@PolizasSAT@", tablGPolizasContaNet).Replace("@CompPagosPago@", tablaCompPagosPago).Replace("@GCOMPROBANTE@", tablaComprobanteENC);
            CLS_ReportBAL reportBAL = new CLS_ReportBAL();
            string reportName = "AuditaNet_ReporteDevoluciónIVASAT";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte Devolución IVA SAT.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = _sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@FHAINI";
            repQuest.FilterPrompt = "Fecha Inicial";
            repQuest.FieldType = "FECHA";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuestSAID = new CLS_ReportQuestionInfo();

            repQuestSAID.FilterName = "@FHAFIN";
            repQuestSAID.FilterPrompt = "Fecha final";
            repQuestSAID.FieldType = "FECHA";
            repQuestSAID.CompareOperator = "=";
            repQuestSAID.Obligatorio = true;
            listRepQuest.Add(repQuestSAID);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }

        /// <summary>
        /// Registers Comprobantes_Con_Detalle_SAT, the detailed SAT documents report. The questions
        /// are a mandatory date range; a mandatory origin and a mandatory document type, each with
        /// a help; and optional issuer and receiver RFCs.
        /// </summary>
        public int GetOrCreateReporteComprobantesDetalladoSAT()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            String tablaGMaestraSAT = bookH.GetHeaderTableName("gMaestraSAT");
            String tablaGComprobanteENC = bookH.GetHeaderTableName("gComprobanteSATENC");
            String tablaGComprobanteDET = bookH.GetDetailTableName("gComprobanteSATENC");
            String tablaGComplementosPPago = bookH.GetHeaderTableName("ComplementosPagosPagoSAT");

            // GCOMPROBANTESATENC and GCOMPROBANTESATDET differ in their last three letters, so
            // neither replacement touches the other's token. GMAESTRASAT is replaced first and
            // would also change any longer token that contains it.
            string sqlSource = Properties.Resources.scr_ComprobantesDetalladoSAT.Replace("GMAESTRASAT", tablaGMaestraSAT).Replace("GCOMPROBANTESATENC", tablaGComprobanteENC).Replace("GCOMPROBANTESATDET", tablaGComprobanteDET).Replace("COMPLEMENTOSPAGOSPAGOSAT", tablaGComplementosPPago);

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = "Comprobantes_Con_Detalle_SAT";

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Reporte con detalles SAT";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            var repQuestFhaIni = new CLS_ReportQuestionInfo();
            repQuestFhaIni.FilterName = "@FHAINI";
            repQuestFhaIni.FilterPrompt = "FECHA INICIO";
            repQuestFhaIni.FieldType = "FECHA";
            repQuestFhaIni.CompareOperator = ">=";
            repQuestFhaIni.Obligatorio = true;
            listRepQuest.Add(repQuestFhaIni);

            var repQuest1 = new CLS_ReportQuestionInfo();
            repQuest1.FilterName = "@FHAFIN";
            repQuest1.FilterPrompt = "FECHA FINAL";
            repQuest1.FieldType = "FECHA";
            repQuest1.CompareOperator = "<=";
            repQuest1.Obligatorio = true;
            listRepQuest.Add(repQuest1);

            var repQuest2 = new CLS_ReportQuestionInfo();
            repQuest2.FilterName = "@ORIGEN";
            repQuest2.FilterPrompt = "ORIGEN";
            repQuest2.FieldType = "CLAVE";
            repQuest2.CompareOperator = "=";
            // The help ids come from GetOrCreateHelp on the gOrigen and gTipoComprobante objects.
            // They are evaluated while the list is built, and so before the flag check.
            repQuest2.HelpId = new CLS_gOrigen().GetOrCreateHelp();
            repQuest2.Obligatorio = true;
            listRepQuest.Add(repQuest2);

            var repQuestTipo = new CLS_ReportQuestionInfo();
            repQuestTipo.FilterName = "@TIPO";
            repQuestTipo.FilterPrompt = "TIPO";
            repQuestTipo.FieldType = "CLAVE";
            repQuestTipo.CompareOperator = "=";
            repQuestTipo.HelpId = new CLS_gTipoComprobante().GetOrCreateHelp();
            repQuestTipo.Obligatorio = true;
            listRepQuest.Add(repQuestTipo);

            var repQuestRFCEmisor = new CLS_ReportQuestionInfo();
            repQuestRFCEmisor.FilterName = "@RFC_EMISOR";
            repQuestRFCEmisor.FilterPrompt = "EMISOR";
            repQuestRFCEmisor.FieldType = "CLAVE";
            repQuestRFCEmisor.CompareOperator = "=";
            // The issuer and receiver RFC filters are the only optional questions of this report.
            repQuestRFCEmisor.Obligatorio = false;
            listRepQuest.Add(repQuestRFCEmisor);
            
            var repQueRFCReceptor = new CLS_ReportQuestionInfo();
            repQueRFCReceptor.FilterName = "@RFC_RECEPTOR";
            repQueRFCReceptor.FilterPrompt = "RECEPTOR";
            repQueRFCReceptor.FieldType = "CLAVE";
            repQueRFCReceptor.CompareOperator = "=";
            repQueRFCReceptor.Obligatorio = false;
            listRepQuest.Add(repQueRFCReceptor);

            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }
            return currentReportId;
        }

        /// <summary>
        /// Crea o actualiza el reporte de analisis SAT
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateReportAnalisisDescargadoSAT()
        {
            try
            {
                // Follows the same get-modify-save recipe and also sets a StoredProcedure name.
                // The five questions are built inside the Save call, so they exist only when the
                // flag is set.
                int currentReportId = 0;
                string reportName = CLS_Reports_BAL.ReportAnalisisDescargado;
                string sqlSource = Properties.Resources.Get_Report_Analisis_Descargado; 
                CLS_ReportBAL reportBAL = new CLS_ReportBAL();

                CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                }

                reportInfo.Name = reportName;
                reportInfo.Description = "Conteo de comprobantes de la gMaestraSAT para el analisis";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
                reportInfo.SQLStatement = sqlSource;
                // StoredProcedure is the report name with the usp_RPT_ prefix, in this case
                // usp_RPT_ANALISIS_DESCARGADO_MAESTRA.
                reportInfo.StoredProcedure = "usp_RPT_"+reportName;

                if (reportInfo.ActualizarPorChk)
                {
                    // Direction, start date and end date are mandatory; RFC and licence are
                    // optional filters with empty defaults.
                    currentReportId = reportBAL.Save(reportInfo, new List<CLS_ReportQuestionInfo>() {
                    
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Direccion del CFDI: ",
                        FilterName = "@DIRECCION_CFDI",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Inicial: ",
                        FilterName = "@FHA_INICIAL",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Final: ",
                        FilterName = "@FHA_FINAL",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = false,
                        DefaultValue = "",
                        FilterPrompt = "RFC",
                        FilterName = "@RFC",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = false,
                        DefaultValue = "",
                        FilterPrompt = "Licencia",
                        FilterName = "@LICENCIA",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a"
                    }
                });
                }

                if (reportInfo.Id > 0)
                {
                    currentReportId = reportInfo.Id;
                }

                return currentReportId;
            }
            catch (Exception ex)
            {
                // The prefix is the name of the method where the exception was thrown, which can
                // be a callee of this method, followed by the original message.
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Crea o actualiza el reporte CFDI Parcialidades
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateReportDashboardCFDIParcialidades()
        {
            try
            {
                // Dashboard report for CFDI, partial payments and payment methods. Its description
                // carries the script's version tag, and its SQL has the report name substituted
                // into the script.
                int currentReportId = 0;
                string reportName = CLS_Reports_BAL.ReportDashboardCFDIParcialidades;
                string sqlSource = Properties.Resources.Get_Dashboard_AN_CFDI_Parcialidades;
                CLS_ReportBAL reportBAL = new CLS_ReportBAL();

                CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                }

                reportInfo.Name = reportName;
                // The description starts with the version read by GetQueryVersion: for example
                // (v2.1.0) when the script has a header line with !v2.1.0, or (v1.0.0) when none
                // is found.
                reportInfo.Description = $"({GetQueryVersion(sqlSource)}) Reporte para los Dashboards Ingreso / Egreso de AuditaNet sobre CFDI, Parcialidades & Metodos de Pago";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
                // Every {0} in the script becomes RPT_AN_CFDI_PARCIALIDADES. The version was read
                // from the text before this substitution.
                reportInfo.SQLStatement = sqlSource.Replace("{0}", reportName);
                reportInfo.StoredProcedure = "usp_RPT_"+reportName;

                if (reportInfo.ActualizarPorChk)
                {
                    // The questions, including the GetHelpId lookup for the origin help, are
                    // created only when the flag is set, because the list is built inside the Save
                    // call. @TIPO is mandatory, read-only and preset to Ingreso.
                    currentReportId = reportBAL.Save(reportInfo, new List<CLS_ReportQuestionInfo>() {
                    
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "Ingreso",
                        FilterPrompt = "TIPO: ",
                        FilterName = "@TIPO",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        SoloLectura = true
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "FECHA INICIAL: ",
                        FilterName = "@FHA_INIT",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "FECHA FINAL: ",
                        FilterName = "@FHA_END",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "ORIGEN: ",
                        FilterName = "@ORIGEN",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")
                    }
                });
                }

                if (reportInfo.Id > 0)
                {
                    currentReportId = reportInfo.Id;
                }

                return currentReportId;
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Crea o actualiza el reporte de Uso de CFDI Incidencias & Common
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateReportDashboardUsoCFDI()
        {
            try
            {
                // Dashboard report for general CFDI use and CFDI-use incidences, stored with the
                // usp_RPT_ prefix and the version tag of the script.
                int currentReportId = 0;
                string reportName = CLS_Reports_BAL.ReportDashboardUsoCFDI;
                string sqlSource = Properties.Resources.Get_Dashboard_AN_Uso_CFDI_Common;
                CLS_ReportBAL reportBAL = new CLS_ReportBAL();

                CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                }

                reportInfo.Name = reportName;
                reportInfo.Description = $"({GetQueryVersion(sqlSource)}) Reporte para los Dashboards de AuditaNet sobre Uso de CFDI General & Uso CFDI Incidencias";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
                reportInfo.SQLStatement = sqlSource;
                reportInfo.StoredProcedure = "usp_RPT_"+reportName;

                if (reportInfo.ActualizarPorChk)
                {
                    // ORIGEN is preset to Proveedores and uses the origin help. Among these five
                    // questions @MI_REGIMEN is the only optional one, and @MODO is numeric.
                    currentReportId = reportBAL.Save(reportInfo, new List<CLS_ReportQuestionInfo>() {
                    
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "Proveedores",
                        FilterPrompt = "ORIGEN: ",
                        FilterName = "@ORIGEN",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "FECHA INICIAL: ",
                        FilterName = "@FHA_INIT",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "FECHA FINAL: ",
                        FilterName = "@FHA_END",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = false,
                        DefaultValue = "",
                        FilterPrompt = "REGIMEN FISCAL: ",
                        FilterName = "@MI_REGIMEN",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "MODO: ",
                        FilterName = "@MODO",
                        FieldType = "NUMERO",
                        CompareOperator = "Igual a"
                    }
                });
                }

                if (reportInfo.Id > 0)
                {
                    currentReportId = reportInfo.Id;
                }

                return currentReportId;
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Crea o actualiza el reporte Dashboard por clave de producto o servicio
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateReporteDashBoardReporteClaveProductoServicio()
        {
            try
            {
                // Dashboard report of income and expenses by product or service key.
                int currentReportId = 0;
                string reportName = CLS_Reports_BAL.ReportDashboardClaveProdServ;
                string sqlSource = Properties.Resources.Get_Dashboard_AN_Clave_Producto_Servicio;
                CLS_ReportBAL reportBAL = new CLS_ReportBAL();

                CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                }

                reportInfo.Name = reportName;
                reportInfo.Description = $"({GetQueryVersion(sqlSource)}) Reporte para el dashboard de ingresos y egresos por clave producto o servicio";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
                reportInfo.SQLStatement = sqlSource;
                reportInfo.StoredProcedure = "usp_RPT_"+reportName;

                List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();
                // Unlike the two dashboard reports above, this list is built before the flag
                // check, so GetHelpId is called even when nothing is saved. The dates use >= and
                // <=.
                CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo
                {
                    FilterName = "@ORIGEN",
                    FilterPrompt = "ORIGEN",
                    FieldType = "TEXTO",
                    CompareOperator = "=",
                    HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina"),
                    Obligatorio = true
                };
                listRepQuest.Add(repQuest);

                var repQuest2 = new CLS_ReportQuestionInfo
                {
                    FilterName = "@FECHAINICIAL",
                    FilterPrompt = "FECHA INICIAL",
                    FieldType = "FECHA",
                    CompareOperator = ">=",
                    Obligatorio = true
                };
                listRepQuest.Add(repQuest2);

                var repQuest3 = new CLS_ReportQuestionInfo
                {
                    FilterName = "@FECHAFINAL",
                    FilterPrompt = "FECHA FINAL",
                    FieldType = "FECHA",
                    CompareOperator = "<=",
                    Obligatorio = true
                };
                listRepQuest.Add(repQuest3);

                if (reportInfo.ActualizarPorChk)
                {
                    currentReportId = reportBAL.Save(reportInfo, listRepQuest);
                }

                if (reportInfo.Id > 0)
                {
                    currentReportId = reportInfo.Id;
                }

                return currentReportId;
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Crea o actualiza el reporte de pagos erp VS auditanet
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateReportDashboardPagosERPvsAuditaNET()
        {
            try
            {
                // Works differently from the other report methods. A new report is explicitly
                // flagged for update. An existing report with the flag off is returned at once,
                // untouched. Otherwise the value returned by Save is itself the result.
                string reportName = CLS_Reports_BAL.ReportDashboardERPvsAuditaNET;
                // ToString on the resource string returns the same text.
                string sqlSource = Properties.Resources.RPT_PagosERPvsAuditaNET.ToString();
                CLS_ReportBAL reportBAL = new CLS_ReportBAL();

                CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                    // Setting the flag on the new object makes the first save happen regardless of
                    // the value CLS_ReportInfo has as constructed.
                    reportInfo.ActualizarPorChk = true;
                }
                else if (reportInfo.ActualizarPorChk == false)
                {
                    // Early return: the stored SQL, the questions and the help lookups below are
                    // not refreshed for a report whose flag is off.
                    return reportInfo.Id;
                }

                reportInfo.Name = reportName;
                reportInfo.Description = $"({GetQueryVersion(sqlSource)}) Reporte para comparar los Pagos ERP con AuditaNET";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
                reportInfo.SQLStatement = sqlSource;
                reportInfo.StoredProcedure = "usp_RPT_"+reportName;

                var listRepQuest = new List<CLS_ReportQuestionInfo>();

                var repQuest1 = new CLS_ReportQuestionInfo();
                repQuest1.FilterName = "@ANIO";
                repQuest1.FilterPrompt = "Año";
                repQuest1.FieldType = "NUMERO";
                repQuest1.CompareOperator = "=";
                repQuest1.Obligatorio = true;
                // The year and month questions are bound to the AYUDA-Anios and AYUDA-Meses-
                // helps; the second help code includes a trailing hyphen.
                repQuest1.HelpId = new CLS_HELP().GetHelpId("AYUDA-Anios");
                listRepQuest.Add(repQuest1);

                var repQuest2 = new CLS_ReportQuestionInfo();
                repQuest2.FilterName = "@MES";
                repQuest2.FilterPrompt = "Mes";
                repQuest2.FieldType = "NUMERO";
                repQuest2.CompareOperator = "=";
                repQuest2.Obligatorio = true;
                repQuest2.HelpId = new CLS_HELP().GetHelpId("AYUDA-Meses-");
                listRepQuest.Add(repQuest2);

                var repQuest3 = new CLS_ReportQuestionInfo();
                repQuest3.FilterName = "@ORIGEN";
                repQuest3.FilterPrompt = "Origen";
                repQuest3.FieldType = "TEXTO";
                repQuest3.CompareOperator = "=";
                repQuest3.Obligatorio = true;
                repQuest3.HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina");
                listRepQuest.Add(repQuest3);

                // The value returned by Save is returned directly, instead of preferring
                // reportInfo.Id as the other methods do.
                return reportBAL.Save(reportInfo, listRepQuest);
            }
            catch (Exception ex)
            {
                // The prefix here is a fixed method name, unlike the TargetSite-based prefix used
                // in the other catch blocks.
                throw new Exception("GetOrCreateReportDashboardPagosERPvsAuditaNET: " + ex.Message);
            }
        }

        /// <summary>
        /// Creates or updates the Dashboard sources if it needs to do it
        /// </summary>
        public void GetOrCreateGroupReportsDashboardVisorSAT()
        {
            // Forwards to CLS_ReportsBAL; nothing else runs in this class before or after the
            // call.
            this.ReportsGBAL.GetOrCreateGroupReportsDashboardVisorSAT();
        }

        /// <summary>
        /// Creates or updates the different visors cubes
        /// </summary>
        public void CreateGroupReportsDashboardVisoresSAT()
        {
            // Also a direct forward to the CLS_ReportsBAL created in the constructor.
            this.ReportsGBAL.CreateGroupReportsDashboardVisoresSAT();
        }

        public int GetOrCreateReportgMetadatosForVisorSAT()
        {
            try
            {
                // The parameters are built first, including two GetHelpId lookups, and handed
                // together with the SQL to CLS_ReportsDAL.GetOrCreateReport, which performs the
                // lookup and save. This method makes no ActualizarPorChk check of its own.
                List<CLS_ReportQuestionInfo> parameters = new List<CLS_ReportQuestionInfo>() {
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Tipo CFDI: ",
                        FilterName = "@TIPO",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-gTipoComprobanteFiltradoIE")
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Origen SAT: ",
                        FilterName = "@ORIGEN",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Inicial: ",
                        FilterName = "@FHA_INIT",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Final: ",
                        FilterName = "@FHA_END",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    }
                };

                CLS_MAESTRA bookH = new CLS_MAESTRA();
                // string.Format fills {0} with the company-info table and {1} with the SAT
                // metadata table. Any other literal brace in the resource must be written doubled,
                // or Format throws FormatException.
                var sqlSource = string.Format(Properties.Resources.Get_Visor_gMetadatos,
                    bookH.GetHeaderTableName("eFact_CompanyInfo"),
                    bookH.GetHeaderTableName("gMetadatosSAT"));

                return new CLS_ReportsDAL().GetOrCreateReport(CLS_Reports_BAL.ReportDashboardMetaSAT, sqlSource, parameters, "Genera numero de control de VIGENTES, CANCELADOS & TOTAL para cuadrar como el VisorIngresoSAT");
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Se agregan los ayudas usadas por los reportes
        /// </summary>
        public void CreateGroupHelpers()
        {
            // Forwards to CLS_ReportsBAL, which creates the helps that the GetHelpId lookups in
            // this class search for by code.
            this.ReportsGBAL.CreateGroupHelpers();
        }

        /// <summary>
        /// Crea o actualiza el reporte de ventasycompras
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateReportVentasCompras()
        {
            try
            {
                // Four mandatory questions. The last one, @USAR_DESC_SAT, takes a yes/no answer
                // through the AYUDA-SioNo help.
                List<CLS_ReportQuestionInfo> parameters = new List<CLS_ReportQuestionInfo>() {
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Origen SAT: ",
                        FilterName = "@ORIGEN",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Inicial: ",
                        FilterName = "@FECHA_INICIAL",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Final: ",
                        FilterName = "@FECHA_FINAL",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Usar Descripción SAT: ",
                        FilterName = "@USAR_DESC_SAT",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-SioNo")
                    }
                };

                CLS_MAESTRA bookH = new CLS_MAESTRA();
                // DBENC71 and DBDET71 become the SAT document header and detail tables, and
                // DBENC91 becomes the supplier table. The tokens differ in their digits or in ENC
                // versus DET, so none contains another.
                var sqlSource = Properties.Resources.Get_Report_ClaveProdServ_ComprasVentas
                    .Replace("DBENC71", bookH.GetHeaderTableName("gComprobanteSATENC"))
                    .Replace("DBDET71", bookH.GetDetailTableName("gComprobanteSATENC"))
                    .Replace("DBENC91", bookH.GetHeaderTableName("eSupplier"));

                return new CLS_ReportsDAL().GetOrCreateReport(CLS_Reports_BAL.ReportDashboardVentasCompras, sqlSource, parameters, "Reporte de compras o ventas usando claves de producto servicio");
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Crea o actualiza el reporte de ventasycompras para entidades
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateReportVentasComprasResumenEntidadesFederativas()
        {
            try
            {
                // These questions repeat those of the base ventas/compras report, so a summary can
                // be run with the same inputs as the base report.
                List<CLS_ReportQuestionInfo> parameters = new List<CLS_ReportQuestionInfo>() {
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Origen SAT: ",
                        FilterName = "@ORIGEN",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Inicial: ",
                        FilterName = "@FECHA_INICIAL",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Final: ",
                        FilterName = "@FECHA_FINAL",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Usar Descripción SAT: ",
                        FilterName = "@USAR_DESC_SAT",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-SioNo")
                    }
                };

                // The script names the base procedure
                // usp_RPT_RPT_CLAVEPRODSERV_VENTAS_COMPRAS_DEV. This call rewrites it to usp_RPT_
                // plus ReportDashboardVentasCompras, that is
                // usp_RPT_RPT_VENTAS_COMPRAS_CLAVEPRODSERV, the same prefix-plus-name pattern used
                // for StoredProcedure elsewhere in this class.
                var sqlSource = Properties.Resources.Get_Report_ClaveProdServ_ComprasVentas_EntidadesFederativas_80_20.Replace("usp_RPT_RPT_CLAVEPRODSERV_VENTAS_COMPRAS_DEV", "usp_RPT_" + CLS_Reports_BAL.ReportDashboardVentasCompras);

                // Saved as RPT_VENTAS_COMPRAS_SUMMARY_ESTADOS_80_20 through the same DAL helper as
                // the base report.
                return new CLS_ReportsDAL().GetOrCreateReport(CLS_Reports_BAL.ReportDashboardVentasComprasEdos8020, sqlSource, parameters, "Reporte de compras o ventas 80/20 de las entidades federativas");
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Crea o actualiza el reporte de RFC Razones de ventasycompras
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateReportVentasComprasResumenRFCRazones()
        {
            try
            {
                List<CLS_ReportQuestionInfo> parameters = new List<CLS_ReportQuestionInfo>() {
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Origen SAT: ",
                        FilterName = "@ORIGEN",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Inicial: ",
                        FilterName = "@FECHA_INICIAL",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Final: ",
                        FilterName = "@FECHA_FINAL",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Usar Descripción SAT: ",
                        FilterName = "@USAR_DESC_SAT",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-SioNo")
                    }
                };

                // The same rewrite of the base procedure name as in the federal-entities summary,
                // applied to the RFC 80/20 script.
                var sqlSource = Properties.Resources.Get_Report_ClaveProdServ_ComprasVentas_RFCRazones_80_20.Replace("usp_RPT_RPT_CLAVEPRODSERV_VENTAS_COMPRAS_DEV", "usp_RPT_" + CLS_Reports_BAL.ReportDashboardVentasCompras);

                // Saved as RPT_VENTAS_COMPRAS_SUMMARY_RFC_80_20.
                return new CLS_ReportsDAL().GetOrCreateReport(CLS_Reports_BAL.ReportDashboardVentasComprasRFC8020, sqlSource, parameters, "Reporte de compras o ventas 80/20 de los RFC's");
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Crea o actualiza el reporte Resumen por Descripción del ProdServ de ventasycompras
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateReportVentasComprasResumenDescripcionProdServ()
        {
            try
            {
                List<CLS_ReportQuestionInfo> parameters = new List<CLS_ReportQuestionInfo>() {
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Origen SAT: ",
                        FilterName = "@ORIGEN",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Inicial: ",
                        FilterName = "@FECHA_INICIAL",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Fecha Final: ",
                        FilterName = "@FECHA_FINAL",
                        FieldType = "FECHA",
                        CompareOperator = "Igual a"
                    },
                    new CLS_ReportQuestionInfo(){
                        Obligatorio = true,
                        DefaultValue = "",
                        FilterPrompt = "Usar Descripción SAT: ",
                        FilterName = "@USAR_DESC_SAT",
                        FieldType = "TEXTO",
                        CompareOperator = "Igual a",
                        HelpId = new CLS_HELP().GetHelpId("AYUDA-SioNo")
                    }
                };

                // The same procedure-name rewrite, applied to the product-description 80/20
                // script.
                var sqlSource = Properties.Resources.Get_Report_ClaveProdServ_ComprasVentas_DescripcionProdServ_80_20.Replace("usp_RPT_RPT_CLAVEPRODSERV_VENTAS_COMPRAS_DEV", "usp_RPT_" + CLS_Reports_BAL.ReportDashboardVentasCompras);

                // Saved as RPT_VENTAS_COMPRAS_SUMMARY_DESCRIPCION_80_20.
                return new CLS_ReportsDAL().GetOrCreateReport(CLS_Reports_BAL.ReportDashboardVentasComprasDescripcion8020, sqlSource, parameters, "Reporte de compras o ventas 80/20 de las descripciones de los productos y servicios");
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Crea procedimiento almacenado main para tipo de relacion
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateProcedureTipoRelacionMainCommon()
        {
            try
            {
                CLS_MAESTRA bookHeaders = new CLS_MAESTRA();
                int procedureId = 0;
                string procedureCode = CLS_Reports_BAL.ProcedureTipoRelCommonMain;
                // string.Format fills {0} with the gMaestraSAT DAL's BookName exactly as returned,
                // without a table lookup. {1} gets the header table resolved from the
                // gComprobanteSAT DAL's book name.
                string sqlSource = string.Format(Properties.Resources.Get_Subset_AN_Tipo_Relacion_Main,
                    new CLS_gMaestraSAT_DAL().BookName,
                    bookHeaders.GetHeaderTableName(new CLS_gComprobanteSAT_DAL().BookName.ToString()));
                CLS_ProceduresDbBAL procedureDbBAL = new CLS_ProceduresDbBAL();
                CLS_ProceduresDbInfo procedureDbInfo = procedureDbBAL.GetEntityObjectsByName(procedureCode);
                CLS_ProgramParametersBAL paramBAL = new CLS_ProgramParametersBAL();

                // A null record or a non-positive Id means the procedure is not registered yet,
                // and a blank record is filled in.
                if (procedureDbInfo == null || procedureDbInfo.Id <= 0)
                {
                    procedureDbInfo = new CLS_ProceduresDbInfo();
                }

                // Code and Name both hold the procedure code. The lookup above searches by that
                // same string, so the next call finds this record again.
                procedureDbInfo.Code = procedureCode;
                procedureDbInfo.Name = procedureCode;
                procedureDbInfo.Description = $"({GetQueryVersion(sqlSource)}) {procedureCode}";
                procedureDbInfo.StoredProcedure = sqlSource;
                // Saved without any update flag, so every call rewrites the stored body and the
                // version shown in the description.
                procedureId = procedureDbBAL.Save(procedureDbInfo);

                // Each parameter is written as an upsert: if one with the same name already exists
                // under this procedure id, its Id is reused; otherwise 0 is sent. Repeated calls
                // therefore address the existing parameter rows.
                CLS_ProgramParametersInfo parameterDbInfo = paramBAL.GetEntityObjects("@ORIGEN", procedureId);

                paramBAL.Save(new CLS_ProgramParametersInfo
                {
                    Id = parameterDbInfo != null ? parameterDbInfo.Id : 0,
                    ProcedureId = procedureId,
                    Name = "@ORIGEN",
                    Description = "Origen",
                    FieldType = "TEXTO",
                    Comparator = "=",
                    Type = "ENTRADA",
                    Mandatory = true,
                    IdHelp = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")
                });

                // The start and end dates are mandatory FECHA inputs with =, registered after
                // @ORIGEN.
                parameterDbInfo = paramBAL.GetEntityObjects("@FHA_INIT", procedureId);

                paramBAL.Save(new CLS_ProgramParametersInfo
                {
                    Id = parameterDbInfo != null ? parameterDbInfo.Id : 0,
                    ProcedureId = procedureId,
                    Name = "@FHA_INIT",
                    Description = "Fecha Inicial",
                    FieldType = "FECHA",
                    Comparator = "=",
                    Type = "ENTRADA",
                    Mandatory = true
                });

                parameterDbInfo = paramBAL.GetEntityObjects("@FHA_END", procedureId);

                paramBAL.Save(new CLS_ProgramParametersInfo
                {
                    Id = parameterDbInfo != null ? parameterDbInfo.Id : 0,
                    ProcedureId = procedureId,
                    Name = "@FHA_END",
                    Description = "Fecha Final",
                    FieldType = "FECHA",
                    Comparator = "=",
                    Type = "ENTRADA",
                    Mandatory = true
                });

                return procedureId;
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Crea procedimiento almacenado detail para tipo de relacion
        /// </summary>
        /// <returns></returns>
        public int GetOrCreateProcedureTipoRelacionDetCommon()
        {
            try
            {
                CLS_MAESTRA bookHeaders = new CLS_MAESTRA();
                int procedureId = 0;
                string procedureCode = CLS_Reports_BAL.ProcedureTipoRelCommonDet;
                // The format arguments are in the opposite order from the main procedure: here {0}
                // is the SAT document-header table and {1} is the gMaestraSAT book name.
                string sqlSource = string.Format(Properties.Resources.Get_Subset_AN_Tipo_Relacion_Detail,
                    bookHeaders.GetHeaderTableName(new CLS_gComprobanteSAT_DAL().BookName.ToString()),
                    new CLS_gMaestraSAT_DAL().BookName);
                CLS_ProceduresDbBAL procedureDbBAL = new CLS_ProceduresDbBAL();
                CLS_ProceduresDbInfo procedureDbInfo = procedureDbBAL.GetEntityObjectsByName(procedureCode);
                CLS_ProgramParametersBAL paramBAL = new CLS_ProgramParametersBAL();

                if (procedureDbInfo == null || procedureDbInfo.Id <= 0)
                {
                    procedureDbInfo = new CLS_ProceduresDbInfo();
                }

                procedureDbInfo.Code = procedureCode;
                procedureDbInfo.Name = procedureCode;
                procedureDbInfo.Description = $"({GetQueryVersion(sqlSource)}) {procedureCode}";
                procedureDbInfo.StoredProcedure = sqlSource;
                procedureId = procedureDbBAL.Save(procedureDbInfo);

                CLS_ProgramParametersInfo parameterDbInfo = paramBAL.GetEntityObjects("@ORIGEN", procedureId);

                // Only @ORIGEN is registered for the detail procedure. It is mandatory and uses
                // the origin help without payroll.
                paramBAL.Save(new CLS_ProgramParametersInfo
                {
                    Id = parameterDbInfo != null ? parameterDbInfo.Id : 0,
                    ProcedureId = procedureId,
                    Name = "@ORIGEN",
                    Description = "Origen",
                    FieldType = "TEXTO",
                    Comparator = "=",
                    Type = "ENTRADA",
                    Mandatory = true,
                    IdHelp = new CLS_HELP().GetHelpId("AYUDA-gOrigenFiltradoSinNomina")
                });

                return procedureId;
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Actualiza todos los reportes basados en el tipo de relación sat
        /// </summary>
        public void ExecuteProceduresTipoRelacion()
        {
            try
            {
                //Procedimiento almacenado principal
                new CLS_ProceduresDbBAL().UpdateBaseStoredProcedure(new CLS_ProceduresDbBAL().GetEntityObjects(CLS_Reports_BAL.ProcedureTipoRelCommonMain));
                new CLS_ProceduresDbBAL().UpdateBaseStoredProcedure(new CLS_ProceduresDbBAL().GetEntityObjects(CLS_Reports_BAL.ProcedureTipoRelCommonDet));
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Crea o actualiza el subconjunto de tipo de relacion basado en origen 
        /// </summary>
        /// <param name="typeReport">'main' | 'detail'</param>
        /// <param name="origin">'clientes' | 'proveedores'</param>
        /// <returns></returns>
        public int GetOrCreateReportTipoRelacionSAT(string typeReport, string origin)
        {
            try
            {
                // Derives three values from the arguments: the report name, the procedure to call
                // and its argument list. Example: ("main", "clientes") gives
                // RPT_AN_TIPO_RELA_MAIN_CLIENTE running EXECUTE usp_PROC_AN_TIPO_RELA_MAIN_COMMON
                // 'clientes', @FHA_INIT, @FHA_END. ("detail", "proveedores") gives
                // RPT_AN_TIPO_RELA_DETAIL_PROVEEDOR running EXECUTE
                // usp_PROC_AN_TIPO_RELA_DET_COMMON 'proveedores'.
                int currentReportId = 0;
                string reportName = null;
                string procedureCode = "usp_";
                string proceduteParams = null;

                if (typeReport == "main")
                {
                    procedureCode += CLS_Reports_BAL.ProcedureTipoRelCommonMain;
                    // The origin is embedded as a SQL string literal with single quotes doubled,
                    // so ab'c becomes 'ab''c'. The dates stay as report parameters.
                    proceduteParams = $"'{origin?.Replace("'", "''")}', @FHA_INIT, @FHA_END";

                    // The comparisons are exact and case-sensitive. Any origin other than clientes
                    // or proveedores leaves reportName null.
                    if (origin == "clientes")
                    {
                        reportName = CLS_Reports_BAL.ReportSubsetTipoRelClienteMain;
                    }

                    if (origin == "proveedores")
                    {
                        reportName = CLS_Reports_BAL.ReportSubsetTipoRelProveedorMain;
                    }
                }

                // Any typeReport other than main or detail leaves procedureCode as just usp_ and
                // the argument list null.
                if (typeReport == "detail")
                {
                    procedureCode += CLS_Reports_BAL.ProcedureTipoRelCommonDet;
                    proceduteParams = $"'{origin?.Replace("'", "''")}'";

                    if (origin == "clientes")
                    {
                        reportName = CLS_Reports_BAL.ReportSubsetTipoRelClienteDet;
                    }

                    if (origin == "proveedores")
                    {
                        reportName = CLS_Reports_BAL.ReportSubsetTipoRelProveedorDet;
                    }
                }

                

                //Reporte
                CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                }

                reportInfo.Name = reportName;
                // The description uses the fixed tag v1.0.0 instead of a script version and
                // upper-cases both arguments, for example MAIN | CLIENTES |
                // usp_PROC_AN_TIPO_RELA_MAIN_COMMON.
                reportInfo.Description = $"(v1.0.0) Reporte para el subconjunto de tipo relacion SAT: {typeReport.ToUpper()} | {origin.ToUpper()} | {procedureCode}";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
                reportInfo.SQLStatement = $@"EXECUTE {procedureCode} {proceduteParams}";
                reportInfo.StoredProcedure = "usp_RPT_" + reportName;

                if (reportInfo.ActualizarPorChk)
                {
                    // Only the main report prompts for the two dates. The detail report is saved
                    // with an empty question list, because its only argument is the origin already
                    // written into the SQL.
                    var listRepQuest = new List<CLS_ReportQuestionInfo>();

                    if (typeReport == "main")
                    {
                        listRepQuest.Add(new CLS_ReportQuestionInfo()
                        {
                            Obligatorio = true,
                            DefaultValue = "",
                            FilterPrompt = "FECHA INICIAL: ",
                            FilterName = "@FHA_INIT",
                            FieldType = "FECHA",
                            CompareOperator = "Igual a"
                        });

                        listRepQuest.Add(new CLS_ReportQuestionInfo()
                        {
                            Obligatorio = true,
                            DefaultValue = "",
                            FilterPrompt = "FECHA FINAL: ",
                            FilterName = "@FHA_END",
                            FieldType = "FECHA",
                            CompareOperator = "Igual a"
                        });
                    }

                    currentReportId = reportBAL.Save(reportInfo, listRepQuest);
                }

                if (reportInfo.Id > 0)
                {
                    currentReportId = reportInfo.Id;
                }
                return currentReportId;
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        public string GetQueryVersion(string Resource)
        {
            // Finds the first line that starts with --, optional word characters and colons,
            // optional spaces, then !v or !V and three numbers with one character between each. It
            // returns the text after the last !. Example: a line --Version: !v2.3.1 yields v2.3.1.
            // With no such line, Match.Value is empty, Split gives a single empty element, and the
            // method falls back to v1.0.0.
            string version = Regex.Match(Resource, @"^--\w*:*\s{0,}![vV]\d{1,}.\d{1,}.\d{1,}\b", RegexOptions.Multiline).Value.Split('!').Last();
            return !string.IsNullOrEmpty(version) ? version : "v1.0.0";
        }

        /// <summary>
        /// Fills the scr_Create_NonClustered_Indexes template: {0} is the book name, {1} the
        /// suffix, {2} the bracketed key columns with their sort order, and {3} the bracketed
        /// included columns. Example: keys A→ASC and B→DESC with include X give [A] ASC, [B] DESC
        /// for {2} and [X] for {3}. A null or empty include list puts nothing in {3}. The method
        /// returns the text only and executes nothing.
        /// </summary>
        public string GenerateSQLNonClusteredIndex(string BookName, string Sufix, Dictionary<string, string> FieldsList, List<string> IncludesList = null)
        {
            string _FieldsList = "";
            string _IncludesList = "";

            foreach (var field in FieldsList)
            {
                // The comma is left off for the pair whose key equals FieldsList.Keys.Last(), the
                // last key in the dictionary's enumeration. Because dictionary keys are unique,
                // exactly one column ends without a separator.
                _FieldsList += $"[{field.Key}] {field.Value}" + ((field.Key.Equals(FieldsList.Keys.Last())) ? "" : ", ");
            }

            if (IncludesList != null)
            {
                foreach (var field in IncludesList)
                {
                    // Included columns follow the same rule, comparing each value with the list's
                    // last element.
                    _IncludesList += $"[{field}]" + ((field.Equals(IncludesList.Last())) ? "" : ", ");
                }
            }

            // The placeholders are replaced as text first. The result then goes through
            // string.Format with no arguments, which turns {{ and }} into single braces and throws
            // FormatException on any other brace left in the text.
            return string.Format(Properties.Resources.scr_Create_NonClustered_Indexes
                .Replace("{0}", BookName)
                .Replace("{1}", Sufix)
                .Replace("{2}", _FieldsList)
                .Replace("{3}", _IncludesList));
        }

        /// <summary>
        /// Index script for the SAT document book, named with the Uso CFDI suffix. It is keyed on
        /// the master id, CVE_ENC, the receiver's CFDI use and Num_Doc, all ascending, and includes
        /// the receiver tax regime.
        /// </summary>
        public string BuildIndexgComprobante()
        {
            string BookName = new CLS_gComprobanteSAT_DAL().BookName.ToString();
            string Sufix = CLS_Reports_BAL.ReportDashboardUsoCFDI;
            Dictionary<string, string> FieldsList = new Dictionary<string, string>() {
                {"IdgMaestraSAT", "ASC" },
                {"CVE_ENC", "ASC" },
                {"ReceptorUsoCFDISAT", "ASC" },
                {"Num_Doc", "ASC" }
            };
            List<string> IncludesList = new List<string>() {
                "RegimenFiscalReceptor"
            };

            return this.GenerateSQLNonClusteredIndex(BookName, Sufix, FieldsList, IncludesList);
        }

        /// <summary>
        /// Index script for the SAT master book, also with the Uso CFDI suffix. It has five
        /// ascending key columns (type, origin, billing date, cancellation, Num_doc) and twelve
        /// included columns.
        /// </summary>
        public string BuildIndexgMaestra()
        {
            string BookName = new CLS_gMaestraSAT_DAL().BookName;
            string Sufix = CLS_Reports_BAL.ReportDashboardUsoCFDI;
            Dictionary<string, string> FieldsList = new Dictionary<string, string>() {
                {"TipoComprobanteSAT", "ASC" },
                {"OrigenSAT", "ASC" },
                {"FechaFacturacionSAT", "ASC" },
                {"CanceladoSAT", "ASC" },
                {"Num_doc", "ASC" }
            };
            List<string> IncludesList = new List<string>() {
                "RazonSocialReceptorSAT",
                "RFCReceptorSAT",
                "CVE_ENC",
                "UUIDSAT",
                "MesSAT",
                "MetodoDePagoSAT",
                "VersionSAT",
                "IvaSAT",
                "SubtotalSAT",
                "TotalSAT",
                "AnioSAT",
                "DescuentoSAT"
            };

            return this.GenerateSQLNonClusteredIndex(BookName, Sufix, FieldsList, IncludesList);
        }

        public string BuildIndexComplementoPago()
        {
            // Index script for the payment complement book, the DAL's BookName2. It is keyed on
            // Num_Doc and OperacionIdSAT, includes FHA_ALTA, and uses the CFDI parcialidades
            // suffix.
            string BookName = new CLS_ComplementosPagosSATDAL().BookName2;
            string Sufix = CLS_Reports_BAL.ReportDashboardCFDIParcialidades;
            Dictionary<string, string> FieldsList = new Dictionary<string, string>() {
                {"Num_Doc", "ASC" },
                {"OperacionIdSAT", "ASC" }
            };
            List<string> IncludesList = new List<string>() {
                "FHA_ALTA"
            };

            return this.GenerateSQLNonClusteredIndex(BookName, Sufix, FieldsList, IncludesList);
        }

        public string BuildIndexComplementoPagoDoctoRel()
        {
            // Related-document index for BookName3. No include list is passed, so {3} of the
            // template is filled with an empty string.
            string BookName = new CLS_ComplementosPagosSATDAL().BookName3;
            string Sufix = CLS_Reports_BAL.ReportDashboardCFDIParcialidades;
            Dictionary<string, string> FieldsList = new Dictionary<string, string>() {
                {"IdDocumentoSAT", "ASC" },
                {"OperacionIdSAT", "ASC" }
            };

            return this.GenerateSQLNonClusteredIndex(BookName, Sufix, FieldsList);
        }

        public int GetOrCreateBusquedaAvanzada()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            string sqlSource = Properties.Resources.scr_AuditaNET_BusquedaAvanzada;

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            string reportName = BusquedaAvanzadaComprobantesImportadosSAT;

            // Looked up under BusquedaAvanzadaComprobantesImportadosSAT, so this report and the
            // Guardata one stay separate records.
            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Busqueda Avanzada de Comprobantes Importados SAT.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@FINI";
            repQuest.FilterPrompt = "Fecha Inicial";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuestSAID = new CLS_ReportQuestionInfo();

            repQuestSAID.FilterName = "@FFINAL";
            repQuestSAID.FilterPrompt = "Fecha Final";
            repQuestSAID.FieldType = "TEXTO";
            repQuestSAID.CompareOperator = "=";
            repQuestSAID.Obligatorio = true;
            listRepQuest.Add(repQuestSAID);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            repQuest3.FilterName = "@Valores";
            repQuest3.FilterPrompt = "Valores";
            repQuest3.FieldType = "TEXTO";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            repQuest4.FilterName = "@Origen";
            repQuest4.FilterPrompt = "Origen";
            repQuest4.FieldType = "TEXTO";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);

            CLS_ReportQuestionInfo repQuest5 = new CLS_ReportQuestionInfo();

            repQuest5.FilterName = "@ChkRangoFecha";
            repQuest5.FilterPrompt = "Rango de Fecha RFC";
            repQuest5.FieldType = "NUMERO";
            repQuest5.CompareOperator = "=";
            repQuest5.Obligatorio = true;
            listRepQuest.Add(repQuest5);

            CLS_ReportQuestionInfo repQuest6 = new CLS_ReportQuestionInfo();

            repQuest6.FilterName = "@BusquedaPor";
            repQuest6.FilterPrompt = "Buscar por";
            repQuest6.FieldType = "TEXTO";
            repQuest6.CompareOperator = "=";
            repQuest6.Obligatorio = true;
            listRepQuest.Add(repQuest6);

            CLS_ReportQuestionInfo repQuest7 = new CLS_ReportQuestionInfo();

            // @USR and @CampoFecha are mandatory text inputs, passed to the script like the other
            // questions.
            repQuest7.FilterName = "@USR";
            repQuest7.FilterPrompt = "USR";
            repQuest7.FieldType = "TEXTO";
            repQuest7.CompareOperator = "=";
            repQuest7.Obligatorio = true;
            listRepQuest.Add(repQuest7);

            CLS_ReportQuestionInfo repQuest8 = new CLS_ReportQuestionInfo();

            repQuest8.FilterName = "@CampoFecha";
            repQuest8.FilterPrompt = "CampoFecha";
            repQuest8.FieldType = "TEXTO";
            repQuest8.CompareOperator = "=";
            repQuest8.Obligatorio = true;
            listRepQuest.Add(repQuest8);


            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }

        /// <summary>
        /// Same eight questions as GetOrCreateBusquedaAvanzada. Only the script
        /// (scr_Guardata_BusquedaAvanzada), the name and the description differ.
        /// </summary>
        public int GetOrCreateBusquedaAvanzadaGuardata()
        {
            int currentReportId = 0;

            var bookH = new CLS_MAESTRA();

            string sqlSource = Properties.Resources.scr_Guardata_BusquedaAvanzada;

            CLS_ReportBAL reportBAL = new CLS_ReportBAL();

            // This constant holds the value ending in SATGuardata.
            string reportName = BusquedaAvanzadaComprobantesImportados;

            CLS_ReportInfo reportInfo = reportBAL.GetReport(reportName);

            if (reportInfo == null || reportInfo.Id <= 0)
            {
                reportInfo = new CLS_ReportInfo();
            }

            reportInfo.Name = reportName;
            reportInfo.Description = "Busqueda Avanzada de Comprobantes Importados.";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = sqlSource;

            List<CLS_ReportQuestionInfo> listRepQuest = new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo repQuest = new CLS_ReportQuestionInfo();

            repQuest.FilterName = "@FINI";
            repQuest.FilterPrompt = "Fecha Inicial";
            repQuest.FieldType = "TEXTO";
            repQuest.CompareOperator = "=";
            repQuest.Obligatorio = true;
            listRepQuest.Add(repQuest);

            CLS_ReportQuestionInfo repQuestSAID = new CLS_ReportQuestionInfo();

            repQuestSAID.FilterName = "@FFINAL";
            repQuestSAID.FilterPrompt = "Fecha Final";
            repQuestSAID.FieldType = "TEXTO";
            repQuestSAID.CompareOperator = "=";
            repQuestSAID.Obligatorio = true;
            listRepQuest.Add(repQuestSAID);

            CLS_ReportQuestionInfo repQuest3 = new CLS_ReportQuestionInfo();

            repQuest3.FilterName = "@Valores";
            repQuest3.FilterPrompt = "Valores";
            repQuest3.FieldType = "TEXTO";
            repQuest3.CompareOperator = "=";
            repQuest3.Obligatorio = true;
            listRepQuest.Add(repQuest3);

            CLS_ReportQuestionInfo repQuest4 = new CLS_ReportQuestionInfo();

            repQuest4.FilterName = "@Origen";
            repQuest4.FilterPrompt = "Origen";
            repQuest4.FieldType = "TEXTO";
            repQuest4.CompareOperator = "=";
            repQuest4.Obligatorio = true;
            listRepQuest.Add(repQuest4);

            CLS_ReportQuestionInfo repQuest5 = new CLS_ReportQuestionInfo();

            repQuest5.FilterName = "@ChkRangoFecha";
            repQuest5.FilterPrompt = "Rango de Fecha RFC";
            repQuest5.FieldType = "NUMERO";
            repQuest5.CompareOperator = "=";
            repQuest5.Obligatorio = true;
            listRepQuest.Add(repQuest5);

            CLS_ReportQuestionInfo repQuest6 = new CLS_ReportQuestionInfo();

            repQuest6.FilterName = "@BusquedaPor";
            repQuest6.FilterPrompt = "Buscar por";
            repQuest6.FieldType = "TEXTO";
            repQuest6.CompareOperator = "=";
            repQuest6.Obligatorio = true;
            listRepQuest.Add(repQuest6);

            CLS_ReportQuestionInfo repQuest7 = new CLS_ReportQuestionInfo();

            repQuest7.FilterName = "@USR";
            repQuest7.FilterPrompt = "USR";
            repQuest7.FieldType = "TEXTO";
            repQuest7.CompareOperator = "=";
            repQuest7.Obligatorio = true;
            listRepQuest.Add(repQuest7);

            CLS_ReportQuestionInfo repQuest8 = new CLS_ReportQuestionInfo();

            repQuest8.FilterName = "@CampoFecha";
            repQuest8.FilterPrompt = "CampoFecha";
            repQuest8.FieldType = "TEXTO";
            repQuest8.CompareOperator = "=";
            repQuest8.Obligatorio = true;
            listRepQuest.Add(repQuest8);


            // As in the other methods, an existing report with the flag off keeps its stored
            // search script and question list, and its stored id is returned.
            if (reportInfo.ActualizarPorChk)
            {
                currentReportId = reportBAL.Save(reportInfo, listRepQuest);
            }

            if (reportInfo.Id > 0)
            {
                currentReportId = reportInfo.Id;
            }

            return currentReportId;
        }
        #endregion
    }
}
