/*
 * Reads and updates SAT invoice (CFDI) header records kept in book tables, whose physical names
 * are looked up at run time from book keys through CLS_MAESTRA.GetHeaderTableName. Each querying
 * method builds a CLS_MAESTRA on the inherited ConnectionString and resolves the header table for
 * BookName, which comes from general configuration. Where needed it also resolves the comprobante
 * table of CLS_gComprobanteSAT_DAL, then runs text SQL through SqlHelper. Rows are mapped into
 * CLS_gMaestraInfo, and nullable columns are copied only when they are neither DBNull nor blank.
 * The HeaderTableName field is shared state that each querying method overwrites before use, so
 * its value only reflects the most recent call.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Clase de acceso a datos de la clase CLS_gMaestraSAT_DAL. Campos adicionales relacionados con el SAT
    /// </summary>
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        #region BookName

        /// <summary>
        /// BookName: llave única del diccionario de libros
        /// </summary>
        public override string BookName
        {
            // Queried from the general-configuration business object on every access, so the book
            // key, and with it every resolved header table name below, follows the configured
            // value rather than a literal.
            get { return 
                generalConfigBAL.MaestraSatBookName;
            }
        }

        #endregion


        /// <summary>
        /// Created with the instance and used only by BookName to supply the configured SAT master
        /// book key.
        /// </summary>
        CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();
        CLS_GeneralConfig_Info generalConfig;
        /// <summary>
        /// Shared by all querying methods; each one reassigns it from GetHeaderTableName before
        /// reading it, so no method depends on a value left by another.
        /// </summary>
        string HeaderTableName = string.Empty;
        CLS_gMaestraSATFieldNames fieldname = new CLS_gMaestraSATFieldNames();

        #region GetCFDIByUUID(string UUID)
        /// <summary>
        /// Obtiene los datos de una factura electronica por su UUID.
        /// </summary>
        /// <param name="UUID"></param>
        /// <returns></returns>
        public CLS_gMaestraInfo GetCFDIByUUID(string UUID)
        {
            // Any failure inside, including the not-found exceptions thrown below and conversion
            // errors, is rethrown as a plain Exception whose message is prefixed "GetCFDIByUUID:
            // ", so the original exception type does not reach callers.
            try
            {
                CLS_MAESTRA oMAESTRA = new CLS_MAESTRA();
                oMAESTRA.ConnectionString = ConnectionString;
                // Resolves the SAT book's physical table; an empty result skips the whole lookup
                // and the method falls through to return null.
                HeaderTableName = oMAESTRA.GetHeaderTableName(BookName);

                // Starts with the SAT column names; they must match the table actually read, so
                // they are swapped for the generic names if the fallback table is used.
                CLS_gMaestraInfo.FieldNames fieldName = new CLS_gMaestraSATFieldNames();

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // First attempt: search the SAT header table by its UUIDSAT column.
                    DataTable dt = GetDataCFDI(UUID, "UUIDSAT",HeaderTableName);
                    CLS_gMaestraInfo infocfdi = new CLS_gMaestraInfo();

                    // A null table or zero rows from the SAT book triggers the fallback to the
                    // generic gMaestra book, searched by its UUID column instead.
                    if (dt == null || dt.Rows.Count <= 0)
                    {
                        HeaderTableName = oMAESTRA.GetHeaderTableName("gMaestra");

                        // With no table behind gMaestra there is nowhere left to look.
                        if(string.IsNullOrEmpty(HeaderTableName))
                        {
                            // Caught by the handler below and rewrapped, so callers see
                            // "GetCFDIByUUID: No se encontró el CFDI con el folio fiscal: "
                            // followed by the UUID.
                            throw new Exception("No se encontró el CFDI con el folio fiscal: " + UUID);
                        }
                        
                        // Same helper as the first attempt, but with the generic column name and
                        // the fallback table.
                        dt = GetDataCFDI(UUID, "UUID", HeaderTableName);

                        if (dt == null || dt.Rows.Count <= 0)
                        {
                            // Both books were searched and neither has the UUID; the exception is
                            // rewrapped like the one above.
                            throw new Exception("No se encontró el CFDI con el folio fiscal: " + UUID);
                        }

                        // Rows now come from the generic table, so the non-SAT column names are
                        // needed for every read in the loop below.
                        fieldName = new CLS_gMaestraInfo.FieldNames();
                    }

                    // Every row writes into the same infocfdi object, so when several rows match,
                    // the values of the last row are the ones returned; with a single row this is
                    // a direct mapping.
                    foreach (DataRow row in dt.Rows)
                    {
                        // Required numeric and date columns are converted without a guard:
                        // Convert.ToInt32 or Convert.ToDateTime on DBNull throws
                        // InvalidCastException, and the whole lookup fails with the prefixed
                        // message. Convert.ToString on DBNull yields an empty string, so string
                        // columns never fail this way.
                        infocfdi.ID = Convert.ToInt32(row[fieldName.ID]);

                        // Optional columns use one pattern: DBNull and whitespace-only text both
                        // leave the property at its default. This is the same test that ValidField
                        // performs.
                        if (row[fieldName.IdPDF] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.IdPDF])))
                        {
                            infocfdi.IdPDF = Convert.ToInt32(row[fieldName.IdPDF]);
                        }

                        // The year is parsed as an integer while the month is kept as text exactly
                        // as stored.
                        infocfdi.Año = Convert.ToInt32(row[fieldName.Año]);
                        infocfdi.Mes = Convert.ToString(row[fieldName.Mes]);

                        // A blank Cancelado column leaves the property at its default instead of
                        // failing Convert.ToBoolean on empty text.
                        if (row[fieldName.Cancelado] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.Cancelado])))
                        {
                            infocfdi.Cancelado = Convert.ToBoolean(row[fieldName.Cancelado]);
                        }

                        // Both timestamps are required; a null in either column aborts the lookup.
                        infocfdi.FechaTimbrado = Convert.ToDateTime(row[fieldName.FechaTimbrado]);
                        infocfdi.FechaFacturacion = Convert.ToDateTime(row[fieldName.FechaFacturacion]);
                        infocfdi.Origen = Convert.ToString(row[fieldName.Origen]);
                        infocfdi.uuid = Convert.ToString(row[fieldName.uuid]);
                        infocfdi.Serie = Convert.ToString(row[fieldName.Serie]);
                        infocfdi.Folio = Convert.ToString(row[fieldName.Folio]);
                        infocfdi.RFCEmisor = Convert.ToString(row[fieldName.RFCEmisor]);
                        infocfdi.RFCReceptor = Convert.ToString(row[fieldName.RFCReceptor]);
                        infocfdi.RazonSocialEmisor = Convert.ToString(row[fieldName.RazonSocialEmisor]);
                        infocfdi.RazonSocialReceptor = Convert.ToString(row[fieldName.RazonSocialReceptor]);
                        // Subtotal, Iva, Total and TipoDeCambio are read as double and unguarded,
                        // so a null amount column aborts the lookup.
                        infocfdi.Subtotal = Convert.ToDouble(row[fieldName.Subtotal]);
                        infocfdi.Iva = Convert.ToDouble(row[fieldName.Iva]);
                        infocfdi.Total = Convert.ToDouble(row[fieldName.Total]);
                        infocfdi.TipoComprobante = Convert.ToString(row[fieldName.TipoComprobante]);
                        infocfdi.Moneda = Convert.ToString(row[fieldName.Moneda]);
                        infocfdi.TipoDeCambio = Convert.ToDouble(row[fieldName.TipoDeCambio]);
                                                
                        if (row[fieldName.Informacion] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.Informacion])))
                        {
                            infocfdi.Informacion = Convert.ToString(row[fieldName.Informacion]);
                        }

                        if (row[fieldName.IsValid] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.IsValid])))
                        {
                            infocfdi.IsValid = Convert.ToBoolean(row[fieldName.IsValid]);
                        }

                        if(row[fieldName.ClaveNomina] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.ClaveNomina])))
                        {
                            infocfdi.ClaveNomina = Convert.ToString(row[fieldName.ClaveNomina]);
                        }

                        if (row[fieldName.TipoNomina] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.TipoNomina])))
                        {
                            infocfdi.TipoNomina = Convert.ToString(row[fieldName.TipoNomina]);
                        }

                        if (row[fieldName.PeriodicidadPago] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.PeriodicidadPago])))
                        {
                            infocfdi.PeriodicidadPago = Convert.ToString(row[fieldName.PeriodicidadPago]);
                        }

                        if (row[fieldName.FechaPago] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.FechaPago])))
                        {
                            infocfdi.FechaPago = Convert.ToDateTime(row[fieldName.FechaPago]);
                        }

                        if (row[fieldName.PolizaGenerada] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.PolizaGenerada])))
                        {
                            infocfdi.PolizaGenerada = Convert.ToBoolean(row[fieldName.PolizaGenerada]);
                        }

                        if (row[fieldName.FechaGeneracionPoliza] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.FechaGeneracionPoliza])))
                        {
                            infocfdi.FechaGeneracionPoliza = Convert.ToDateTime(row[fieldName.FechaGeneracionPoliza]);
                        }

                        if (row[fieldName.CanceladoContabilizado] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.CanceladoContabilizado])))
                        {
                            infocfdi.CanceladoContabilizado = Convert.ToBoolean(row[fieldName.CanceladoContabilizado]);
                        }

                        if (row[fieldName.AcuseCancelado] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.AcuseCancelado])))
                        {
                            infocfdi.AcuseCancelado = Convert.ToString(row[fieldName.AcuseCancelado]);
                        }

                        if (row[fieldName.Descuento] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.Descuento])))
                        {
                            infocfdi.Descuento = Convert.ToDouble(row[fieldName.Descuento]);
                        }

                        if (row[fieldName.ISHPorcentaje] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.ISHPorcentaje])))
                        {
                            infocfdi.ISHPorcentaje = Convert.ToDouble(row[fieldName.ISHPorcentaje]);
                        }

                        if (row[fieldName.ISHImporte] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.ISHImporte])))
                        {
                            infocfdi.ISHImporte = Convert.ToDouble(row[fieldName.ISHImporte]);
                        }

                        if (row[fieldName.VersionCFDI] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.VersionCFDI])))
                        {
                            // The stored version feeds both VersionCFDI and Version; the
                            // related-documents mapping sets only Version.
                            infocfdi.VersionCFDI = Convert.ToString(row[fieldName.VersionCFDI]);
                            infocfdi.Version = Convert.ToString(row[fieldName.VersionCFDI]);
                        }

                        if (row[fieldName.FormaDePago] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.FormaDePago])))
                        {
                            infocfdi.FormaDePago = Convert.ToString(row[fieldName.FormaDePago]);
                        }

                        if (row[fieldName.MetodoDePago] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.MetodoDePago])))
                        {
                            infocfdi.MetodoDePago = Convert.ToString(row[fieldName.MetodoDePago]);
                        }

                        if (row[fieldName.EstatusSAT] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.EstatusSAT])))
                        {
                            infocfdi.EstatusSAT = Convert.ToString(row[fieldName.EstatusSAT]);
                        }

                        if (row[fieldName.FechaIniSAT] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.FechaIniSAT])))
                        {
                            // FechaIniSAT and FechaUltSAT stay as strings, unlike the other date
                            // columns, which are converted to DateTime.
                            infocfdi.FechaIniSAT = Convert.ToString(row[fieldName.FechaIniSAT]);
                        }

                        if (row[fieldName.FechaUltSAT] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.FechaUltSAT])))
                        {
                            infocfdi.FechaUltSAT = Convert.ToString(row[fieldName.FechaUltSAT]);
                        }

                        if (row[fieldName.MontoPago] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.MontoPago])))
                        {
                            // MontoPago is converted to decimal while the other amounts in this
                            // mapping are double.
                            infocfdi.MontoPago = Convert.ToDecimal(row[fieldName.MontoPago]);
                        }

                        if (row[fieldName.FechaCancelacion] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.FechaCancelacion])))
                        {
                            infocfdi.FechaCancelacion = Convert.ToDateTime(row[fieldName.FechaCancelacion]);
                        }

                        if (row[fieldName.FechaCambioEstatus] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.FechaCambioEstatus])))
                        {
                            infocfdi.FechaCambioEstatus = Convert.ToDateTime(row[fieldName.FechaCambioEstatus]);
                        }

                        if (row[fieldName.LugarExpedicion] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.LugarExpedicion])))
                        {
                            infocfdi.LugarExpedicion = Convert.ToString(row[fieldName.LugarExpedicion]);
                        }
                        // The five observation columns map one-to-one onto Observaciones1 to
                        // Observaciones5, each with the blank-skipping guard.
                        if (row[fieldName.Observaciones1] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.Observaciones1])))
                        {
                            infocfdi.Observaciones1 = Convert.ToString(row[fieldName.Observaciones1]);
                        }
                        if (row[fieldName.Observaciones2] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.Observaciones2])))
                        {
                            infocfdi.Observaciones2 = Convert.ToString(row[fieldName.Observaciones2]);
                        }
                        if (row[fieldName.Observaciones3] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.Observaciones3])))
                        {
                            infocfdi.Observaciones3 = Convert.ToString(row[fieldName.Observaciones3]);
                        }
                        if (row[fieldName.Observaciones4] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.Observaciones4])))
                        {
                            infocfdi.Observaciones4 = Convert.ToString(row[fieldName.Observaciones4]);
                        }
                        if (row[fieldName.Observaciones5] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row[fieldName.Observaciones5])))
                        {
                            infocfdi.Observaciones5 = Convert.ToString(row[fieldName.Observaciones5]);
                        }

                    }

                    // The not-found checks above guarantee at least one row, so the returned
                    // object has been filled from a real record.
                    return infocfdi;

                }

                
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetCFDIByUUID: {0}", ex.Message));
            }
            // Reached only when BookName resolves to no header table, so callers must handle a
            // null result as well as the not-found exception.
            return null;
        }
        #endregion

        #region GetRelatedDocumentsFromAUUID(string UUID)
        /// <summary>
        /// Obtiene los documentos relacionados (complemento de pago, notas de credito, etc. de una UUID en particular)
        /// </summary>
        /// <param name="UUID"></param>
        /// <returns></returns>
        public List<CLS_gMaestraInfo> GetRelatedDocumentsFromAUUID(string UUID)
        {
            // Failures are rethrown with only the original message and no method prefix, unlike
            // the other methods here.
            try
            {
                CLS_MAESTRA oMAESTRA = new CLS_MAESTRA();
                oMAESTRA.ConnectionString = ConnectionString;
                // The SAT header table holds the invoices returned; the comprobante table resolved
                // next supplies the link to the UUID.
                HeaderTableName = oMAESTRA.GetHeaderTableName(BookName);

                //Se agrega el objeto de comprobantes
                CLS_gComprobanteSAT_DAL oComprobanteSAT = new CLS_gComprobanteSAT_DAL();
                // The comprobante DAL is created only to read its book key, which resolves the
                // table joined in the query.
                string TableNameGComprobante = oMAESTRA.GetHeaderTableName(oComprobanteSAT.BookName.ToString());

                //Se cargan los libros para complementos
                CLS_ComplementosPagosSATDAL oPagosSAT = new CLS_ComplementosPagosSATDAL();
                string TableNameGDoctoPagos = oMAESTRA.GetHeaderTableName(oPagosSAT.BookName2);
                string TableNameGImpPagados = oMAESTRA.GetHeaderTableName(oPagosSAT.BookName3);


                // Built before the table check, so an unresolved header table or a query with no
                // rows yields an empty list rather than null.
                List<CLS_gMaestraInfo> ListaGMaestra = new List<CLS_gMaestraInfo>();

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    #region SQL

                    StringBuilder SQL = new StringBuilder();

                    SQL.AppendLine(string.Format("( "));
                    SQL.AppendLine(string.Format("SELECT GM.* "));
                    SQL.AppendLine(string.Format("FROM {0} GM ", HeaderTableName));
                    // The join ties each comprobante row to its header through IdgMaestraSAT =
                    // Num_doc. Because the WHERE tests a comprobante column, only headers with at
                    // least one comprobante row naming the UUID are kept. A header appears once
                    // for each matching comprobante row.
                    SQL.AppendLine(string.Format("LEFT OUTER JOIN {0} C ON C.{1} = GM.{2} ", TableNameGComprobante, "IdgMaestraSAT", "Num_doc"));
                    // A null UUID becomes empty text, and each single quote is doubled so it stays
                    // inside the SQL literal; for example, ab'c is sent as 'ab''c'.
                    SQL.AppendLine(string.Format("WHERE C.{0} = '{1}' ", "CfdiRelacionadoUUIDSAT", (UUID ?? string.Empty).Replace("'", "''")));
                    SQL.AppendLine(string.Format(") "));

                    // Related documents come back newest first by invoice date.
                    SQL.AppendLine(string.Format("ORDER BY FechaFacturacionSAT DESC "));

                    #endregion

                    // The command text and connection string go straight to the shared SqlHelper;
                    // no parameters are used, so the escaping above is what keeps the UUID inside
                    // its literal.
                    DataTable dt = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString);

                    foreach (DataRow row in dt.Rows)
                    {
                        CLS_gMaestraInfo infocfdi = new CLS_gMaestraInfo();

                        // Column names here are hard-coded with their SAT suffix rather than taken
                        // from a field-name object, so a renamed column has to be changed in this
                        // mapping separately from GetCFDIByUUID.
                        infocfdi.ID = Convert.ToInt32(row["Num_doc"]);

                        if (row["IdPDFSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["IdPDFSAT"])))
                        {
                            infocfdi.IdPDF = Convert.ToInt32(row["IdPDFSAT"]);
                        }

                        // AgrupacionId is read only on this path; the single-invoice lookup does
                        // not map it.
                        if (row["AgrupacionIdSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["AgrupacionIdSAT"])))
                        {
                            infocfdi.AgrupacionId = Convert.ToInt32(row["AgrupacionIdSAT"]);
                        }

                        infocfdi.Año = Convert.ToInt32(row["AnioSAT"]);
                        // ToString on DBNull gives an empty string, so these unguarded text
                        // columns never throw, while the numeric and date columns beside them do
                        // on null.
                        infocfdi.Mes = row["MesSAT"].ToString();

                        if (row["CanceladoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["CanceladoSAT"])))
                        {
                            infocfdi.Cancelado = Convert.ToBoolean(row["CanceladoSAT"]);
                        }

                        infocfdi.FechaTimbrado = Convert.ToDateTime(row["FechaTimbradoSAT"]);
                        infocfdi.FechaFacturacion = Convert.ToDateTime(row["FechaFacturacionSAT"]);
                        infocfdi.Origen = row["OrigenSAT"].ToString();
                        infocfdi.uuid = row["UUIDSAT"].ToString();
                        infocfdi.Serie = row["SerieSAT"].ToString();
                        infocfdi.Folio = row["FolioSAT"].ToString();
                        infocfdi.RFCEmisor = row["RFCEmisorSAT"].ToString();
                        infocfdi.RFCReceptor = row["RFCReceptorSAT"].ToString();
                        infocfdi.RazonSocialEmisor = row["RazonSocialEmisorSAT"].ToString();
                        infocfdi.RazonSocialReceptor = row["RazonSocialReceptorSAT"].ToString();
                        infocfdi.Subtotal = Convert.ToDouble(row["SubtotalSAT"]);
                        infocfdi.Iva = Convert.ToDouble(row["IvaSAT"]);
                        infocfdi.Total = Convert.ToDouble(row["TotalSAT"]);
                        infocfdi.TipoComprobante = row["TipoComprobanteSAT"].ToString();

                        // Moneda is guarded here, whereas the single-invoice lookup copies it
                        // unconditionally.
                        if (row["MonedaSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["MonedaSAT"])))
                        {
                            infocfdi.Moneda = row["MonedaSAT"].ToString();
                        }

                        // TipoCambioSAT is unguarded, so a null exchange rate on any related row
                        // aborts the whole list.
                        infocfdi.TipoDeCambio = Convert.ToDouble(row["TipoCambioSAT"]);

                        if (row["InformacionSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["InformacionSAT"])))
                        {
                            infocfdi.Informacion = row["InformacionSAT"].ToString();
                        }

                        if (row["IsValidSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["IsValidSAT"])))
                        {
                            infocfdi.IsValid = Convert.ToBoolean(row["IsValidSAT"]);
                        }

                        if (row["ClaveNominaSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["ClaveNominaSAT"])))
                        {
                            infocfdi.ClaveNomina = row["ClaveNominaSAT"].ToString();
                        }

                        if (row["TipoNominaSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["TipoNominaSAT"])))
                        {
                            infocfdi.TipoNomina = row["TipoNominaSAT"].ToString();
                        }
                        if (row["PeriodicidadPagoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["PeriodicidadPagoSAT"])))
                        {
                            infocfdi.PeriodicidadPago = row["PeriodicidadPagoSAT"].ToString();
                        }
                        if (row["FechaPagoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(row["FechaPagoSAT"].ToString()))
                        {
                            infocfdi.FechaPago = Convert.ToDateTime(row["FechaPagoSAT"]);
                        }
                        if (row["PolizaGeneradaSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(row["PolizaGeneradaSAT"].ToString()))
                        {
                            infocfdi.PolizaGenerada = Convert.ToBoolean(row["PolizaGeneradaSAT"]);
                        }
                        if (row["FechaGeneracionPolizaSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(row["FechaGeneracionPolizaSAT"].ToString()))
                        {
                            infocfdi.FechaGeneracionPoliza = Convert.ToDateTime(row["FechaGeneracionPolizaSAT"]);
                        }
                        if (row["CanceladoContabilizadoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["CanceladoContabilizadoSAT"])))
                        {
                            infocfdi.CanceladoContabilizado = Convert.ToBoolean(row["CanceladoContabilizadoSAT"]);
                        }
                        if (row["AcuseCanceladoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["AcuseCanceladoSAT"])))
                        {
                            infocfdi.AcuseCancelado = row["AcuseCanceladoSAT"].ToString();
                        }
                        if (row["DescuentoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["DescuentoSAT"])))
                        {
                            infocfdi.Descuento = Convert.ToDouble(row["DescuentoSAT"]);
                        }
                        if (row["ISHPorcentajeSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["ISHPorcentajeSAT"])))
                        {
                            infocfdi.ISHPorcentaje = Convert.ToDouble(row["ISHPorcentajeSAT"]);
                        }

                        if (row["ISHImporteSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["ISHImporteSAT"])))
                        {
                            infocfdi.ISHImporte = Convert.ToDouble(row["ISHImporteSAT"]);
                        }

                        if (row["VersionSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["VersionSAT"])))
                        {
                            // Only Version is filled from VersionSAT; VersionCFDI stays at its
                            // default on this path.
                            infocfdi.Version = row["VersionSAT"].ToString();
                        }

                        if (row["FormaDePagoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["FormaDePagoSAT"])))
                        {
                            infocfdi.FormaDePago = row["FormaDePagoSAT"].ToString();
                        }

                        if (row["MetodoDePagoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["MetodoDePagoSAT"])))
                        {
                            infocfdi.MetodoDePago = row["MetodoDePagoSAT"].ToString();
                        }

                        if (row["EstatusSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["EstatusSAT"])))
                        {
                            infocfdi.EstatusSAT = row["EstatusSAT"].ToString();
                        }

                        if (row["FechaIniSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["FechaIniSAT"])))
                        {
                            infocfdi.FechaIniSAT = row["FechaIniSAT"].ToString();
                        }
                        if (row["FechaUltSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["FechaUltSAT"])))
                        {
                            infocfdi.FechaUltSAT = row["FechaUltSAT"].ToString();
                        }
                        if (row["MontoPagoSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["MontoPagoSAT"])))
                        {
                            // Converted to decimal, matching the single-invoice mapping.
                            infocfdi.MontoPago = Convert.ToDecimal(row["MontoPagoSAT"]);
                        }
                        if (row["FechaCancelacionSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(row["FechaCancelacionSAT"].ToString()))
                        {
                            infocfdi.FechaCancelacion = Convert.ToDateTime(row["FechaCancelacionSAT"]);
                        }

                        if (row["FechaCambioEstatusSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(row["FechaCambioEstatusSAT"].ToString()))
                        {
                            infocfdi.FechaCambioEstatus = Convert.ToDateTime(row["FechaCambioEstatusSAT"]);
                        }

                        if (row["LugarExpedicionSAT"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["LugarExpedicionSAT"])))
                        {
                            infocfdi.LugarExpedicion = row["LugarExpedicionSAT"].ToString();
                        }
                        if (row["ObservacionesSAT1"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["ObservacionesSAT1"])))
                        {
                            infocfdi.Observaciones1 = row["ObservacionesSAT1"].ToString();
                        }
                        if (row["ObservacionesSAT2"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["ObservacionesSAT2"])))
                        {
                            infocfdi.Observaciones2 = row["ObservacionesSAT2"].ToString();
                        }
                        if (row["ObservacionesSAT3"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["ObservacionesSAT3"])))
                        {
                            infocfdi.Observaciones3 = row["ObservacionesSAT3"].ToString();
                        }
                        if (row["ObservacionesSAT4"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["ObservacionesSAT4"])))
                        {
                            infocfdi.Observaciones4 = row["ObservacionesSAT4"].ToString();
                        }
                        if (row["ObservacionesSAT5"] != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row["ObservacionesSAT5"])))
                        {
                            infocfdi.Observaciones5 = row["ObservacionesSAT5"].ToString();
                        }

                        // One list entry per result row, in the query's newest-first order.
                        ListaGMaestra.Add(infocfdi);
                    }
                }

                return ListaGMaestra;


            }
            catch (Exception ex)
            {
                // The handler keeps only the message text, so callers lose the original exception
                // type and stack.
                throw new Exception(ex.Message);
            }

            
        }
        #endregion

        #region ValidField(object row)
        /// <summary>
        /// Validar que el campo exista
        /// </summary>
        /// <param name="row"></param>
        /// <returns></returns>
        public bool ValidField(object row)
        {
            try
            {
                // True only when the value is not DBNull and its string form has a non-space
                // character. For example, DBNull gives false, "  " gives false, and 0 gives true
                // because it reads as "0".
                return row != DBNull.Value && !string.IsNullOrWhiteSpace(Convert.ToString(row));
            }
            catch (Exception ex) { throw new Exception("ValidField: " + ex.Message); }
        }
        #endregion

        #region ActualizarAcuseSolicitudCancelacion(CLS_gMaestraInfo gMaestraInfo)
        /// <summary>
        /// Actualiza el acuse de la solicitud de cancelación
        /// </summary>
        /// <param name="gMaestraInfo"></param>
        public void ActualizarAcuseSolicitudCancelacion(CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                CLS_MAESTRA oMAESTRA = new CLS_MAESTRA();
                oMAESTRA.ConnectionString = ConnectionString;
                // When the SAT book has no table (null, empty or whitespace name), the method
                // returns without updating anything and without raising.
                HeaderTableName = oMAESTRA.GetHeaderTableName(BookName);

                if (!string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    #region SQL

                    StringBuilder SQL = new StringBuilder();

                    // The table name is concatenated directly into the statement, so it comes only
                    // from the resolved book table.
                    SQL.AppendLine("UPDATE " + HeaderTableName + " SET");
                    // Single quotes in the acknowledgement are replaced by double-quote characters
                    // so the literal cannot close early; text such as ab'c is therefore stored as
                    // ab"c, not as typed. A null AcuseCancelado throws on Replace and surfaces
                    // with the "ActualizarCancelacion: " prefix.
                    SQL.AppendLine(string.Format("{0} = '{1}' ", "AcuseCanceladoSAT", gMaestraInfo.AcuseCancelado.Replace("'", "\"")));
                    // The numeric ID is written unquoted and targets the row whose Num_doc equals
                    // it.
                    SQL.AppendLine(string.Format("WHERE {0} = {1}", "Num_doc", gMaestraInfo.ID));

                    #endregion 

                    // The affected-row count is not examined, so an ID with no matching row
                    // completes silently.
                    SqlHelper.ExecuteNonQuery(SQL.ToString(), ConnectionString);

                }

            }
            catch (Exception ex) { throw new Exception("ActualizarCancelacion: " + ex.Message); }
        }
        #endregion

        #region GetRelationshipTypeRelatedDocument
        /// <summary>
        /// Obtiene el tipo de relación del documento relacionado
        /// </summary>
        /// <param name="UUID"></param>
        /// <returns></returns>
        public string GetRelationshipTypeRelatedDocument(string UUID)
        {
            // Failures surface with the "GetRelationshipTypeRelatedDocument: " prefix on the
            // original message.
            try
            {
                CLS_MAESTRA oMAESTRA = new CLS_MAESTRA();
                oMAESTRA.ConnectionString = ConnectionString;

                //Se agrega el objeto de comprobantes
                CLS_gComprobanteSAT_DAL oComprobanteSAT = new CLS_gComprobanteSAT_DAL();

                // The comprobante table supplies TipoRelacionSAT; the header table, resolved next,
                // is matched by UUID.
                string TableNameGComprobante = oMAESTRA.GetHeaderTableName(oComprobanteSAT.BookName.ToString());
                HeaderTableName = oMAESTRA.GetHeaderTableName(BookName);

                // An unresolved header table gives an empty string, the same value as an invoice
                // without a relationship type.
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    StringBuilder SQL = new StringBuilder();
                    // ISNULL turns a missing joined comprobante row, or a null column, into empty
                    // text, so a matched header never yields a database null here.
                    SQL.AppendLine("SELECT  ISNULL(C.TipoRelacionSAT,'') As TipoRelacionSAT");
                    // The left outer join keeps headers that have no comprobante row, which is
                    // what lets ISNULL supply the empty value.
                    SQL.AppendLine("From  " + HeaderTableName + " GM LEFT OUTER JOIN " + TableNameGComprobante + " C ON C.IdgMaestraSAT = GM.Num_doc ");
                    // Matched on the header's UUIDSAT, with a null UUID treated as empty and
                    // single quotes doubled as in the related-documents query.
                    SQL.AppendLine("WHERE  GM.UUIDSAT = '" + (UUID ?? string.Empty).Replace("'", "''") + "' ");
                    // Newest invoice date first, so when several rows match, the first row is the
                    // latest one.
                    SQL.AppendLine("ORDER BY  FechaFacturacionSAT DESC ");

                    // Only a single value is taken from the result, read from the first row of the
                    // newest-first ordering.
                    object Valor = SqlHelper.ExecuteScalar(SQL.ToString(), ConnectionString);

                    // A null result, such as no matching header, becomes an empty string, so
                    // callers cannot tell a missing invoice from an empty relationship type.
                    if (Valor != null)
                        return Convert.ToString(Valor);
                    else
                        return string.Empty;
                }
                else
                    return string.Empty;


            }
            catch (Exception exc)
            {
                throw new Exception("GetRelationshipTypeRelatedDocument: " + exc.Message);
            }
        }
        #endregion



    }
}
