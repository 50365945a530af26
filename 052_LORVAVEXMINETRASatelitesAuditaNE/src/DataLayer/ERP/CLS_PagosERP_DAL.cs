/*
 * Stores, deletes and reports ERP payment records held in the header table of the "PagosERP" book,
 * and reconciles them against the SAT-side columns that the report stored procedures return.
 * Single records go through the book helpers InsertinBook and UpdateinBook. Bulk imports first
 * delete the rows they will replace, then collect up to 1000 rows at a time in a schema-shaped
 * DataTable and write each batch with SqlBulkCopy, numbering NUM_DOC from the book's folio.
 * CargarReporte runs usp_RPT_PAGOS_ERP, has procesarResultado stamp each row with messages,
 * template flags and validation flags, and then splits the rows into header and detail tables
 * linked by NoDocumentoPago. The class also installs its report procedures from embedded scripts
 * and can rebuild the global CONFIG connection strings for a chosen project.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using System.Data.SqlClient;
using System.Data;
using System.Collections;
using System.Text;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.EVRERA.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
    /// <summary>
    /// Data-access class for the PagosERP book. Config, rangosPlantillas and IdPagosERP are
    /// instance fields that later calls overwrite: each report replaces the configuration and
    /// ranges, and each import moves the NUM_DOC base. Calls that share one instance therefore see
    /// each other's last values. Methods that query the header table need HeaderTableName, which
    /// only the constructor sets.
    /// </summary>
    public class CLS_PagosERP_DAL
    {
        #region variables
        /// <summary>
        /// Key for everything tied to this book: the header table lookup, the book record, the
        /// folio counter and the bulk-insert schema. If it changes, all of them point at a
        /// different book together.
        /// </summary>
        public const string BookName = "PagosERP";
        public string ConnectionString { get; set; }
        /// <summary>
        /// Used by the constructor to resolve HeaderTableName from BookName. No other member of
        /// this class reads it.
        /// </summary>
        public CLS_MAESTRA MaestraDAL;

        /// <summary>
        /// Resolved once in the constructor and used unquoted in every hand-built query and as the
        /// SqlBulkCopy destination. It stays null when CONFIG had no connection string. Guarded
        /// methods then return 0 or int.MinValue, or throw, depending on the method.
        /// </summary>
        private string HeaderTableName;
        /// <summary>
        /// Starts as a default instance, and CargarRangos replaces it with the stored top-one
        /// configuration before each report. procesarResultado reads DiferenciaCantidades as the
        /// amount tolerance and FechaEntradaVigor as the date from which a payment complement is
        /// required.
        /// </summary>
        private CLS_ConfigERPInfo Config;
        /// <summary>
        /// One pair {DiasMinimo, DiasMaximo} per configured template, in the configuration's order,
        /// rebuilt by CargarRangos. A maximum of 0 means the range has no upper bound.
        /// procesarResultado reads entries 3, 4 and 5, so those branches need at least six
        /// configured templates.
        /// </summary>
        private int[][] rangosPlantillas;
        /// <summary>
        /// Receives progress events during the bulk imports. Both ImportBulk methods call FireEvent
        /// on it without a null check, so it must be set before either of them is called.
        /// </summary>
        public CLS_BackgroundCallBack CallBack { get; set; }

        /// <summary>
        /// Book record loaded in the constructor. AddRow stamps its Id into CVE_BLOQ of every
        /// imported row.
        /// </summary>
        private LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo BookInfo;
        /// <summary>
        /// Base NUM_DOC for the batch being built during an import. AddRow adds the row's position
        /// within the batch to it, and the import loop re-reads it from the folio after each batch
        /// is written.
        /// </summary>
        private int IdPagosERP;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book BookBAL;

        #endregion
        /// <summary>
        /// The whole setup runs only when the global system connection string is already set.
        /// Otherwise every field stays null, and callers must run VerifySelectProject, or set
        /// CONFIG themselves, before creating an instance.
        /// </summary>
        public CLS_PagosERP_DAL()
        {
            if (!String.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
                this.MaestraDAL = new CLS_MAESTRA();
                // HeaderTableName has to be resolved before any hand-built query runs, because
                // those queries put it directly after FROM.
                this.HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                this.Config = new CLS_ConfigERPInfo();
                this.BookBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book();
                this.BookInfo = BookBAL.GetBook(BookName);
            }
        }

        #region CRUD

        /// <summary>
        /// Maps each property of the entity to a named, typed field and lets InsertinBook write the
        /// record. The return value is whatever InsertinBook returns. A null argument is rejected,
        /// and every failure is rethrown with the "Insert: " prefix.
        /// </summary>
        public int Insert(CLS_PagosERPInfo PagosERPInfo)
        {
            try
            {
                if (PagosERPInfo != null)
                {
                    List<CLS_FieldValues> EncabezadoValores = new List<CLS_FieldValues>();
                    // Field names must match the book's column names exactly. Update builds the
                    // same list in the same order, so a column added here must be added there as
                    // well.
                    EncabezadoValores.Add(new CLS_FieldValues("Version", PagosERPInfo.Version, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("RFCEmisor", PagosERPInfo.RFCEmisor, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("OrigenComprobante", PagosERPInfo.OrigenComprobante, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("TipoComprobante", PagosERPInfo.TipoComprobante, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("NoDocumentoPago", PagosERPInfo.NoDocumentoPago, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("SeriePago", PagosERPInfo.SeriePago, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("FolioPago", PagosERPInfo.FolioPago, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("UUIDPago", PagosERPInfo.UUIDPago, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("ClaveProveedor", PagosERPInfo.ClaveProveedor, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("RFCProveedor", PagosERPInfo.RFCProveedor, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("RazonSocialProveedor", PagosERPInfo.RazonSocialProveedor, ModEnums.FieldType.Texto));
                    // Dates and decimals are passed as ToString text, which follows the current
                    // culture. The FieldType tag (Fecha, Decimal, Boolean) tells the book helper
                    // how to interpret that text.
                    EncabezadoValores.Add(new CLS_FieldValues("FechaPago", PagosERPInfo.FechaPago.ToString(), ModEnums.FieldType.Fecha));
                    EncabezadoValores.Add(new CLS_FieldValues("FormaPago", PagosERPInfo.FormaPago, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("Moneda", PagosERPInfo.Moneda, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("TipoCambio", PagosERPInfo.TipoCambio.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("MontoPago", PagosERPInfo.MontoPago.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("FechaRegistro", PagosERPInfo.FechaRegistro.ToString(), ModEnums.FieldType.Fecha));
                    EncabezadoValores.Add(new CLS_FieldValues("SerieFactura", PagosERPInfo.SerieFactura, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("FolioFactura", PagosERPInfo.FolioFactura, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("UUIDFactura", PagosERPInfo.UUIDFactura, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("FechaFacturacion", PagosERPInfo.FechaFacturacion.ToString(), ModEnums.FieldType.Fecha));
                    EncabezadoValores.Add(new CLS_FieldValues("MonedaDR", PagosERPInfo.MonedaDR, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("TipoCambioDR", PagosERPInfo.TipoCambioDR.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("Parcialidad", PagosERPInfo.Parcialidad, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("ImporteFactura", PagosERPInfo.ImporteFactura.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("ImportePagado", PagosERPInfo.ImportePagado.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("SaldoFactura", PagosERPInfo.SaldoFactura.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("Departamento", PagosERPInfo.Departamento, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("ReferenciaERP", PagosERPInfo.ReferenciaERP, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("HasError", PagosERPInfo.HasError.ToString(), ModEnums.FieldType.Boolean));
                    // MetodoPago, Comentarios and ObjetoImpDR are converted with ToString, so a
                    // null in any of them raises an exception here. That exception is wrapped with
                    // the "Insert: " prefix like any other failure.
                    EncabezadoValores.Add(new CLS_FieldValues("MetodoPago", PagosERPInfo.MetodoPago.ToString(), ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("Comentarios", PagosERPInfo.Comentarios.ToString(), ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("ObjetoImpDR", PagosERPInfo.ObjetoImpDR.ToString(), ModEnums.FieldType.Texto));
                    // The last argument is this instance's connection string. It stays null when
                    // the constructor skipped its setup.
                    return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, EncabezadoValores, null, this.ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }


            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same field mapping as Insert, but UpdateinBook also receives the entity's Id to select
        /// the row to change. A null argument is rejected with the same message Insert uses.
        /// </summary>
        public int Update(CLS_PagosERPInfo PagosERPInfo)
        {
            try
            {
                if (PagosERPInfo != null)
                {
                    List<CLS_FieldValues> EncabezadoValores = new List<CLS_FieldValues>();
                    EncabezadoValores.Add(new CLS_FieldValues("Version", PagosERPInfo.Version, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("RFCEmisor", PagosERPInfo.RFCEmisor, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("OrigenComprobante", PagosERPInfo.OrigenComprobante, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("TipoComprobante", PagosERPInfo.TipoComprobante, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("NoDocumentoPago", PagosERPInfo.NoDocumentoPago, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("SeriePago", PagosERPInfo.SeriePago, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("FolioPago", PagosERPInfo.FolioPago, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("UUIDPago", PagosERPInfo.UUIDPago, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("ClaveProveedor", PagosERPInfo.ClaveProveedor, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("RFCProveedor", PagosERPInfo.RFCProveedor, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("RazonSocialProveedor", PagosERPInfo.RazonSocialProveedor, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("FechaPago", PagosERPInfo.FechaPago.ToString(), ModEnums.FieldType.Fecha));
                    EncabezadoValores.Add(new CLS_FieldValues("FormaPago", PagosERPInfo.FormaPago, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("Moneda", PagosERPInfo.Moneda, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("TipoCambio", PagosERPInfo.TipoCambio.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("MontoPago", PagosERPInfo.MontoPago.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("FechaRegistro", PagosERPInfo.FechaRegistro.ToString(), ModEnums.FieldType.Fecha));
                    EncabezadoValores.Add(new CLS_FieldValues("SerieFactura", PagosERPInfo.SerieFactura, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("FolioFactura", PagosERPInfo.FolioFactura, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("UUIDFactura", PagosERPInfo.UUIDFactura, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("FechaFacturacion", PagosERPInfo.FechaFacturacion.ToString(), ModEnums.FieldType.Fecha));
                    EncabezadoValores.Add(new CLS_FieldValues("MonedaDR", PagosERPInfo.MonedaDR, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("TipoCambioDR", PagosERPInfo.TipoCambioDR.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("Parcialidad", PagosERPInfo.Parcialidad, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("ImporteFactura", PagosERPInfo.ImporteFactura.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("ImportePagado", PagosERPInfo.ImportePagado.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("SaldoFactura", PagosERPInfo.SaldoFactura.ToString(), ModEnums.FieldType.Decimal));
                    EncabezadoValores.Add(new CLS_FieldValues("Departamento", PagosERPInfo.Departamento, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("ReferenciaERP", PagosERPInfo.ReferenciaERP, ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("HasError", PagosERPInfo.HasError.ToString(), ModEnums.FieldType.Boolean));
                    EncabezadoValores.Add(new CLS_FieldValues("MetodoPago", PagosERPInfo.MetodoPago.ToString(), ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("Comentarios", PagosERPInfo.Comentarios.ToString(), ModEnums.FieldType.Texto));
                    EncabezadoValores.Add(new CLS_FieldValues("ObjetoImpDR", PagosERPInfo.ObjetoImpDR.ToString(), ModEnums.FieldType.Texto));
                    // PagosERPInfo.Id must hold the NUM_DOC of an existing row, as GetEntityObject
                    // sets it, for the update to reach a record.
                    return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, EncabezadoValores, null, PagosERPInfo.Id, this.ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }


            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Update: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Deletes every header row whose NoDocumentoPago equals the argument. It returns 0 without
        /// touching the database when the header table name is unknown. Otherwise it returns the
        /// scalar result of the delete, converted to int.
        /// </summary>
        public int DeletePagoByDoctoPago(string DoctoPago)
        {
            try
            {

                if (!String.IsNullOrEmpty(this.HeaderTableName))
                {
                    // EscaparTexto doubles single quotes so the value stays inside its literal.
                    // For example, a'b is written as 'a''b'.
                    string query = string.Format("DELETE FROM {0} WHERE {1}='{2}';", this.HeaderTableName, "NoDocumentoPago", EscaparTexto(DoctoPago));
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(query, this.ConnectionString));
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Deletes header rows for each comma-separated value, matched against the column that
        /// Origen selects. Each value runs as its own DELETE, so values deleted before a failure
        /// stay deleted.
        /// </summary>
        public void DeletePagoByOrigen(string DoctosPago, string Origen)
        {
            try
            {
                string Column = "";
                if (!String.IsNullOrEmpty(this.HeaderTableName))
                {
                    // Only "NDP", "Clave" and "RFC" choose a column. Any other Origen leaves
                    // Column as an empty string.
                    switch (Origen)
                    {
                        case "NDP":
                            Column = "NoDocumentoPago";
                            break;
                        case "Clave":
                            Column = "ClaveProveedor";
                            break;
                        case "RFC":
                            Column = "RFCProveedor";
                            break;
                        default:
                            break;
                    }
                    // Empty pieces from the split are skipped. For example, "A,,B" runs deletes
                    // only for A and B.
                    foreach (string Docto in DoctosPago.Split(','))
                    {
                        if (!string.IsNullOrEmpty(Docto))
                        {
                            string query = string.Format("DELETE FROM {0} WHERE {1}='{2}';", this.HeaderTableName, Column, EscaparTexto(Docto));
                            SqlHelper.ExecuteScalar(query, this.ConnectionString);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Looks up the NUM_DOC of a header row by payment document and invoice UUID. It returns 0
        /// when nothing matches or the header table is unknown, so a result of 0 means "not found".
        /// </summary>
        public int FindIdByDoctoPagoUUID(string DoctoPago, string UUIDFactura)
        {
            try
            {

                if (!String.IsNullOrEmpty(this.HeaderTableName))
                {
                    // NUM_DOC>0 keeps rows with zero or negative numbers out of the match. There
                    // is no ORDER BY, so when several rows match, the first row the server returns
                    // wins.
                    string query = string.Format("SELECT NUM_DOC FROM {0} WHERE {1}='{2}' AND {3}='{4}' AND NUM_DOC>0", new object[] { this.HeaderTableName, "NoDocumentoPago", EscaparTexto(DoctoPago), "UUIDFactura", EscaparTexto(UUIDFactura) });
                    DataTable DT = SqlHelper.ExecuteDatatable(query, this.ConnectionString);
                    // Guards against an empty result and an empty NUM_DOC. The value is trimmed
                    // before conversion, and only that conversion can throw here.
                    if (DT != null && DT.Rows.Count > 0 && DT.Rows[0] != null && !String.IsNullOrEmpty(DT.Rows[0]["NUM_DOC"].ToString()))
                        return Convert.ToInt32(DT.Rows[0]["NUM_DOC"].ToString().Trim());
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FindIdByDoctoPago: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same lookup as FindIdByDoctoPagoUUID, but it identifies the invoice by SerieFactura and
        /// FolioFactura instead of its UUID. All three values are quote-escaped, and 0 means no
        /// match.
        /// </summary>
        public int FindIdByDoctoPagoSerieFolio(string DoctoPago, string Serie, string Folio)
        {
            try
            {

                if (!String.IsNullOrEmpty(this.HeaderTableName))
                {
                    string query = string.Format("SELECT NUM_DOC FROM {0} WHERE {1}='{2}' AND {3}='{4}' AND {5}='{6}' AND NUM_DOC>0", new object[] { this.HeaderTableName, "NoDocumentoPago", EscaparTexto(DoctoPago), "SerieFactura", EscaparTexto(Serie), "FolioFactura", EscaparTexto(Folio) });
                    DataTable DT = SqlHelper.ExecuteDatatable(query, this.ConnectionString);
                    if (DT != null && DT.Rows.Count > 0 && DT.Rows[0] != null && !String.IsNullOrEmpty(DT.Rows[0]["NUM_DOC"].ToString()))
                        return Convert.ToInt32(DT.Rows[0]["NUM_DOC"].ToString().Trim());
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FindIdByDoctoPago: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Reads one header row by NUM_DOC and maps it through the DataRow overload. It returns
        /// null when no row has that number. Unlike the finders, it throws when the header table is
        /// unknown instead of returning an empty value.
        /// </summary>
        public CLS_PagosERPInfo GetEntityObject(long Id)
        {
            try
            {
                if (!String.IsNullOrEmpty(this.HeaderTableName))
                {
                    string query = string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", this.HeaderTableName, Id);
                    DataTable dt = SqlHelper.ExecuteDatatable(query, this.ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return GetEntityObject(dt.Rows[0]);
                    }
                    return null;
                }
                else
                {
                    // This message is wrapped by the catch below, so the caller sees it after the
                    // "GetEntityObjects: " prefix.
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds an entity from a header row. Every column it reads must exist in the row's table,
        /// because a missing column makes the indexer throw, and the error surfaces as
        /// "GetEntityObject: ...".
        /// </summary>
        public CLS_PagosERPInfo GetEntityObject(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_PagosERPInfo EntityObject = new CLS_PagosERPInfo();
                    // The indexer returns DBNull.Value rather than null for an empty field, so
                    // these null checks pass, and ToString turns the empty field into an empty
                    // string. NUM_DOC, however, must hold an integer, or int.Parse throws.
                    if (Row["NUM_DOC"] != null) EntityObject.Id = int.Parse(Row["NUM_DOC"].ToString());
                    if (Row["Version"] != null) EntityObject.Version = Row["Version"].ToString();
                    if (Row["RFCEmisor"] != null) EntityObject.RFCEmisor = Row["RFCEmisor"].ToString();
                    if (Row["OrigenComprobante"] != null) EntityObject.OrigenComprobante = Row["OrigenComprobante"].ToString();
                    if (Row["TipoComprobante"] != null) EntityObject.TipoComprobante = Row["TipoComprobante"].ToString();
                    if (Row["NoDocumentoPago"] != null) EntityObject.NoDocumentoPago = Row["NoDocumentoPago"].ToString();
                    if (Row["SeriePago"] != null) EntityObject.SeriePago = Row["SeriePago"].ToString();
                    if (Row["FolioPago"] != null) EntityObject.FolioPago = Row["FolioPago"].ToString();
                    // Both UUID columns are upper-cased on read, so comparisons made elsewhere
                    // against these properties are case-insensitive only if the other side is
                    // upper-cased too.
                    if (Row["UUIDPago"] != null) EntityObject.UUIDPago = Row["UUIDPago"].ToString().ToUpper();
                    if (Row["ClaveProveedor"] != null) EntityObject.ClaveProveedor = Row["ClaveProveedor"].ToString();
                    if (Row["RFCProveedor"] != null) EntityObject.RFCProveedor = Row["RFCProveedor"].ToString();
                    if (Row["RazonSocialProveedor"] != null) EntityObject.RazonSocialProveedor = Row["RazonSocialProveedor"].ToString();
                    DateTime temporal;
                    // An empty date leaves the property untouched. A date that does not parse
                    // becomes default(DateTime), so callers can tell "absent" from "unreadable"
                    // only by that sentinel.
                    if (Row["FechaPago"] != null && !string.IsNullOrEmpty(Row["FechaPago"].ToString()))
                    {
                        if (DateTime.TryParse(Row["FechaPago"].ToString(), out temporal))
                            EntityObject.FechaPago = temporal;
                        else
                            EntityObject.FechaPago = default(DateTime);
                    }
                    if (Row["FormaPago"] != null) EntityObject.FormaPago = Row["FormaPago"].ToString();
                    if (Row["Moneda"] != null) EntityObject.Moneda = Row["Moneda"].ToString();
                    // Numeric columns go through getNumeric, so text that does not parse becomes 0
                    // instead of throwing.
                    if (Row["TipoCambio"] != null && !string.IsNullOrEmpty(Row["TipoCambio"].ToString())) EntityObject.TipoCambio = getNumeric(Row["TipoCambio"].ToString());
                    if (Row["MontoPago"] != null && !string.IsNullOrEmpty(Row["MontoPago"].ToString())) EntityObject.MontoPago = getNumeric(Row["MontoPago"].ToString());
                    if (Row["FechaRegistro"] != null && !string.IsNullOrEmpty(Row["FechaRegistro"].ToString()))
                    {
                        if (DateTime.TryParse(Row["FechaRegistro"].ToString(), out temporal))
                            EntityObject.FechaRegistro = temporal;
                        else
                            EntityObject.FechaRegistro = default(DateTime);
                    }
                    if (Row["SerieFactura"] != null) EntityObject.SerieFactura = Row["SerieFactura"].ToString();
                    if (Row["FolioFactura"] != null) EntityObject.FolioFactura = Row["FolioFactura"].ToString();
                    if (Row["UUIDFactura"] != null) EntityObject.UUIDFactura = Row["UUIDFactura"].ToString().ToUpper();
                    // Unlike FechaPago and FechaRegistro, this date has no empty-text check. An
                    // empty value fails TryParse and becomes default(DateTime) instead of leaving
                    // the property unchanged.
                    if (Row["FechaFacturacion"] != null)
                    {
                        if (DateTime.TryParse(Row["FechaFacturacion"].ToString(), out temporal))
                            EntityObject.FechaFacturacion = temporal;
                        else
                            EntityObject.FechaFacturacion = default(DateTime);
                    }
                    if (Row["MonedaDR"] != null) EntityObject.MonedaDR = Row["MonedaDR"].ToString();
                    if (Row["TipoCambioDR"] != null && !string.IsNullOrEmpty(Row["TipoCambioDR"].ToString())) EntityObject.TipoCambioDR = getNumeric(Row["TipoCambioDR"].ToString());
                    if (Row["Parcialidad"] != null) EntityObject.Parcialidad = Row["Parcialidad"].ToString();
                    if (Row["ImporteFactura"] != null && !string.IsNullOrEmpty(Row["ImporteFactura"].ToString())) EntityObject.ImporteFactura = getNumeric(Row["ImporteFactura"].ToString());
                    if (Row["ImportePagado"] != null && !string.IsNullOrEmpty(Row["ImportePagado"].ToString())) EntityObject.ImportePagado = getNumeric(Row["ImportePagado"].ToString());
                    if (Row["SaldoFactura"] != null && !string.IsNullOrEmpty(Row["SaldoFactura"].ToString())) EntityObject.SaldoFactura = getNumeric(Row["SaldoFactura"].ToString());
                    if (Row["Departamento"] != null) EntityObject.Departamento = Row["Departamento"].ToString();
                    if (Row["ReferenciaERP"] != null) EntityObject.ReferenciaERP = Row["ReferenciaERP"].ToString();
                    // HasError is converted from its text form, so the column must hold a value
                    // Convert.ToBoolean accepts, such as True or False. An empty field throws.
                    if (Row["HasError"] != null) EntityObject.HasError = Convert.ToBoolean(Row["HasError"].ToString());
                    else EntityObject.HasError = false;
                    if (Row["MetodoPago"] != null) EntityObject.MetodoPago = Row["MetodoPago"].ToString();
                    if (Row["Comentarios"] != null) EntityObject.Comentarios = Row["Comentarios"].ToString();
                    if (Row["ObjetoImpDR"] != null) EntityObject.ObjetoImpDR = Row["ObjetoImpDR"].ToString();
                    return EntityObject;
                }
                else
                {
                    throw new Exception("No se recibio renglon para iniciar objecto");
                }


            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Parses with Double.TryParse after trimming, so the result depends on the current
        /// culture's number format. Null, blank and unparseable input all return 0. For example, "
        /// 12.5 " gives 12.5 in a culture that uses '.' as the decimal separator, and "abc" gives
        /// 0.
        /// </summary>
        private double getNumeric(object valoraConvertir)
        {
            try
            {
                double valor;
                if (valoraConvertir != null && !string.IsNullOrEmpty(valoraConvertir.ToString().Trim()))
                {
                    if (Double.TryParse(valoraConvertir.ToString().Trim(), out valor))
                        return valor;
                }

                return 0d;

            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Prepares a value for a single-quoted SQL literal by doubling each apostrophe. Null
        /// becomes an empty string, so the literal becomes ''. The caller still supplies the
        /// surrounding quotes.
        /// </summary>
        private static string EscaparTexto(object valor)
        {
            return valor == null ? string.Empty : valor.ToString().Replace("'", "''");
        }

        #endregion

        #region Procedimientos Sin Book
        /// <summary>
        /// Removes every row from the header table, not only rows of one origin. It returns the
        /// affected-row count from ExecuteNonQuery.
        /// </summary>
        public int VaciarTemp()
        {
            try
            {
                if (!String.IsNullOrEmpty(this.HeaderTableName))
                {
                    string query = string.Format("DELETE FROM {0};", this.HeaderTableName);
                    return SqlHelper.ExecuteNonQuery(query, this.ConnectionString);
                }
                // int.MinValue tells the caller that no table was known, which differs from a
                // delete that simply found 0 rows.
                return int.MinValue;
            }
            catch (Exception e)
            {

                throw new Exception(string.Format("VaciarTemp: {0}", e.Message));
            }

        }

        /// <summary>
        /// Produces the reconciliation DataSet. The procedure's rows are annotated by
        /// procesarResultado and then split by GetTableWithDetails into tables named ALL,
        /// Encabezado and Detalles. Tipo "P" selects supplier-side RFC checks; any other value
        /// selects customer-side checks.
        /// </summary>
        public DataSet CargarReporte(string inicio, string final, string Tipo, string RFC)
        {
            try
            {

                Hashtable parameters = new Hashtable();
                // Both dates must be present for a range. The start is widened to 00:00:00 and the
                // end to 23:59:59. For example, "2024-03-01" and "2024-03-31" send "2024-03-01
                // 00:00:00" and "2024-03-31 23:59:59". With either date missing, both parameters
                // are sent as empty strings.
                if (!String.IsNullOrEmpty(inicio) && !String.IsNullOrEmpty(final))
                {
                    DateTime ini = System.Convert.ToDateTime(inicio);
                    DateTime fin = System.Convert.ToDateTime(final);
                    parameters.Add("@FHAINI", ini.ToString("yyyy-MM-dd 00:00:00"));
                    parameters.Add("@FHAFIN", fin.ToString("yyyy-MM-dd 23:59:59"));
                }
                else
                {
                    parameters.Add("@FHAINI", "");
                    parameters.Add("@FHAFIN", "");
                }


                parameters.Add("@TIPO", Tipo);
                parameters.Add("@RFC", RFC);

                // The procedure runs on the global system connection string, not on this
                // instance's ConnectionString, and with a timeout value of 3600 passed to
                // SqlHelper.
                DataTable DT = SqlHelper.GetTableFromStoredProcedure("usp_RPT_PAGOS_ERP", parameters, CONFIG.SystemConnectionString, 3600);
                // The procedure reports failure by returning an ERRORMESSAGE column. Any row in
                // that shape is turned into an exception before processing starts.
                if (DT != null && DT.Columns.Contains("ERRORMESSAGE") && DT.Rows.Count > 0)
                {
                    throw new Exception(string.Format("usp_RPT_PAGOS_ERP: {0}", DT.Rows[0]["ERRORMESSAGE"].ToString()));
                }
                // procesarResultado must run before the split, because it adds the msg, Errores
                // and flag columns that GetTableWithDetails and DeleteRepeat read. DeleteRepeat
                // also reads columns such as exist, IdMaestra and MontoPagoSAT, which must come
                // from the procedure.
                procesarResultado(ref DT, Tipo);
                return GetTableWithDetails(DT);
            }
            catch (Exception oEx)
            {
                throw new Exception(string.Format("CargarDatos: {0}", oEx.Message));
            }
        }

        /// <summary>
        /// Runs the executive report for a date range and origin, with dates sent in MM-dd-yyyy
        /// form. Convert.ToDateTime parses the inputs with the current culture, so text it cannot
        /// parse ends in the wrapped exception.
        /// </summary>
        public DataTable CargarReporteEjecutivo(string inicio, string final, string Conexion,string OrigenSAT)
        {
            try
            {
                Hashtable parameters = new Hashtable();
                DateTime ini = System.Convert.ToDateTime(inicio);
                DateTime fin = System.Convert.ToDateTime(final);
                // This assignment changes the global CONFIG.SystemConnectionString for the whole
                // process, not just for this call. Later calls that rely on CONFIG, including
                // InsertBulk and CargarReporte, use the new value.
                CONFIG.SystemConnectionString = Conexion;
                parameters.Add("@FHAINI", ini.ToString("MM-dd-yyyy"));
                parameters.Add("@FHAFIN", fin.ToString("MM-dd-yyyy"));
                parameters.Add("@ORIGEN", OrigenSAT);
                return SqlHelper.GetTableFromStoredProcedure("usp_RPT_ERPPAGOSEJECUTIVO", parameters, CONFIG.SystemConnectionString, 90000);
            }
            catch (Exception oEx)
            {
                throw new Exception(string.Format("CargarReporteEjecutivo: {0}", oEx.Message));
            }
        }

        /// <summary>
        /// Runs the annual summary report for one year and origin. A non-numeric anio fails in
        /// Convert.ToInt32. This method also replaces the global system connection string with
        /// Conexion.
        /// </summary>
        public DataTable CargarReporteAnualResumido(string Conexion, string anio, string Origen)
        {
            try
            {
                Hashtable parameters = new Hashtable();
                int anio1 = System.Convert.ToInt32(anio);
                CONFIG.SystemConnectionString = Conexion;
                parameters.Add("@ANIO", anio1);
                parameters.Add("@ORIGEN", Origen);
                return SqlHelper.GetTableFromStoredProcedure("usp_RPT_REPORTERESUMIDOANUALPAGOS", parameters, CONFIG.SystemConnectionString, 90000);
            }
            catch (Exception oEx)
            {
                // The prefix reads "CargarReporteEjecutivo" even though the failure comes from the
                // annual report, so that prefix alone does not tell the two reports apart in logs.
                throw new Exception(string.Format("CargarReporteEjecutivo: {0}", oEx.Message));
            }
        }

        /// <summary>
        /// Returns null when either date is missing, instead of calling the procedure. Otherwise
        /// the range is widened to whole days, as in CargarReporte, and the SqlHelper default
        /// timeout applies.
        /// </summary>
        public DataTable CargarReportePagos(string inicio, string final)
        {
            try
            {
                Hashtable parameters = new Hashtable();
                if (!String.IsNullOrEmpty(inicio) && !String.IsNullOrEmpty(final))
                {
                    DateTime ini = System.Convert.ToDateTime(inicio);
                    DateTime fin = System.Convert.ToDateTime(final);
                    parameters.Add("@FHAINI", ini.ToString("yyyy-MM-dd 00:00:00"));
                    parameters.Add("@FHAFIN", fin.ToString("yyyy-MM-dd 23:59:59"));
                    return SqlHelper.GetTableFromStoredProcedure("usp_RPT_PAGOSERP_AUDITANET", parameters, CONFIG.SystemConnectionString);
                }
                return null;
            }
            catch (Exception oEx)
            {
                throw new Exception(string.Format("CargarReportePagos:{0}", oEx.Message));
            }
        }

        /// <summary>
        /// Same shape as CargarReportePagos, but it runs usp_RPT_PAGOS_AUDITANET. A missing date
        /// again yields null, and failures carry the "CargarReportePagos:" prefix.
        /// </summary>
        public DataTable CargarPagosSAT(string inicio, string final)
        {
            try
            {
                Hashtable parameters = new Hashtable();
                if (!String.IsNullOrEmpty(inicio) && !String.IsNullOrEmpty(final))
                {
                    DateTime ini = System.Convert.ToDateTime(inicio);
                    DateTime fin = System.Convert.ToDateTime(final);
                    parameters.Add("@FHAINI", ini.ToString("yyyy-MM-dd 00:00:00"));
                    parameters.Add("@FHAFIN", fin.ToString("yyyy-MM-dd 23:59:59"));
                    return SqlHelper.GetTableFromStoredProcedure("usp_RPT_PAGOS_AUDITANET", parameters, CONFIG.SystemConnectionString);
                }
                return null;
            }
            catch (Exception oEx)
            {
                throw new Exception(string.Format("CargarReportePagos:{0}", oEx.Message));
            }
        }

        /// <summary>
        /// Annotates each report row in place. It compares ERP values with the SAT columns, builds
        /// a human-readable msg and a field-pair Errores trail, and picks one notification template
        /// per row from the kind of problem and its age in days. The checks run in a fixed order:
        /// dates, amount differences, RFCs, currency, paid amount, invoice amount, payment method,
        /// and finally the invoice UUID, which is checked only when nothing else failed.
        /// </summary>
        private void procesarResultado(ref DataTable datos, string tipo)
        {
            try
            {
                // CargarRangos reloads Config from storage, so the tolerance and the effective
                // date read next always come from the stored configuration, never from the default
                // instance the constructor set.
                CargarRangos();
                // Starting tolerance of 0.1, replaced by Config.DiferenciaCantidades. Amounts
                // count as different only when their absolute difference is greater than the
                // tolerance.
                decimal diferenciaPermitida = 0.1M;
                DateTime FechaVigor = DateTime.MinValue;
                if (this.Config != null)
                {
                    diferenciaPermitida = Config.DiferenciaCantidades;
                    FechaVigor = Config.FechaEntradaVigor;
                }
                // These columns must not already exist in the procedure's result, or Columns.Add
                // throws. Dif_Pago and Dif_Factura are not added here, so they must come from the
                // procedure.
                datos.Columns.Add("msg");
                datos.Columns.Add("No", typeof(int));
                datos.Columns.Add("ValidarExistencia", typeof(int));
                datos.Columns.Add("ValidarDatos", typeof(int));
                datos.Columns.Add("Notificar", typeof(bool));
                datos.Columns.Add("Plantilla1", typeof(bool));
                datos.Columns.Add("Plantilla2", typeof(bool));
                datos.Columns.Add("Plantilla3", typeof(bool));
                datos.Columns.Add("Plantilla4", typeof(bool));
                datos.Columns.Add("Plantilla5", typeof(bool));
                datos.Columns.Add("Plantilla6", typeof(bool));
                datos.Columns.Add("CorreoEnviado", typeof(bool));
                datos.Columns.Add("Errores", typeof(string));
                string Errores;
                int cont = 0;
                foreach (DataRow row in datos.Rows)
                {
                    // Numbers rows 1, 2, 3 in table order. DeleteRepeat later renumbers the
                    // grouped header rows on its own.
                    row["No"] = ++cont;
                    Errores = string.Empty;
                    // The exist column must hold a value Convert.ToBoolean accepts. A DBNull or
                    // unparseable value throws and aborts the whole report.
                    if (Convert.ToBoolean(row["exist"]))//Se encontro CFDI / Complemento de pago en el SAT
                    {
                        DateTime temporal;
                        // Unparseable dates are replaced with 2000-01-01 so that the later
                        // Convert.ToDateTime on FechaPago, used for the age in days, cannot fail.
                        if (!DateTime.TryParse(row["FechaFacturacion"].ToString(), out temporal))
                        {
                            row["FechaFacturacion"] = System.Convert.ToDateTime("2000-01-01");
                        }
                        if (!DateTime.TryParse(row["FechaPago"].ToString(), out temporal))
                        {
                            row["FechaPago"] = System.Convert.ToDateTime("2000-01-01");
                        }
                        if (!DateTime.TryParse(row["FechaRegistro"].ToString(), out temporal))
                        {
                            row["FechaRegistro"] = System.Convert.ToDateTime("2000-01-01");
                        }
                        // Records the raw absolute difference first. When the currencies differ,
                        // the block further down overwrites Dif_Pago with the converted
                        // difference. For example, 100 and 98.5 give 1.5.
                        if (row["ImportePagado"] != DBNull.Value &&  row["ImportePagadoSAT"] != DBNull.Value)
                        {
                            decimal ImportePagado = System.Convert.ToDecimal(row["ImportePagado"].ToString());
                            decimal ImportePagadoSAT = System.Convert.ToDecimal(row["ImportePagadoSAT"].ToString());
                            row["Dif_Pago"] = Math.Abs(ImportePagado - ImportePagadoSAT);
                               
                        }
                        if (row["ImporteFactura"] != DBNull.Value && row["ImporteFacturaSAT"] != DBNull.Value)
                        {
                            decimal ImporteFactura = System.Convert.ToDecimal(row["ImporteFactura"].ToString());
                            decimal ImporteFacturaSAT = System.Convert.ToDecimal(row["ImporteFacturaSAT"].ToString());                            
                            row["Dif_Factura"] = Math.Abs(ImporteFactura - ImporteFacturaSAT);                               
                        }
                        // For suppliers ("P"), the company must be the receiver and the supplier
                        // the issuer. For customers the roles swap. Each mismatch adds one message
                        // to Errores and one field pair to the Errores column.
                        if (tipo == "P") //Proveedores
                        {
                            if (row["RFCEmpresa"].ToString().Trim().ToUpper() != row["RFCReceptorSAT"].ToString().Trim().ToUpper())
                            {
                                Errores += "RFC Receptor no coinciden| ";
                                row["Errores"] += string.Format("RFCEmpresa,RFCReceptorSAT");
                            }
                            if (row["RFC"].ToString().Trim().ToUpper() != row["RFCEmisorSAT"].ToString().Trim().ToUpper())
                            {
                                Errores += "RFC Proveedor no coinciden| ";
                                row["Errores"] += string.Format("RFC,RFCEmisorSAT");
                            }


                        }
                        else
                        {
                            if (row["RFCEmpresa"].ToString().Trim().ToUpper() != row["RFCEmisorSAT"].ToString().Trim().ToUpper())
                            {
                                Errores += "RFC Emisor no coinciden| ";
                                row["Errores"] += string.Format("RFCEmpresa,RFCEmisorSAT");
                            }
                            if (row["RFC"].ToString().Trim().ToUpper() != row["RFCReceptorSAT"].ToString().Trim().ToUpper())
                            {
                                Errores += "RFC Cliente no coinciden| ";
                                row["Errores"] += string.Format("RFC,RFCReceptorSAT");
                            }
                        }
                        // The currency mismatch is held aside rather than recorded at once,
                        // because the paid-amount check below can clear it when the converted
                        // amounts agree.
                        string ErroresMoneda = string.Empty;
                        string ErroresMonedaTexto = string.Empty;
                        if (row["MonedaDR"].ToString().Trim().ToUpper() != row["MonedaDRSAT"].ToString().Trim().ToUpper())
                        {
                            ErroresMoneda = "Monedas no coinciden |";
                            ErroresMonedaTexto = string.Format("{0},MonedaDRSAT", "MonedaDR");
                        }
                        // The text comparison is only a quick filter. The decimal comparison
                        // inside decides. For example, "100" and "100.00" differ as text but are
                        // equal as decimals, so no error is recorded.
                        if (row["ImportePagado"].ToString().Trim() != row["ImportePagadoSAT"].ToString().Trim())
                        {
                            if (string.IsNullOrEmpty(row["ImportePagado"].ToString()))
                            {
                                Errores += "No se cargo el importe pagado ";
                            }
                            if (string.IsNullOrEmpty(row["ImportePagadoSAT"].ToString()))
                            {
                                Errores += "No se pudo recuperar el importe pagado ";
                            }
                            if (!string.IsNullOrEmpty(row["ImportePagado"].ToString()) && !string.IsNullOrEmpty(row["ImportePagadoSAT"].ToString()))
                            {
                                decimal monto1 = System.Convert.ToDecimal(row["ImportePagado"].ToString().Trim());
                                decimal monto2 = System.Convert.ToDecimal(row["ImportePagadoSAT"].ToString().Trim());
                                // When currencies differ, each side is multiplied by its exchange
                                // rate (an empty SAT rate counts as 1, and a rate of 0 or less
                                // leaves the amount unchanged). For example, 100 at rate 20 gives
                                // 2000. If the SAT side holds 2000 at no rate, it also gives 2000,
                                // so the difference is 0 and no error is recorded.
                                if (!row["MonedaDR"].ToString().Equals(row["MonedaDRSAT"].ToString()))
                                {
                                    // The ERP exchange rate is converted with no empty-value
                                    // fallback, so when the currencies differ, TipoCambioDR must
                                    // hold a number or Convert.ToDecimal throws.
                                    decimal TipoCambio1 = System.Convert.ToDecimal(row["TipoCambioDR"].ToString().Trim());
                                    decimal TipoCambio2 = string.IsNullOrEmpty(row["TipoCambioDRSAT"].ToString()) ? 1m : System.Convert.ToDecimal(row["TipoCambioDRSAT"].ToString().Trim());
                                    decimal pv1 = TipoCambio1 > 0 ? TipoCambio1 * monto1 : monto1;
                                    decimal pv2 = TipoCambio2 > 0 ? TipoCambio2 * monto2 : monto2;
                                    row["Dif_Pago"] = Math.Abs(pv1 - pv2);
                                    if (pv1 != pv2 && diferenciaPermitida < Math.Abs(pv1 - pv2))
                                    {
                                        Errores += "Importes Pagado no coinciden| ";
                                        row["Errores"] += string.Format("{0},ImportePagadoSAT", "ImportePagado");
                                    }
                                    else
                                    {
                                        // Amounts that match after conversion mean the different
                                        // currency codes are acceptable, so the held-aside
                                        // currency error is dropped.
                                        ErroresMoneda = string.Empty;
                                        ErroresMonedaTexto = string.Empty;
                                    }
                                }
                                else
                                {
                                    if (monto1 != monto2 && diferenciaPermitida < Math.Abs(monto1 - monto2))
                                    {
                                        Errores += "Importes Pagado no coinciden| ";
                                        row["Errores"] += string.Format("{0},ImportePagadoSAT", "ImportePagado");
                                    }
                                }

                            }

                        }
                        // Whatever currency error is still held is appended now. If the paid
                        // amounts matched as text, the block above never ran, so the currency
                        // error stays.
                        Errores += ErroresMoneda;
                        row["Errores"] += ErroresMonedaTexto;
                        // The invoice amount is compared only when both sides are present and the
                        // ERP amount is greater than 0. An ERP invoice amount of 0 or less is
                        // never flagged, and Dif_Factura keeps its raw value.
                        if (row["ImporteFactura"].ToString().Trim() != row["ImporteFacturaSAT"].ToString().Trim())
                        {
                            if (!string.IsNullOrEmpty(row["ImporteFactura"].ToString()) && !string.IsNullOrEmpty(row["ImporteFacturaSAT"].ToString())
                                && System.Convert.ToDecimal(row["ImporteFactura"].ToString()) > 0)
                            {
                                decimal monto1 = System.Convert.ToDecimal(row["ImporteFactura"].ToString().Trim());
                                decimal monto2 = System.Convert.ToDecimal(row["ImporteFacturaSAT"].ToString().Trim());
                                if (!row["MonedaDR"].ToString().Equals(row["MonedaDRSAT"].ToString()))
                                {
                                    decimal TipoCambio1 = System.Convert.ToDecimal(row["TipoCambioDR"].ToString().Trim());
                                    decimal TipoCambio2 = string.IsNullOrEmpty(row["TipoCambioDRSAT"].ToString()) ? 1m : System.Convert.ToDecimal(row["TipoCambioDRSAT"].ToString().Trim());
                                    decimal pv1 = TipoCambio1 > 0 ? TipoCambio1 * monto1 : monto1;
                                    decimal pv2 = TipoCambio2 > 0 ? TipoCambio2 * monto2 : monto2;
                                    if (pv1 != pv2 && diferenciaPermitida < Math.Abs(pv1 - pv2))
                                    {
                                        Errores += "Importes de Facturas no coinciden| ";
                                        row["Errores"] += string.Format("{0},ImporteFacturaSAT", "ImporteFactura");

                                    }
                                }
                                else
                                {
                                    if (monto1 != monto2 && diferenciaPermitida < Math.Abs(monto1 - monto2))
                                    {
                                        Errores += "Importes de Facturas no coinciden| ";
                                        row["Errores"] += string.Format("{0},ImporteFacturaSAT", "ImporteFactura");

                                    }
                                }

                            }


                        }
                        // The payment method is checked only when the SAT side has both an invoice
                        // UUID and a method. A blank ERP method counts as "PPD" for the
                        // comparison, so a blank ERP value never conflicts with a SAT value of
                        // "PPD".
                        if (row["UUIDFacturaSAT"] != DBNull.Value && !string.IsNullOrEmpty(row["UUIDFacturaSAT"].ToString())
                            && row["MetodoPagoSAT"] != DBNull.Value && !string.IsNullOrEmpty(row["MetodoPagoSAT"].ToString()))
                        {

                            string MetodoPagoFactura = "PPD";
                            if (row["MetodoPago"] != DBNull.Value && !string.IsNullOrWhiteSpace(row["MetodoPago"].ToString()))
                            {
                                MetodoPagoFactura = Convert.ToString(row["MetodoPago"]).Trim();
                            }
                            if (MetodoPagoFactura != Convert.ToString(row["MetodoPagoSAT"]).Trim())
                            {
                                Errores += "Métodos de pago no coinciden| ";
                                row["Errores"] += string.Format("{0},MetodoPagoSAT", "MetodoPago");
                            }
                        }
                        // The age in days is counted from FechaPago. If the age falls in the fifth
                        // configured range (index 4), template 5 is used, otherwise template 2.
                        // For example, with range {30, 0}, a payment 45 days old gets template 5
                        // and one 10 days old gets template 2.
                        if (!string.IsNullOrEmpty(Errores))
                        {
                            int dias = (DateTime.Today - Convert.ToDateTime(row["FechaPago"].ToString())).Days;
                            if (dias >= rangosPlantillas[4][0] && (dias <= rangosPlantillas[4][1] || rangosPlantillas[4][1] == 0))
                            {
                                marcarPlantilla(row, 5);
                            }
                            else
                            {
                                marcarPlantilla(row, 2);
                            }
                        }
                        else
                        {

                            // The invoice UUID is compared, case-insensitively and trimmed, only
                            // when every earlier check passed. A UUID mismatch on its own
                            // therefore leads to template 3 or 6 rather than 2 or 5.
                            if(!row["UUIDFactura"].ToString().Trim().ToUpper().Equals(row["UUIDFacturaSAT"].ToString().Trim().ToUpper()))
                            {
                                Errores += "UUID de facturas no coinciden| ";
                                row["Errores"] += string.Format("{0},UUIDFacturaSAT", "UUIDFactura");
                            }
                            if (string.IsNullOrEmpty(Errores))
                            {
                                // A fully matching row gets msg "OK". marcarPlantilla(row, 0)
                                // clears every template flag and sets both validation flags to 1.
                                Errores = "OK";
                                marcarPlantilla(row, 0);
                            }
                            else
                            {
                                int dias = (DateTime.Today - Convert.ToDateTime(row["FechaPago"].ToString())).Days;
                                // The sixth range (index 5) decides between template 6 and
                                // template 3, with the age again counted from FechaPago.
                                if (dias >= rangosPlantillas[5][0] && (dias <= rangosPlantillas[5][1] || rangosPlantillas[5][1] == 0))
                                {
                                    marcarPlantilla(row, 6);

                                }
                                else
                                {
                                    marcarPlantilla(row, 3);
                                }

                            }

                        }
                    }
                    else//No se encontro CFDI / Complemento de pago en el SAT
                    {
                        // Without a SAT match, the age and the effective-date test use
                        // FechaFacturacion. This branch applies no 2000-01-01 fallback, so the
                        // column must hold a parseable date or Convert.ToDateTime throws.
                        DateTime fechaEmision = Convert.ToDateTime(row["FechaFacturacion"].ToString());
                        // When no effective date is configured (DateTime.MinValue), a complement
                        // is always required. Otherwise invoices issued before FechaEntradaVigor
                        // are exempt.
                        if (FechaVigor == DateTime.MinValue || fechaEmision >= FechaVigor)
                        {
                            Errores = "No se encontro complemento de pago";
                            int dias = (DateTime.Today - fechaEmision).Days;
                            // The fourth range (index 3) decides between template 4 and template
                            // 1, with the age counted from the invoice date.
                            if (dias >= rangosPlantillas[3][0] && (dias <= rangosPlantillas[3][1] || rangosPlantillas[3][1] == 0))
                            {
                                marcarPlantilla(row, 4);

                            }

                            else
                            {
                                marcarPlantilla(row, 1);

                            }
                        }
                        else
                        {
                            Errores = "Complemento no obligatorio para esta fecha.";
                            // Code 999 sets no template and no notification, and leaves both
                            // validation flags at 0.
                            marcarPlantilla(row, 999);
                        }
                        // A SAT complement UUID that is present overrides the existence flag to 1.
                        // The "pending" note is added when either the ERP payment UUID or the
                        // invoice UUID is still empty.
                        if (row["UUIDComplementoSAT"] != DBNull.Value && !string.IsNullOrEmpty(row["UUIDComplementoSAT"].ToString()))
                        {
                            row["ValidarExistencia"] = 1;
                            if (row["UUIDPago"] == DBNull.Value || string.IsNullOrEmpty(row["UUIDPago"].ToString()))
                            {
                                Errores += "| UUID de Pago/Factura Pendiente.";
                            }
                            else if (row["UUIDFactura"] == DBNull.Value || string.IsNullOrEmpty(row["UUIDFactura"].ToString()))
                            {
                                Errores += "| UUID de Pago/Factura Pendiente.";
                            }
                        }


                    }
                    // msg holds the human-readable summary. DeleteRepeat joins these summaries per
                    // payment document.
                    row["msg"] = Errores;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("procesarResultado: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Splits the annotated report. ALL is a full copy. Encabezado holds one row per
        /// NoDocumentoPago with the columns not in the list below, plus msg and Errores. Detalles
        /// keeps the listed invoice-level columns plus NoDocumentoPago and Comentarios. The
        /// relation named "Facturas" links the two tables on NoDocumentoPago.
        /// </summary>
        private DataSet GetTableWithDetails(DataTable dt)
        {
            try
            {
                DataSet DS = new DataSet();
                DS.Tables.Add(dt.Copy());
                DS.Tables[0].TableName = "ALL";
                DataTable dtDetalle = dt.Copy();
                List<string> Encabezados = new List<string> { "SerieFactura", "FolioFactura", "UUIDFactura", "MonedaDR", "TipoCambioDR", "Parcialidad",
                "Departamento","ReferenciaERP",  "FechaRegistro","FechaFacturacion",
                "ImporteFactura",  "ImportePagado", "SaldoFactura", "UUIDFacturaSAT","MonedaDRSAT", "ImportePagadoSAT", "ImporteFacturaSAT",
                "Dif_Factura", "Dif_Pago","msg","Errores","MetodoPago","MetodoPagoSAT"};
                // The columns are copied into an array first because Remove is called inside the
                // loop, and removing items while enumerating dt.Columns itself would invalidate
                // the enumeration.
                DataColumn[] dataColumns = new DataColumn[dt.Columns.Count];
                dt.Columns.CopyTo(dataColumns, 0);
                foreach (DataColumn dataColumn in dataColumns)
                {
                    // A listed column is removed from the header source unless it is msg or
                    // Errores. An unlisted column is removed from the detail copy unless it is
                    // NoDocumentoPago or Comentarios. NoDocumentoPago is unlisted, so it stays in
                    // both tables and can serve as the relation key.
                    if (Encabezados.Contains(dataColumn.ColumnName))
                    {
                        if (!(dataColumn.ColumnName == "msg" || dataColumn.ColumnName == "Errores"))
                            dt.Columns.Remove(dataColumn.ColumnName);
                    }
                    else
                    {
                        if (dataColumn.ColumnName != "NoDocumentoPago" && dataColumn.ColumnName != "Comentarios")
                            dtDetalle.Columns.Remove(dataColumn.ColumnName);
                    }
                }
                DS.Tables.Add(DeleteRepeat(dt));
                DS.Tables.Add(dtDetalle);
                DS.Tables[1].TableName = "Encabezado";
                DS.Tables[2].TableName = "Detalles";
                // Passing false creates no unique or foreign-key constraints. The relation
                // therefore only navigates between rows and would not reject a detail row whose
                // NoDocumentoPago has no header row.
                DS.Relations.Add(new DataRelation("Facturas", DS.Tables[1].Columns["NoDocumentoPago"], DS.Tables[2].Columns["NoDocumentoPago"], false));
                return DS;

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetDetails: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Collapses the header source to one row per NoDocumentoPago. Most values come from the
        /// group's first row. msg and Errores join the group's distinct values with "|". The two
        /// validation flags take the group minimum, so a single 0 in the group makes the result 0.
        /// </summary>
        private DataTable DeleteRepeat(DataTable dt)
        {
            try
            {
                int cont = 1;
                // ConvertToDataTable enumerates the query once with ToList, so cont++ runs once
                // per group in output order. The No column therefore reads 1, 2, 3 and so on.
                return ConvertToDataTable(from x in dt.AsEnumerable()
                                  group x by new
                                  {
                                      // Rows are grouped only on NoDocumentoPago. Rows with
                                      // different invoice data under the same payment document
                                      // collapse into one header row.
                                      NoDocumentoPago=x.Field<string>("NoDocumentoPago")                                      
                                  } into g
                                  select new
                                  {                                     
                                      // Field<T> with a value type, such as double, bool or int
                                      // here, throws on DBNull. MontoPagoSAT, TipoCambio,
                                      // MontoPago, exist and the flag columns must hold values in
                                      // every first row. The string fields may be empty.
                                      RFCEmpresa = g.First().Field<string>("RFCEmpresa"),
                                      OrigenComprobante = g.First().Field<string>("OrigenComprobante"),
                                      TipoComprobante = g.First().Field<string>("TipoComprobante"),
                                      NoDocumentoPago = g.First().Field<string>("NoDocumentoPago"),
                                      SeriePago = g.First().Field<string>("SeriePago"),
                                      UUIDPago = g.First().Field<string>("UUIDPago"),
                                      Clave = g.First().Field<string>("Clave"),
                                      RFC = g.First().Field<string>("RFC"),
                                      RazonSocial = g.First().Field<string>("RazonSocial"),
                                      FormaPago = g.First().Field<string>("FormaPago"),
                                      Moneda = g.First().Field<string>("Moneda"),
                                      FechaPago = Convert.ToDateTime(g.First().Field<DateTime>("FechaPago").ToString()),
                                      FechaTimbradoSAT = g.First()["FechaTimbradoSAT"].ToString(),
                                      FechaFacturacionSAT = g.First()["FechaFacturacionSAT"].ToString(),
                                      TipoCambio = Convert.ToDouble(g.First().Field<double>("TipoCambio")),
                                      MontoPago = Convert.ToDouble(g.First().Field<double>("MontoPago")),
                                      exist = Convert.ToBoolean(g.First().Field<bool>("exist")),
                                      IdMaestra = g.First()["IdMaestra"].ToString(),
                                      Satellite = g.First()["Satellite"].ToString(),
                                      UUIDComplementoSAT = g.First()["UUIDComplementoSAT"].ToString(),
                                      FechaPagoSAT = g.First()["FechaPagoSAT"].ToString(),
                                      RFCEmisorSAT = g.First().Field<string>("RFCEmisorSAT"),
                                      NombreEmisorSAT = g.First().Field<string>("NombreEmisorSAT"),
                                      RFCReceptorSAT = g.First().Field<string>("RFCReceptorSAT"),
                                      MonedaSAT = g.First().Field<string>("MonedaSAT"),
                                      TelefonoProveedor = g.First().Field<string>("TelefonoProveedor"),
                                      TelefonoProveedor2 = g.First().Field<string>("TelefonoProveedor2"),

                                      MontoPagoSAT = g.First().Field<double>("MontoPagoSAT"),
                                      CorreoProveedor = g.First().Field<string>("CorreoProveedor"),
                                      msg = string.Join("|", (from i in g select i.Field<string>("msg")).Distinct()),
                                      No=cont++,
                                      ValidarExistencia =g.Min(i => i.Field<int>("ValidarExistencia")),
                                      ValidarDatos = g.Min(i => i.Field<int>("ValidarDatos")),
                                      Notificar = g.First().Field<bool>("Notificar"),
                                      Plantilla1 = g.First().Field<bool>("Plantilla1"),
                                      Plantilla2 = g.First().Field<bool>("Plantilla2"),
                                      Plantilla3 = g.First().Field<bool>("Plantilla3"),
                                      Plantilla4 = g.First().Field<bool>("Plantilla4"),
                                      Plantilla5 = g.First().Field<bool>("Plantilla5"),
                                      Plantilla6 = g.First().Field<bool>("Plantilla6"),
                                      Errores = string.Join("|", (from i in g select i.Field<string>("Errores")).Distinct()),
                                      ObjetoImpDR = g.First().Field<string>("ObjetoImpDR")
                                  });
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteRepeat: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds a DataTable whose columns are the public properties of TSource, with each
        /// property's name and type, and adds one row per item by reading those properties through
        /// reflection. For the anonymous type in DeleteRepeat, this means one column per member.
        /// </summary>
        private DataTable ConvertToDataTable<TSource>(IEnumerable<TSource> source)
        {
            var props = typeof(TSource).GetProperties();

            var dt = new DataTable();
            dt.Columns.AddRange(
              props.Select(p => new DataColumn(p.Name, p.PropertyType)).ToArray());

            source.ToList().ForEach(
              i => dt.Rows.Add(props.Select(p => p.GetValue(i, null)).ToArray()));

            return dt;
        }

        /// <summary>
        /// Loads the top configuration record and turns each template's day limits into a
        /// two-element array in rangosPlantillas. For example, templates with limits (0, 15) and
        /// (16, 0) become {{0, 15}, {16, 0}}.
        /// </summary>
        private void CargarRangos()
        {
            try
            {
                CLS_ConfigERP_DAL ConfigDAL = new CLS_ConfigERP_DAL();
                Config = ConfigDAL.GetEntityObjectTopOne();
                this.rangosPlantillas = new int[Config.Plantillas.Count][];
                for (int i = 0; i < Config.Plantillas.Count; i++)
                {
                    this.rangosPlantillas[i] = new int[] { Config.Plantillas[i].DiasMinimo, Config.Plantillas[i].DiasMaximo };
                }
            }
            catch (Exception)
            {

                // Every failure, including a null configuration or a null Plantillas list, is
                // reported with this single message, and the original exception message is not
                // kept.
                throw new Exception("Fallo al cargar las configuraciones");
            }
        }

        /// <summary>
        /// Sets exactly one of Plantilla1..Plantilla6 to true for codes 1 to 6, and sets Notificar
        /// for those codes. Codes 1 and 4 (no complement found) and 999 set ValidarExistencia to 0.
        /// Every code 1 to 6 and 999 sets ValidarDatos to 0. Any other code, including 0 for a
        /// matching row, leaves all flags false and both validation values at 1.
        /// </summary>
        private void marcarPlantilla(DataRow row, int numero)
        {
            row["Plantilla1"] = false;
            row["Plantilla2"] = false;
            row["Plantilla3"] = false;
            row["Plantilla4"] = false;
            row["Plantilla5"] = false;
            row["Plantilla6"] = false;
            row["Notificar"] = false;
            // These resets run before the switch, so repeated calls on the same row never leave an
            // earlier template or an earlier flag in place.
            row["ValidarExistencia"] = 1;
            row["ValidarDatos"] = 1;
            switch (numero)
            {
                case 1:
                    row["Plantilla1"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = 0;
                    row["ValidarDatos"] = 0;
                    break;
                case 2:
                    row["Plantilla2"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = 1;
                    row["ValidarDatos"] = 0;
                    break;
                case 3:
                    row["Plantilla3"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = 1;
                    row["ValidarDatos"] = 0;
                    break;
                case 4:
                    row["Plantilla4"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = 0;
                    row["ValidarDatos"] = 0;
                    break;
                case 5:
                    row["Plantilla5"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = 1;
                    row["ValidarDatos"] = 0;
                    break;
                case 6:
                    row["Plantilla6"] = true;
                    row["Notificar"] = true;
                    row["ValidarExistencia"] = 1;
                    row["ValidarDatos"] = 0;
                    break;
                case 999:
                    row["ValidarExistencia"] = 0;
                    row["ValidarDatos"] = 0;
                    break;
                default:
                    break;
            }

        }
        #endregion

        #region Scripting
        /// <summary>
        /// Runs the embedded script as it is when the procedure does not exist. Otherwise it turns
        /// the first-line keyword into ALTER so the procedure is redefined in place. The Replace
        /// matches the exact text "CREATE PROCEDURE", so the script must use that spelling and
        /// letter case.
        /// </summary>
        public void VerifyDefaultStored()
        {
            if (!verifyIfStoredExists("usp_RPT_PAGOS_ERP"))
            {
                SqlHelper.ExecuteNonQuery(Core.Properties.Resources.usp_RPT_PAGOS_ERP.ToString(), ConnectionString);
            }
            else
            {
                SqlHelper.ExecuteNonQuery(Core.Properties.Resources.usp_RPT_PAGOS_ERP.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString);
            }
        }

        /// <summary>
        /// Same create-or-alter pattern as VerifyDefaultStored, applied to
        /// usp_RPT_PAGOSERP_AUDITANET, which CargarReportePagos runs.
        /// </summary>
        public void VerifyStoredProcedureComparativa()
        {
            if (!verifyIfStoredExists("usp_RPT_PAGOSERP_AUDITANET"))
            {
                SqlHelper.ExecuteNonQuery(Core.Properties.Resources.usp_RPT_PAGOSERP_AUDITANET.ToString(), ConnectionString);
            }
            else
            {
                SqlHelper.ExecuteNonQuery(Core.Properties.Resources.usp_RPT_PAGOSERP_AUDITANET.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString);
            }
        }

        /// <summary>
        /// Same create-or-alter pattern, applied to usp_RPT_PAGOS_AUDITANET, which CargarPagosSAT
        /// runs.
        /// </summary>
        public void VerifyStoredProcedurePagosSAT()
        {
            if (!verifyIfStoredExists("usp_RPT_PAGOS_AUDITANET"))
            {
                SqlHelper.ExecuteNonQuery(Core.Properties.Resources.usp_RPT_PAGOS_AUDITANET.ToString(), ConnectionString);
            }
            else
            {
                SqlHelper.ExecuteNonQuery(Core.Properties.Resources.usp_RPT_PAGOS_AUDITANET.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString);
            }
        }


        /// <summary>
        /// Checks sysobjects by name only, so an object of any type with that name counts as
        /// present. The batch returns 1 or 0, and Convert.ToBoolean maps these to true or false.
        /// </summary>
        private bool verifyIfStoredExists(string StoredName)
        {
            try
            {
                StringBuilder SQL = new StringBuilder();
                SQL.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + StoredName + "') BEGIN");
                SQL.AppendLine("SELECT 1");
                SQL.AppendLine("END");
                SQL.AppendLine("ELSE BEGIN");
                SQL.AppendLine("SELECT 0");
                SQL.AppendLine("END");
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(SQL.ToString(), ConnectionString));
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Same create-or-alter result as the methods above, written as one ExecuteNonQuery after
        /// choosing the script text. It covers the procedure used by CargarReportePagosNoTimbrados.
        /// </summary>
        public void VerifyStoredProcedurePagosERPNoEmitidos()
        {
            string comandoSQL = Core.Properties.Resources.usp_RPT_PAGOSERP_NOEMITIDOS_AUDITANET.ToString();
            if (verifyIfStoredExists("usp_RPT_PAGOSERP_NOEMITIDOS_AUDITANET"))
            {
                comandoSQL = comandoSQL.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }
            SqlHelper.ExecuteNonQuery(comandoSQL, ConnectionString);
        }

        /// <summary>
        /// Installs or redefines the procedure used by CargarReporteAnualResumido, using the same
        /// single-execution form.
        /// </summary>
        public void VerifyStoredProcedureResumidoAnualPagos()
        {
            string comandoSQL = Core.Properties.Resources.usp_RPT_REPORTERESUMIDOANUALPAGOS;
            if (verifyIfStoredExists("usp_RPT_REPORTERESUMIDOANUALPAGOS"))
            {
                comandoSQL = comandoSQL.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }
            SqlHelper.ExecuteNonQuery(comandoSQL, ConnectionString);
        }

        /// <summary>
        /// Installs or redefines usp_RPT_FACTURAS_NOEMITIDOS_COMPLEMENTARIOS. No method in this
        /// class runs that procedure.
        /// </summary>
        public void VerifyStoredProcedureFacturasERPNoEmitidosComplementarios()
        {
            string comandoSQL = Core.Properties.Resources.usp_RPT_FACTURAS_NOEMITIDOS_COMPLEMENTARIOS.ToString();
            if (verifyIfStoredExists("usp_RPT_FACTURAS_NOEMITIDOS_COMPLEMENTARIOS"))
            {
                comandoSQL = comandoSQL.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }
            SqlHelper.ExecuteNonQuery(comandoSQL, ConnectionString);
        }

        /// <summary>
        /// Installs or redefines the procedure used by CargarReporteEjecutivo.
        /// </summary>
        public void VerifyStoredProcedureERPPagosEjecutivo()
        {
            string comandoSQL = Core.Properties.Resources.usp_RPT_ERPPAGOSEJECUTIVO.ToString();
            if (verifyIfStoredExists("usp_RPT_ERPPAGOSEJECUTIVO"))
            {
                comandoSQL = comandoSQL.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
            }
            SqlHelper.ExecuteNonQuery(comandoSQL, ConnectionString);
        }

        /// <summary>
        /// Passes the dates as given, with no whole-day widening and no parsing, so their format is
        /// left to the procedure. A timeout value of 3600 is passed to SqlHelper, as in
        /// CargarReporte.
        /// </summary>
        public DataTable CargarReportePagosNoTimbrados(string FechaInicio, string FechaFin, string Tipo)
        {
            try
            {
                Hashtable parameters = new Hashtable();
                parameters.Add("@FHAINI", FechaInicio);
                parameters.Add("@FHAFIN", FechaFin);
                parameters.Add("@TIPO", Tipo);
                return SqlHelper.GetTableFromStoredProcedure("usp_RPT_PAGOSERP_NOEMITIDOS_AUDITANET", parameters, CONFIG.SystemConnectionString,
                    3600);
            }
            catch (Exception oEx)
            {
                throw new Exception(string.Format("CargarReportePagosNoTimbrados:{0}", oEx.Message));
            }
        }

        #endregion

        #region Metodos Replicados de Facturacion

        /// <summary>
        /// Replaces the book's rows for the incoming payment documents. It first clears the rows
        /// that share a NoDocumentoPago with the input, then bulk-inserts the input in batches of
        /// at most 1000. The return value is the number of input rows minus those skipped. CallBack
        /// must be set, and the input needs HasError, Observaciones and every column that AddRow
        /// reads.
        /// </summary>
        public int ImportBulkERP(DataTable TablaTemporal, string tipo)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere..." });
                // Old rows are deleted before anything is inserted. A failure during the insert
                // loop can therefore leave those documents removed but not yet replaced.
                DeleteBeforeUpload(this.CallBack, TablaTemporal,tipo);

                int index = 0;
                int numBaja = 0;
                int omitidos = 0;
                CLS_gMaestraSAT_DAL gMaestraSATDAL = new CLS_gMaestraSAT_DAL();
                // The folio read here is the NUM_DOC base for the first batch.
                IdPagosERP = gMaestraSATDAL.GetFolioOnly(BookName);

                CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                DataTable dtPagos = gMaestraSATBAL.GetTableSchema(BookName, "1"); //Obtiene el schema de la tabla
                int contador = 0;
                int limitador = 1000;
                foreach (DataRow Row in TablaTemporal.Rows)
                {
                    if (contador < limitador)//para no llenar la tabla temporal mas de "limitador" , de lo contrario saca error del inserbulk
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Importando: {0} de {1}", index, TablaTemporal.Rows.Count) });
                        bool omitir = false;
                        // Only rows with HasError whose Observaciones mention incomplete values or
                        // a foreign RFC are skipped. Other rows with errors are still imported,
                        // carrying HasError true.
                        if (Convert.ToBoolean(Row["HasError"]))
                        {
                            numBaja = numBaja + 1;
                            if (Row["Observaciones"].ToString().Contains("Valores incompletos") || Row["Observaciones"].ToString().Contains("RFC no pertenece a la empresa"))
                            {
                                omitir = true;
                                omitidos++;
                            }
                        }
                        if (!omitir)
                        {
                            System.Threading.Thread.Sleep(1);
                            AddRow(ref dtPagos, Row, contador);
                            contador++;
                        }
                    }
                    // A batch is written when it reaches 1000 rows or when the last input row has
                    // been seen, even if that last row was skipped. For example, 2500 rows flush
                    // after rows 1000, 2000 and 2500. An empty input never enters the loop and
                    // writes nothing.
                    if (contador == limitador || TablaTemporal.Rows.Count == index + 1)
                    {
                        // The batch size is handed to GetFolio, and the folio is then read again.
                        // The rows just added were numbered from the earlier base, and the new
                        // value becomes the base for the next batch's NUM_DOC values.
                        IdPagosERP = contador;
                        gMaestraSATDAL.GetFolio(BookName, IdPagosERP);//Asigna el incremental para no bloquear el num_doc
                        IdPagosERP = gMaestraSATDAL.GetFolioOnly(BookName);
                        // InsertBulk sends the batch to the header table. Clear then empties the
                        // rows but keeps the schema, so the next batch reuses the same columns.
                        InsertBulk(dtPagos);
                        dtPagos.Clear();
                        contador = 0;
                    }   
                    index++;
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
                // index ends at the number of input rows. For example, 10 rows with 2 skipped
                // return 8.
                return index - omitidos;
            }
            catch (Exception ex)
            {
                // Only the message is passed to CLS_FileAccess.WriteTextFile, under the name
                // iImportBulkERP.txt, before the exception is rethrown with the "ImportBulkERP:"
                // prefix.
                CLS_FileAccess.WriteTextFile("iImportBulkERP.txt", ex.Message);
                throw new Exception(string.Format("ImportBulkERP: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same batch import as ImportBulkERP. The difference is the pre-delete: it removes only
        /// the existing rows that match each input row's document and invoice keys, by NUM_DOC,
        /// rather than every row that shares a payment document.
        /// </summary>
        public int ImportBulkERPOfSQL(DataTable TablaTemporal, string tipo)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere..." });
                // Errors raised here keep the "DeleteBeforeUpload:" prefix, because both
                // pre-delete methods use that text.
                DeleteBeforeUploadOfSQL(this.CallBack, TablaTemporal, tipo);

                int index = 0;
                int numBaja = 0;
                int omitidos = 0;
                CLS_gMaestraSAT_DAL gMaestraSATDAL = new CLS_gMaestraSAT_DAL();
                IdPagosERP = gMaestraSATDAL.GetFolioOnly(BookName);

                CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                DataTable dtPagos = gMaestraSATBAL.GetTableSchema(BookName, "1"); //Obtiene el schema de la tabla
                int contador = 0;
                int limitador = 1000;
                foreach (DataRow Row in TablaTemporal.Rows)
                {
                    if (contador < limitador)//para no llenar la tabla temporal mas de "limitador" , de lo contrario saca error del inserbulk
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Importando: {0} de {1}", index, TablaTemporal.Rows.Count) });
                        bool omitir = false;
                        if (Convert.ToBoolean(Row["HasError"]))
                        {
                            numBaja = numBaja + 1;
                            if (Row["Observaciones"].ToString().Contains("Valores incompletos") || Row["Observaciones"].ToString().Contains("RFC no pertenece a la empresa"))
                            {
                                omitir = true;
                                omitidos++;
                            }
                        }
                        if (!omitir)
                        {
                            System.Threading.Thread.Sleep(1);
                            AddRow(ref dtPagos, Row, contador);
                            contador++;
                        }
                    }
                    if (contador == limitador || TablaTemporal.Rows.Count == index + 1)
                    {
                        IdPagosERP = contador;
                        gMaestraSATDAL.GetFolio(BookName, IdPagosERP);//Asigna el incremental para no bloquear el num_doc
                        IdPagosERP = gMaestraSATDAL.GetFolioOnly(BookName);
                        InsertBulk(dtPagos);
                        dtPagos.Clear();
                        contador = 0;
                    }
                    index++;
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
                return index - omitidos;
            }
            catch (Exception ex)
            {
                CLS_FileAccess.WriteTextFile("iImportBulkERP.txt", ex.Message);
                throw new Exception(string.Format("ImportBulkERP: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Collects the distinct NoDocumentoPago values of the input and deletes the matching
        /// header rows in groups of 500. An empty or null input does nothing at all, including the
        /// reconciliation cleanup.
        /// </summary>
        private void DeleteBeforeUpload(CLS_BackgroundCallBack CallBack, DataTable TablaTemporal,string tipo)
        {
            try
            {
                if (TablaTemporal != null && TablaTemporal.Rows.Count > 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Buscando registros a actualizar..." });
                    var NDP = (from row in TablaTemporal.AsEnumerable()
                                        select row.Field<string>("NoDocumentoPago")).Distinct();
                                
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Eliminando registros que serán actuaizados..." });
                    CLS_PagosERP_BAL dFDataBAL = new CLS_PagosERP_BAL();
                    int batchSize = 500;
                   int skip = 0;
                    CLS_PagoConciliado_DAL pg = new CLS_PagoConciliado_DAL();
                    // The CLS_PagoConciliado_DAL cleanup for this tipo runs before the empty-list
                    // checks. Any non-empty input triggers it, even one whose document numbers are
                    // all missing.
                    pg.DeleteALL(tipo);
                    if (NDP == null)
                        return;
                    if (NDP.ToArray().Length == 0)
                        return;

                    try
                    {
                        while (skip < NDP.ToArray().Length)
                        {
                            var TotalRows = NDP.ToArray().Length;
                            // Computes the size of the current group. For example, with 1200
                            // distinct documents, skip takes the values 0, 500 and 1000, giving
                            // groups of 500, 500 and then (1200 - 1000) % 500 = 200.
                            var x = (skip + batchSize > NDP.ToArray().Length) ? ((NDP.ToArray().Length - skip) % batchSize) : batchSize;
                            var lista = new string[x];
                            Array.Copy(NDP.ToArray(), skip, lista, 0, x);
                            // Each document number is quote-escaped and wrapped in quotes here,
                            // because DeleteByListNoDocto puts the list into IN (...) exactly as
                            // received. A null document number becomes ''.
                            string nomdoc = "'" + String.Join("','", lista.Select(l => EscaparTexto(l))) + "'";
                            DeleteByListNoDocto(nomdoc);
                            skip += batchSize;
                        }
                    }
                    catch (Exception ex)
                    {
                        Console.WriteLine(ex.Message);
                        throw;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteBeforeUpload: {0}", ex.Message));
            }
        }

      
        /// <summary>
        /// For each input row, finds the existing header row it would replace and collects their
        /// NUM_DOC values into one comma-separated list. A single delete by NUM_DOC runs after the
        /// reconciliation cleanup for tipo. Input rows with no match add nothing.
        /// </summary>
        private void DeleteBeforeUploadOfSQL(CLS_BackgroundCallBack CallBack, DataTable TablaTemporal, string tipo)
        {
            try
            {
                if (TablaTemporal != null && TablaTemporal.Rows.Count > 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Buscando registros a actualizar..." });
                   
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Eliminando registros que serán actuaizados..." });
                    CLS_PagosERP_BAL dFDataBAL = new CLS_PagosERP_BAL();         
                    string nomdoc = string.Empty;
                    foreach (DataRow Row in TablaTemporal.Rows)
                    {
                        // The invoice UUID alone identifies the row when present. Without it,
                        // FormaPago, MontoPago, SerieFactura and FolioFactura narrow the match,
                        // each only when non-empty. For example, "noDocumentoPago = 'P1' And
                        // UUIDFactura ='X' ".
                        string Filter = string.Format("noDocumentoPago = '{0}' ", EscaparTexto(Row["noDocumentoPago"]));
                        if (!string.IsNullOrEmpty(Row["UUIDFactura"].ToString()))
                        {
                            Filter += string.Format("And UUIDFactura ='{0}' ", EscaparTexto(Row["UUIDFactura"]));
                        }
                        else
                        {                           
                            if (!string.IsNullOrEmpty(Row["FormaPago"].ToString()))
                            {
                                Filter += string.Format("And FormaPago ='{0}' ", EscaparTexto(Row["FormaPago"]));
                            }
                            if (!string.IsNullOrEmpty(Row["MontoPago"].ToString()))
                            {
                                Filter += string.Format("And MontoPago ='{0}' ", EscaparTexto(Row["MontoPago"]));
                            }
                            if (!string.IsNullOrEmpty(Row["SerieFactura"].ToString()))
                            {
                                Filter += string.Format("And SerieFactura ='{0}' ", EscaparTexto(Row["SerieFactura"]));
                            }
                            if (!string.IsNullOrEmpty(Row["FolioFactura"].ToString()))
                            {
                                Filter += string.Format("And FolioFactura ='{0}' ", EscaparTexto(Row["FolioFactura"]));
                            }
                        }
                          
                        // A result of 0 or less is treated as no match. Positive numbers are
                        // appended to nomdoc. For example, matches 12 and 15 give "12,15".
                        int num_doc =FindNum_docOfPago(Filter);
                        if (num_doc > 0)
                        {
                            if (string.IsNullOrEmpty(nomdoc.ToString()))
                            {
                                 nomdoc = num_doc.ToString();
                            }
                            else
                            {
                                nomdoc =nomdoc+ "," + num_doc.ToString();
                            }
                        }
                    }

                    CLS_PagoConciliado_DAL pg = new CLS_PagoConciliado_DAL();
                    // This cleanup runs after the lookups but before the delete, and it runs even
                    // when no existing rows matched.
                    pg.DeleteALL(tipo);
                    try
                    {
                        if (!string.IsNullOrEmpty(nomdoc))
                        {
                            DeleteByListNoDoctoOfNomDoc(nomdoc);
                        }
                    }
                    catch (Exception ex)
                    {
                        Console.WriteLine(ex.Message);
                        throw;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteBeforeUpload: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Deletes header rows whose NoDocumentoPago is in the given list. The argument is inserted
        /// as SQL text, so it must already be a quoted, escaped list such as 'A','B', which is the
        /// form DeleteBeforeUpload builds. An empty list or an unknown table returns 0.
        /// </summary>
        public int DeleteByListNoDocto(string DoctoPago)
        {
            try
            {
                if (!String.IsNullOrEmpty(this.HeaderTableName) && !string.IsNullOrEmpty(DoctoPago))
                {
                    string query = string.Format("DELETE FROM {0} WHERE {1} in ({2});", this.HeaderTableName, "NoDocumentoPago", DoctoPago);
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(query, this.ConnectionString));
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same as DeleteByListNoDocto, but keyed on NUM_DOC. It expects comma-separated integers
        /// such as "12,15", the form DeleteBeforeUploadOfSQL builds.
        /// </summary>
        public int DeleteByListNoDoctoOfNomDoc(string Nom_doc)
        {
            try
            {
                if (!String.IsNullOrEmpty(this.HeaderTableName) && !string.IsNullOrEmpty(Nom_doc))
                {
                    string query = string.Format("DELETE FROM {0} WHERE {1} in ({2});", this.HeaderTableName, "NUM_DOC", Nom_doc);
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(query, this.ConnectionString));
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Runs a SELECT with the caller's condition inserted as SQL text after WHERE. Values
        /// inside the condition must already be escaped, as DeleteBeforeUploadOfSQL does. The first
        /// NUM_DOC that ExecuteScalar returns is converted to int, and 0 is returned when there is
        /// no table or no filter.
        /// </summary>
        public int FindNum_docOfPago(string Filter)
        {
            try
            {
                if (!String.IsNullOrEmpty(this.HeaderTableName)&& !string.IsNullOrEmpty(Filter))
                {
                    string query = string.Format("select Num_doc FROM {0} WHERE {1} ;", this.HeaderTableName, Filter);
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(query, this.ConnectionString));
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Copies one input row into a new row of the bulk schema and fills the book's bookkeeping
        /// columns. Dates that do not parse are written as 2000-01-01, and numbers are parsed
        /// through getNumeric. The input row must contain every column read here except
        /// ObjetoImpDR.
        /// </summary>
        private void AddRow(ref DataTable dtPagos, DataRow Row, int index)
        {
            try
            {
                DataRow row = dtPagos.NewRow();
                row["CVE_BLOQ"] = BookInfo.Id;
                // The row is stamped with the local time and the current user's initials from
                // gUsuario. Every row of a batch carries the time of its own AddRow call.
                row["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                row["USUARIO"] = gUsuario.Iniciales;
                row["NUMDOCPADRE"] = 0;
                row["BLQPADRE"] = 0;
                row["CONT_ENC"] = 1;
                // Numbers follow the position within the current batch. For example, base 500 and
                // positions 0, 1, 2 give NUM_DOC 500, 501, 502.
                row["NUM_DOC"] = IdPagosERP + index;
                if (Row["Version"] != null) row["Version"] = Row["Version"].ToString();
                if (Row["RFCEmisor"] != null) row["RFCEmisor"] = Row["RFCEmisor"].ToString();
                if (Row["OrigenComprobante"] != null) row["OrigenComprobante"] = Row["OrigenComprobante"].ToString();
                if (Row["TipoComprobante"] != null) row["TipoComprobante"] = Row["TipoComprobante"].ToString();
                if (Row["NoDocumentoPago"] != null) row["NoDocumentoPago"] = Row["NoDocumentoPago"].ToString();
                if (Row["SeriePago"] != null) row["SeriePago"] = Row["SeriePago"].ToString();
                if (Row["FolioPago"] != null) row["FolioPago"] = Row["FolioPago"].ToString();
                if (Row["UUIDPago"] != null) row["UUIDPago"] = Row["UUIDPago"].ToString().ToUpper();
                if (Row["ClaveProveedor"] != null) row["ClaveProveedor"] = Row["ClaveProveedor"].ToString();
                if (Row["RFCProveedor"] != null) row["RFCProveedor"] = Row["RFCProveedor"].ToString();
                if (Row["RazonSocialProveedor"] != null) row["RazonSocialProveedor"] = Row["RazonSocialProveedor"].ToString();
                DateTime temporal;
                // An empty FechaPago leaves the column unset, while unparseable text becomes
                // 2000-01-01. This differs from GetEntityObject, which uses default(DateTime) for
                // unparseable dates.
                if (Row["FechaPago"] != null && !string.IsNullOrEmpty(Row["FechaPago"].ToString()))
                {
                    if (DateTime.TryParse(Row["FechaPago"].ToString(), out temporal))
                        row["FechaPago"] = temporal;
                    else
                        row["FechaPago"] = Convert.ToDateTime("2000-01-01");
                }
                if (Row["FormaPago"] != null) row["FormaPago"] = Row["FormaPago"].ToString();
                if (Row["Moneda"] != null) row["Moneda"] = Row["Moneda"].ToString();
                if (Row["TipoCambio"] != null && !string.IsNullOrEmpty(Row["TipoCambio"].ToString())) row["TipoCambio"] = getNumeric(Row["TipoCambio"].ToString());
                if (Row["MontoPago"] != null && !string.IsNullOrEmpty(Row["MontoPago"].ToString())) row["MontoPago"] = getNumeric(Row["MontoPago"].ToString());
                if (Row["FechaRegistro"] != null && !string.IsNullOrEmpty(Row["FechaRegistro"].ToString()))
                {
                    if (DateTime.TryParse(Row["FechaRegistro"].ToString(), out temporal))
                        row["FechaRegistro"] = temporal;
                    else
                        row["FechaRegistro"] = Convert.ToDateTime("2000-01-01");
                }
                if (Row["SerieFactura"] != null) row["SerieFactura"] = Row["SerieFactura"].ToString();
                if (Row["FolioFactura"] != null) row["FolioFactura"] = Row["FolioFactura"].ToString();
                if (Row["UUIDFactura"] != null) row["UUIDFactura"] = Row["UUIDFactura"].ToString().ToUpper();
                // FechaFacturacion has no empty-text check, so an empty invoice date fails
                // TryParse and is stored as 2000-01-01.
                if (Row["FechaFacturacion"] != null)
                {
                    if (DateTime.TryParse(Row["FechaFacturacion"].ToString(), out temporal))
                        row["FechaFacturacion"] = temporal;
                    else
                        row["FechaFacturacion"] = Convert.ToDateTime("2000-01-01");
                }
                if (Row["MonedaDR"] != null) row["MonedaDR"] = Row["MonedaDR"].ToString();
                if (Row["TipoCambioDR"] != null && !string.IsNullOrEmpty(Row["TipoCambioDR"].ToString())) row["TipoCambioDR"] = getNumeric(Row["TipoCambioDR"].ToString());
                if (Row["Parcialidad"] != null) row["Parcialidad"] = Row["Parcialidad"].ToString();
                if (Row["ImporteFactura"] != null && !string.IsNullOrEmpty(Row["ImporteFactura"].ToString())) row["ImporteFactura"] = getNumeric(Row["ImporteFactura"].ToString());
                if (Row["ImportePagado"] != null && !string.IsNullOrEmpty(Row["ImportePagado"].ToString())) row["ImportePagado"] = getNumeric(Row["ImportePagado"].ToString());
                if (Row["SaldoFactura"] != null && !string.IsNullOrEmpty(Row["SaldoFactura"].ToString())) row["SaldoFactura"] = getNumeric(Row["SaldoFactura"].ToString());
                if (Row["Departamento"] != null) row["Departamento"] = Row["Departamento"].ToString();
                if (Row["ReferenciaERP"] != null) row["ReferenciaERP"] = Row["ReferenciaERP"].ToString();
                // HasError must hold text that Convert.ToBoolean accepts. The imports read the
                // same column earlier with Convert.ToBoolean, so such rows reach this line only in
                // that form.
                if (Row["HasError"] != null) row["HasError"] = Convert.ToBoolean(Row["HasError"].ToString());
                else row["HasError"] = false;
                if (Row["MetodoPago"] != null) row["MetodoPago"] = Row["MetodoPago"].ToString();
                if (Row["Comentarios"] != null) row["Comentarios"] = Row["Comentarios"].ToString();
                // The payment layout loaded from files has no ObjetoImpDR column.
                if (Row.Table.Columns.Contains("ObjetoImpDR") && Row["ObjetoImpDR"] != null) row["ObjetoImpDR"] = Row["ObjetoImpDR"].ToString();
                dtPagos.Rows.Add(row);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("AddRow: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Bulk-copies a whole table into another database in a single batch. BatchSize equals the
        /// row count, and a count of 0 also means one batch for SqlBulkCopy. No column mappings are
        /// set, so columns are matched by position, and the timeout is 9999 seconds.
        /// </summary>
        public void insertBulkExterna(string nameTable, DataTable dt, string ConnectionStringExterna)
        {
            try
            {
                using (SqlBulkCopy bulkCopy = new SqlBulkCopy(ConnectionStringExterna))
                {
                    bulkCopy.DestinationTableName = nameTable;
                    bulkCopy.BatchSize = dt.Rows.Count;
                    bulkCopy.BulkCopyTimeout = 9999;
                    bulkCopy.WriteToServer(dt);
                    bulkCopy.Close();
                }
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("insertBulkExterna: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Writes a batch to the header table on the global system connection string rather than
        /// this instance's ConnectionString. Columns are matched by position, which works because
        /// the rows were built on the schema from GetTableSchema. The whole batch goes in one
        /// SqlBulkCopy batch.
        /// </summary>
        private void InsertBulk(DataTable dt)
        {
            try
            {
                using (SqlBulkCopy bulkCopy = new SqlBulkCopy(CONFIG.SystemConnectionString))
                {

                    bulkCopy.DestinationTableName = this.HeaderTableName;
                    bulkCopy.BatchSize = dt.Rows.Count;
                    bulkCopy.BulkCopyTimeout = 9999;
                    bulkCopy.WriteToServer(dt);
                    bulkCopy.Close();
                }

            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("InsertBulk: {0}", ex.Message));
            }
        }

        public void ConciliarPagos()
        {
            try
            {
                string TableName = string.Empty;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ConciliarPagos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds a query for the first header row with the given OrigenComprobante. The result is
        /// whatever SqlHelper.ExecuteScalar returns for it, converted with Convert.ToBoolean.
        /// Unlike most methods, this one has no header-table guard and no try/catch wrapper.
        /// </summary>
        public bool ExistsRegister(string tipo)
        {
            
            string comandoSQL = string.Empty;
            
            comandoSQL = String.Format("SELECT TOP 1 * FROM {0} WHERE ORIGENCOMPROBANTE = '{1}';", HeaderTableName, EscaparTexto(tipo));
            return Convert.ToBoolean(SqlHelper.ExecuteScalar(comandoSQL, ConnectionString));
        }

        /// <summary>
        /// Reads payment rows from an external table in a fixed column layout, with id and
        /// IdDocumentoPago in place of this book's NUM_DOC and NoDocumentoPago. Every listed column
        /// must exist in that table, or the query fails. The table name is inserted exactly as
        /// given.
        /// </summary>
        public DataTable getPagosERPPorTablaExterna(string tableName
                                                    ,string ConnectionStringExternal)
        {
            try
            {
                string comandoSQL = string.Format(
                                  "Select   " +
                                             "id," +
                                             "[Version]," +
                                             "RFCEmisor," +
                                             "OrigenComprobante," +
                                             "TipoComprobante," +
                                             "IdDocumentoPago," +
                                             "SeriePago," +
                                             "FolioPago," +
                                             "UUIDPago," +
                                             "ClaveProveedor," +
                                             "RFCProveedor," +
                                             "RazonSocialProveedor," +
                                             "FechaPago," +
                                            "FormaPago," +
                                            "Moneda," +
                                            "TipoCambio," +
                                            "MontoPago," +
                                            "FechaRegistro," +
                                            "SerieFactura," +
                                            "FolioFactura," +
                                            "UUIDFactura," +
                                            "FechaFacturacion," +
                                            "MonedaDR," +
                                            "TipoCambioDR," +
                                            "Parcialidad," +
                                            "ImporteFactura," +
                                            "ImportePagado," +
                                            "SaldoFactura" +
                                            ",Departamento," +
                                            "ReferenciaERP," +
                                             "MetodoPago," +
                                            "Observaciones," +
                                             "Procesado" +
                                  " from {0}", tableName);
                DataTable facturasERP = new DataTable();
                return SqlHelper.ExecuteDatatable(comandoSQL, ConnectionStringExternal);

            }
            catch (Exception e)
            {

                throw new Exception(
                     string.Format("getPagosERPPorTablaExterna: {0}", e.Message));
            }
          
        }

        /// <summary>
        /// Returns every row of the external table whose RFCEmisor equals the given RFC, with the
        /// RFC quote-escaped. The table name is inserted exactly as given.
        /// </summary>
        public DataTable getPagosERPSATYNoEnTablaExterna(string tableName, string RFC, string ConnectionStringExternal)
        {
            try
            {
                string comandoSQL = string.Format(
                                                "SELECT * FROM {0} where RFCEmisor = '{1}'" ,tableName, EscaparTexto(RFC));

                DataTable facturasERP = new DataTable();
                return SqlHelper.ExecuteDatatable(comandoSQL, ConnectionStringExternal);

            }
            catch (Exception e)
            {

                throw new Exception(
                     string.Format("getPagosERPSoloEnAuditaNETEnTablaExterna: {0}", e.Message));
            }           
        }

        public DataTable getPagosERPSoloAuditaNET()
        {
            try
            {
                StringBuilder comandoSQL = new StringBuilder();
                comandoSQL.AppendLine("DECLARE @TablaComplemento VARCHAR(50);");
                comandoSQL.AppendLine("DECLARE @TablaDoctoRelacionado varchar(50);");
                comandoSQL.AppendLine("DECLARE @QUERY NVARCHAR(MAX);");
                // Each lookup takes the header table of an active ('A') book found by its
                // description. If several active books share a description, the TOP 1 one is used.
                comandoSQL.AppendLine("SET @TablaComplemento = (SELECT TAB_ENC from dbMAESTRA where CVE_BLOQ =( SELECT top 1 CVE_BLOQ from dbCONF_BLOQ WHERE DES_BLOQ='ComplementosPagosPagoSAT' and estatus='A' ));");
                comandoSQL.AppendLine("SET @TablaDoctoRelacionado = (SELECT TAB_ENC from dbMAESTRA where CVE_BLOQ =( SELECT top 1 CVE_BLOQ from dbCONF_BLOQ WHERE DES_BLOQ='ComplementosPagosDoctoRelacionadoSAT' and estatus='A' ));");
                // Quotes inside the dynamic string are doubled, so '' here becomes a single quote
                // when @QUERY runs.
                comandoSQL.AppendLine(" SET @QUERY = N'SELECT    ''2.0'' AS [Version],");
                comandoSQL.AppendLine(" case");
                // For supplier payments the receiver is the company and the issuer is the
                // supplier. The CASE expressions swap the SAT issuer and receiver columns, and set
                // OrigenComprobante to P or C to match.
                comandoSQL.AppendLine(" when GM.OrigenSat = ''Proveedores''");
                comandoSQL.AppendLine(" then GM.RFCReceptorSAT");
                comandoSQL.AppendLine(" else GM.RFCEmisorSAT");
                comandoSQL.AppendLine(" end");
                comandoSQL.AppendLine("  AS RFCEmisor,");
                comandoSQL.AppendLine(" case");
                comandoSQL.AppendLine(" when GM.OrigenSat = ''Proveedores''");
                comandoSQL.AppendLine(" then ''P''");
                comandoSQL.AppendLine(" else  ''C''");
                comandoSQL.AppendLine(" end AS OrigenComprobante,");
                comandoSQL.AppendLine(" ''PY'' AS TipoComprobante,");
                comandoSQL.AppendLine(" null As IdDocumentoPago,");
                comandoSQL.AppendLine(" GM.SerieSAT AS SeriePago,");
                comandoSQL.AppendLine(" GM.FolioSAT AS FolioPago,");
                comandoSQL.AppendLine(" GM.UUIDSAT AS UUIDPago, ");
                comandoSQL.AppendLine(" null AS ClaveProveedor,");
                comandoSQL.AppendLine(" case");
                comandoSQL.AppendLine(" when GM.OrigenSat = ''Proveedores''");
                comandoSQL.AppendLine(" then GM.RFCEmisorSAT ");
                comandoSQL.AppendLine(" else GM.RFCReceptorSAT");
                comandoSQL.AppendLine(" end AS RFCProveedor, ");
                comandoSQL.AppendLine(" case");
                comandoSQL.AppendLine(" when GM.OrigenSat = ''Proveedores''");
                comandoSQL.AppendLine(" then GM.RazonSocialEmisorSAT");
                comandoSQL.AppendLine(" else  GM.RazonSocialReceptorSAT");
                comandoSQL.AppendLine(" end  AS RazonSocialProveedor, ");
                comandoSQL.AppendLine(" GM.FechaPagoSAT AS FechaPago,");
                comandoSQL.AppendLine(" GM.FormaDePagoSAT As FormaPago,");
                comandoSQL.AppendLine(" GM.MonedaSAT AS Moneda,");
                comandoSQL.AppendLine(" GM.TipoCambioSAT As TipoCambio ,");
                comandoSQL.AppendLine(" GM.MontoPagoSAT AS MontoPago ,");
                comandoSQL.AppendLine(" null As FechaRegistro ,");
                comandoSQL.AppendLine(" Doc.SerieSAT AS SerieFactura,");
                comandoSQL.AppendLine(" Doc.foliosat AS FolioFactura,");
                comandoSQL.AppendLine(" Doc.IdDocumentoSAT AS UUIDFactura, ");
                comandoSQL.AppendLine(" Com.FechaPagoSAT AS FechaFacturacion,");
                comandoSQL.AppendLine(" Doc.MonedaDRSAT AS MonedaDR,");
                comandoSQL.AppendLine(" Doc.TipoCambioDRSAT AS TipoCambioDR,");
                comandoSQL.AppendLine(" Doc.NumParcialidadSAT AS Parcialidad,");
                comandoSQL.AppendLine(" null AS ImporteFactura,");
                comandoSQL.AppendLine(" Doc.ImpPagadoSAT AS ImportePagado,");
                comandoSQL.AppendLine(" Doc.ImpSaldoInsolutoSAT As SaldoFactura,");
                comandoSQL.AppendLine(" null As Departamento,");
                comandoSQL.AppendLine(" null as ReferenciaERP,");
                comandoSQL.AppendLine(" Doc.MetodoDePagoDRSAT As MetodoPago,");
                comandoSQL.AppendLine(" null AS Observaciones,");
                comandoSQL.AppendLine(" 0 AS Procesado ");
                // Each payment row in gMaestraSAT joins its complement rows, and those join their
                // related documents, through OperacionIdSAT pointing at the parent's NUM_DOC.
                comandoSQL.AppendLine(" FROM gMaestraSAT GM INNER JOIN ' + @TablaComplemento +' Com ON Com.OperacionIdSAT = GM.NUM_DOC ");
                comandoSQL.AppendLine(" INNER JOIN ' + @TablaDoctoRelacionado + ' Doc ON Doc.OperacionIdSAT = Com.NUM_DOC ");
                // Keeps only rows with a positive NUM_DOC, not cancelled, and of type 'Pago'. The
                // final ' closes the dynamic string.
                comandoSQL.AppendLine(" WHERE GM.NUM_DOC > 0 AND GM.CanceladoSAT = 0 AND GM.TipoComprobanteSAT = ''Pago'' ' ");
                comandoSQL.AppendLine("EXEC (@QUERY)");
                return SqlHelper.ExecuteDatatable(comandoSQL.ToString(), ConnectionString);

            }
            catch (Exception e)
            {

                throw new Exception(
                     string.Format("getPagosERPSoloAuditaNET: {0}", e.Message));
            }
          
        }
        #endregion

        #region Verify project
        /// <summary>
        /// Points the global CONFIG at a project. It looks the project up locally first and falls
        /// back to the license web service, then builds the system, pass and estuder connection
        /// strings and verifies the system connection. Instances created before this call keep
        /// their old ConnectionString, because the constructor copied it earlier.
        /// </summary>
        public void VerifySelectProject(string ProjectId)
        {
            CLS_Project CHKProject = new CLS_Project();
            CLS_ProjectInfo Project = CHKProject.GetProjectFromSys(Convert.ToInt32(ProjectId));
            if (Project == null)
            {
                // The SOAP header credentials are produced by CLS_Encryption calls. An id unknown
                // to the service throws with the project number in the message.
                using (LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service WSCHK = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service())
                {
                    WSCHK.AuthSoapHdValue = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.AuthSoapHd();
                    WSCHK.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_USER>"));
                    WSCHK.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_PASSWORD>"));

                    LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo Proyecto = WSCHK.GetProject(Convert.ToInt32(ProjectId));

                    if (Proyecto == null)
                    {
                        throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId));
                    }

                    // Copies the service's project into a local CLS_ProjectInfo. IdSerial is fixed
                    // at 0 and LicenseSerial at empty, so CONFIG.LicenseCode becomes "0" for
                    // projects found this way.
                    Project = new CLS_ProjectInfo();
                    Project.EstuderDatabase = Proyecto.EstuderDatabsase;
                    Project.PasswordDatabase = Proyecto.PasswordDatabase;
                    Project.EbookDatabase = Proyecto.EbookDatabase;
                    Project.PasswordPassword = Proyecto.PasswordPassword;
                    Project.ConfigurationName = Proyecto.ConfigurationName;
                    Project.PasswordServer = Proyecto.PasswordServer;
                    Project.PasswordUser = Proyecto.PasswordUser;
                    Project.IdSerial = 0;
                    Project.Id = Proyecto.Id;
                    Project.LicenseObjectId = Proyecto.LicenseObjectId;

                    Project.LicenseSerial = string.Empty;

                }
            }
            CONFIG.DbEstuder = Project.EstuderDatabase;
            CONFIG.DbPass = Project.PasswordDatabase;
            CONFIG.DbSystem = Project.EbookDatabase;
            CONFIG.Password = Project.PasswordPassword;
            CONFIG.ProjectName = Project.ConfigurationName;
            CONFIG.Server = Project.PasswordServer;
            CONFIG.Username = Project.PasswordUser;
            CONFIG.LicenseCode = Project.IdSerial.ToString();
            CONFIG.ProjectCode = Project.Id.ToString();
            CONFIG.LicenseObjectId = Project.LicenseObjectId;
            CONFIG.LicenseSerial = Project.LicenseSerial;


            // A configured user name selects SQL logins with that user and password. An empty one
            // selects Windows integrated security. The three strings differ only in database name.
            if (!string.IsNullOrEmpty(CONFIG.Username))
            {
                CONFIG.SystemConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}",
                    CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(),
                    CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim());

                CONFIG.PassConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}",
                    CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(),
                    CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim());

                CONFIG.EstuderConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}",
                    CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(),
                    CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim());
            }
            else
            {
                CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                    CONFIG.DbSystem.ToString().Trim(), CONFIG.Server.ToString().Trim());
                CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                    CONFIG.DbPass.ToString().Trim(), CONFIG.Server.ToString().Trim());
                CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}",
                    CONFIG.DbEstuder.ToString().Trim(), CONFIG.Server.ToString().Trim());
            }

            // The legacy CONN_STRING_* names are copied from the strings just built, so both
            // naming schemes point at the same databases.
            CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
            CONFIG.CLAVE_SISTEMA = Core.Properties.Resources.ProgramName;
            // Only the system database connection is tested. A failure throws after every CONFIG
            // value above has already been replaced.
            if (!SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString))
            {
                throw new Exception(string.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId));
            }
        }
        #endregion
    }
}
