/*
 * Stores payment reconciliation results in a header/detail book, with one header per payment and
 * one detail row per invoice, and runs the reconciliation procedure whose rows are then compared
 * ERP side against SAT side. A run builds the procedure parameters, either per month or for one
 * range, and rejects results that carry an ERRORMESSAGE column. It then annotates each returned
 * row with messages, errors and templates, splits the rows into grouped headers and invoice
 * details, and bulk copies both in folio-numbered batches. Table names are resolved once in the
 * constructor, and CallBack must be set before any run. Other methods delete, query and update
 * records, and install procedure scripts.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using System;
using System.Data;
using LORVAVEX.EVRERA.DataAccess;
using System.Text;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Collections;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using System.Threading;
using System.Data.SqlClient;
using LORVAVEX.EVRERA.BusinessLayer;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.EVRERA.BackgroundTask;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
    // the payment entity's column names (its Field enumeration) under the name the filters use
    using PagoConciliadoInfo = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP.CLS_PagoConciliado_Info;

    /// <summary>
    /// Instances carry connection-bound state: the table names and MaestraDAL set by the
    /// constructor, a Config that each validation reloads, and the CallBack used for progress, so
    /// an instance stays tied to the connection it was built with.
    /// </summary>
    public class CLS_PagoConciliado_DAL
    {
        /// <summary>
        /// Book key handed to MaestraDAL for the table names, to Functions.InsertinBook and
        /// UpdateinBook, and to the folio and schema lookups in SaveResults. InsertBulk has a
        /// parameter with the same name that hides this constant and carries a table name instead.
        /// </summary>
        public const string BookName = "PagosConciliados";

        /// <summary>
        /// Created only when the constructor finds a connection string. DeleteNoDocumentoPago,
        /// VerificarPagosNoConciliados and GetAllMonthsPagosERP call it to find the PagosERP header
        /// table, so those methods fail when it is null.
        /// </summary>
        public LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Header and detail table names are spliced directly into the SQL text of every query
        /// here. They stay null when no connection string was available, and the delete and status
        /// methods check them before building SQL.
        /// </summary>
        private string HeaderTableName;
        private string DetailTableName;
        /// <summary>
        /// Receives progress events keyed by StepCustom (BEGIN, SHOWSPLASH, PROGRAMMESSAGE,
        /// FINISHED). It is used without a null check, so every reconciliation path and SaveResults
        /// need it assigned first.
        /// </summary>
        public LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack { get; set; }
        /// <summary>
        /// Used for book reads and writes, bulk copies and the procedure installers. Conciliar,
        /// ConciliarPagos and ConciliarParcialidades run their procedures on
        /// CONFIG.SystemConnectionString instead, so changing this property does not redirect them.
        /// </summary>
        public string ConnectionString { get; set; }
        private System.Data.DataTable dtPagosERP = new System.Data.DataTable();
        private string errorpago = string.Empty;
        private string errorfactura = string.Empty;
        /// <summary>
        /// Starts as an empty CLS_ConfigERPInfo and is replaced by CargarRangos. Both validation
        /// methods call CargarRangos before reading DiferenciaCantidades and FechaEntradaVigor, so
        /// they use freshly loaded values.
        /// </summary>
        private CLS_ConfigERPInfo Config;

        //usp_PAGOSERP_CONCILIAR
        private const string ProcedimientoConciliacion = "usp_PAGOSERP_CONCILIAR";
        /// <summary>
        /// The three manual-reconciliation procedures are installed together by
        /// VerifyStoredProcedureConciliacionManual from resources of the same names.
        /// </summary>
        private const string ProcedimientoConciliacionManualPagosPendientes = "usp_CONCILIACIONMANUAL_GETPENDIENTES";
        private const string ProcedimientoConciliacionManualObtenerSugerenciasSAT = "usp_CONCILIACIONMANUAL_GETSUGERENCIAS";
        private const string ProcedimientoConciliacionManualGuardar = "usp_CONCILIACIONMANUAL_MAKECONCILIACION";
        /// <summary>
        /// Installed by VerifyStoredProcedureConciliacionPagosParcialidadSAT and run without
        /// parameters by ConciliarParcialidades.
        /// </summary>
        private const string ProcedimientoConciliacionParcialidades = "usp_REPORTEPARCIALIDADESPAGOS";

        /// <summary>
        /// Resolves everything the queries need at creation time: the connection, the book table
        /// names and a placeholder Config. With no connection string available the object is still
        /// created, but MaestraDAL, the table names and Config all stay null.
        /// </summary>
        public CLS_PagoConciliado_DAL()
        {
            // The auto-property has no initializer, so this test always passes inside the
            // constructor and the CONFIG value wins whenever it is non-empty. Assigning
            // ConnectionString after construction redirects queries but does not resolve the table
            // names.
            if (string.IsNullOrEmpty(this.ConnectionString) && !string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }

            if (!string.IsNullOrEmpty(this.ConnectionString))
            {
                this.MaestraDAL = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                // Both names are looked up once for BookName, and later queries never refresh
                // them.
                this.HeaderTableName = this.MaestraDAL.GetHeaderTableName(BookName);
                this.DetailTableName = this.MaestraDAL.GetDetailTableName(BookName);
                // A blank config keeps Config non-null until CargarRangos loads the stored one.
                this.Config = new CLS_ConfigERPInfo();
            }
        }

        /// <summary>
        /// Duplica las comillas simples de un valor para incluirlo en una cadena SQL.
        /// </summary>
        /// <param name="value">Valor a escapar</param>
        /// <returns>Valor escapado</returns>
        private static string EscapeSqlValue(string value)
        {
            // Doubling each quote keeps the value inside its SQL string literal, for example A'B
            // becomes A''B. Null comes back as null, and string.Format renders it as nothing, so a
            // null argument ends up as '' in the query text.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Lista de literales SQL (cadenas entre comillas o números) separados por comas.
        /// </summary>
        private static readonly Regex SqlLiteralListPattern = new Regex(
            @"^\s*(?:N?'(?:[^']|'')*'|-?\d+(?:\.\d+)?)(?:\s*,\s*(?:N?'(?:[^']|'')*'|-?\d+(?:\.\d+)?))*\s*$",
            RegexOptions.Compiled);

        /// <summary>
        /// Determina si el valor es una lista de literales SQL separados por comas.
        /// </summary>
        /// <param name="value">Lista a revisar</param>
        /// <returns>Verdadero si la lista solo contiene literales</returns>
        private static bool IsSqlLiteralList(string value)
        {
            // Accepts only a whole string of comma-separated literals. Each literal is either a
            // single-quoted text, optionally prefixed with N and with inner quotes doubled, or an
            // optionally negative integer or decimal. Spaces are allowed around the commas. For
            // example 'P1', N'P''2', 15 matches, while 'P1', P2 does not because P2 is unquoted.
            // Null and empty strings are rejected because the pattern needs at least one literal.
            return value != null && SqlLiteralListPattern.IsMatch(value);
        }

        /// <summary>
        /// Inserta un nuevo Registro de Pago Conciliado
        /// </summary>
        /// <param name="PagoConciliadoInfo">Objeto de tipo CLS_PagoConciliado_Info</param>
        /// <returns>Id del registro</returns>
        public int Insert(CLS_PagoConciliado_Info PagoConciliadoInfo)
        {
            // Maps the entity onto the book's header columns plus one column list per invoice,
            // then hands both to Functions.InsertinBook, whose result is returned. The name and
            // FieldType of each entry must match the book definition. Update builds the same
            // lists, and the two must be kept in step.
            try
            {
                if (PagoConciliadoInfo != null)
                {
                    List<List<CLS_FieldValues>> details = null;
                    // Numbers, booleans and dates are passed as ToString() text, so their format
                    // follows the current culture. FechaPago goes as Date, while the SAT dates and
                    // MonedaSAT go as varchar and the amounts such as TipoCambio and MontoPago go
                    // as nvarchar.
                    List<CLS_FieldValues> headers = new List<CLS_FieldValues>()
                    {
                          new CLS_FieldValues("NoDocumentoPago",PagoConciliadoInfo.NoDocumentopago,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("RFCEmpresa",PagoConciliadoInfo.RFCEmpresa,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("Clave",PagoConciliadoInfo.Clave,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("RFC",PagoConciliadoInfo.RFC,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("RazonSocial",PagoConciliadoInfo.RazonSocial,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("FechaPago",PagoConciliadoInfo.FechaPago.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date)
                          ,new CLS_FieldValues("FormaPago",PagoConciliadoInfo.FormaPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("Moneda",PagoConciliadoInfo.Moneda,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("TipoComprobante",PagoConciliadoInfo.TipoComprobante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("TipoCambio",PagoConciliadoInfo.TipoCambio.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                          ,new CLS_FieldValues("MontoPago",PagoConciliadoInfo.MontoPago.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                          ,new CLS_FieldValues("SeriePago",PagoConciliadoInfo.SeriePago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("FolioPago",PagoConciliadoInfo.FolioPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("UUIDPago",PagoConciliadoInfo.UUIDPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("RFCReceptorSAT",PagoConciliadoInfo.RFCReceptorSAT,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("RFCEmisorSAT",PagoConciliadoInfo.RFCEmisorSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("NombreEmisorSAT",PagoConciliadoInfo.NombreEmisorSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("UUIDPagoSAT",PagoConciliadoInfo.UUIDPagoSAT,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("FechaPagoSAT",PagoConciliadoInfo.FechaPagoSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("FechaFacturacionSAT",PagoConciliadoInfo.FechaFacturacionSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("FechaTimbradoSAT",PagoConciliadoInfo.FechaTimbradoSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("MonedaSAT",PagoConciliadoInfo.MonedaSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("MontoPagoSAT",PagoConciliadoInfo.MontoPagoSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                          ,new CLS_FieldValues("ExisteSAT",PagoConciliadoInfo.ExisteSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                          ,new CLS_FieldValues("DatosCorrectos",PagoConciliadoInfo.DatosCorrectos.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                          ,new CLS_FieldValues("ExisteEmpresa",PagoConciliadoInfo.ExisteEmpresa.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                          ,new CLS_FieldValues("Notificar",PagoConciliadoInfo.Notificar.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                          ,new CLS_FieldValues("CorreoProveedor",PagoConciliadoInfo.CorreoProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("Plantillas",PagoConciliadoInfo.Plantillas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("Mensajes", PagoConciliadoInfo.Mensajes, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                    };

                    // Without invoices, details is passed as null, so only header values are
                    // supplied.
                    if (PagoConciliadoInfo.Facturas != null && PagoConciliadoInfo.Facturas.Count > 0)
                    {
                        details = new List<List<CLS_FieldValues>>();
                        foreach (CLS_PagoConciliado_Info.CLS_FacturaConcliada_Info factura in PagoConciliadoInfo.Facturas)
                        {
                            List<CLS_FieldValues> det = new List<CLS_FieldValues>()
                            {
                                  new CLS_FieldValues("IdPagoERP",factura.IdPagoERP.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number)
                                  ,new CLS_FieldValues("SerieFactura",factura.SerieFactura, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("FolioFactura",factura.FolioFactura, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("UUIDFactura",factura.UUIDFactura, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("MonedaDR",factura.MonedaDR,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("TipoCambioDR",factura.TipoCambioDR.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("MetodoPago",factura.MetodoPago,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("Parcialidad",factura.Parcialidad,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("Departamento",factura.Departamento,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("ReferenciaERP",factura.ReferenciaERP,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("FechaRegistro",factura.FechaRegistro.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date)
                                  ,new CLS_FieldValues("FechaFacturacion",factura.FechaFacturacion.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date)
                                  ,new CLS_FieldValues("ImporteFactura",factura.ImporteFactura.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("ImportePagado",factura.ImportePagado.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("SaldoFactura",factura.SaldoFactura.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("Comentarios",factura.Comentarios,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("UUIDFacturaSAT",factura.UUIDFacturaSAT,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("MetodoPagoSAT",factura.MetodoPagoSAT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("MonedaDRSAT",factura.MonedaDRSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("ImportePagadoSAT",factura.ImportePagadoSAT.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("ImporteFacturaSAT",factura.ImporteFacturaSAT.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("DiferenciaFactura",factura.DiferenciaFactura.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("DiferenciaPago",factura.DiferenciaPago.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("ExisteSAT",factura.ExisteSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                                  ,new CLS_FieldValues("DatosCorrectos",factura.DatosCorrectos.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                                  ,new CLS_FieldValues("ExisteEmpresa",factura.ExisteEmpresa.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                                  ,new CLS_FieldValues("Mensajes",factura.Mensajes, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("Errores",factura.Errores, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                            };

                            details.Add(det);
                        }
                    }

                    // Returns whatever InsertinBook reports, which the summary describes as the
                    // new record Id.
                    return Functions.InsertinBook(BookName, headers, details, this.ConnectionString);
                }

                // Null input writes nothing and returns 0.
                return 0;
            }
            catch (Exception ex)
            {
                // Only the message survives, prefixed with a method name. The caught exception and
                // its stack trace are not attached.
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
        }        

        /// <summary>
        /// Actualiza el registro de Pago Conciliado
        /// </summary>
        /// <param name="PagoConciliadoInfo">Objeto de tipo CLS_PagoConciliado_Info</param>
        /// <returns>Encabezado actualizado</returns>
        public int Update(CLS_PagoConciliado_Info PagoConciliadoInfo)
        {
            // Uses the same column mapping as Insert and sends it to Functions.UpdateinBook with
            // PagoConciliadoInfo.Id to pick the stored record. It returns UpdateinBook's result,
            // or 0 for null input.
            try
            {
                if (PagoConciliadoInfo != null)
                {

                    List<List<CLS_FieldValues>> details = null;
                    // This list must mirror the one in Insert entry for entry, so a column added
                    // to one belongs in the other.
                    List<CLS_FieldValues> headers = new List<CLS_FieldValues>()
                    {
                          new CLS_FieldValues("NoDocumentoPago",PagoConciliadoInfo.NoDocumentopago,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("RFCEmpresa",PagoConciliadoInfo.RFCEmpresa,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("Clave",PagoConciliadoInfo.Clave,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("RFC",PagoConciliadoInfo.RFC,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("RazonSocial",PagoConciliadoInfo.RazonSocial,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("FechaPago",PagoConciliadoInfo.FechaPago.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date)
                          ,new CLS_FieldValues("FormaPago",PagoConciliadoInfo.FormaPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("Moneda",PagoConciliadoInfo.Moneda,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("TipoComprobante",PagoConciliadoInfo.TipoComprobante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("TipoCambio",PagoConciliadoInfo.TipoCambio.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                          ,new CLS_FieldValues("MontoPago",PagoConciliadoInfo.MontoPago.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                          ,new CLS_FieldValues("SeriePago",PagoConciliadoInfo.SeriePago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("FolioPago",PagoConciliadoInfo.FolioPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("UUIDPago",PagoConciliadoInfo.UUIDPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("RFCReceptorSAT",PagoConciliadoInfo.RFCReceptorSAT,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("RFCEmisorSAT",PagoConciliadoInfo.RFCEmisorSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("NombreEmisorSAT",PagoConciliadoInfo.NombreEmisorSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("UUIDPagoSAT",PagoConciliadoInfo.UUIDPagoSAT,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("FechaPagoSAT",PagoConciliadoInfo.FechaPagoSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("FechaFacturacionSAT",PagoConciliadoInfo.FechaFacturacionSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("FechaTimbradoSAT",PagoConciliadoInfo.FechaTimbradoSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("MonedaSAT",PagoConciliadoInfo.MonedaSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("MontoPagoSAT",PagoConciliadoInfo.MontoPagoSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                          ,new CLS_FieldValues("ExisteSAT",PagoConciliadoInfo.ExisteSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                          ,new CLS_FieldValues("DatosCorrectos",PagoConciliadoInfo.DatosCorrectos.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                          ,new CLS_FieldValues("ExisteEmpresa",PagoConciliadoInfo.ExisteEmpresa.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                          ,new CLS_FieldValues("Notificar",PagoConciliadoInfo.Notificar.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                          ,new CLS_FieldValues("CorreoProveedor",PagoConciliadoInfo.CorreoProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("Plantillas",PagoConciliadoInfo.Plantillas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                          ,new CLS_FieldValues("Mensajes", PagoConciliadoInfo.Mensajes, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                    };

                    if (PagoConciliadoInfo.Facturas != null && PagoConciliadoInfo.Facturas.Count > 0)
                    {
                        details = new List<List<CLS_FieldValues>>();
                        foreach (CLS_PagoConciliado_Info.CLS_FacturaConcliada_Info factura in PagoConciliadoInfo.Facturas)
                        {
                            List<CLS_FieldValues> det = new List<CLS_FieldValues>()
                            {
                                  new CLS_FieldValues("IdPagoERP",factura.IdPagoERP.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number)
                                  ,new CLS_FieldValues("SerieFactura",factura.SerieFactura, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("FolioFactura",factura.FolioFactura, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("UUIDFactura",factura.UUIDFactura, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("MonedaDR",factura.MonedaDR,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("TipoCambioDR",factura.TipoCambioDR.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("MetodoPago",factura.MetodoPago,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("Parcialidad",factura.Parcialidad,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("Departamento",factura.Departamento,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("ReferenciaERP",factura.ReferenciaERP,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("FechaRegistro",factura.FechaRegistro.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date)
                                  ,new CLS_FieldValues("FechaFacturacion",factura.FechaFacturacion.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date)
                                  ,new CLS_FieldValues("ImporteFactura",factura.ImporteFactura.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("ImportePagado",factura.ImportePagado.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("SaldoFactura",factura.SaldoFactura.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("Comentarios",factura.Comentarios,CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("UUIDFacturaSAT",factura.UUIDFacturaSAT,LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("MetodoPagoSAT",factura.MetodoPagoSAT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("MonedaDRSAT",factura.MonedaDRSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("ImportePagadoSAT",factura.ImportePagadoSAT.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("ImporteFacturaSAT",factura.ImporteFacturaSAT.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("DiferenciaFactura",factura.DiferenciaFactura.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("DiferenciaPago",factura.DiferenciaPago.ToString(),LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.nvarchar)
                                  ,new CLS_FieldValues("ExisteSAT",factura.ExisteSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                                  ,new CLS_FieldValues("DatosCorrectos",factura.DatosCorrectos.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                                  ,new CLS_FieldValues("ExisteEmpresa",factura.ExisteEmpresa.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.bit)
                                  ,new CLS_FieldValues("Mensajes",factura.Mensajes, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                                  ,new CLS_FieldValues("Errores",factura.Errores, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar)
                            };

                            details.Add(det);
                        }
                    }

                    // Id selects the stored record, and the invoice lists are sent whole, as built
                    // above.
                    return Functions.UpdateinBook(BookName, headers, details, PagoConciliadoInfo.Id, this.ConnectionString);
                }

                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Determina si se encuentra instalado el procedimiento almacenado.
        /// </summary>
        /// <param name="StoredName">Nombre del procedimiento</param>
        /// <returns>Verdadero si el servidor lo tiene instalado</returns>
        private bool verifyIfStoredExists(string StoredName)
        {
            // Returns true when any object in sysobjects has the given name. The query filters
            // neither by schema nor by object type, so a table or view with that name also counts.
            try
            {
                StringBuilder sbScript = new StringBuilder();
                // The name is concatenated into the script, and every caller passes one of the
                // procedure-name constants of this class.
                sbScript.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + StoredName + "') BEGIN");
                sbScript.AppendLine("SELECT 1");
                sbScript.AppendLine("END");
                sbScript.AppendLine("ELSE BEGIN");
                sbScript.AppendLine("SELECT 0");
                sbScript.AppendLine("END");

                // The batch returns 1 or 0, and Convert.ToBoolean maps them to true or false.
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(sbScript.ToString(), this.ConnectionString));
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Installs or refreshes the reconciliation procedure from the embedded script. When the
        /// procedure already exists, the script's CREATE PROCEDURE text is switched to ALTER
        /// PROCEDURE so the existing object is redefined in place.
        /// </summary>
        public void VerifyStoredProcedureConciliacionPagosSAT()
        {
            try
            {
                if (this.verifyIfStoredExists(ProcedimientoConciliacion))
                {
                   // String.Replace is case-sensitive and replaces every occurrence, so the script
                   // must spell CREATE PROCEDURE exactly that way for the ALTER form to apply.
                   SqlHelper.ExecuteNonQuery(Resources.sp_PAGOSERP_CONCILIAR.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), this.ConnectionString);
                }
                else
                {
                    // When the procedure is missing, the script runs untouched and creates it.
                    SqlHelper.ExecuteNonQuery(Resources.sp_PAGOSERP_CONCILIAR.ToString(), this.ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyStoredProcedureConciliacionPagosSAT: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Applies the same create-or-alter pattern to the instalment report procedure.
        /// </summary>
        public void VerifyStoredProcedureConciliacionPagosParcialidadSAT()
        {
            try
            {
                if (this.verifyIfStoredExists(ProcedimientoConciliacionParcialidades))
                {
                   SqlHelper.ExecuteNonQuery(Resources.usp_REPORTEPARCIALIDADESPAGOS.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), this.ConnectionString);
                }
                else
                {
                    SqlHelper.ExecuteNonQuery(Resources.usp_REPORTEPARCIALIDADESPAGOS.ToString(), this.ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyStoredProcedureConciliacionPagosSAT: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Applies the create-or-alter pattern to the three manual-reconciliation procedures one
        /// after another. A failure in one stops the rest, and the ones already run stay installed.
        /// </summary>
        public void VerifyStoredProcedureConciliacionManual()
        {
            try
            {
                if (this.verifyIfStoredExists(ProcedimientoConciliacionManualPagosPendientes))
                {
                   SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_GETPENDIENTES.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), this.ConnectionString);
                }
                else
                {
                    SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_GETPENDIENTES.ToString(), this.ConnectionString);
                }

                if (this.verifyIfStoredExists(ProcedimientoConciliacionManualObtenerSugerenciasSAT))
                {
                   SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_GETSUGERENCIAS.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), this.ConnectionString);
                }
                else
                {
                    SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_GETSUGERENCIAS.ToString(), this.ConnectionString);
                }

                if (this.verifyIfStoredExists(ProcedimientoConciliacionManualGuardar))
                {
                   SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_MAKECONCILIACION.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), this.ConnectionString);
                }
                else
                {
                    SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_MAKECONCILIACION.ToString(), this.ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyStoredProcedureConciliacionPagosSAT: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Elimina Pagos y Doctos relacionados
        /// </summary>
        /// <param name="listNoDocumentos">Lista de números de documento de pago</param>
        public void DeleteByNoDocumentoPago(string listNoDocumentos)
        {
            // Deletes the payments whose NoDocumentoPago appears in a caller-built SQL list,
            // removing the invoice rows first and then the headers.
            try
            {
                // The raw list goes to CLS_FileAccess.WriteTextFile under the name DeletePagos.txt
                // before any check, so even a list that is rejected below is passed on.
                CLS_FileAccess.WriteTextFile("DeletePagos.txt", listNoDocumentos);

                // When either table name or the list is empty, the method returns without deleting
                // anything or raising an error.
                if (!String.IsNullOrEmpty(this.HeaderTableName) && !String.IsNullOrEmpty(this.DetailTableName) && !String.IsNullOrEmpty(listNoDocumentos))
                {                   
                    // The list is inserted verbatim inside IN(...), so anything other than quoted
                    // texts or numbers is refused. The ArgumentException is rewrapped by the catch
                    // below as a plain Exception with the method prefix.
                    if (!IsSqlLiteralList(listNoDocumentos))
                    {
                        throw new ArgumentException("La lista de números de documento no tiene un formato válido.", "listNoDocumentos");
                    }

                    // Invoices go first because they are found through the join on their headers.
                    // Deleting the headers first would leave those invoices with no header for
                    // this join to reach.
                    SqlHelper.ExecuteScalar(string.Format("DELETE DET FROM {0} DET INNER JOIN {1} ENC ON ENC.NUM_DOC = DET.NUM_DOC WHERE ENC.{2} IN({3});",
                        this.DetailTableName,
                        this.HeaderTableName,
                        PagoConciliadoInfo.Field.NoDocumentoPago.ToString(),
                        listNoDocumentos),
                        this.ConnectionString, 0);

                    SqlHelper.ExecuteScalar(string.Format("DELETE FROM {0} WHERE {1} IN({2});",
                        this.HeaderTableName,
                        PagoConciliadoInfo.Field.NoDocumentoPago.ToString(),
                        listNoDocumentos),
                        this.ConnectionString, 0);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteByNoDocumentoPago: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Elimina Pagos y Facturas Relacionadas
        /// </summary>
        public void DeleteALL(string tipo)
        {
            // Deletes every payment and invoice whose header has the given OrigenComprobante.
            // Details are deleted first, through a subquery on the header table, for the same
            // reason as in DeleteByNoDocumentoPago. Empty table names make the call a no-op.
            try
            {
                if (!String.IsNullOrEmpty(this.HeaderTableName) && !String.IsNullOrEmpty(this.DetailTableName))
                {
                    SqlHelper.ExecuteScalar(string.Format("DELETE FROM {0} WHERE NUM_DOC IN (SELECT NUM_DOC FROM {2} WHERE ORIGENCOMPROBANTE ='{1}');",
                        this.DetailTableName, EscapeSqlValue(tipo),
                        this.HeaderTableName),
                        this.ConnectionString, 0);

                    // A null tipo becomes '' in the text, which matches headers whose origin is an
                    // empty string, not those where it is NULL.
                    SqlHelper.ExecuteScalar(string.Format("DELETE FROM {0} WHERE ORIGENCOMPROBANTE = '{1}';",
                        this.HeaderTableName, EscapeSqlValue(tipo)),
                        this.ConnectionString, 0);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteByNoDocumentoPago: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Removes, for one origin and date range, the reconciled headers that still need work.
        /// These are the headers with an invoice not found in SAT, and the payments whose PagosERP
        /// header has no invoice row here.
        /// </summary>
        public void DeleteNoDocumentoPago(string inicio, string final, string Tipo)
        {
            try
            {
                // Looked up on every call, before the table-name check, so MaestraDAL must exist
                // even when nothing ends up deleted.
                string PagosERPHeaderTableName = this.MaestraDAL.GetHeaderTableName("PagosERP");
                if (!String.IsNullOrEmpty(this.HeaderTableName) && !String.IsNullOrEmpty(this.DetailTableName))
                {
                    StringBuilder sbQuery = new StringBuilder();
                    // SELECT ... INTO combined with UNION ALL stores the result of both selects in
                    // #PAGOSERP, under the first select's column name PAGOSERP.
                    sbQuery.AppendLine("SELECT DISTINCT ERP.NoDocumentoPago PAGOSERP INTO #PAGOSERP " +
                        "from " + this.DetailTableName + " DET");
                    sbQuery.AppendLine("INNER JOIN " + this.HeaderTableName + " ERP ON ERP.NUM_DOC = DET.NUM_DOC");
                    sbQuery.AppendLine("WHERE DET.ExisteSAT = 0 AND ERP.OrigenComprobante = '" + EscapeSqlValue(Tipo) + "' " +
                        " AND CAST(ERP.FechaPago AS DATE) BETWEEN CAST('" + EscapeSqlValue(inicio) + "' AS DATE) AND CAST('" + EscapeSqlValue(final) + "' AS DATE)");
                    sbQuery.AppendLine("UNION ALL");

                    // Second source: PagosERP headers with no detail row pointing to them through
                    // IdPagoERP, found by the LEFT JOIN together with FACTURA.NUM_DOC IS NULL.
                    sbQuery.AppendLine("SELECT DISTINCT ERP.NoDocumentoPago FROM " + PagosERPHeaderTableName + " ERP");
                    sbQuery.AppendLine("LEFT OUTER JOIN " + this.DetailTableName + " FACTURA ON FACTURA.IdPagoERP = ERP.NUM_DOC");
                    sbQuery.AppendLine("WHERE FACTURA.NUM_DOC IS NULL AND");
                    // A NULL MetodoPago is read as '' and kept, so only rows explicitly marked PUE
                    // are skipped. Both bounds are cast to DATE, so times are ignored and both
                    // ends are inclusive. inicio and final must be text SQL Server can cast to
                    // DATE, such as yyyy-MM-dd.
                    sbQuery.AppendLine("ERP.OrigenComprobante = '" + EscapeSqlValue(Tipo) + "' AND ISNULL(ERP.MetodoPago, '') <> 'PUE' AND CAST(ERP.FechaPago AS DATE) BETWEEN CAST('" + EscapeSqlValue(inicio) + "' AS DATE) AND CAST('" + EscapeSqlValue(final) + "' AS DATE)");

                    //Listado de pagos a eliminar
                    sbQuery.AppendLine("DELETE CONCILIADOS FROM " + this.HeaderTableName + " CONCILIADOS INNER JOIN #PAGOSERP P ON P.PAGOSERP = CONCILIADOS.NoDocumentoPago");
                    // Dropping #PAGOSERP at the end of the batch lets a later batch on the same
                    // session create it again.
                    sbQuery.AppendLine("DROP TABLE #PAGOSERP");

                    // This batch deletes only header rows, and their invoice rows in the detail
                    // table are left as they are.
                    SqlHelper.ExecuteScalar(sbQuery.ToString(), this.ConnectionString, 0);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteByNoDocumentoPago: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns a DataSet with table Pagos (headers) and table Facturas (their invoices), linked
        /// by NUM_DOC. Both filters are optional, so with Tipo and both dates empty it returns the
        /// whole book.
        /// </summary>
        public System.Data.DataSet GetConciliacionPagos(string inicio, string final, string Tipo)
        {
            try
            {
                System.Data.DataSet DSConciliacionPagos = new System.Data.DataSet();
                string Filtro = string.Empty;
                if (!String.IsNullOrEmpty(Tipo))
                {
                    Filtro += " AND ENC.OrigenComprobante = '" + EscapeSqlValue(Tipo) + "'";
                }
                // The date filter applies only when both bounds are given, and a single bound is
                // ignored.
                if (!String.IsNullOrEmpty(inicio) && !String.IsNullOrEmpty(final))
                {
                    Filtro += " AND CAST(ENC.FechaPago AS DATE) BETWEEN CAST('" + EscapeSqlValue(inicio) + "' AS DATE) AND CAST('" + EscapeSqlValue(final) + "' AS DATE)";
                }
                // WHERE 1 = 1 lets each optional filter start with AND.
                string Query = string.Format("SELECT ENC.* FROM {0} ENC WHERE 1 = 1{1}", this.HeaderTableName, Filtro);

                DSConciliacionPagos.Tables.Add(SqlHelper.ExecuteDatatable(Query, this.ConnectionString));
                DSConciliacionPagos.Tables[0].TableName = "Pagos";

                // The same filter text, written against the ENC alias, is reused so the invoices
                // returned belong exactly to the headers returned above.
                Query = string.Format("SELECT DET.* FROM {0} DET INNER JOIN {1} ENC ON ENC.NUM_DOC = DET.NUM_DOC WHERE 1 = 1{2}", this.DetailTableName, this.HeaderTableName, Filtro);
                DSConciliacionPagos.Tables.Add(SqlHelper.ExecuteDatatable(Query, this.ConnectionString));
                DSConciliacionPagos.Tables[1].TableName = "Facturas";

                // createConstraints is false, so the header NUM_DOC gets no unique constraint and
                // the invoices get no foreign key. The relation only serves navigation from a
                // payment to its invoices.
                DataRelation relation = new DataRelation("Facturas", DSConciliacionPagos.Tables["Pagos"].Columns["NUM_DOC"], DSConciliacionPagos.Tables["Facturas"].Columns["NUM_DOC"], false);
                DSConciliacionPagos.Relations.Add(relation);

                return DSConciliacionPagos;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetConciliacionPagos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Read-only form of the selection in DeleteNoDocumentoPago: it returns one row per
        /// candidate, with NUM_DOC and the document number in column PAGOSERP. In the first part
        /// NUM_DOC is the reconciled header's key, and in the second part it is the PagosERP
        /// header's key. The values in that column therefore come from two different tables.
        /// </summary>
        public System.Data.DataTable VerificarPagosNoConciliados(string Tipo, string fInicio, string fFin)
        {
            try
            {
                string PagosERPHeaderTableName = this.MaestraDAL.GetHeaderTableName("PagosERP");
                StringBuilder sbQuery = new StringBuilder();
                sbQuery.AppendLine("SELECT DISTINCT DET.NUM_DOC, ERP.NoDocumentoPago PAGOSERP from " + this.DetailTableName + " DET");
                sbQuery.AppendLine("INNER JOIN " + this.HeaderTableName + " ERP ON ERP.NUM_DOC = DET.NUM_DOC");
                sbQuery.AppendLine("WHERE DET.ExisteSAT = 0 AND ERP.OrigenComprobante = '" + EscapeSqlValue(Tipo) + "' "+
                    " AND CAST(ERP.FechaPago AS DATE) BETWEEN CAST('" + EscapeSqlValue(fInicio) + "' AS DATE) AND CAST('" + EscapeSqlValue(fFin) + "' AS DATE)");
                sbQuery.AppendLine("UNION ALL");
                sbQuery.AppendLine("SELECT DISTINCT ERP.NUM_DOC, ERP.NoDocumentoPago FROM " + PagosERPHeaderTableName + " ERP");
                sbQuery.AppendLine("LEFT OUTER JOIN " + this.DetailTableName + " FACTURA ON FACTURA.IdPagoERP = ERP.NUM_DOC");
                sbQuery.AppendLine("WHERE FACTURA.NUM_DOC IS NULL AND");
                sbQuery.AppendLine("ERP.OrigenComprobante = '" + EscapeSqlValue(Tipo) + "' AND ISNULL(ERP.MetodoPago, '') <> 'PUE' AND CAST(ERP.FechaPago AS DATE) BETWEEN CAST('" + EscapeSqlValue(fInicio) + "' AS DATE) AND CAST('" + EscapeSqlValue(fFin) + "' AS DATE)");

                // UNION ALL keeps duplicates when a document appears in both parts.
                return SqlHelper.ExecuteDatatable(sbQuery.ToString(), this.ConnectionString, 0);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerificarPagosNoConciliados: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene el mes/año de cada pago registrado
        /// </summary>
        public System.Data.DataTable GetAllMonthsPagosERP(string Tipo)
        {
            // Returns one row per year and month that has PagosERP payments of the given origin,
            // as ANIOPAGO and MESPAGO in ascending order. ConciliarPagosByMonths uses it when no
            // date range is given. Returns null when the PagosERP header table cannot be found.
            try
            {
                string PagosERPHeaderTableName = this.MaestraDAL.GetHeaderTableName("PagosERP");
                if (!String.IsNullOrEmpty(PagosERPHeaderTableName))
                {
                    // Placeholders {1} and {2} both receive FechaPago and {3} the origin column,
                    // so grouping and ordering use the same year and month expressions.
                    string Query = string.Format("SELECT YEAR({1})AS ANIOPAGO, MONTH({2}) AS MESPAGO FROM {0} WHERE {3} = '{4}' GROUP BY YEAR({1}), MONTH({2}) ORDER BY YEAR({1}), MONTH({2})", PagosERPHeaderTableName, EntityObjects.ERP.CLS_PagosERPInfo.FieldNames.FechaPago,EntityObjects.ERP.CLS_PagosERPInfo.FieldNames.FechaPago, EntityObjects.ERP.CLS_PagosERPInfo.FieldNames.OrigenComprobante, EscapeSqlValue(Tipo));
                    return SqlHelper.ExecuteDatatable(Query,this.ConnectionString);
                }                

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetConciliacionPagos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene los meses que estan a mitad del periodo de fechas.
        /// </summary>
        /// <param name="from">Fecha inicio</param>
        /// <param name="to">Fecha máxima</param>
        private List<DateTime> GetMonthsBetween(DateTime from, DateTime to)
        {
            // Reversed bounds are swapped, so the result does not depend on argument order.
            if (from > to) return GetMonthsBetween(to, from);

            // Counts calendar month steps between the two dates as a difference of month indexes
            // (year times 12 plus month), ignoring days. After the swap the value is never
            // negative, so Math.Abs changes nothing.
            var monthDiff = Math.Abs((to.Year * 12 + (to.Month - 1)) - (from.Year * 12 + (from.Month - 1)));

            // One month is taken off when the day of 'to' is before the day of 'from', or when
            // adding the months overshoots 'to', so only whole months count. Because from <= to,
            // the result stays at zero or above.
            if (from.AddMonths(monthDiff) > to || to.Day < from.Day)
            {
                monthDiff -= 1;
            }

            List<DateTime> items = new List<DateTime>();
            // Returns 'to' moved back monthDiff, monthDiff-1, ... down to 1 months, oldest first,
            // and never 'to' itself. Example: from day 15 of month 1 to day 10 of month 4 gives an
            // index difference of 3, reduced to 2 because 10 < 15. The list is then day 10 of
            // month 2 and day 10 of month 3. ConciliarPagosByMonths uses only the year and month
            // of each item.
            for (int i = monthDiff; i >= 1; i--)
            {
                items.Add(to.AddMonths(-i));
            }

            return items;
        }

        /// <summary>
        /// Conciliar los pagos y actualizar los pagos y facturas
        /// </summary>
        /// <param name="Parameters">Parámetros del procedimiento de conciliación</param>
        public void Conciliar(Hashtable Parameters)
        {
            // Runs one reconciliation call and, when rows come back, validates them and saves the
            // results. A null or empty result saves nothing and fires no events.
            try
            {
                 // The procedure runs on CONFIG.SystemConnectionString, not on this instance's
                 // ConnectionString.
                 System.Data.DataTable dtConciliados = SqlHelper.GetTableFromStoredProcedure(ProcedimientoConciliacion, Parameters, CONFIG.SystemConnectionString, 3600);
                ;
                // The procedure signals failure by returning a table with an ERRORMESSAGE column.
                // The first row's text is raised, and nothing is validated or saved.
                if (dtConciliados != null && dtConciliados.Columns.Contains("ERRORMESSAGE") && dtConciliados.Rows.Count > 0)
                {
                    throw new Exception(string.Format("usp_RPT_CONCILIACION_PAGOSERP: {0}", dtConciliados.Rows[0]["ERRORMESSAGE"].ToString()));
                }

                if (dtConciliados != null && dtConciliados.Rows.Count > 0)
                {
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Validando resultados" });
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Procesando Pagos Conciliados..." });

                    // dtConciliados is passed by reference and gains the validation columns in
                    // place. Parameters must contain @TIPO, which decides how the RFCs are
                    // compared.
                    System.Data.DataSet results = this.ValidarResultadosConciliacion(ref dtConciliados, Parameters["@TIPO"].ToString());

                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Guardando conciliación" });
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Guardando Pagos Conciliados" });
                    // Saving happens once per call, so in the month loop each chunk's results are
                    // written before the next chunk is reconciled.
                    this.SaveResults(results);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Conciliar: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Conciliar los pagos por meses y actualizar los pagos y facturas
        /// </summary>
        /// <param name="inicio">Fecha Inicial</param>
        /// <param name="final">Fecha Final</param>
        public void ConciliarPagosByMonths(string inicio, string final, string Tipo, string RFCs)
        {
            // Splits the range into monthly chunks and runs Conciliar once per chunk. Without
            // dates, it runs once for every month that has PagosERP payments of that origin. BEGIN
            // fires first and FINISHED only after every chunk. An exception stops the remaining
            // chunks, while chunks already saved stay saved.
            try
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Realizando conciliación" });
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Conciliando Pagos..." });

                if (!String.IsNullOrEmpty(inicio) && !String.IsNullOrEmpty(final))
                {
                    // Convert.ToDateTime parses with the current culture, so inicio and final must
                    // be in a format that culture reads.
                    List<DateTime> months = GetMonthsBetween(Convert.ToDateTime(inicio), Convert.ToDateTime(final));
                    if (months != null && months.Count > 0)
                    {
                        // Each entry of months marks one chunk. The first chunk starts at inicio
                        // and the last ends at final, and the others run from the first to the
                        // last day of their entry's month. With GetMonthsBetween's example (months
                        // 2 and 3), the calls cover day 15 of month 1 to the end of month 2, then
                        // day 1 of month 3 to day 10 of month 4.
                        for (int i = 0; i < months.Count; i++)
                        {
                            this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Realizando conciliación del Mes {0} año {1} ", months[i].Month, months[i].Year) });
                            Hashtable UExecParameter = new Hashtable();

                            if (i == 0)
                            {
                                UExecParameter.Add("@FHAINI", Convert.ToDateTime(inicio).ToString("yyyy-MM-dd"));
                            }
                            else
                            {
                                DateTime fMinimo = new DateTime(months[i].Year, months[i].Month, 1);
                                UExecParameter.Add("@FHAINI", fMinimo.ToString("yyyy-MM-dd"));
                            }

                            // With a one-entry list, i is both 0 and the last index, so that
                            // single call uses inicio and final unchanged.
                            if (i == months.Count - 1)
                            {
                                UExecParameter.Add("@FHAFIN", Convert.ToDateTime(final).ToString("yyyy-MM-dd"));
                            }
                            else
                            {
                                // DaysInMonth gives the last calendar day, so month 2 of a leap
                                // year ends on day 29.
                                int DiasMaximoDelMes = DateTime.DaysInMonth(months[i].Year, months[i].Month);
                                DateTime fMinimo = new DateTime(months[i].Year, months[i].Month, DiasMaximoDelMes);
                                UExecParameter.Add("@FHAFIN", fMinimo.ToString("yyyy-MM-dd"));
                            }

                            UExecParameter.Add("@TIPO", Tipo);
                            UExecParameter.Add("@RFC", RFCs);
                            // Month calls always send an empty @ISRFCorNDP, whereas ConciliarPagos
                            // passes the caller's value.
                            UExecParameter.Add("@ISRFCorNDP", "");

                            Conciliar(UExecParameter);
                        }

                    }
                    else
                    {
                        // An empty list means the range is shorter than one month counted from its
                        // start day, for example day 1 to day 31 of the same month. The whole
                        // range is then reconciled in one call.
                        this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Realizando conciliación" });
                        Hashtable UExecParameter = new Hashtable();
                        UExecParameter.Add("@FHAINI", Convert.ToDateTime(inicio).ToString("yyyy-MM-dd"));
                        UExecParameter.Add("@FHAFIN", Convert.ToDateTime(final).ToString("yyyy-MM-dd"));
                        UExecParameter.Add("@TIPO", Tipo);
                        UExecParameter.Add("@RFC", RFCs);
                        UExecParameter.Add("@ISRFCorNDP", "");

                        Conciliar(UExecParameter);
                    }
                }
                else
                {
                    // Without both dates, every year and month present in PagosERP for this origin
                    // becomes one full-month call, from day 1 to the month's last day. A null or
                    // empty table means no calls at all, but FINISHED is still fired.
                    System.Data.DataTable dtAllMonths = this.GetAllMonthsPagosERP(Tipo);
                    if (dtAllMonths != null && dtAllMonths.Rows.Count > 0)
                    {
                        foreach (DataRow meses in dtAllMonths.Rows)
                        {
                            this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Realizando conciliación del Mes {0} y Año {1} ", meses["MESPAGO"].ToString(), meses["ANIOPAGO"].ToString()) });
                            Hashtable UExecParameter = new Hashtable();
                            // ANIOPAGO and MESPAGO are read through ToString and Convert.ToInt32,
                            // so any numeric column type works.
                            DateTime fMinimo = new DateTime(Convert.ToInt32(meses["ANIOPAGO"].ToString()), Convert.ToInt32(meses["MESPAGO"].ToString()), 1);
                            UExecParameter.Add("@FHAINI", fMinimo.ToString("yyyy-MM-dd"));
                            int DiasMaximoDelMes = DateTime.DaysInMonth(Convert.ToInt32(meses["ANIOPAGO"].ToString()), Convert.ToInt32(meses["MESPAGO"].ToString()));
                            DateTime fMaximo = new DateTime(Convert.ToInt32(meses["ANIOPAGO"].ToString()), Convert.ToInt32(meses["MESPAGO"].ToString()), DiasMaximoDelMes);
                            UExecParameter.Add("@FHAFIN", fMaximo.ToString("yyyy-MM-dd"));
                            UExecParameter.Add("@TIPO", Tipo);
                            UExecParameter.Add("@RFC", RFCs);
                            UExecParameter.Add("@ISRFCorNDP", "");
                            Conciliar(UExecParameter);
                        }
                    }
                }

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ConciliarPagosByMonths: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Conciliar los pagos y actualizar los pagos y facturas
        /// </summary>
        /// <param name="inicio">Fecha Inicial</param>
        /// <param name="final">Fecha Final</param>
        public void ConciliarPagos(string inicio, string final, string Tipo, string RFC, string ISRFCorNDP = "")
        {
            // Runs the reconciliation procedure once over the whole range, or with empty dates,
            // then validates and saves whatever it returns. Unlike Conciliar, it validates and
            // saves even when no rows come back; both result tables then come out empty and
            // nothing is bulk copied.
            try
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Realizando conciliación" });
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Conciliando Pagos..." });
                Hashtable UExecParameter = new Hashtable();
                if (!String.IsNullOrEmpty(inicio) && !String.IsNullOrEmpty(final))
                {
                    DateTime fechaInicio = Convert.ToDateTime(inicio);
                    DateTime fechaFinal = Convert.ToDateTime(final);
                    // The bounds are widened to whole days, starting at 00:00:01 and ending at
                    // 23:59:59, and are sent as text.
                    UExecParameter.Add("@FHAINI", fechaInicio.ToString("yyyy-MM-dd 00:00:01"));
                    UExecParameter.Add("@FHAFIN", fechaFinal.ToString("yyyy-MM-dd 23:59:59"));
                }
                else
                {
                    // If either date is missing, both bounds go to the procedure as empty strings.
                    UExecParameter.Add("@FHAINI", "");
                    UExecParameter.Add("@FHAFIN", "");
                }

                UExecParameter.Add("@TIPO", Tipo);
                UExecParameter.Add("@RFC", RFC);
                UExecParameter.Add("@ISRFCorNDP", ISRFCorNDP);

                // Same procedure, connection and error check as Conciliar.
                System.Data.DataTable dtIDsConciliados = SqlHelper.GetTableFromStoredProcedure(ProcedimientoConciliacion, UExecParameter, CONFIG.SystemConnectionString, 3600);
                ;
                if (dtIDsConciliados != null && dtIDsConciliados.Columns.Contains("ERRORMESSAGE") && dtIDsConciliados.Rows.Count > 0)
                {
                    throw new Exception(string.Format("usp_RPT_CONCILIACION_PAGOSERP: {0}", dtIDsConciliados.Rows[0]["ERRORMESSAGE"].ToString()));
                }

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Validando resultados" });

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Procesando Pagos Conciliados..." });
                // Tipo is passed directly here, whereas Conciliar reads it back from @TIPO.
                System.Data.DataSet results = this.ValidarResultadosConciliacion(ref dtIDsConciliados, Tipo);

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Guardando conciliación" });
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Guardando Pagos Conciliados" });
                this.SaveResults(results);

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargarDatos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Runs the instalment report procedure without parameters on
        /// CONFIG.SystemConnectionString, between BEGIN and FINISHED events. It returns nothing to
        /// the caller.
        /// </summary>
        public void ConciliarParcialidades()
        {
            try
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Conciliando Parcialidades" });

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Conciliando Pagos..." });

                SqlHelper.ExecuteNonQuery(ProcedimientoConciliacionParcialidades, CONFIG.SystemConnectionString, 24000);

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargarDatos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Annotates each reconciliation row like ValidarResultadosConciliacion, but with its own
        /// rule order. It sets no initial DatosCorrectos and compares invoice currencies (MonedaDR)
        /// rather than payment currencies. It also decides the template only after all checks: 5 or
        /// 2 when any error text exists, otherwise an invoice UUID comparison followed by template
        /// 0, 4, 6 or 3.
        /// </summary>
        private System.Data.DataSet ValidarResultados(ref System.Data.DataTable datos, string tipo)
        {
            try
            {
                int[][] Rangos = CargarRangos();
                decimal TOLERANCIA_PAGO = 0.0M;
                DateTime FECHA_PUBLICACION = DateTime.MinValue;
                if (Config != null)
                {
                    TOLERANCIA_PAGO = Config.DiferenciaCantidades;
                    FECHA_PUBLICACION = Config.FechaEntradaVigor;
                }

                // Columns.Add throws if the procedure already returns a column with one of these
                // names, so the result set must not contain them.
                datos.Columns.Add("NUM_DOC", typeof(int));
                datos.Columns.Add("Notificar", typeof(bool));
                datos.Columns.Add("Mensajes", typeof(string));
                datos.Columns.Add("DatosCorrectos", typeof(bool));
                datos.Columns.Add("Plantillas", typeof(string));
                datos.Columns.Add("Errores", typeof(string));
                datos.Columns.Add("TipoError", typeof(string));
                datos.Columns.Add("Obligatorio", typeof(bool));
                datos.Columns.Add("DocumentopagoUUIDMAESTRA", typeof(string));

                string errores, mensajes;
                int registro = 0;
                foreach (DataRow row in datos.Rows)
                {
                    // Empty document numbers are replaced by the marker Vacio so they still form a
                    // grouping key. SaveResults turns Vacio back into an empty string before
                    // writing.
                    if (row["NoDocumentoPago"] == DBNull.Value || row["NoDocumentoPago"] == null || String.IsNullOrEmpty(row["NoDocumentoPago"].ToString()))
                    {
                        row["NoDocumentoPago"] = "Vacio";
                    }

                    // A temporary sequence number. GetPagos and SaveResults assign the stored
                    // NUM_DOC values later.
                    row["NUM_DOC"] = registro;
                    errores = string.Empty;
                    mensajes = string.Empty;

                    row["Obligatorio"] = true;
                    // ExisteSAT from the procedure selects the branch: the true branch compares
                    // the matched SAT data, and the false branch reports that no payment
                    // complement was found.
                    if (Convert.ToBoolean(row["ExisteSAT"]))
                    {
                        DateTime dTemp;
                        // Unreadable dates are replaced by the fixed fallback date so the later
                        // Convert.ToDateTime calls and day counts do not throw.
                        if (!(DateTime.TryParse(row["FechaFacturacion"].ToString(), out dTemp)))
                        {
                            row["FechaFacturacion"] = Convert.ToDateTime("2000-01-01");
                        }

                        if (!DateTime.TryParse(row["FechaPago"].ToString(), out dTemp))
                        {
                            row["FechaPago"] = Convert.ToDateTime("2000-01-01");
                        }

                        if (!DateTime.TryParse(row["FechaRegistro"].ToString(), out dTemp))
                        {
                            row["FechaRegistro"] = Convert.ToDateTime("2000-01-01");
                        }

                        // Raw absolute differences are stored first, and later checks may
                        // overwrite DiferenciaFactura.
                        if ((row["ImportePagado"] != DBNull.Value) && row["ImportePagadoSAT"] != DBNull.Value)
                        {
                            decimal ImportePago = Convert.ToDecimal(row["ImportePagado"].ToString());
                            decimal ImportePagoSAT = Convert.ToDecimal(row["ImportePagadoSAT"].ToString());
                            row["DiferenciaPago"] = (Math.Abs(ImportePago - ImportePagoSAT));
                        }

                        if (row["ImporteFactura"] != DBNull.Value && row["ImporteFacturaSAT"] != DBNull.Value)
                        {
                            decimal ImporteFactura = Convert.ToDecimal(row["ImporteFactura"].ToString());
                            decimal ImporteFacturaSAT = Convert.ToDecimal(row["ImporteFacturaSAT"].ToString());
                            row["DiferenciaFactura"] = (Math.Abs(ImporteFactura - ImporteFacturaSAT));
                        }

                        // For tipo P, the company RFC must equal the SAT receiver and the
                        // counterpart RFC the SAT issuer. For any other tipo the roles are
                        // reversed. Comparisons trim and ignore case.
                        if (tipo == "P")
                        {
                            if (row["RFCEmpresa"].ToString().Trim().ToUpper() != row["RFCReceptorSAT"].ToString().Trim().ToUpper())
                            {
                                mensajes = "Complementos con diferencia";
                                errores += string.Format("RFC Receptor no coinciden| ");
                                row["TipoError"] += string.Format("{0},RFCReceptorSAT", PagoConciliadoInfo.Field.RFCEmpresa);
                            }
                            if (row["RFC"].ToString().Trim().ToUpper() != row["RFCEmisorSAT"].ToString().Trim().ToUpper())
                            {
                                mensajes = "Complementos con diferencia";
                                errores += string.Format("RFC Proveedor no coinciden| ");
                                row["TipoError"] += string.Format("{0},RFCEmisorSAT", PagoConciliadoInfo.Field.RFC);
                            }
                        }
                        else
                        {
                            if (row["RFCEmpresa"].ToString().Trim().ToUpper() != row["RFCEmisorSAT"].ToString().Trim().ToUpper())
                            {
                                mensajes = "Complementos con diferencia";
                                errores += string.Format("RFC Emisor no coinciden| ");
                                row["TipoError"] += string.Format("{0},RFCEmisorSAT", PagoConciliadoInfo.Field.RFCEmpresa);
                            }
                            if (row["RFC"].ToString().Trim().ToUpper() != row["RFCReceptorSAT"].ToString().Trim().ToUpper())
                            {
                                mensajes = "Complementos con diferencia";
                                errores += string.Format("RFC Cliente no coinciden| ");
                                row["TipoError"] += string.Format("{0},RFCReceptorSAT", PagoConciliadoInfo.Field.RFC);
                            }
                        }

                        // Amount, currency and payment-method checks run only when the procedure
                        // found the invoice UUID on the SAT side. Otherwise a single relation
                        // error is recorded.
                        if ((row["UUIDFacturaSAT"] != DBNull.Value) && !String.IsNullOrEmpty(row["UUIDFacturaSAT"].ToString()))
                        {
                            string ErroresMontoPago = String.Empty;
                            string ErroresMontoPagoSAT = String.Empty;

                            // The currency mismatch text is held aside and added only after the
                            // amount check. That check clears it when the differing paid amounts
                            // fall within tolerance.
                            if (row["MonedaDR"].ToString().Trim().ToUpper() != row["MonedaDRSAT"].ToString().Trim().ToUpper())
                            {
                                ErroresMontoPago = "Monedas no coinciden |";
                                ErroresMontoPagoSAT = string.Format("{0},MonedaDRSAT", PagoConciliadoInfo.Field.MonedaDR);
                            }

                            // Amounts are first compared as trimmed text. A DBNull reads as empty
                            // text and produces a missing-amount message instead of a numeric
                            // comparison.
                            if (row["ImportePagado"].ToString().Trim() != row["ImportePagadoSAT"].ToString().Trim())
                            {
                                if (string.IsNullOrEmpty(row["ImportePagado"].ToString()))
                                {
                                    errores += string.Format("No se cargo el importe pagado ");
                                }

                                if (string.IsNullOrEmpty(row["ImportePagadoSAT"].ToString()))
                                {
                                    errores += string.Format("No se pudo recuperar el importe pagado ");
                                }

                                if (!String.IsNullOrEmpty(row["ImportePagado"].ToString()) && !String.IsNullOrEmpty(row["ImportePagadoSAT"].ToString()))
                                {
                                    decimal iPagado = Convert.ToDecimal(row["ImportePagado"].ToString().Trim());
                                    decimal iPagadoSAT = Convert.ToDecimal(row["ImportePagadoSAT"].ToString().Trim());
                                    decimal TC = Convert.ToDecimal(row["TipoCambioDR"].ToString().Trim()); //Valor del TC del ERP registrado en las facturas
                                    if (!String.IsNullOrEmpty(row["TipoCambioDRSAT"].ToString()))
                                    {
                                        decimal TCSAT = Convert.ToDecimal(row["TipoCambioDRSAT"].ToString().Trim()); //Valor del TC del SAT
                                    }
                                    decimal iPagadoTemp = 0;
                                    decimal iPagadoSATTemp = 0;
                                    DateTime FPago = Convert.ToDateTime(row["FechaPago"].ToString());

                                    iPagadoTemp = iPagado;
                                    iPagadoSATTemp = iPagadoSAT;

                                    // DiferenciaFactura receives the paid-amount difference here,
                                    // replacing the invoice difference stored above. The
                                    // invoice-amount check may replace it again.
                                    row["DiferenciaFactura"] = Math.Abs(iPagadoTemp- iPagadoSATTemp);
                                    if (iPagadoTemp != iPagadoSATTemp  && (Math.Abs(iPagadoTemp - iPagadoSATTemp) > TOLERANCIA_PAGO) )
                                    {
                                        errores += "Importes Pagado no coinciden| ";
                                        row["TipoError"] += string.Format("{0},ImportePagadoSAT", PagoConciliadoInfo.Field.ImportePagado);
                                        mensajes = "Complementos con diferencia";
                                    }
                                    else
                                    {
                                        ErroresMontoPago = String.Empty;
                                        ErroresMontoPagoSAT = String.Empty;
                                    }

                                }
                            }

                            errores += ErroresMontoPago;
                            row["TipoError"] += ErroresMontoPagoSAT;

                            // Invoice amounts are compared only when they differ as text, both are
                            // present and the ERP amount is positive.
                            if ((row["ImporteFactura"].ToString().Trim() != row["ImporteFacturaSAT"].ToString().Trim()) 
                                && !String.IsNullOrEmpty(row["ImporteFactura"].ToString()) 
                                && !String.IsNullOrEmpty(row["ImporteFacturaSAT"].ToString()) 
                                && Convert.ToDecimal(row["ImporteFactura"].ToString())>0)
                            {
                                decimal iFactura = Convert.ToDecimal(row["ImporteFactura"].ToString().Trim());
                                decimal iFacturaSAT = Convert.ToDecimal(row["ImporteFacturaSAT"].ToString().Trim());
                                decimal TCDR = Convert.ToDecimal(row["TipoCambioDR"].ToString().Trim()); //Valor del TC del DR ERP registrado en las facturas
                                // A blank SAT exchange rate counts as 1, while TipoCambioDR from
                                // the ERP must parse as a number.
                                decimal TCDRSAT = string.IsNullOrEmpty(row["TipoCambioDRSAT"].ToString()) ? 1 : Convert.ToDecimal(row["TipoCambioDRSAT"].ToString().Trim()); //Valor del TC del DR del SAT, si es nulo asigna 1

                                //Se multiplica por el tipo de cambio SOLO si este es diferente a 0, si es 0 multiplica por 1, entonces conserva su valor
                                decimal iFacturaTemp = TCDR > 0 ? TCDR * iFactura : iFactura; //Monto del ERP
                                decimal iFacturaSATTemp = TCDRSAT > 0 ? TCDRSAT * iFacturaSAT : iFacturaSAT; //Monto del SAT

                                row["DiferenciaFactura"] = Math.Abs(iFacturaTemp - iFacturaSATTemp);
                                if (iFacturaTemp != iFacturaSATTemp && (Math.Abs(iFacturaTemp - iFacturaSATTemp) > TOLERANCIA_PAGO))
                                {
                                    mensajes = "Complementos con diferencia";
                                    errores += "Importes de Facturas no coinciden| ";
                                    row["TipoError"] += string.Format("{0},ImporteFacturaSAT", PagoConciliadoInfo.Field.ImporteFactura);
                                }
                            }

                            //Validación del Método de pago
                            if (row["MetodoPagoSAT"] != DBNull.Value && !String.IsNullOrEmpty(row["MetodoPagoSAT"].ToString()))
                            {
                                // A blank ERP payment method is taken as PPD. The comparison with
                                // the SAT method is exact after trimming, so case differences
                                // count as a mismatch.
                                string metodoPagoERP = "PPD";
                                if (row["MetodoPago"] != DBNull.Value && !String.IsNullOrWhiteSpace(row["MetodoPago"].ToString()))
                                {
                                    metodoPagoERP = Convert.ToString(row["MetodoPago"]).Trim();
                                }

                                if (metodoPagoERP != Convert.ToString(row["MetodoPagoSAT"]).Trim())
                                {
                                    mensajes = "Complementos con diferencia";
                                    errores += "Métodos de pago no coinciden| ";
                                    row["TipoError"] += string.Format("{0},MetodoPagoSAT", PagoConciliadoInfo.Field.MetodoPago);
                                }
                            }
                        }
                        else
                        {
                            mensajes = "Complementos con diferencia";
                            errores += "UUID Factura no se encuentra relacionado|";
                        }

                        // Any error found so far sends the row to template 5 when the days since
                        // FechaPago fall in range 4, and to template 2 otherwise. A cancelled
                        // invoice then replaces the message.
                        if (!String.IsNullOrEmpty(errores))
                        {
                            // Days are counted from FechaPago to today. A range matches when the
                            // days are at least its minimum and either at most its maximum or the
                            // maximum is 0, which leaves the range open-ended. For example, range
                            // {30, 0} matches a payment 45 days old.
                            int DiasRangoPIntervalo0 = (DateTime.Today - Convert.ToDateTime(row["FechaPago"].ToString())).Days;
                            if ((DiasRangoPIntervalo0 <= Rangos[4][1] || Rangos[4][1] == 0) && DiasRangoPIntervalo0 >= Rangos[4][0])
                            {
                                MarcarPlantilla(row, 5);
                            }
                            else
                            {
                                MarcarPlantilla(row, 2);
                            }
                            if (Convert.ToBoolean(row["EstatusFacturaERPEnSAT"]))
                            {
                                mensajes = "Factura Cancelada";
                                errores += " Factura Cancelada|";
                            }
                        }
                        else
                        {
                            // The invoice UUID comparison runs only when no other error was found,
                            // so a UUID mismatch is reported alone and leads to template 6 or 3.
                            if (!row["UUIDFactura"].ToString().Trim().ToUpper().Equals(row["UUIDFacturaSAT"].ToString().Trim().ToUpper()))
                            {
                                mensajes = "Complementos con diferencia";
                                errores += "UUID de facturas no coinciden| ";
                                row["TipoError"] += string.Format("{0},UUIDFacturaSAT", PagoConciliadoInfo.Field.UUIDFactura);
                            }

                            if (String.IsNullOrEmpty(errores))
                            {
                                // A clean row becomes OK with template 0, unless SAT reports the
                                // payment cancelled, which gives template 4. A replaced payment
                                // then adds a note to both texts.
                                if (Convert.ToBoolean(row["EstatusPagoSAT"]))
                                {
                                    errores = "Pago Cancelado";
                                    mensajes = errores;
                                    MarcarPlantilla(row, 4);
                                }
                                else
                                {
                                    errores = "OK";
                                    mensajes = errores;
                                    MarcarPlantilla(row, 0);
                                }

                                if (Convert.ToBoolean(row["SustitucionPago"]))
                                {
                                    mensajes += " El pago fue sustituido|";
                                    errores = mensajes;
                                }

                            }
                            else
                            {
                                int DiasRangoPIntervalo0 = (DateTime.Today - Convert.ToDateTime(row["FechaPago"].ToString())).Days;
                                if ((DiasRangoPIntervalo0 <= Rangos[5][1] || Rangos[5][1] == 0) && DiasRangoPIntervalo0 >= Rangos[5][0])
                                {
                                    MarcarPlantilla(row, 6);
                                }
                                else
                                {
                                    MarcarPlantilla(row, 3);
                                }
                            }
                        }
                    }
                    else
                    {
                        //Si la fecha de facturación es mayor o igual a la fecha de la publicación de la disposición entonces pasa a ser obligatoria
                        DateTime FechaFacturacion = Convert.ToDateTime(row["FechaFacturacion"].ToString());
                        // A missing complement counts as mandatory when no publication date is
                        // configured or the invoice date is on or after it. The day count for the
                        // templates then starts at the invoice date.
                        if (FECHA_PUBLICACION == DateTime.MinValue || FechaFacturacion >= FECHA_PUBLICACION)
                        {
                            errores = "No se encontro Complemento de Pago";
                            mensajes = errores;
                            int DiasRangoPIntervalo0 = (DateTime.Today - FechaFacturacion).Days;
                            if ((DiasRangoPIntervalo0 <= Rangos[3][1] || Rangos[3][1] == 0) && DiasRangoPIntervalo0 >= Rangos[3][0])
                            {
                                MarcarPlantilla(row, 4);
                            }
                            else
                            {
                                MarcarPlantilla(row, 1);
                            }

                            if (Convert.ToBoolean(row["EstatusPagoSAT"]))
                            {
                                mensajes = "Pago Cancelado";
                                errores += "| Pago Cancelado";
                                row["ExisteSAT"] = 0;
                            }
                        }
                        else
                        {
                            // Not mandatory: template 999 sets the flags without adding a template
                            // number.
                            row["Obligatorio"] = false;
                            errores = "Complemento no Obligatorio para esta fecha.";
                            mensajes = errores;
                            MarcarPlantilla(row, 999);

                            if (Convert.ToBoolean(row["EstatusPagoSAT"]))
                            {
                                errores += "| Pago Cancelado";
                                mensajes = "Pago Cancelado";
                            }
                        }

                        // A SAT payment UUID combined with an empty ERP payment UUID or invoice
                        // UUID adds a pending note.
                        if (row["UUIDPagoSAT"] != DBNull.Value && !String.IsNullOrEmpty(row["UUIDPagoSAT"].ToString()))
                        {

                            if (row["UUIDPago"] == DBNull.Value || String.IsNullOrEmpty(row["UUIDPago"].ToString()))
                            {
                                errores += "| UUID de Pago/Factura Pendiente.";
                            }
                            else
                            {
                                if (row["UUIDFactura"] == DBNull.Value || String.IsNullOrEmpty(row["UUIDFactura"].ToString()))
                                {
                                    errores += "| UUID de Pago/Factura Pendiente.";
                                }
                            }
                        }

                        if (Convert.ToBoolean(row["EstatusFacturaERPEnSAT"]))
                        {
                            errores += "| Factura Cancelada";
                        }

                    }

                    // The grouping key joins the document number and the SAT payment UUID with no
                    // separator, so P100 and ABC give P100ABC. Rows without a SAT UUID group by
                    // document number alone.
                    row["DocumentopagoUUIDMAESTRA"] = string.Format("{0}{1}", row["NoDocumentoPago"].ToString(), row["UUIDPagoSAT"].ToString());

                    // Manual reconciliation overrides the verdict: a row with wrong data but
                    // FacturaConciliadoManual set is reported as OK, and its TipoError is cleared.
                    if (!Convert.ToBoolean(row["DatosCorrectos"]) && Convert.ToBoolean(row["FacturaConciliadoManual"]))
                    {
                        mensajes = "OK - Conciliado Manualmente por diferencias";
                        errores = "OK";
                        row["TipoError"] = "";
                    }
                    else if (Convert.ToBoolean(row["DatosCorrectos"]) && Convert.ToBoolean(row["FacturaConciliadoManual"]))
                    {
                        //Eliminar Mensajes Pendientes en la tabla CONCILIACIONMANUALREP
                        CLS_ConciliacionManualREP_DAL ConManualDAL = new CLS_ConciliacionManualREP_DAL();
                        // When the data are now correct, a stored FORZADO entry for this payment
                        // is deleted and re-inserted with Id 0 and Accion ELIMINADO AUTOMATICO,
                        // which keeps a record of the automatic removal. This costs one lookup per
                        // matching row.
                        CLS_ConciliacionManualREP_Info ManualInfo = ConManualDAL.GetEntityObjectByNoDocumentoPago(Convert.ToString(row["NoDocumentoPago"]), Convert.ToString(row["UUIDPagoSAT"]), "FORZADO");
                        if (ManualInfo != null && ManualInfo.Id > 0)
                        {
                            ConManualDAL.Delete(ManualInfo.Id);
                            ManualInfo.Id = 0;
                            ManualInfo.Accion = "ELIMINADO AUTOMATICO";
                            ConManualDAL.Insert(ManualInfo);
                        }
                    }

                    row["Mensajes"] = mensajes;
                    row["Errores"] = errores;
                    registro++;
                }

                // The annotated rows are split into grouped headers and invoice details.
                return GetTableWithDetails(datos);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ValidarResultados: {0}", ex.Message));
            }
        }

        private System.Data.DataSet ValidarResultadosConciliacion(ref System.Data.DataTable datos, string tipo)
        {
            // Adds result columns to the procedure's rows, then fills them for each row. Mensajes
            // holds a short verdict, Errores all findings joined with '|', and TipoError pairs of
            // differing ERP and SAT field names. The template list and the MarcarPlantilla flags
            // are set as well, and GetTableWithDetails then splits the rows. The result must
            // contain every column read below, including the SAT and status flags, or the first
            // access throws.
            try
            {
                // CargarRangos also reloads Config, which is why the tolerance and publication
                // date are read right after it. Ranges 3, 4 and 5 are used below, so the
                // configuration must define at least six templates.
                int[][] Rangos = CargarRangos();
                decimal TOLERANCIA_PAGO = 0.0M;
                DateTime FECHA_PUBLICACION = DateTime.MinValue;
                bool Obligatorio = true;
                if (Config != null)
                {
                    TOLERANCIA_PAGO = Config.DiferenciaCantidades;
                    FECHA_PUBLICACION = Config.FechaEntradaVigor;
                }

                datos.Columns.Add("NUM_DOC", typeof(int));
                datos.Columns.Add("Notificar", typeof(bool));
                datos.Columns.Add("Mensajes", typeof(string));
                datos.Columns.Add("DatosCorrectos", typeof(bool));
                datos.Columns.Add("Plantillas", typeof(string));
                datos.Columns.Add("Errores", typeof(string));
                datos.Columns.Add("TipoError", typeof(string));
                datos.Columns.Add("Obligatorio", typeof(bool));
                datos.Columns.Add("DocumentopagoUUIDMAESTRA", typeof(string));

                string errores, mensajes;
                int registro = 0;
                foreach (DataRow row in datos.Rows)
                {
                    if (row["NoDocumentoPago"] == DBNull.Value || row["NoDocumentoPago"] == null || String.IsNullOrEmpty(row["NoDocumentoPago"].ToString()))
                    {
                        row["NoDocumentoPago"] = "Vacio";
                    }

                    row["NUM_DOC"] = registro;
                    mensajes = string.Empty;
                    errores = string.Empty;
                    // Each row starts as correct and mandatory. MarcarPlantilla rewrites
                    // DatosCorrectos, and the later decisions may turn Obligatorio off.
                    row["DatosCorrectos"] = true;
                    row["Obligatorio"] = true;
                    // ExisteSAT from the procedure chooses between comparing a found SAT
                    // complement and judging a missing one.
                    if (Convert.ToBoolean(row["ExisteSAT"]))
                    {

                        DateTime dTemp;
                        // Unreadable ERP dates get the fixed fallback date so the
                        // Convert.ToDateTime calls and day counts below do not throw.
                        if (!(DateTime.TryParse(row["FechaFacturacion"].ToString(), out dTemp)))
                        {
                            row["FechaFacturacion"] = Convert.ToDateTime("2000-01-01");
                        }

                        if (!DateTime.TryParse(row["FechaPago"].ToString(), out dTemp))
                        {
                            row["FechaPago"] = Convert.ToDateTime("2000-01-01");
                        }

                        if (!DateTime.TryParse(row["FechaRegistro"].ToString(), out dTemp))
                        {
                            row["FechaRegistro"] = Convert.ToDateTime("2000-01-01");
                        }

                        // SAT dates are rewritten as yyyy-MM-dd text, or as empty text when
                        // missing, which is the form GetPagos later copies with ToString.
                        row["FechaTimbradoSAT"] = row["FechaTimbradoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["FechaTimbradoSAT"].ToString())) ? Convert.ToDateTime(Convert.ToString(row["FechaTimbradoSAT"])).ToString("yyyy-MM-dd") : "";

                        row["FechaFacturacionSAT"] = row["FechaFacturacionSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["FechaFacturacionSAT"].ToString())) ? Convert.ToDateTime(Convert.ToString(row["FechaFacturacionSAT"])).ToString("yyyy-MM-dd") : "";

                        row["FechaPagoSAT"] = row["FechaPagoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["FechaPagoSAT"].ToString())) ? Convert.ToDateTime(Convert.ToString(row["FechaPagoSAT"])).ToString("yyyy-MM-dd") : "";

                        // All field comparisons need the SAT invoice UUID. Without it the row only
                        // gets the relation error and template 6 or 3.
                        if ((row["UUIDFacturaSAT"] != DBNull.Value) && !String.IsNullOrEmpty(row["UUIDFacturaSAT"].ToString()))
                        {

                            // These raw absolute differences are what the row keeps, unless the
                            // staged payment comparison below overwrites DiferenciaPago.
                            if ((row["ImportePagado"] != DBNull.Value) && row["ImportePagadoSAT"] != DBNull.Value)
                            {
                                decimal ImportePago = Convert.ToDecimal(row["ImportePagado"].ToString());
                                decimal ImportePagoSAT = Convert.ToDecimal(row["ImportePagadoSAT"].ToString());
                                row["DiferenciaPago"] = (Math.Abs(ImportePago - ImportePagoSAT));
                            }

                            if (row["ImporteFactura"] != DBNull.Value && row["ImporteFacturaSAT"] != DBNull.Value)
                            {
                                decimal ImporteFactura = Convert.ToDecimal(row["ImporteFactura"].ToString());
                                decimal ImporteFacturaSAT = Convert.ToDecimal(row["ImporteFacturaSAT"].ToString());
                                row["DiferenciaFactura"] = (Math.Abs(ImporteFactura - ImporteFacturaSAT));
                            }

                            // For tipo P, the company RFC must equal the SAT receiver and the
                            // counterpart RFC the SAT issuer; for other types the roles swap. Each
                            // mismatch, found after trimming and upper-casing both sides, appends
                            // a text to Errores and a field pair to TipoError.
                            if (tipo == "P")
                            {
                                if (row["RFCEmpresa"].ToString().Trim().ToUpper() != row["RFCReceptorSAT"].ToString().Trim().ToUpper())
                                {
                                    mensajes = "Complementos con diferencia";
                                    errores += string.Format("RFC Receptor no coinciden| ");
                                    row["TipoError"] += string.Format("{0},RFCReceptorSAT", PagoConciliadoInfo.Field.RFCEmpresa);
                                }
                                if (row["RFC"].ToString().Trim().ToUpper() != row["RFCEmisorSAT"].ToString().Trim().ToUpper())
                                {
                                    mensajes = "Complementos con diferencia";
                                    errores += string.Format("RFC Proveedor no coinciden| ");
                                    row["TipoError"] += string.Format("{0},RFCEmisorSAT", PagoConciliadoInfo.Field.RFC);
                                }
                            }
                            else
                            {
                                if (row["RFCEmpresa"].ToString().Trim().ToUpper() != row["RFCEmisorSAT"].ToString().Trim().ToUpper())
                                {
                                    mensajes = "Complementos con diferencia";
                                    errores += string.Format("RFC Emisor no coinciden| ");
                                    row["TipoError"] += string.Format("{0},RFCEmisorSAT", PagoConciliadoInfo.Field.RFCEmpresa);
                                }
                                if (row["RFC"].ToString().Trim().ToUpper() != row["RFCReceptorSAT"].ToString().Trim().ToUpper())
                                {
                                    mensajes = "Complementos con diferencia";
                                    errores += string.Format("RFC Cliente no coinciden| ");
                                    row["TipoError"] += string.Format("{0},RFCReceptorSAT", PagoConciliadoInfo.Field.RFC);
                                }
                            }

                            // The payment-currency mismatch is held aside. It is dropped only when
                            // one of the converted comparisons below ends within tolerance, and it
                            // stays when the raw amounts are equal or already within tolerance. It
                            // adds to Errores but never sets Mensajes.
                            string ErroresMontoPago = String.Empty;
                            string ErroresMontoPagoSAT = String.Empty;

                            if (row["Moneda"].ToString().Trim().ToUpper() != row["MonedaSAT"].ToString().Trim().ToUpper())
                            {
                                ErroresMontoPago = "Monedas del Pago no coinciden |";
                                ErroresMontoPagoSAT =  string.Format("{0},MonedaSAT", PagoConciliadoInfo.Field.Moneda);
                            }

                            // A DBNull amount reads as empty text and takes the else branch. That
                            // branch records which side is missing without setting Mensajes.
                            if (!String.IsNullOrEmpty(row["ImportePagado"].ToString()) && !String.IsNullOrEmpty(row["ImportePagadoSAT"].ToString()))
                            {
                                if (row["ImportePagado"].ToString().Trim() != row["ImportePagadoSAT"].ToString().Trim())
                                {
                                    decimal iPagado = Convert.ToDecimal(row["ImportePagado"].ToString().Trim());
                                    decimal iPagadoSAT = Convert.ToDecimal(row["ImportePagadoSAT"].ToString().Trim());
                                    // Stage 1 compares the raw paid amounts, and only a difference
                                    // above TOLERANCIA_PAGO moves on. Each stage stores its
                                    // difference in DiferenciaPago, so the row keeps the last one
                                    // computed.
                                    decimal diff = Math.Abs(iPagado - iPagadoSAT);
                                    row["DiferenciaPago"] = diff;
                                    if (diff > TOLERANCIA_PAGO)
                                    {
                                        // Stage 2 multiplies each side by its payment exchange
                                        // rate, with a blank SAT rate counting as 1. Example: 100
                                        // at rate 1 against 98 with no SAT rate gives a difference
                                        // of 2, still above a tolerance of 1.
                                        decimal TC = Convert.ToDecimal(row["TipoCambio"].ToString().Trim()); //Valor del TC del ERP registrado en el pago
                                        decimal TCSAT = string.IsNullOrEmpty(row["TipoCambioSAT"].ToString()) ? 1 : Convert.ToDecimal(row["TipoCambioSAT"].ToString().Trim()); //Valor del TC del SAT
                                        decimal iPagadoTemp = iPagado * TC;
                                        decimal iPagadoTempSAT = iPagadoSAT * TCSAT;

                                        diff = Math.Abs(iPagadoTemp - iPagadoTempSAT);

                                        row["DiferenciaPago"] = diff;

                                        if (diff > TOLERANCIA_PAGO)
                                        {
                                            // Stage 3 derives a rate from MontoPago divided by the
                                            // paid amount wherever the payment currency differs
                                            // from the invoice currency; an MXN invoice uses 1.
                                            // Otherwise TC keeps its stage-2 value. Example: 100
                                            // paid with MontoPago 1800, against 98 with
                                            // MontoPagoSAT 1800, gives rates of 18 and about
                                            // 18.37. Both sides become 1800 up to rounding, and
                                            // the error is dropped.
                                            decimal CalculatedImportePagado = iPagadoSAT;
                                            string PagoMoneda = Convert.ToString(row["Moneda"]).Trim().ToUpper();
                                            string FactMoneda = Convert.ToString(row["MonedaDR"]).Trim().ToUpper();
                                            string PagoMonedaSAT = Convert.ToString(row["MonedaSAT"]).Trim().ToUpper();
                                            string FactMonedaSAT = Convert.ToString(row["MonedaDRSAT"]).Trim().ToUpper();

                                            if (PagoMoneda != FactMoneda && iPagado != 0)
                                            {
                                                TC = FactMoneda != "MXN" ? Convert.ToDecimal(row["MontoPago"].ToString().Trim()) / iPagado : 1;
                                            }
                                            iPagadoTemp = iPagado * TC;

                                            if (PagoMonedaSAT != FactMonedaSAT)
                                            {
                                                // When the SAT currencies differ and the SAT invoice
                                                // is not in MXN, iPagadoSAT times this rate gives
                                                // back MontoPagoSAT, so the stage compares against
                                                // the SAT payment total.
                                                TCSAT = FactMonedaSAT != "MXN" ? Convert.ToDecimal(Convert.ToString(row["MontoPagoSAT"])) / iPagadoSAT : 1;
                                            }
                                            CalculatedImportePagado = iPagadoSAT * TCSAT;
                                            diff = Math.Abs(iPagadoTemp - CalculatedImportePagado);
                                            row["DiferenciaPago"] = diff;
                                            // Only a stage-3 difference above tolerance becomes an
                                            // error. The row then gets template 5 if the payment
                                            // age falls in range 4, and template 2 otherwise; for
                                            // example, with range 4 set to {30, 0}, a payment 45
                                            // days old gets template 5.
                                            if (diff > TOLERANCIA_PAGO)
                                            {
                                                errores += "Importes pagados no coinciden| ";
                                                row["TipoError"] += string.Format("{0},ImportePagadoSAT", PagoConciliadoInfo.Field.ImportePagado);
                                                mensajes = "Complementos con diferencia";
                                                
                                                int DiasRangoPIntervalo0 = (DateTime.Today - Convert.ToDateTime(row["FechaPago"].ToString())).Days;
                                                if ((DiasRangoPIntervalo0 <= Rangos[4][1] || Rangos[4][1] == 0) && DiasRangoPIntervalo0 >= Rangos[4][0])
                                                {
                                                    MarcarPlantilla(row, 5);
                                                }
                                                else
                                                {
                                                    MarcarPlantilla(row, 2);
                                                }                                                
                                            }
                                            else
                                            {
                                                ErroresMontoPago = String.Empty;
                                                ErroresMontoPagoSAT = String.Empty;
                                            }
                                        }
                                        else
                                        {
                                            ErroresMontoPago = String.Empty;
                                            ErroresMontoPagoSAT = String.Empty;
                                        }
                                    }
                                }
                            }
                            else
                            {
                                if (string.IsNullOrEmpty(row["ImportePagado"].ToString()))
                                {
                                    errores += string.Format("No se cargo el importe pagado ");
                                }

                                if (string.IsNullOrEmpty(row["ImportePagadoSAT"].ToString()))
                                {
                                    errores += string.Format("No se pudo recuperar el importe pagado ");
                                }
                            }                            

                            // The held currency text and its field pair are appended here, after
                            // the amount stages had their chance to clear them.
                            errores += ErroresMontoPago;
                            row["TipoError"] += ErroresMontoPagoSAT;

                            // Invoice amounts are compared only when they differ as text, both are
                            // present and the ERP amount is above zero.
                            if ((row["ImporteFactura"].ToString().Trim() != row["ImporteFacturaSAT"].ToString().Trim()) 
                                && !String.IsNullOrEmpty(row["ImporteFactura"].ToString()) 
                                && !String.IsNullOrEmpty(row["ImporteFacturaSAT"].ToString())
                                && Convert.ToDecimal(row["ImporteFactura"].ToString()) >0)
                            {
                                decimal iFactura = Convert.ToDecimal(row["ImporteFactura"].ToString().Trim());
                                decimal iFacturaSAT = Convert.ToDecimal(row["ImporteFacturaSAT"].ToString().Trim());
                                decimal TCDR = Convert.ToDecimal(row["TipoCambioDR"].ToString().Trim()); //Valor del TC del DR ERP registrado en las facturas
                                // A blank SAT rate counts as 1, while TipoCambioDR from the ERP
                                // must parse as a number.
                                decimal TCDRSAT = String.IsNullOrEmpty(row["TipoCambioDRSAT"].ToString()) ? 1 : Convert.ToDecimal(row["TipoCambioDRSAT"].ToString().Trim()); //Valor del TC del DR del SAT, si es nulo asigna 1

                                //Se multiplica por el tipo de cambio SOLO si este es diferente a 0, si es 0 multiplica por 1, entonces conserva su valor
                                decimal iFacturaTemp = TCDR > 0 ? TCDR * iFactura : iFactura; //Monto del ERP
                                decimal iFacturaSATTemp = TCDRSAT > 0 ? TCDRSAT * iFacturaSAT : iFacturaSAT; //Monto del SAT

                                // An error needs both a converted difference above tolerance and a
                                // raw difference above 10. Example with rate 1 and tolerance 1:
                                // 520 against 500 fails both tests and is reported, while 505
                                // against 500 passes because 5 is not above 10. DiferenciaFactura
                                // keeps the raw difference stored earlier.
                                if (iFacturaTemp != iFacturaSATTemp && (Math.Abs(iFacturaTemp - iFacturaSATTemp) > TOLERANCIA_PAGO) && (Math.Abs(iFactura - iFacturaSAT) >10M))
                                {
                                    mensajes = "Complementos con diferencia";
                                    errores += "Importes de Facturas no coinciden| ";
                                    row["TipoError"] += string.Format("{0},ImporteFacturaSAT", PagoConciliadoInfo.Field.ImporteFactura);
                                }
                            }

                            //Validación del Método de pago
                            if (row["MetodoPagoSAT"] != DBNull.Value && !String.IsNullOrEmpty(row["MetodoPagoSAT"].ToString()))
                            {
                                // A blank ERP payment method is taken as PPD, and the SAT method
                                // must then match exactly after trimming.
                                string metodoPagoERP = "PPD";
                                if (row["MetodoPago"] != DBNull.Value && !String.IsNullOrWhiteSpace(row["MetodoPago"].ToString()))
                                {
                                    metodoPagoERP = Convert.ToString(row["MetodoPago"]).Trim();
                                }

                                if (metodoPagoERP != Convert.ToString(row["MetodoPagoSAT"]).Trim())
                                {
                                    mensajes = "Complementos con diferencia";
                                    errores += "Métodos de pago no coinciden| ";
                                    row["TipoError"] += string.Format("{0},MetodoPagoSAT", PagoConciliadoInfo.Field.MetodoPago);
                                }
                            }


                            // UUIDs are compared after trimming and upper-casing, so case
                            // differences do not count.
                            if (!row["UUIDFactura"].ToString().Trim().ToUpper().Equals(row["UUIDFacturaSAT"].ToString().Trim().ToUpper()))
                            {
                                mensajes = "Complementos con diferencia";
                                errores += "UUID de facturas no coinciden| ";
                                row["TipoError"] += string.Format("{0},UUIDFacturaSAT", PagoConciliadoInfo.Field.UUIDFactura);
                            }
                        }
                        else
                        {
                            mensajes = "Complementos con diferencia";
                            errores += "UUID Factura no se encuentra relacionado|";

                            // Without a SAT invoice UUID, the template depends on the payment age:
                            // 6 inside range 5, and 3 otherwise.
                            int DiasRangoPIntervalo0 = (DateTime.Today - Convert.ToDateTime(row["FechaPago"].ToString())).Days;
                            if ((DiasRangoPIntervalo0 <= Rangos[5][1] || Rangos[5][1] == 0) && DiasRangoPIntervalo0 >= Rangos[5][0])
                            {
                                MarcarPlantilla(row, 6);
                            }
                            else
                            {
                                MarcarPlantilla(row, 3);
                            }
                        }
                        
                        // Mensajes stays empty only when every check passed or the only findings
                        // were currency or missing-amount texts, which append to Errores without
                        // setting Mensajes. Such a row becomes OK with template 0 and keeps those
                        // texts in Errores. For example, a row whose only finding is a
                        // payment-currency mismatch ends with Mensajes OK and the currency text in
                        // Errores.
                        if (String.IsNullOrWhiteSpace(mensajes))
                        {
                            mensajes = "OK";
                            errores = String.IsNullOrWhiteSpace(errores) ? mensajes : errores;
                            MarcarPlantilla(row, 0);

                            // A replaced payment appends a note to Errores and makes Mensajes the
                            // same text.
                            if (Convert.ToBoolean(row["SustitucionPago"]))
                            {
                                errores += " El pago fue sustituido|";
                                mensajes = errores;
                            }
                        }
                        else
                        {
                            //Si la Fecha de Facturación es menor a la fecha de publicación entonces NO ES OBLIGATORIA
                            DateTime FechaFacturacionERP = Convert.ToDateTime(row["FechaFacturacion"].ToString());
                            // An invoice dated before the configured publication date turns the
                            // row into a non-mandatory OK with template 0, which also resets the
                            // flags an earlier template call set. Otherwise template 5 or 2 is
                            // added by payment age, so a row with no SAT invoice UUID can end with
                            // a list such as 3,2.
                            if (Obligatorio && FECHA_PUBLICACION != DateTime.MinValue && FechaFacturacionERP < FECHA_PUBLICACION)
                            {
                                row["Obligatorio"] = false;
                                mensajes = "OK";
                                errores = "Complemento no Obligatorio para esta fecha.";
                                MarcarPlantilla(row, 0);
                            }
                            else
                            {
                                int DiasRangoPIntervalo0 = (DateTime.Today - Convert.ToDateTime(row["FechaPago"].ToString())).Days;
                                if ((DiasRangoPIntervalo0 <= Rangos[4][1] || Rangos[4][1] == 0) && DiasRangoPIntervalo0 >= Rangos[4][0])
                                {
                                    MarcarPlantilla(row, 5);
                                }
                                else
                                {
                                    MarcarPlantilla(row, 2);
                                }
                            }
                        }

                        // A payment cancelled in SAT overrides everything above. Errores and
                        // Mensajes become the cancellation text, and template 4 clears ExisteSAT
                        // and marks the row for notification.
                        if (Convert.ToBoolean(row["EstatusPagoSAT"]))
                        {
                            errores = "Pago Cancelado";
                            mensajes = errores;
                            MarcarPlantilla(row, 4);
                        }


                        // A cancelled invoice replaces Mensajes and is appended to Errores.
                        // Because this runs after the payment check, a row with both cancellations
                        // ends with Mensajes as Factura Cancelada.
                        if (Convert.ToBoolean(row["EstatusFacturaERPEnSAT"]))
                        {
                            mensajes = "Factura Cancelada";
                            errores += " Factura Cancelada|";
                        }

                        // A SAT payment UUID with no ERP invoice UUID adds a pending note and
                        // template 2. As the last template call, its flags win.
                        if (row["UUIDPagoSAT"] != DBNull.Value && !String.IsNullOrEmpty(row["UUIDPagoSAT"].ToString()) && (row["UUIDFactura"] == DBNull.Value || String.IsNullOrEmpty(row["UUIDFactura"].ToString())))
                        {
                            errores += "UUID de Pago/Factura Pendiente|";
                            MarcarPlantilla(row, 2);
                        }
                    }
                    else
                    {
                        //Si la fecha de facturación es mayor o igual a la fecha de la publicación de la disposición entonces pasa a ser obligatoria
                        DateTime FechaFacturacion = Convert.ToDateTime(row["FechaFacturacion"].ToString());
                        // A missing complement is mandatory when no publication date is configured
                        // or the invoice date is on or after it. FechaFacturacion is not
                        // normalised in this branch, so it must already convert to a date. The age
                        // is counted from the invoice date: template 4 inside range 3 and template
                        // 1 otherwise, and both clear ExisteSAT.
                        if (FECHA_PUBLICACION == DateTime.MinValue || FechaFacturacion >= FECHA_PUBLICACION)
                        {
                            errores = "No se encontro Complemento de Pago";
                            mensajes = errores;
                            int DiasRangoPIntervalo0 = (DateTime.Today - FechaFacturacion).Days;
                            if ((DiasRangoPIntervalo0 <= Rangos[3][1] || Rangos[3][1] == 0) && DiasRangoPIntervalo0 >= Rangos[3][0])
                            {
                                MarcarPlantilla(row, 4);
                            }
                            else
                            {
                                MarcarPlantilla(row, 1);
                            }
                        }
                        else
                        {
                            // Not mandatory: template 999 adds no number and leaves ExisteSAT,
                            // DatosCorrectos and Notificar all false.
                            row["Obligatorio"] = false;
                            mensajes = "Complemento no Obligatorio para esta fecha.";
                            errores = mensajes;
                            MarcarPlantilla(row, 999);
                        }

                        // For a cancelled payment, ExisteSAT is forced to 0 again. The
                        // cancellation text replaces Mensajes and is appended to Errores.
                        if (Convert.ToBoolean(row["EstatusPagoSAT"]))
                        {
                            mensajes = "Pago Cancelado";
                            errores += "| Pago Cancelado";
                            row["ExisteSAT"] = 0;
                        }

                        if (Convert.ToBoolean(row["EstatusFacturaERPEnSAT"]))
                        {
                            errores += "| Factura Cancelada";
                        }
                    }
                    
                    // The grouping key joins the document number and the SAT payment UUID with no
                    // separator, so P100 and ABC give P100ABC. All rows with document Vacio and no
                    // SAT UUID share the single key Vacio and become one header.
                    row["DocumentopagoUUIDMAESTRA"] = string.Format("{0}{1}", row["NoDocumentoPago"].ToString(), row["UUIDPagoSAT"].ToString());

                    // If a rule marked the data wrong but the invoice was reconciled manually, the
                    // row is reported OK and TipoError is emptied. GetPagos applies the same
                    // override at payment level.
                    if (!Convert.ToBoolean(row["DatosCorrectos"]) && Convert.ToBoolean(row["FacturaConciliadoManual"]))
                    {
                        mensajes = "OK - Conciliado Manualmente por diferencias";
                        errores = "OK";
                        row["TipoError"] = "";
                    }
                    else if (Convert.ToBoolean(row["DatosCorrectos"]) && Convert.ToBoolean(row["FacturaConciliadoManual"]))
                    {
                        //Eliminar Mensajes Pendientes en la tabla CONCILIACIONMANUALREP
                        CLS_ConciliacionManualREP_DAL ConManualDAL = new CLS_ConciliacionManualREP_DAL();
                        // When the data are now correct, a stored FORZADO entry for this payment
                        // is deleted and re-inserted with Id 0 and Accion ELIMINADO AUTOMATICO,
                        // which keeps a record of the automatic removal.
                        CLS_ConciliacionManualREP_Info ManualInfo = ConManualDAL.GetEntityObjectByNoDocumentoPago(Convert.ToString(row["NoDocumentoPago"]), Convert.ToString(row["UUIDPagoSAT"]), "FORZADO");
                        if (ManualInfo != null && ManualInfo.Id > 0)
                        {
                            ConManualDAL.Delete(ManualInfo.Id);
                            ManualInfo.Id = 0;
                            ManualInfo.Accion = "ELIMINADO AUTOMATICO";
                            ConManualDAL.Insert(ManualInfo);
                        }
                    }

                    // Both texts are written only here, so each branch above can overwrite the
                    // other branches' wording until this point.
                    row["Mensajes"] = mensajes;
                    row["Errores"] = errores;
                    registro++;
                }

                return GetTableWithDetails(datos);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ValidarResultados: {0}", ex.Message));
            }
        }

        private System.Data.DataSet GetTableWithDetails(System.Data.DataTable dt)
        {
            // Turns the flat table, which has one row per invoice, into two tables. Encabezado
            // holds one row per payment key, built by GetPagos. Detalles holds the invoice columns
            // of every row plus the shared keys and flags.
            try
            {
                System.Data.DataSet dsConciliados = new System.Data.DataSet();
                // The copy becomes the detail table while the original is trimmed to header
                // columns, so both start with every column.
                System.Data.DataTable dtdetalles = dt.Copy();
                // Invoice-level columns, named through the Field enumeration. The enum names must
                // equal the column names returned by the procedure.
                List<string> CamposDetalles = new List<string>()
                {
                    { PagoConciliadoInfo.Field.SerieFactura.ToString()},
                    { PagoConciliadoInfo.Field.FolioFactura.ToString()},
                    { PagoConciliadoInfo.Field.UUIDFactura.ToString()},
                    { PagoConciliadoInfo.Field.MonedaDR.ToString()},
                    { PagoConciliadoInfo.Field.TipoCambioDR.ToString()},
                    { PagoConciliadoInfo.Field.Parcialidad.ToString()},
                    { PagoConciliadoInfo.Field.Departamento.ToString()},
                    { PagoConciliadoInfo.Field.ReferenciaERP.ToString()},
                    { PagoConciliadoInfo.Field.FechaRegistro.ToString()},
                    { PagoConciliadoInfo.Field.FechaFacturacion.ToString()},
                    { PagoConciliadoInfo.Field.ImporteFactura.ToString()},
                    { PagoConciliadoInfo.Field.ImportePagado.ToString()},
                    { PagoConciliadoInfo.Field.SaldoFactura.ToString()},
                    { PagoConciliadoInfo.Field.UUIDFacturaSAT.ToString()},
                    { PagoConciliadoInfo.Field.MonedaDRSAT.ToString()},
                    { PagoConciliadoInfo.Field.TipoCambioDRSAT.ToString()},
                    { PagoConciliadoInfo.Field.ImportePagadoSAT.ToString()},
                    { PagoConciliadoInfo.Field.ImporteFacturaSAT.ToString()},
                    { PagoConciliadoInfo.Field.DiferenciaFactura.ToString()},
                    { PagoConciliadoInfo.Field.DiferenciaPago.ToString()},
                    { PagoConciliadoInfo.Field.Mensajes.ToString()},
                    { PagoConciliadoInfo.Field.Errores.ToString()},
                    { PagoConciliadoInfo.Field.TipoError.ToString()},
                    { PagoConciliadoInfo.Field.MetodoPago.ToString()},
                    { PagoConciliadoInfo.Field.MetodoPagoSAT.ToString()},
                    { PagoConciliadoInfo.Field.EstatusFacturaSAT.ToString() },
                    { PagoConciliadoInfo.Field.EstatusFacturaERPEnSAT.ToString() },
                    { PagoConciliadoInfo.Field.SustitucionFactura.ToString() }
                };

                // The columns are copied to an array first because the loop removes columns from
                // dt, and a collection cannot change while it is being enumerated.
                System.Data.DataColumn[] columns = new System.Data.DataColumn[dt.Columns.Count];
                dt.Columns.CopyTo(columns, 0);

                foreach (System.Data.DataColumn column in columns)
                {
                    if (CamposDetalles.Contains(column.ColumnName))
                    {
                        // Invoice columns leave the header table, except Mensajes, Errores and
                        // TipoError. Those stay in both tables so GetPagos can combine them per
                        // payment.
                        if(column.ColumnName != PagoConciliadoInfo.Field.Mensajes.ToString() &&
                            column.ColumnName != PagoConciliadoInfo.Field.Errores.ToString() &&
                            column.ColumnName != PagoConciliadoInfo.Field.TipoError.ToString())
                        {
                            dt.Columns.Remove(column.ColumnName);
                        }
                    }
                    else
                    {
                        // Every other column is removed from the details unless it is one of the
                        // keys and flags listed here, which both tables keep.
                        // DocumentopagoUUIDMAESTRA is among them for the relation in SaveResults.
                        if (column.ColumnName != PagoConciliadoInfo.Field.IdPagoERP.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.NUM_DOC.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.Obligatorio.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.NoDocumentoPago.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.Comentarios.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.ExisteSAT.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.DatosCorrectos.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.ExisteEmpresa.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.EstatusPagoSAT.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.EstatusPagoERPEnSAT.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.CambioEstatus.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.SustitucionPago.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.DocumentopagoUUIDMAESTRA.ToString()
                            && column.ColumnName != PagoConciliadoInfo.Field.FacturaConciliadoManual.ToString()
                            )
                        {
                            dtdetalles.Columns.Remove(column.ColumnName);
                        }
                    }
                }


                // GetPagos collapses the header table to one row per payment key before the pair
                // is returned.
                dsConciliados.Tables.Add(GetPagos(dt));
                dsConciliados.Tables.Add(dtdetalles);
                dsConciliados.Tables[0].TableName = "Encabezado";
                dsConciliados.Tables[1].TableName = "Detalles";

                return dsConciliados;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetTableWithDetails: {0}", ex.Message));
            }
        }

        private System.Data.DataTable GetPagos(System.Data.DataTable dt)
        {
            // Groups the rows by DocumentoPagoUUIDMAESTRA, in the order each key first appears,
            // and builds one header per group. Descriptive fields come from the group's first row,
            // while flags and texts are combined across all its rows.
            try
            {
              
                // The projection captures index and advances it once per group when the result is
                // enumerated. FechaPago must be a non-null DateTime, TipoCambio, MontoPago and
                // MontoPagoSAT non-null doubles, and the flags non-null booleans, because Field<T>
                // on a value type does not accept DBNull.
                int index = 1;
                // ExisteSAT, FacturaConciliadoManual, EstatusPagoSAT, EstatusPagoERPEnSAT and
                // SustitucionPago are true if any row is; DatosCorrectos and Obligatorio only if
                // all are. Mensajes and Errores join the distinct texts with '|', so OK and
                // Complementos con diferencia give OK|Complementos con diferencia. If some row has
                // wrong data and some row was reconciled manually, the manual OK texts and
                // DatosCorrectos true are used instead. NUM_DOC numbers the groups 1, 2, 3 in
                // order.
                return ConvertToDataTable(dt.AsEnumerable().GroupBy(o => new { DocumentoPagoUUIDMAESTRA = o.Field<string>("DocumentoPagoUUIDMAESTRA") }).Select(o => new
                {
                    RFCEmpresa = o.First().Field<string>("RFCEmpresa"),
                    OrigenComprobante = o.First().Field<string>("OrigenComprobante"),
                    TipoComprobante = o.First().Field<string>("TipoComprobante"),
                    NoDocumentoPago = o.First().Field<string>("NoDocumentoPago"),
                    FolioPago = o.First().Field<string>("FolioPago"),
                    SeriePago = o.First().Field<string>("SeriePago"),
                    UUIDPago = o.First().Field<string>("UUIDPago"),
                    Clave = o.First().Field<string>("Clave"),
                    RFC = o.First().Field<string>("RFC"),
                    RazonSocial = o.First().Field<string>("RazonSocial"),
                    FormaPago = o.First().Field<string>("FormaPago"),
                    Moneda = o.First().Field<string>("Moneda"),
                    FechaPago = Convert.ToDateTime(o.First().Field<DateTime>("FechaPago").ToString()),
                    FechaTimbradoSAT = o.First()["FechaTimbradoSAT"].ToString(),
                    FechaFacturacionSAT = o.First()["FechaFacturacionSAT"].ToString(),
                    TipoCambio = Convert.ToDouble(o.First().Field<double>("TipoCambio")),
                    MontoPago = Convert.ToDouble(o.First().Field<double>("MontoPago")),
                    ExisteEmpresa = Convert.ToBoolean(o.First()["ExisteEmpresa"]),
                    UUIDPagoSAT = o.First()["UUIDPagoSAT"].ToString(),
                    FechaPagoSAT = o.First()["FechaPagoSAT"].ToString(),
                    RFCEmisorSAT = o.First().Field<string>("RFCEmisorSAT"),
                    NombreEmisorSAT = o.First().Field<string>("NombreEmisorSAT"),
                    RFCReceptorSAT = o.First().Field<string>("RFCReceptorSAT"),
                    MonedaSAT = o.First().Field<string>("MonedaSAT"),
                    TipoCambioSAT = Convert.ToDouble(o.First()["TipoCambioSAT"]),
                    MontoPagoSAT = Convert.ToDouble(o.First().Field<double>("MontoPagoSAT")),
                    CorreoProveedor = o.First().Field<string>("CorreoProveedor"),
                    Mensajes =  (o.Min(i => i.Field<bool>(PagoConciliadoInfo.Field.DatosCorrectos.ToString())) == false &&  o.Max(i => i.Field<bool>(PagoConciliadoInfo.Field.FacturaConciliadoManual.ToString())) == true) ? "OK - Conciliado Manualmente por diferencias" : string.Join("|", o.Select(i => i.Field<string>("Mensajes")).Distinct()),
                    Errores = (o.Min(i => i.Field<bool>(PagoConciliadoInfo.Field.DatosCorrectos.ToString())) == false && o.Max(i => i.Field<bool>(PagoConciliadoInfo.Field.FacturaConciliadoManual.ToString())) == true) ? "OK" : string.Join("|", o.Select(i => i.Field<string>("Errores")).Distinct()),
                    DatosCorrectos = (o.Min(i => i.Field<bool>(PagoConciliadoInfo.Field.DatosCorrectos.ToString())) == false && o.Max(i => i.Field<bool>(PagoConciliadoInfo.Field.FacturaConciliadoManual.ToString())) == true) ? true : o.Min(i => i.Field<bool>(PagoConciliadoInfo.Field.DatosCorrectos.ToString())),
                    FacturaConciliadoManual = o.Max(i => i.Field<bool>(PagoConciliadoInfo.Field.FacturaConciliadoManual.ToString())),
                    NUM_DOC = index++,
                    ExisteSAT = o.Max(i => i.Field<bool>("ExisteSAT")),
                    Plantillas = o.First().Field<string>("Plantillas"),
                    Notificar = o.First().Field<bool>("Notificar"),
                    Obligatorio = o.Min(i => i.Field<bool>("Obligatorio")),
                    EstatusPagoSAT = o.Max(i => i.Field<bool>(PagoConciliadoInfo.Field.EstatusPagoSAT.ToString())),
                    EstatusPagoERPEnSAT = o.Max(i => i.Field<bool>(PagoConciliadoInfo.Field.EstatusPagoERPEnSAT.ToString())),
                    SustitucionPago = o.Max(i => i.Field<bool>(PagoConciliadoInfo.Field.SustitucionPago.ToString())),
                    DocumentopagoUUIDMAESTRA = o.First().Field<string>(PagoConciliadoInfo.Field.DocumentopagoUUIDMAESTRA.ToString())
                }));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetPagos: {0}", ex.Message));
            }
        }


        private DataTable ConvertToDataTable<TSource>(IEnumerable<TSource> source)
        {
          
            // Builds one column per public property of TSource, named and typed as the property.
            // It then adds one row per element, with the values read from the same property array
            // so they line up with the columns. Here it receives the anonymous type built by
            // GetPagos.
            PropertyInfo[] props = typeof(TSource).GetProperties();
            DataTable dt = new DataTable();
            dt.Columns.AddRange(props.Select(p => new DataColumn(p.Name, p.PropertyType)).ToArray());
            // ToList materialises the source, which is when GetPagos' projection and its index
            // counter run.
            source.ToList().ForEach(i =>
                dt.Rows.Add(props.Select(p => p.GetValue(i, null)).ToArray())
            );
            return dt;
        }

        /// <summary>
        /// Obtiene un datatable con el resultado de la ejecución de un procedimiento almacenado.
        /// </summary>
        /// <param name="Procedure">Nombre del procedimiento</param>
        /// <param name="Parameters">parametros del procedimiento</param>
        /// <returns>tabla con resultados</returns>
        public System.Data.DataTable GetDatatableStoreProcedure(string Procedure, Hashtable Parameters)
        {
            // Runs any named procedure on this instance's ConnectionString and returns its table.
            // A null or empty name returns null without a database call.
            try
            {
                if (!String.IsNullOrEmpty(Procedure))
                {
                   return SqlHelper.GetTableFromStoredProcedure(Procedure, Parameters, this.ConnectionString, 3600);
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetDatatableStoreProcedure: {0}", ex.Message));
            }
        }

        private int[][] CargarRangos()
        {
            // Reloads Config from the database and returns one {DiasMinimo, DiasMaximo} pair per
            // configured template, indexed by the template's position. Validation reads positions
            // 3, 4 and 5 and treats a maximum of 0 as having no upper limit.
            try
            {
                // This assignment replaces the Config set by the constructor, so the tolerance and
                // publication date must be read only after this call.
                this.Config = new CLS_ConfigERP_DAL().GetEntityObjectTopOne();
                int[][] IntervalDays = new int[this.Config.Plantillas.Count][];
                for (int i = 0; i < this.Config.Plantillas.Count; i++)
                {
                    IntervalDays[i] = new int[] { this.Config.Plantillas[i].DiasMinimo, this.Config.Plantillas[i].DiasMaximo }; //Se usa array[][]
                }
                return IntervalDays;
            }
            catch (Exception)
            {
                // Any failure, including a missing configuration, is reported with this fixed
                // text, and the caught exception is discarded.
                throw new Exception("Fallo al cargar las configuraciones");
            }
        }

        private void MarcarPlantilla(System.Data.DataRow row, int numero)
        {
            // Records a template number on the row and sets its notification flags. Each call
            // first resets Notificar to false, ExisteSAT to true and DatosCorrectos to true, and
            // then the case may change them. The last call therefore decides the flags, while
            // Plantillas accumulates numbers.
            try
            {
                row["Notificar"] = false;
                row["ExisteSAT"] = true;
                row["DatosCorrectos"] = 1;

                // A comma separates the new number from any earlier ones. Example: Plantillas
                // holding 3, followed by a call with 2, becomes 3, then 3,2, after which the final
                // trim leaves 3,2.
                if (!String.IsNullOrEmpty(row["Plantillas"].ToString()))
                {
                    row["Plantillas"] += ",";
                }

                // 0 has no case, so it only applies the reset flags and leaves Plantillas
                // unchanged, because the trim below removes the separator added above.
                switch (numero)
                {
                    // Templates 1 and 4, used for a missing complement or a cancelled payment,
                    // also clear ExisteSAT, while 2, 3, 5 and 6 keep it true. All six set
                    // Notificar and clear DatosCorrectos.
                    case 1:
                        row["Plantillas"] += "1,";
                        row["Notificar"] = true;
                        row["ExisteSAT"] = false;
                        row["DatosCorrectos"] = false;
                        break;
                    case 2:
                        row["Plantillas"] += "2,";
                        row["Notificar"] = true;
                        row["DatosCorrectos"] = false;
                        break;
                    case 3:
                        row["Plantillas"] += "3,";
                        row["Notificar"] = true;
                        row["DatosCorrectos"] = false;
                        break;
                    case 4:
                        row["Plantillas"] += "4,";
                        row["Notificar"] = true;
                        row["ExisteSAT"] = false;
                        row["DatosCorrectos"] = false;
                        break;
                    case 5:
                        row["Plantillas"] += "5,";
                        row["Notificar"] = true;
                        row["DatosCorrectos"] = false;
                        break;
                    case 6:
                        row["Plantillas"] += "6,";
                        row["Notificar"] = true;
                        row["DatosCorrectos"] = false;
                        break;
                    case 999: //Para compatibilidad, Conciliación no valida la regla.
                        // 999 adds no number and marks the row as neither found nor correct,
                        // without notification.
                        row["ExisteSAT"] = false;
                        row["DatosCorrectos"] = false;
                        break;
                }

                // The trailing comma is trimmed each time, and the next call adds a separator
                // before appending.
                if (!String.IsNullOrEmpty(row["Plantillas"].ToString()))
                {
                    row["Plantillas"] = row["Plantillas"].ToString().Remove(row["Plantillas"].ToString().Length - 1, 1);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("marcarPlantilla: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene la especificación del pago ID, UUIDPago
        /// </summary>
        public System.Data.DataTable getPago(string NoDocumentoPago, string UUIDPago)
        {
            // Returns the document number, SAT payment UUID, Mensajes and ErroresPago of the
            // headers matching both the document number and the SAT payment UUID. A blank document
            // number returns null. A null UUIDPago is written as '' and so matches only headers
            // whose UUIDPagoSAT is empty text.
            try
            {
                if (String.IsNullOrWhiteSpace(NoDocumentoPago))
                {
                    return null;
                }

                StringBuilder sbSelect = new StringBuilder();
                sbSelect.AppendLine(string.Format("SELECT {0}, {1}, {2}, {3} ", PagoConciliadoInfo.Field.NoDocumentoPago,
                    PagoConciliadoInfo.Field.UUIDPagoSAT,
                    PagoConciliadoInfo.Field.Mensajes,
                    PagoConciliadoInfo.Field.ErroresPago));

                sbSelect.AppendLine(string.Format("FROM {0} ENC",
                    this.HeaderTableName));

                sbSelect.AppendLine(string.Format("WHERE {0} > 0 AND {1} = '{2}' AND {3} = '{4}' ",
                    PagoConciliadoInfo.Field.NUM_DOC,
                    PagoConciliadoInfo.Field.NoDocumentoPago,
                    EscapeSqlValue(NoDocumentoPago),
                    PagoConciliadoInfo.Field.UUIDPagoSAT,
                    EscapeSqlValue(UUIDPago)));

                return SqlHelper.ExecuteDatatable(sbSelect.ToString(), this.ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("getPago: {0}",ex.Message));
            }
        }

        /// <summary>
        /// Obtiene el encabezado y detalle del pago relacionado al UUIDPago y NoDocPago para validar si no existe un mensaje/error de notificación pendiente
        /// </summary>
        /// <param name="NoDocumentoPago">No. Documento Pago</param>
        /// <param name="UUIDPago">UUID Pago</param>
        /// <returns>Tabla encabezado y detalle del pago</returns>
        public System.Data.DataTable getFacturasPago(string NoDocumentoPago, string UUIDPago)
        {
            // Returns the invoices of one payment that are still marked DatosCorrectos = 0, with
            // their messages, errors and TipoError. An empty result means no invoice of that
            // payment is pending, and a blank document number returns null.
            try
            {
                if (String.IsNullOrWhiteSpace(NoDocumentoPago))
                {
                    return null;
                }

                StringBuilder sbSelect = new StringBuilder();
                sbSelect.AppendLine(string.Format("SELECT ENC.{0}, DET.{1}, DET.{2}, DET.{3}, DET.{4}",
                    PagoConciliadoInfo.Field.NoDocumentoPago,
                    PagoConciliadoInfo.Field.UUIDFactura,
                    PagoConciliadoInfo.Field.Mensajes,
                    PagoConciliadoInfo.Field.Errores,
                    PagoConciliadoInfo.Field.TipoError));

                sbSelect.AppendLine(string.Format("FROM {0} ENC", this.HeaderTableName));

                sbSelect.AppendLine(string.Format("INNER JOIN {0} DET ON ENC.NUM_DOC = DET.NUM_DOC", this.DetailTableName));

                sbSelect.AppendLine(string.Format("WHERE ENC.{0} > 0 AND DET.{1} > 0 AND ENC.{2} = '{3}' AND ENC.{4} = '{5}' AND DET.{6} = 0 ",
                    PagoConciliadoInfo.Field.NUM_DOC,
                    PagoConciliadoInfo.Field.NUM_DOC,
                    PagoConciliadoInfo.Field.NoDocumentoPago,
                    EscapeSqlValue(NoDocumentoPago),
                    PagoConciliadoInfo.Field.UUIDPagoSAT,
                    EscapeSqlValue(UUIDPago),
                    PagoConciliadoInfo.Field.DatosCorrectos));

                return SqlHelper.ExecuteDatatable(sbSelect.ToString(), this.ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("getPago: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Marca el pago como forzado (o lo desmarca, Manual falso) y actualiza los estatus de SAT NotificarSAT y Mensajes
        /// </summary>
        public int ActualizarMensajesREPConciliado(string NoDocumentoPago, string UUIDPago, string Mensaje, string Errores, string EstatusSAT, string EstatusDatosCorrectos, bool Manual = true)
        {
            // Rewrites the messages and flags of the headers matching the document number and SAT
            // payment UUID, and sets PagoConciliadoManual to 1, or to 0 when Manual is false. It
            // returns 1 whenever the statement runs, even if no row matched.
            try
            {
                StringBuilder sbUpdate = new StringBuilder();
                sbUpdate.AppendLine(string.Format("UPDATE {0} SET ", this.HeaderTableName));
                sbUpdate.AppendLine(string.Format("{0} = '{1}', ", PagoConciliadoInfo.Field.Mensajes ,EscapeSqlValue(Mensaje)));
                sbUpdate.AppendLine(string.Format("{0} = '{1}', ", PagoConciliadoInfo.Field.ErroresPago, EscapeSqlValue(Errores)));
                // The status values are sent as quoted text into the flag columns, so they must be
                // text SQL Server converts to bit, such as 1, 0, true or false.
                sbUpdate.AppendLine(string.Format("{0} = '{1}', ", PagoConciliadoInfo.Field.ExisteSAT ,EscapeSqlValue(EstatusSAT)));
                sbUpdate.AppendLine(string.Format("{0} = '{1}', ", PagoConciliadoInfo.Field.DatosCorrectos, EscapeSqlValue(EstatusDatosCorrectos)));
                sbUpdate.AppendLine(string.Format("{0} = {1} ", PagoConciliadoInfo.Field.PagoConciliadoManual, Manual ? 1 : 0));

                sbUpdate.AppendLine(string.Format("WHERE {0} > 0 AND {1} = '{2}' AND {3} = '{4}' ",
                    PagoConciliadoInfo.Field.NUM_DOC,
                    PagoConciliadoInfo.Field.NoDocumentoPago,
                    EscapeSqlValue(NoDocumentoPago),
                    PagoConciliadoInfo.Field.UUIDPagoSAT,
                    EscapeSqlValue(UUIDPago)));

                SqlHelper.ExecuteScalar(sbUpdate.ToString(), this.ConnectionString);

                return 1;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ActualizarMensajesPagoConciliado: {0}", ex.Message));
            }
        }

        public int ActualizarMensajesFacturaREPConciliado(string NoDocumentoPago, string UUIDPago, string UUIDFactura, string Mensaje, string Errores, string EstatusSAT, string EstatusDatosCorrectos)
        {
            // Updates one invoice of one payment, located by document number and SAT payment UUID
            // on the header and by UUIDFactura on the detail. It writes the texts and flags,
            // clears TipoError and always sets FacturaConciliadoManual to 1. It returns 1 whenever
            // the statement runs.
            try
            {
                StringBuilder sbUpdate = new StringBuilder();
                sbUpdate.AppendLine("UPDATE DET SET");
                sbUpdate.AppendLine(string.Format("{0} = '{1}', ", PagoConciliadoInfo.Field.Mensajes, EscapeSqlValue(Mensaje)));
                sbUpdate.AppendLine(string.Format("{0} = '{1}', ", PagoConciliadoInfo.Field.Errores, EscapeSqlValue(Errores)));
                sbUpdate.AppendLine(string.Format("{0} = NULL, ", PagoConciliadoInfo.Field.TipoError));
                sbUpdate.AppendLine(string.Format("{0} = '{1}', ", PagoConciliadoInfo.Field.DatosCorrectos, EscapeSqlValue(EstatusDatosCorrectos)));
                sbUpdate.AppendLine(string.Format("{0} = '{1}', ", PagoConciliadoInfo.Field.ExisteSAT, EscapeSqlValue(EstatusSAT)));
                // When a later reconciliation returns this flag, the validation reports the
                // invoice as OK even if its data still differ.
                sbUpdate.AppendLine(string.Format("{0} = 1 ", PagoConciliadoInfo.Field.FacturaConciliadoManual));
                sbUpdate.AppendLine(string.Format("FROM {0} ENC", this.HeaderTableName));
                sbUpdate.AppendLine(string.Format("INNER JOIN {0} DET ON DET.{1} = ENC.{2}",
                    this.DetailTableName,
                    PagoConciliadoInfo.Field.NUM_DOC,
                    PagoConciliadoInfo.Field.NUM_DOC));
                sbUpdate.AppendLine(string.Format("WHERE ENC.{0} > 0 AND DET.{1} > 0 AND ENC.{2} = '{3}' AND DET.{5} = '{6}' AND ENC.{7} = '{8}' ",
                    PagoConciliadoInfo.Field.NUM_DOC,
                    PagoConciliadoInfo.Field.NUM_DOC,
                    PagoConciliadoInfo.Field.NoDocumentoPago,
                    EscapeSqlValue(NoDocumentoPago),
                    PagoConciliadoInfo.Field.DatosCorrectos,
                    PagoConciliadoInfo.Field.UUIDFactura,
                    EscapeSqlValue(UUIDFactura),
                    PagoConciliadoInfo.Field.UUIDPagoSAT,
                    EscapeSqlValue(UUIDPago)));

                SqlHelper.ExecuteScalar(sbUpdate.ToString(), this.ConnectionString);

                return 1;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ActualizarMensajesPagoConciliado: {0}", ex.Message));
            }
        }

        private void SaveResults(System.Data.DataSet result)
        {
            // Writes Encabezado and Detalles into the book. Each header gets the next folio-based
            // NUM_DOC and its invoices inherit it. Rows are bulk copied in batches of up to 1000
            // headers, with headers before invoices.
            try
            {
                // The control columns are added so ImportRow can carry the values set below into
                // the book schemas.
                this.AddColumnsControl(result.Tables[0]);
                this.AddColumnsControl(result.Tables[1]);
                // With constraints on by default, the relation requires a unique
                // DocumentopagoUUIDMAESTRA in the header table, which GetPagos ensures by grouping
                // on it. Both tables come from the same rows, so every invoice key has a header.
                DataRelation DataRelationShip = new DataRelation("Facturas", result.Tables[0].Columns[PagoConciliadoInfo.Field.DocumentopagoUUIDMAESTRA.ToString()], result.Tables[1].Columns[PagoConciliadoInfo.Field.DocumentopagoUUIDMAESTRA.ToString()]);
                result.Relations.Add(DataRelationShip);

                int NUM_DOC = 0;
                CLS_gMaestraSAT_DAL gMDAL = new CLS_gMaestraSAT_DAL();
                // The starting number comes from the folio store, and each header's number is this
                // value plus its position within the batch.
                NUM_DOC = gMDAL.GetFolioOnly(BookName);
                CLS_gMaestraSAT_BAL gMSAT = new CLS_gMaestraSAT_BAL();
                // Empty tables with the book's header and detail layouts. ImportRow copies into
                // them the values of the columns they share with the result rows.
                System.Data.DataTable dtheader = gMSAT.GetTableSchema(BookName, "1");
                System.Data.DataTable dtdetails = gMSAT.GetTableSchema(BookName, "2");
                var MensajesBook = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book();
                // The book's Id is stamped into CVE_BLOQ of every row.
                CLS_BookInfo ResultsBook = MensajesBook.GetBook(BookName);

                int inserts = 0;
                int batchSize = 1000;
                int registro = 0;
                foreach (System.Data.DataRow headerRow in result.Tables["Encabezado"].Rows)
                {
                     this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Importando Pagos: {0} de {1}", registro,result.Tables["Encabezado"].Rows.Count) });
                    
                        // Aqui inserto en la tabla real y vacio mi datatable
                        if (inserts < batchSize)
                        {
                            // The Vacio marker set during validation is turned back into an empty
                            // document number before storing.
                            if (Convert.ToString(headerRow[PagoConciliadoInfo.Field.NoDocumentoPago.ToString()]) == "Vacio")
                            {
                                headerRow[PagoConciliadoInfo.Field.NoDocumentoPago.ToString()] = string.Empty;
                            }

                            headerRow["CVE_BLOQ"] = ResultsBook.Id;
                            headerRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            headerRow["USUARIO"] = gUsuario.Iniciales;
                            headerRow["NUMDOCPADRE"] = 0;
                            headerRow["BLQPADRE"] = 0;
                            headerRow["CONT_ENC"] = 1;
                            // Headers in one batch get consecutive numbers from the folio read
                            // before the batch. Example: with a folio of 500, the first three
                            // headers get 500, 501 and 502.
                            headerRow["NUM_DOC"] = NUM_DOC + inserts;
                            dtheader.ImportRow(headerRow);

                            int Detalles = 0;
                            // Child rows come through the DocumentopagoUUIDMAESTRA relation and
                            // take the header's new NUM_DOC, which links them in the stored
                            // tables.
                            foreach (System.Data.DataRow detailRow in headerRow.GetChildRows(DataRelationShip))
                            {
                                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = string.Format("Importando Pago: {0} de {1}", registro,result.Tables["Encabezado"].Rows.Count), MssgDet = string.Format("Importando Facturas: {0}", ++Detalles) });
                                detailRow["CVE_BLOQ"] = ResultsBook.Id;
                                detailRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                detailRow["USUARIO"] = gUsuario.Iniciales;
                                detailRow["NUMDOCPADRE"] = 0;
                                detailRow["BLQPADRE"] = 0;
                                detailRow["CONT_ENC"] = 1;
                                detailRow["NUM_DOC"] = headerRow["NUM_DOC"];
                                dtdetails.ImportRow(detailRow);

                                Thread.Sleep(1);
                            }
                            
                            Thread.Sleep(1);
                            inserts++;
                        }

                        // A batch is flushed when it reaches batchSize or at the last header;
                        // registro counts from 0, so registro+1 equals the row count on the last
                        // header. An empty Encabezado never enters the loop, so nothing is
                        // flushed.
                        if (inserts == batchSize || result.Tables["Encabezado"].Rows.Count == registro+1)
                        {
                            //Incrementar el contador de los registros insertados
                            NUM_DOC = inserts;
                            // The folio store receives the number of headers in this batch. The
                            // folio is then re-read so the next batch's numbers continue from the
                            // stored value.
                            gMDAL.GetFolio(BookName, NUM_DOC);

                            NUM_DOC = gMDAL.GetFolioOnly(BookName);
                            this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Guardando Pagos") });
                            // Headers and invoices are written in separate InsertBulk calls, and
                            // each call commits its own transaction.
                            this.InsertBulk(ref dtheader, dtheader, this.HeaderTableName);
                            this.CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Guardando Facturas") });
                            this.InsertBulk(ref dtdetails, dtdetails, this.DetailTableName);
                            // InsertBulk cleared both tables, so the next batch starts empty and
                            // inserts restarts at 0.
                            inserts = 0;
                        }

                    registro++;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SaveResults: {0}", ex.Message));
            }
        }

        private void AddColumnsControl(System.Data.DataTable dt)
        {
            // Adds the book's bookkeeping columns, with no values. SaveResults fills CVE_BLOQ,
            // FHA_ALTA, USUARIO, NUMDOCPADRE, BLQPADRE and CONT_ENC, while CVE_ENC, FHA_CAMBIO,
            // ULTIMOUSR and ACTUALIZADO stay empty. A second call on the same table throws for
            // duplicate names.
            dt.Columns.Add("CVE_ENC", typeof(int));
            dt.Columns.Add("CVE_BLOQ", typeof(int));
            dt.Columns.Add("FHA_ALTA", typeof(DateTime));
            dt.Columns.Add("FHA_CAMBIO", typeof(DateTime));
            dt.Columns.Add("USUARIO", typeof(string));
            dt.Columns.Add("ULTIMOUSR", typeof(string));
            dt.Columns.Add("ACTUALIZADO", typeof(bool));
            dt.Columns.Add("NUMDOCPADRE", typeof(int));
            dt.Columns.Add("BLQPADRE", typeof(int));
            dt.Columns.Add("CONT_ENC", typeof(int));
        }

        private string InsertBulk(ref System.Data.DataTable dt, System.Data.DataTable schema, string BookName)
        {
            // Bulk copies dt into the named table inside one transaction, mapping each schema
            // column to the column of the same name, and clears dt afterwards. The BookName
            // parameter here is the destination table name, not the book key.
            try
            {
                using (SqlConnection cn = new SqlConnection(this.ConnectionString))
                {
                    cn.Open();
                    using (SqlTransaction tran = cn.BeginTransaction())
                    {
                        using (SqlBulkCopy bulk = new SqlBulkCopy(cn, SqlBulkCopyOptions.Default, tran))
                        {
                            bulk.DestinationTableName = BookName;
                            // A BatchSize equal to the row count sends the whole table as one
                            // batch. With no rows it is 0, which SqlBulkCopy also treats as a
                            // single batch.
                            bulk.BatchSize = dt.Rows.Count;
                            // BulkCopyTimeout is measured in seconds.
                            bulk.BulkCopyTimeout = 9999;
                            // Any schema column missing from dt is added empty so its mapping has
                            // a source. Both callers pass the same table as dt and schema, so
                            // every column already exists.
                            foreach (System.Data.DataColumn col in schema.Columns)
                            {
                                bulk.ColumnMappings.Add(col.ColumnName, col.ColumnName);
                                if (!dt.Columns.Contains(col.ColumnName))
                                {
                                    dt.Columns.Add(col.ColumnName, col.DataType);
                                }
                            }
    
                            try
                            {
                                // The commit happens only after the whole write succeeds. On
                                // failure the transaction is rolled back and the error rethrown
                                // with the method prefix, so none of this call's rows are kept.
                                bulk.WriteToServer(dt);
                                tran.Commit();
                            }
                            catch (Exception ex)
                            {
                                tran.Rollback();
                                throw new Exception(string.Format("InsertBulk: {0}",ex.Message));
                            }
                            bulk.Close();
                        }
                    }
                    cn.Close();
                }
                // Clearing through the ref parameter empties the caller's table for the next
                // batch.
                dt.Clear();
                return string.Empty;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("InsertBulk: {0}", ex.Message));
            }
        }

        public DataTable GetStatusProveedorByRFC(string RFC, decimal tolerancia)
        {
            // For one RFC, compares the total MontoPago of all its payments with the ImportePagado
            // of invoices on payments still marked ExisteSAT = 0. The pending percentage is
            // labelled CORRECTO when below tolerancia, and PENDIENTE otherwise. Example: totals of
            // 10000 and 250 give 2.5, which is CORRECTO for a tolerancia of 5.
            try
            {
                if (!String.IsNullOrEmpty(this.HeaderTableName))
                {
                    StringBuilder sbQuery = new StringBuilder();
                    sbQuery.AppendLine("SELECT RFC, SUM(MontoPago) AS TOTAL_MONTOPAGO ");
                    sbQuery.AppendLine("INTO #MONTOSPAGOS ");
                    sbQuery.AppendLine($"FROM {this.HeaderTableName} ");
                    sbQuery.AppendLine($"WHERE RFC = '{EscapeSqlValue(RFC)}' GROUP BY RFC; ");

                    // Only payments with ExisteSAT = 0 count toward the pending amount.
                    sbQuery.AppendLine("SELECT PAGO.RFC, SUM(FACTURA.ImportePagado) AS TOTAL_IMPORTEPAGADO ");
                    sbQuery.AppendLine("INTO #MONTOSDOCTOS ");
                    sbQuery.AppendLine($"FROM {this.HeaderTableName} PAGO ");
                    sbQuery.AppendLine($"INNER JOIN {this.DetailTableName} FACTURA ON PAGO.NUM_DOC = FACTURA.NUM_DOC ");
                    sbQuery.AppendLine("WHERE PAGO.ExisteSAT = 0 ");
                    sbQuery.AppendLine($" AND PAGO.RFC = '{EscapeSqlValue(RFC)}' ");
                    sbQuery.AppendLine("GROUP BY PAGO.RFC; ");

                    sbQuery.AppendLine("SELECT ");
                    sbQuery.AppendLine("#MONTOSPAGOS.RFC,");
                    sbQuery.AppendLine("#MONTOSPAGOS.TOTAL_MONTOPAGO AS MONTOTOTAL, ");
                    sbQuery.AppendLine("#MONTOSDOCTOS.TOTAL_IMPORTEPAGADO AS MONTOPENDIENTE, ");
                    // The percentage is rounded to two decimals, and that rounded value is what
                    // gets compared with tolerancia.
                    sbQuery.AppendLine("ROUND(CAST((#MONTOSDOCTOS.TOTAL_IMPORTEPAGADO / #MONTOSPAGOS.TOTAL_MONTOPAGO) *  100 AS FLOAT), 2) AS [% PENDIENTE], ");
                    sbQuery.AppendLine("CASE ");
                    sbQuery.AppendLine($"WHEN ROUND(CAST((#MONTOSDOCTOS.TOTAL_IMPORTEPAGADO / #MONTOSPAGOS.TOTAL_MONTOPAGO) *  100 AS FLOAT), 2) < {tolerancia} THEN 'CORRECTO' ");
                    sbQuery.AppendLine("ELSE 'PENDIENTE' ");
                    sbQuery.AppendLine("END AS PORCENTAJE ");
                    sbQuery.AppendLine("FROM #MONTOSPAGOS ");
                    // The inner join drops the RFC when it has no pending invoices, so an RFC
                    // whose payments are all found in SAT returns an empty table rather than a 0
                    // percentage.
                    sbQuery.AppendLine("INNER JOIN #MONTOSDOCTOS ON #MONTOSDOCTOS.RFC = #MONTOSPAGOS.RFC;");
                    sbQuery.AppendLine("DROP TABLE #MONTOSDOCTOS;");
                    sbQuery.AppendLine("DROP TABLE #MONTOSPAGOS;");

                    return SqlHelper.ExecuteDatatable(sbQuery.ToString(), this.ConnectionString);
                }
                else
                {
                    // Without a header table name the method raises an error naming the book, and
                    // the catch below rethrows only the message.
                    throw new Exception($"No encontré la tabla de encabezado del book [{BookName}].");
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"{ex.Message}");
            }
        }
    }
}
