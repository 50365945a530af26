/*
 * Turns one parsed SAT invoice into new rows added to DataTables the caller owns; no database is
 * touched here. The invoice data covers the maestra record, the comprobante header and its lines,
 * the tax summaries and optional payment complements. Every table and every running id counter is
 * passed by ref, so a loop over many invoices can fill the same tables and keep numbering where
 * the previous call stopped. Parent and child rows are tied by ids: the maestra id is copied into
 * the header, tax and payment rows, and each payment's documents and taxes store the payment id.
 * The retentions and transfers under a payment tax store that tax's id. Each counter is
 * incremented right after its row is added, so a child reads its parent's id as the counter minus
 * one.
 */
#region Headers

using System;
using System.Collections.Generic;
using System.Data;
using System.ServiceModel;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.WCF;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    public partial class CLS_gMaestraSAT_DAL : Guardata.Core.DataLayer.CLS_gMaestraDAL
    {
        #region Métodos

        /// <summary>
        /// Fills the tables in a fixed order: maestra row, comprobante header, detail lines,
        /// transferred taxes, withheld taxes, then payments with their documents and nested taxes.
        /// idmaestra and idcomprob are passed by value and used for exactly one maestra row and one
        /// header row, so the caller must advance them between invoices; the ref counters are
        /// advanced here. ImpuestosTrasladados, ImpuestosRetenidos and MaestraInfo.XML are used
        /// without a null check and must be non-null. Pagos may be null or left out to skip
        /// payments. Every column named below must exist in its table, or the DataRow indexer
        /// throws.
        /// </summary>
        public string Save3(LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo MaestraInfo, LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo ComprobanteInfo, List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos, ref DataTable dtGmaestrasat, ref DataTable dtComprobantesH, ref DataTable dtComprobantesD, ref DataTable dtImpuestosTras, ref DataTable dtImpuestosRet, ref DataTable dtPagos, ref DataTable dtPagosDocs, ref DataTable dtPagosImpuestos, ref DataTable dtPagosTraslados, ref DataTable dtPagosRetenciones, int idmaestra, int idcomprob, ref int idimptras, ref int idimpret, ref int idpago, ref int idpagodoc, ref int idpagoimp, ref int idpagoimpret, ref int idpagoimptras, List<Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo> Pagos = null)
        {
            // Null text fields become empty strings before use. The company names and the
            // cancellation receipt go through string.Replace below, which would throw on null. The
            // other fields reach Truncate and sqlEscape as empty text.
            MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : "";
            MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : "";
            MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : "";
            MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : "";
            MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : "";
            // Tests IsNullOrEmpty instead of null, but the outcome matches the lines around it: an
            // empty receipt also ends up as an empty string.
            MaestraInfo.AcuseCancelado = !String.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : "";
            MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : "";
            MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : "";
            MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : "";

            // The H specifier gives a 24-hour hour with no leading zero. For example, 5 March 2021
            // at 09:07:09 becomes "2021-03-05 9:07:09", and at 14:07:09 it becomes "2021-03-05
            // 14:07:09".
            string strFechapago = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");
            // Any FechaPago in year 1, which includes default(DateTime), is written as the fixed
            // 1953 value. For example, 0001-01-01 00:00:00 becomes "1953-01-01 00:00:00.000",
            // while dates in any other year keep the format above.
            strFechapago = MaestraInfo.FechaPago.Year == 1 ? "1953-01-01 00:00:00.000" : strFechapago;

            //--- Se agrega la fila a datatable de maestra
            DataRow drGmaestraSAT = dtGmaestrasat.NewRow();
            // The same idmaestra is repeated in the header's IdgMaestraSAT, in each tax row's
            // IdComprobante and in each payment's OperacionIdSAT; those columns are how the
            // related rows find this one.
            drGmaestraSAT["NUM_DOC"] = idmaestra; // --- Numero de documento, mismo que se usa en maestra.
            drGmaestraSAT["CVE_BLOQ"] = 0; // --- Se asigna siempre 0
            // Each row reads DateTime.Now on its own, so rows built by one call can carry FHA_ALTA
            // values a second apart if the clock ticks between them.
            drGmaestraSAT["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
            // gUsuario.Iniciales is stamped as USUARIO on every row of every table filled by this
            // method.
            drGmaestraSAT["USUARIO"] = gUsuario.Iniciales;
            // NUMDOCPADRE, BLQPADRE and CONT_ENC get these same constants on every row here except
            // the detail lines, which get only CONT_DET = 1. Links between rows are carried by the
            // SAT id columns instead.
            drGmaestraSAT["NUMDOCPADRE"] = 0;
            drGmaestraSAT["BLQPADRE"] = 0;
            drGmaestraSAT["CONT_ENC"] = 1;
            drGmaestraSAT["FechaTimbradoSAT"] = MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss");
            // The number given to Truncate is a per-column length limit: 100 for the folio and
            // series here, 500 or 300 for most other maestra text columns.
            drGmaestraSAT["FolioSAT"] = Truncate(MaestraInfo.Folio, 100);
            drGmaestraSAT["OrigenSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.Origen), 100);
            drGmaestraSAT["IdPDFSAT"] = MaestraInfo.IdPDF;
            // Single quotes in the company names are doubled before sqlEscape is applied, so a
            // value a'b reaches sqlEscape as a''b. The result is then passed to Truncate with a
            // limit of 500.
            drGmaestraSAT["RazonSocialEmisorSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor.Replace("'", "''")), 500);
            drGmaestraSAT["RazonSocialReceptorSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor.Replace("'", "''")), 500);
            drGmaestraSAT["RFCEmisorSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.RFCEmisor), 300);
            drGmaestraSAT["RFCReceptorSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.RFCReceptor), 300);
            drGmaestraSAT["SerieSAT"] = Truncate(MaestraInfo.Serie, 100);
            // Numeric values are assigned as they are. DataRow converts each value to the column's
            // type and throws ArgumentException when it can't.
            drGmaestraSAT["SubtotalSAT"] = MaestraInfo.Subtotal;
            drGmaestraSAT["TotalSAT"] = MaestraInfo.Total;
            drGmaestraSAT["TipoComprobanteSAT"] = Funciones.sqlEscape(MaestraInfo.TipoComprobante);
            drGmaestraSAT["AgrupacionIdSAT"] = MaestraInfo.AgrupacionId;
            drGmaestraSAT["AnioSAT"] = MaestraInfo.Año;
            drGmaestraSAT["MesSAT"] = MaestraInfo.Mes;
            // Flags are stored as the strings "1" and "0", not as booleans; IsValidSAT and
            // CanceladoContabilizadoSAT follow the same rule.
            drGmaestraSAT["CanceladoSAT"] = MaestraInfo.Cancelado ? "1" : "0";
            drGmaestraSAT["MonedaSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.Moneda), 500);
            drGmaestraSAT["TipoCambioSAT"] = MaestraInfo.TipoDeCambio;
            drGmaestraSAT["InformacionSAT"] = Funciones.sqlEscape(MaestraInfo.Informacion);
            drGmaestraSAT["IsValidSAT"] = MaestraInfo.IsValid ? "1" : "0";
            // Convert.ToString returns these already non-null strings unchanged; sqlEscape and
            // Truncate then work on them as on the other text fields.
            drGmaestraSAT["ClaveNominaSAT"] = Truncate(Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)), 300);
            drGmaestraSAT["TipoNominaSAT"] = Truncate(Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)), 300);
            drGmaestraSAT["PeriodicidadPagoSAT"] = Truncate(Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)), 300);
            // Uses the year-1-adjusted text built above instead of formatting FechaPago again.
            drGmaestraSAT["FechaPagoSAT"] = strFechapago;
            // FechaTimbrado and FechaFacturacion get no year-1 handling, so a default value is
            // written as "0001-01-01 0:00:00".
            drGmaestraSAT["FechaFacturacionSAT"] = MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss");
            drGmaestraSAT["CanceladoContabilizadoSAT"] = MaestraInfo.CanceladoContabilizado ? "1" : "0";
            drGmaestraSAT["AcuseCanceladoSAT"] = Funciones.sqlEscape(MaestraInfo.AcuseCancelado.Replace("'", "''"));
            drGmaestraSAT["IvaSAT"] = MaestraInfo.Iva;
            drGmaestraSAT["UUIDSAT"] = MaestraInfo.uuid;
            drGmaestraSAT["DescuentoSAT"] = MaestraInfo.Descuento;
            drGmaestraSAT["ISHPorcentajeSAT"] = MaestraInfo.ISHPorcentaje;
            drGmaestraSAT["ISHImporteSAT"] = MaestraInfo.ISHImporte;
            drGmaestraSAT["VersionSAT"] = MaestraInfo.VersionCFDI;
            drGmaestraSAT["FormaDePagoSAT"] = MaestraInfo.FormaDePago;
            drGmaestraSAT["MetodoDePagoSAT"] = MaestraInfo.MetodoDePago;
            drGmaestraSAT["LugarExpedicionSAT"] = MaestraInfo.LugarExpedicion;
            // XML is not normalised above, so a null MaestraInfo.XML throws NullReferenceException
            // on Replace. That happens before Rows.Add, so no maestra row is added for this
            // invoice.
            drGmaestraSAT["XMLSAT"] = Funciones.sqlEscape(MaestraInfo.XML.Replace("'", "''"));
            // NewRow only creates a row with the table's schema; the row becomes part of
            // dtGmaestrasat once Rows.Add runs.
            dtGmaestrasat.Rows.Add(drGmaestraSAT);

            //--- Se agrega la fila a datatable de ComprobantesH.
            DataRow drComprobanteH = dtComprobantesH.NewRow();
            // The header is keyed by idcomprob and points back to the maestra row through
            // IdgMaestraSAT below.
            drComprobanteH["NUM_DOC"] = idcomprob;
            drComprobanteH["CVE_BLOQ"] = 0; // --- Se asigna siempre 0
            drComprobanteH["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
            drComprobanteH["USUARIO"] = gUsuario.Iniciales;
            drComprobanteH["NUMDOCPADRE"] = 0;
            drComprobanteH["BLQPADRE"] = 0;
            drComprobanteH["CONT_ENC"] = 1;
            drComprobanteH["CantidadConLetraSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), 500);
            drComprobanteH["CondicionesDePagoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), 255);
            drComprobanteH["DescuentoSAT"] = ComprobanteInfo.Descuento;
            drComprobanteH["EmisorCalleSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), 500);
            drComprobanteH["EmisorCodigoPostalSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorCodigoPostal), 300);
            drComprobanteH["EmisorColoniaSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorColonia), 500);
            drComprobanteH["EmisorEstadoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), 500);
            drComprobanteH["EmisorMunicipioSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), 500);
            drComprobanteH["EmisorNoExteriorSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior), 500);
            drComprobanteH["EmisorPaisSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorPais), 500);
            drComprobanteH["EmisorRazonSocialSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), 500);
            drComprobanteH["EmisorRFCSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorRFC), 500);
            // The timbrado date is assigned as the value supplied, not as the formatted text used
            // on the maestra row.
            drComprobanteH["FechaTimbradoSAT"] = ComprobanteInfo.FechaTimbrado;
            drComprobanteH["FolioSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.Folio), 255);
            drComprobanteH["FormaDePagoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.FormaDePago), 500);
            drComprobanteH["IdgMaestraSAT"] = idmaestra;
            drComprobanteH["IvaSAT"] = ComprobanteInfo.Iva;
            drComprobanteH["SATNoCertificadoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT), 500);
            drComprobanteH["ReceptorCalleSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), 500);
            drComprobanteH["ReceptorCodigoPostalSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorCodigoPostal), 500);
            drComprobanteH["ReceptorColoniaSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia), 500);
            drComprobanteH["ReceptorEstadoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), 500);
            drComprobanteH["ReceptorMunicipioSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), 500);
            drComprobanteH["ReceptorNoExteriorSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior), 500);
            drComprobanteH["ReceptorPaisSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), 500);
            drComprobanteH["ReceptorRazonSocialSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), 500);
            drComprobanteH["ReceptorRFCSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC), 500);
            // Both seals are escaped but not passed to Truncate, so their full length reaches the
            // columns.
            drComprobanteH["SelloCFDSAT"] = Funciones.sqlEscape(ComprobanteInfo.SelloCFD);
            drComprobanteH["SATSelloSAT"] = Funciones.sqlEscape(ComprobanteInfo.SelloSAT);
            drComprobanteH["SerieSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.Serie), 255);
            drComprobanteH["SubtotalSAT"] = ComprobanteInfo.Subtotal;
            drComprobanteH["TotalSAT"] = ComprobanteInfo.Total;
            drComprobanteH["UUIDSAT"] = Funciones.sqlEscape(ComprobanteInfo.UUID);
            drComprobanteH["ConfirmacionSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.Confirmacion), 255);
            drComprobanteH["TipoRelacionSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), 255);
            drComprobanteH["CfdiRelacionadoUUIDSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID), 255);
            drComprobanteH["ReceptorResidenciafiscalSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), 255);
            drComprobanteH["ReceptorNumRegIdTribSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), 255);
            drComprobanteH["ReceptorUsoCFDISAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI), 255);
            dtComprobantesH.Rows.Add(drComprobanteH);

            //--- Se agrega el detalle de Comprobante
            if (ComprobanteInfo.Detalle != null)
            {
                // A null or empty Detalle adds no detail rows, while the header row above is still
                // added.
                if (ComprobanteInfo.Detalle.Count > 0)
                {
                    foreach (LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo DetalleInfo in ComprobanteInfo.Detalle)
                    {
                        DataRow drComprobanteDetalle = dtComprobantesD.NewRow();
                        // No counter advances in this loop. An invoice with three lines adds three
                        // rows that all have NUM_DOC = idcomprob and CONT_DET = 1.
                        drComprobanteDetalle["NUM_DOC"] = idcomprob;
                        drComprobanteDetalle["CVE_BLOQ"] = 0; // --- Se asigna siempre 0
                        drComprobanteDetalle["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        drComprobanteDetalle["USUARIO"] = gUsuario.Iniciales;
                        drComprobanteDetalle["CONT_DET"] = 1;
                        drComprobanteDetalle["Cantidad"] = DetalleInfo.Cantidad;
                        drComprobanteDetalle["Descripcion"] = Truncate(Funciones.sqlEscape(DetalleInfo.Descripcion), 500);
                        drComprobanteDetalle["Importe"] = DetalleInfo.Importe;
                        drComprobanteDetalle["NoIdentificacion"] = Truncate(Funciones.sqlEscape(DetalleInfo.NoIdentificacion), 500);
                        drComprobanteDetalle["Unidad"] = Truncate(Funciones.sqlEscape(DetalleInfo.Unidad), 500);
                        drComprobanteDetalle["ValorUnitario"] = DetalleInfo.valorUnitario;
                        drComprobanteDetalle["ClaveProducto"] = Truncate(Funciones.sqlEscape(DetalleInfo.Clave), 500);
                        drComprobanteDetalle["ClaveProdServ"] = Truncate(Funciones.sqlEscape(DetalleInfo.ClaveProdServ), 500);
                        drComprobanteDetalle["ClaveUnidad"] = Truncate(Funciones.sqlEscape(DetalleInfo.ClaveUnidad), 500);
                        drComprobanteDetalle["DescuentoConcepto"] = DetalleInfo.DescuentoC;
                        // Each detail row holds one transfer set (Tras_*) and one retention set
                        // (Ret_*) taken from the concept and stored side by side in flat columns.
                        drComprobanteDetalle["TrasladoBase"] = DetalleInfo.Tras_Base;
                        drComprobanteDetalle["TrasladoImpuesto"] = Truncate(Funciones.sqlEscape(DetalleInfo.Tras_Impuesto), 500);
                        drComprobanteDetalle["TrasladoTipoFactor"] = Truncate(Funciones.sqlEscape(DetalleInfo.Tras_TipoFactor), 500);
                        drComprobanteDetalle["TrasladoTasaoCuota"] = DetalleInfo.Tras_TasaoCuota;
                        drComprobanteDetalle["TrasladoImporte"] = DetalleInfo.Tras_Importe;
                        drComprobanteDetalle["RetencionBase"] = DetalleInfo.Ret_Base;
                        drComprobanteDetalle["RetencionImpuesto"] = Truncate(Funciones.sqlEscape(DetalleInfo.Ret_Impuesto), 500);
                        drComprobanteDetalle["RetencionTipoFactor"] = Truncate(Funciones.sqlEscape(DetalleInfo.Ret_TipoFactor), 500);
                        drComprobanteDetalle["RetencionTasaoCuota"] = DetalleInfo.Ret_TasaoCuota;
                        drComprobanteDetalle["RetencionImporte"] = DetalleInfo.Ret_Importe;
                        dtComprobantesD.Rows.Add(drComprobanteDetalle);
                    }
                }
            }

            //--- Se agregan los impuestos trasladados
            foreach (CLS_ImpuestosTrasladosInfo ImpuestoTras in ImpuestosTrasladados)
            {
                // Each transferred tax takes its NUM_DOC from idimptras, and the increment after
                // Rows.Add carries on through the ref into the next call. Starting at 5 with two
                // taxes gives rows 5 and 6 and leaves idimptras at 7.
                DataRow drTras = dtImpuestosTras.NewRow();
                drTras["NUM_DOC"] = idimptras;
                drTras["CVE_BLOQ"] = 0;
                drTras["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                drTras["USUARIO"] = gUsuario.Iniciales;
                drTras["NUMDOCPADRE"] = 0;
                drTras["BLQPADRE"] = 0;
                drTras["CONT_ENC"] = 1;
                // IdComprobante stores the maestra id, not idcomprob, so these tax rows link to
                // the maestra row.
                drTras["IdComprobante"] = idmaestra;
                drTras["impuesto"] = Truncate(Funciones.sqlEscape(ImpuestoTras.impuesto), 250);
                drTras["tasa"] = ImpuestoTras.tasa;
                drTras["importe"] = ImpuestoTras.importe;
                dtImpuestosTras.Rows.Add(drTras);

                //--- Se le suma un número a la bandera
                idimptras++;
            }

            //--- Se agregan los impuestos retenidos
            foreach (CLS_ImpuestosRetencionesInfo ImpuestoRet in ImpuestosRetenidos)
            {
                // Withheld taxes are numbered the same way with their own counter, idimpret, and
                // have no rate column.
                DataRow drRet = dtImpuestosRet.NewRow();
                drRet["NUM_DOC"] = idimpret;
                drRet["CVE_BLOQ"] = 0;
                drRet["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                drRet["USUARIO"] = gUsuario.Iniciales;
                drRet["NUMDOCPADRE"] = 0;
                drRet["BLQPADRE"] = 0;
                drRet["CONT_ENC"] = 1;
                drRet["IdComprobante"] = idmaestra;
                drRet["impuesto"] = Truncate(Funciones.sqlEscape(ImpuestoRet.impuesto), 250);
                drRet["importe"] = ImpuestoRet.importe;
                dtImpuestosRet.Rows.Add(drRet);

                //--- Se le suma un número a la bandera
                idimpret++;
            }

            // --- Se agregan los pagos SAT
            if (Pagos != null && Pagos.Count > 0)
            {
                // When Pagos is null or empty, no payment rows are added and every payment counter
                // stays as the caller passed it.
                foreach (Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo PagoInfo in Pagos)
                {
                    DataRow drPago = dtPagos.NewRow();
                    // The payment takes the current idpago. Because the increment comes after
                    // Rows.Add, the documents and taxes below read this payment's id as idpago -
                    // 1.
                    drPago["NUM_DOC"] = idpago;
                    drPago["CVE_BLOQ"] = 0;
                    drPago["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                    drPago["USUARIO"] = gUsuario.Iniciales;
                    drPago["NUMDOCPADRE"] = 0;
                    drPago["BLQPADRE"] = 0;
                    drPago["CONT_ENC"] = 1;
                    drPago["CadPagoSAT"] = Funciones.sqlEscape(PagoInfo.CadPago);
                    drPago["CertPagoSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.CertPago), 500);
                    drPago["CtaBeneficiarioSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.CtaBeneficiario), 50);
                    drPago["CtaOrdenanteSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.CtaOrdenante), 50);
                    // The payment date is stored as escaped text without Truncate, not formatted
                    // like the maestra dates.
                    drPago["FechaPagoSAT"] = Funciones.sqlEscape(PagoInfo.FechaPago);
                    drPago["FormaDePagoPSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.FormaDePagoP), 50);
                    drPago["MonedaPSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.MonedaP), 50);
                    // The amounts in payment rows go through sqlEscape and Truncate with a limit
                    // of 50 like the text columns, so their columns receive text.
                    drPago["MontoSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.Monto), 50);
                    drPago["NomBancoOrdExtSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.NomBancoOrdExt), 300);
                    drPago["NumOperacionSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.NumOperacion), 100);
                    drPago["OperacionIdSAT"] = idmaestra;//-- se guarda el IdMaestra para recuperarlo despues
                    drPago["RFCSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.RFC), 50);
                    drPago["RfcEmisorCtaBenSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.RfcEmisorCtaBen), 50);
                    drPago["RfcEmisorCtaOrdSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.RfcEmisorCtaOrd), 50);
                    drPago["SelloPagoSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.SelloPago), 500);
                    drPago["TipoCadPagoSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.TipoCadPago), 50);
                    drPago["TipoCambioPSAT"] = Truncate(Funciones.sqlEscape(PagoInfo.TipoCambioP), 50);
                    dtPagos.Rows.Add(drPago);
                    idpago++;

                    //--- Se agrega el documento relacionado (factura) al pago
                    foreach (Core.EntityObjects.Complementos.Pagos.CLS_DoctoRelacionadoSATInfo DoctoInfo in PagoInfo.Documentos)
                    {
                        // Documentos is iterated without a null check, so each payment must carry
                        // a list, even an empty one, or the loop throws.
                        DataRow drDocto = dtPagosDocs.NewRow();
                        drDocto["NUM_DOC"] = idpagodoc;
                        drDocto["CVE_BLOQ"] = 0;
                        drDocto["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        drDocto["USUARIO"] = gUsuario.Iniciales;
                        drDocto["NUMDOCPADRE"] = 0;
                        drDocto["BLQPADRE"] = 0;
                        drDocto["CONT_ENC"] = 1;
                        drDocto["FolioSAT"] = Truncate(Funciones.sqlEscape(DoctoInfo.Folio), 50);
                        drDocto["IdDocumentoSAT"] = Truncate(Funciones.sqlEscape(DoctoInfo.IdDocumento), 50);
                        drDocto["ImpPagadoSAT"] = Truncate(Funciones.sqlEscape(DoctoInfo.ImpPagado), 50);
                        drDocto["ImpSaldoAntSAT"] = Truncate(Funciones.sqlEscape(DoctoInfo.ImpSaldoAnt), 50);
                        drDocto["ImpSaldoInsolutoSAT"] = Truncate(Funciones.sqlEscape(DoctoInfo.ImpSaldoInsoluto), 50);
                        drDocto["MetodoDePagoDRSAT"] = Truncate(Funciones.sqlEscape(DoctoInfo.MetodoDePagoDR), 50);
                        drDocto["MonedaDRSAT"] = Truncate(Funciones.sqlEscape(DoctoInfo.MonedaDR), 50);
                        drDocto["NumParcialidadSAT"] = Truncate(Funciones.sqlEscape(DoctoInfo.NumParcialidad), 50);
                        // If idpago starts at 10, the first payment is row 10 and idpago becomes
                        // 11, so all its documents store 10 here; the second payment's documents
                        // store 11.
                        drDocto["OperacionIdSAT"] = idpago - 1; //--- Se guarda el IdPago para identificar el pago al que pertenece este documento
                        drDocto["SerieSAT"] = Truncate(Funciones.sqlEscape(DoctoInfo.Serie), 50);
                        drDocto["TipoCambioDRSAT"] = Truncate(Funciones.sqlEscape(DoctoInfo.TipoCambioDR), 50);
                        dtPagosDocs.Rows.Add(drDocto);
                        idpagodoc++;
                    }

                    // throw; rethrows the same exception with its original stack, so a failure
                    // reaches the caller. Rows added and ref counters advanced before the failure
                    // remain as they are.
                    try
                    {
                        //--- Se agregan los impuestos
                        if (PagoInfo.Impuestos != null)
                        foreach (Core.EntityObjects.Complementos.Pagos.CLS_ImpuestosSATInfo ImpuestoInfo in PagoInfo.Impuestos)
                        {
                            // A null Impuestos adds no tax rows for this payment. Each tax summary
                            // takes the next idpagoimp, numbered in sequence across all payments
                            // and calls.
                            DataRow drImpuesto = dtPagosImpuestos.NewRow();
                            drImpuesto["NUM_DOC"] = idpagoimp;
                            drImpuesto["CVE_BLOQ"] = 0;
                            drImpuesto["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drImpuesto["USUARIO"] = gUsuario.Iniciales;
                            drImpuesto["NUMDOCPADRE"] = 0;
                            drImpuesto["BLQPADRE"] = 0;
                            drImpuesto["CONT_ENC"] = 1;
                            // Links this tax summary to the payment added above, with the same
                            // idpago - 1 rule as the documents.
                            drImpuesto["OperacionIdSAT"] = idpago - 1;//--- Se recupera para identificar el pago al que pertenece este documento
                            drImpuesto["TotalImpuestosRetenidosSAT"] = Funciones.sqlEscape(ImpuestoInfo.TotalImpuestosRetenidos);
                            drImpuesto["TotalImpuestosTrasladadosSAT"] = Funciones.sqlEscape(ImpuestoInfo.TotalImpuestosTrasladados);
                            dtPagosImpuestos.Rows.Add(drImpuesto);
                            idpagoimp++;

                            //--- Se agregan las retenciones
                            if (ImpuestoInfo.Retenciones != null)
                            foreach (Core.EntityObjects.Complementos.Pagos.CLS_RetencionSATInfo RetInfo in ImpuestoInfo.Retenciones)
                            {
                                // Retentions are numbered by idpagoimpret and linked to the
                                // payment tax summary just added, not directly to the payment.
                                DataRow drPagoRet = dtPagosRetenciones.NewRow();
                                drPagoRet["NUM_DOC"] = idpagoimpret;
                                drPagoRet["CVE_BLOQ"] = 0;
                                drPagoRet["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                drPagoRet["USUARIO"] = gUsuario.Iniciales;
                                drPagoRet["NUMDOCPADRE"] = 0;
                                drPagoRet["BLQPADRE"] = 0;
                                drPagoRet["CONT_ENC"] = 1;
                                // If the tax summary was written as row 4, idpagoimp is now 5, so
                                // every retention and transfer under it stores 4.
                                drPagoRet["OperacionIdSAT"] = idpagoimp - 1;//-- Se guarda para identificar el pago AL que aplica.
                                drPagoRet["ImporteSAT"] = Funciones.sqlEscape(RetInfo.Importe);
                                drPagoRet["ImpuestoSAT"] = Funciones.sqlEscape(RetInfo.Impuesto);
                                dtPagosRetenciones.Rows.Add(drPagoRet);
                                idpagoimpret++;
                            }

                            //--- Se agregan los traslados
                            if (ImpuestoInfo.Traslados != null)
                            foreach (Core.EntityObjects.Complementos.Pagos.CLS_TrasladoSATInfo TrasladoInfo in ImpuestoInfo.Traslados)
                            {
                                // Transfers have their own counter, idpagoimptras, separate from
                                // idpagoimpret, even though both tables link to the same tax
                                // summary row.
                                DataRow drPagoTras = dtPagosTraslados.NewRow();
                                drPagoTras["NUM_DOC"] = idpagoimptras;
                                drPagoTras["CVE_BLOQ"] = 0;
                                drPagoTras["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                drPagoTras["USUARIO"] = gUsuario.Iniciales;
                                drPagoTras["NUMDOCPADRE"] = 0;
                                drPagoTras["BLQPADRE"] = 0;
                                drPagoTras["CONT_ENC"] = 1;
                                drPagoTras["OperacionIdSAT"] = idpagoimp - 1;//--- Se guarda para identificar el pago al que aplica
                                drPagoTras["ImporteSAT"] = Funciones.sqlEscape(TrasladoInfo.Importe);
                                drPagoTras["ImpuestoSAT"] = Funciones.sqlEscape(TrasladoInfo.Impuesto);
                                drPagoTras["TasaOCuotaSAT"] = Funciones.sqlEscape(TrasladoInfo.TasaOCuota);
                                drPagoTras["TipoFactorSAT"] = Funciones.sqlEscape(TrasladoInfo.TipoFactor);
                                dtPagosTraslados.Rows.Add(drPagoTras);
                                idpagoimptras++;
                            }
                        }
                    }
                    catch (Exception) { throw; }
                }
            }

            // Always returns an empty string. The results of the call are the filled tables and
            // the advanced ref counters, and failures surface only as exceptions.
            return "";
        }
        #endregion
    }
}
