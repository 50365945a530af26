/*
 * Turns one fiscal document into new rows appended to caller-owned DataTables: a master row, a
 * comprobante header row, one row per detail line, one per transferred or withheld tax and, when
 * payment data is given, rows for each payment with its related documents, tax totals, retentions
 * and transfers. Nothing here talks to a database; the tables arrive by ref and the caller keeps
 * and persists what was added. Most row keys come from ref counters that are read, stamped on a
 * row and then advanced, so the caller can call repeatedly for many documents and keep keys unique
 * across calls. Child rows point to their parent through these keys: details through idcomprob,
 * taxes and payments through idmaestra, and payment children through the parent counter minus one.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : Facturak.Data.CLS_gMaestraDAL
    {
        /// <summary>
        /// Fills the given tables for one document and always returns an empty string; the real
        /// output is the added rows and the advanced ref counters. MaestraInfo, ComprobanteInfo,
        /// both tax lists and MaestraInfo.XML must be non-null, because they are dereferenced or
        /// enumerated without checks. Every table must already have the columns named below, since
        /// assigning to an unknown column name on a DataRow throws. idmaestra and idcomprob are
        /// used as given and never advanced, so the caller must supply fresh values per call.
        /// </summary>
        public string Save3(Facturak.Entity.CLS_gMaestraInfo MaestraInfo, Facturak.Entity.CLS_gComprobanteInfo ComprobanteInfo, List<EntityObjects.CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<EntityObjects.CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos, ref DataTable dtGmaestrasat, ref DataTable dtComprobantesH, ref DataTable dtComprobantesD, ref DataTable dtImpuestosTras, ref DataTable dtImpuestosRet, ref DataTable dtPagos, ref DataTable dtPagosDocs, ref DataTable dtPagosImpuestos, ref DataTable dtPagosTraslados, ref DataTable dtPagosRetenciones, int idmaestra, int idcomprob, ref int idimptras, ref int idimpret, ref int idpago, ref int idpagodoc, ref int idpagoimp, ref int idpagoimpret, ref int idpagoimptras, List<CLS_PagoSATInfo> Pagos = null)
        {
            // Nine text fields are set to "" when null, writing back into the caller's object.
            // This lets the later Replace calls on the razón social fields and on AcuseCancelado
            // run without a null dereference.
            MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : "";
            MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : "";
            MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : "";
            MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : "";
            MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : "";
            // Uses IsNullOrEmpty instead of a null test, but the outcome is the same: null becomes
            // "" and "" stays "".
            MaestraInfo.AcuseCancelado = !String.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : "";
            MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : "";
            MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : "";
            MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : "";
            // "H" is the 24-hour hour without padding, so 9:05:03 in the morning of 3 March 2021
            // formats as "2021-03-03 9:05:03", while 21:05:03 formats as "2021-03-03 21:05:03".
            String fecPago = MaestraInfo.FechaPago.ToString("yyyy-MM-dd H:mm:ss");
            // Year 1 is what an unset DateTime holds, so an unset FechaPago is stored as this
            // fixed literal instead of "0001-01-01 ...". The literal also carries milliseconds,
            // which the other formatted dates in this method never include.
            fecPago = MaestraInfo.FechaPago.Year == 1 ? "1953-01-01 00:00:00.000" : fecPago;

            //ENCABEZADO
            DataRow drGMaestraSAT = dtGmaestrasat.NewRow();
            // idmaestra is the master key. The comprobante header repeats it in IdgMaestraSAT, the
            // tax rows repeat it in IdComprobante and the payment rows repeat it in
            // OperacionIdSAT, so all of them must agree.
            drGMaestraSAT["NUM_DOC"] = idmaestra;
            // These seven bookkeeping columns get the same constant pattern in every table this
            // method fills; only NUM_DOC varies.
            drGMaestraSAT["CVE_BLOQ"] = 0;
            // DateTime.Now is read again for every row, so the rows of a single call can carry
            // different seconds if the call crosses a second boundary.
            drGMaestraSAT["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
            drGMaestraSAT["USUARIO"] = gUsuario.Iniciales;
            drGMaestraSAT["NUMDOCPADRE"] = 0;
            drGMaestraSAT["BLQPADRE"] = 0;
            drGMaestraSAT["CONT_ENC"] = 1;
            // The timbrado date is stored here as formatted text, while the comprobante header
            // below stores ComprobanteInfo.FechaTimbrado as the raw value.
            drGMaestraSAT["FechaTimbradoSAT"] = MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd H:mm:ss");
            drGMaestraSAT["FolioSAT"] = Truncate(MaestraInfo.Folio, 100);
            drGMaestraSAT["OrigenSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.Origen), 100);
            drGMaestraSAT["IdPDFSAT"] = MaestraInfo.IdPDF;
            // Apostrophes are doubled by Replace before the value goes through Funciones.sqlEscape
            // and Truncate. For example, "O'Neil", 6 characters, reaches them as "O''Neil", 7
            // characters, so the 500 limit is applied to the expanded text. Only the two razón
            // social fields, AcuseCancelado and XML get this extra Replace.
            drGMaestraSAT["RazonSocialEmisorSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor.Replace("'", "''")), 500);
            drGMaestraSAT["RazonSocialReceptorSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor.Replace("'", "''")), 500);
            drGMaestraSAT["RFCEmisorSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.RFCEmisor), 300);
            drGMaestraSAT["RFCReceptorSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.RFCReceptor), 300);
            drGMaestraSAT["SerieSAT"] = Truncate(MaestraInfo.Serie, 100);
            drGMaestraSAT["SubtotalSAT"] = MaestraInfo.Subtotal;
            drGMaestraSAT["TotalSAT"] = MaestraInfo.Total;
            drGMaestraSAT["TipoComprobanteSAT"] = Funciones.sqlEscape(MaestraInfo.TipoComprobante);
            drGMaestraSAT["AgrupacionIdSAT"] = MaestraInfo.AgrupacionId;
            drGMaestraSAT["AnioSAT"] = MaestraInfo.Año;
            drGMaestraSAT["MesSAT"] = MaestraInfo.Mes;
            // Booleans are written as the strings "1" and "0", not as bool values; CanceladoSAT,
            // IsValidSAT and CanceladoContabilizadoSAT all follow this.
            drGMaestraSAT["CanceladoSAT"] = MaestraInfo.Cancelado ? "1" : "0";
            drGMaestraSAT["MonedaSAT"] = Truncate(Funciones.sqlEscape(MaestraInfo.Moneda), 500);
            drGMaestraSAT["TipoCambioSAT"] = MaestraInfo.TipoDeCambio;
            drGMaestraSAT["InformacionSAT"] = Funciones.sqlEscape(MaestraInfo.Informacion);
            drGMaestraSAT["IsValidSAT"] = MaestraInfo.IsValid ? "1" : "0";
            drGMaestraSAT["ClaveNominaSAT"] = Truncate(Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)), 300);
            drGMaestraSAT["TipoNominaSAT"] = Truncate(Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)), 300);
            drGMaestraSAT["PeriodicidadPagoSAT"] = Truncate(Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)), 300);
            drGMaestraSAT["FechaPagoSAT"] = fecPago;
            drGMaestraSAT["FechaFacturacionSAT"] = MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd H:mm:ss");
            drGMaestraSAT["CanceladoContabilizadoSAT"] = MaestraInfo.CanceladoContabilizado ? "1" : "0";
            drGMaestraSAT["AcuseCanceladoSAT"] = Funciones.sqlEscape(MaestraInfo.AcuseCancelado.Replace("'", "''"));
            drGMaestraSAT["IvaSAT"] = MaestraInfo.Iva;
            drGMaestraSAT["UUIDSAT"] = MaestraInfo.uuid;
            drGMaestraSAT["DescuentoSAT"] = MaestraInfo.Descuento;
            drGMaestraSAT["ISHPorcentajeSAT"] = MaestraInfo.ISHPorcentaje;
            drGMaestraSAT["ISHImporteSAT"] = MaestraInfo.ISHImporte;
            drGMaestraSAT["VersionSAT"] = MaestraInfo.VersionCFDI;
            drGMaestraSAT["FormaDePagoSAT"] = MaestraInfo.FormaDePago;
            drGMaestraSAT["MetodoDePagoSAT"] = MaestraInfo.MetodoDePago;
            drGMaestraSAT["LugarExpedicionSAT"] = MaestraInfo.LugarExpedicion;
            // XML is not normalized to "" above, so a null XML throws at the Replace call after
            // the earlier columns are set but before this row is added to the table.
            drGMaestraSAT["XMLSAT"] = Funciones.sqlEscape(MaestraInfo.XML.Replace("'", "''"));
            // The master row is added right away, so if a later step throws, this row stays in
            // dtGmaestrasat.
            dtGmaestrasat.Rows.Add(drGMaestraSAT);

            //COMPROBANTE HEADER
            DataRow drdtComprobantesH = dtComprobantesH.NewRow();
            // The comprobante header takes idcomprob as its own key and links back to the master
            // row through IdgMaestraSAT.
            drdtComprobantesH["NUM_DOC"] = idcomprob;
            drdtComprobantesH["CVE_BLOQ"] = 0;
            drdtComprobantesH["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
            drdtComprobantesH["USUARIO"] = gUsuario.Iniciales;
            drdtComprobantesH["NUMDOCPADRE"] = 0;
            drdtComprobantesH["BLQPADRE"] = 0;
            drdtComprobantesH["CONT_ENC"] = 1;
            drdtComprobantesH["CantidadConLetraSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), 500);
            drdtComprobantesH["CondicionesDePagoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), 255);
            drdtComprobantesH["DescuentoSAT"] = ComprobanteInfo.Descuento;
            drdtComprobantesH["EmisorCalleSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), 500);
            drdtComprobantesH["EmisorCodigoPostalSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorCodigoPostal), 300);
            drdtComprobantesH["EmisorColoniaSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorColonia), 500);
            drdtComprobantesH["EmisorEstadoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), 500);
            drdtComprobantesH["EmisorMunicipioSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), 500);
            drdtComprobantesH["EmisorNoExteriorSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior), 500);
            drdtComprobantesH["EmisorPaisSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorPais), 500);
            drdtComprobantesH["EmisorRazonSocialSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), 500);
            drdtComprobantesH["EmisorRFCSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorRFC), 500);
            drdtComprobantesH["FechaTimbradoSAT"] = ComprobanteInfo.FechaTimbrado;
            drdtComprobantesH["FolioSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.Folio), 255);
            drdtComprobantesH["FormaDePagoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.FormaDePago), 500);
            drdtComprobantesH["IdgMaestraSAT"] = idmaestra;
            drdtComprobantesH["IvaSAT"] = ComprobanteInfo.Iva;
            drdtComprobantesH["SATNoCertificadoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT), 500);
            drdtComprobantesH["ReceptorCalleSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), 500);
            drdtComprobantesH["ReceptorCodigoPostalSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorCodigoPostal), 500);
            drdtComprobantesH["ReceptorColoniaSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia), 500);
            drdtComprobantesH["ReceptorEstadoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), 500);
            drdtComprobantesH["ReceptorMunicipioSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), 500);
            drdtComprobantesH["ReceptorNoExteriorSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior), 500);
            drdtComprobantesH["ReceptorPaisSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), 500);
            drdtComprobantesH["ReceptorRazonSocialSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), 500);
            drdtComprobantesH["ReceptorRFCSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC), 500);
            // SelloCFD, SelloSAT and UUID are escaped but not truncated, unlike the surrounding
            // address and name fields.
            drdtComprobantesH["SelloCFDSAT"] = Funciones.sqlEscape(ComprobanteInfo.SelloCFD);
            drdtComprobantesH["SATSelloSAT"] = Funciones.sqlEscape(ComprobanteInfo.SelloSAT);
            drdtComprobantesH["SerieSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.Serie), 255);
            drdtComprobantesH["SubtotalSAT"] = ComprobanteInfo.Subtotal;
            drdtComprobantesH["TotalSAT"] = ComprobanteInfo.Total;
            drdtComprobantesH["UUIDSAT"] = Funciones.sqlEscape(ComprobanteInfo.UUID);
            drdtComprobantesH["ConfirmacionSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.Confirmacion), 255);
            drdtComprobantesH["TipoRelacionSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), 255);
            drdtComprobantesH["CfdiRelacionadoUUIDSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID), 255);
            drdtComprobantesH["ReceptorResidenciafiscalSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), 255);
            drdtComprobantesH["ReceptorNumRegIdTribSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), 255);
            drdtComprobantesH["ReceptorUsoCFDISAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI), 255);
            dtComprobantesH.Rows.Add(drdtComprobantesH);

            //COMPROBANTE DETALLE
            if (ComprobanteInfo.Detalle != null)
            {
                // A null Detail list and an empty one both add no detail rows.
                if (ComprobanteInfo.Detalle.Count > 0)
                {
                    foreach (CLS_gComprobanteDetalleInfo detalle in ComprobanteInfo.Detalle)
                    {
                        DataRow drdtComprobantesD = dtComprobantesD.NewRow();
                        // No counter advances inside this loop, so every detail row of one call
                        // gets idcomprob as NUM_DOC and CONT_DET 1. Three concepts produce three
                        // rows with the same NUM_DOC.
                        drdtComprobantesD["NUM_DOC"] = idcomprob;
                        drdtComprobantesD["CVE_BLOQ"] = 0;
                        drdtComprobantesD["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        drdtComprobantesD["USUARIO"] = gUsuario.Iniciales;
                        drdtComprobantesD["CONT_DET"] = 1;
                        drdtComprobantesD["Cantidad"] = detalle.Cantidad;
                        drdtComprobantesD["Descripcion"] = Truncate(Funciones.sqlEscape(detalle.Descripcion), 500);
                        drdtComprobantesD["Importe"] = detalle.Importe;
                        drdtComprobantesD["NoIdentificacion"] = Truncate(Funciones.sqlEscape(detalle.NoIdentificacion), 500);
                        drdtComprobantesD["Unidad"] = Truncate(Funciones.sqlEscape(detalle.Unidad), 500);
                        drdtComprobantesD["ValorUnitario"] = detalle.valorUnitario;
                        drdtComprobantesD["ClaveProducto"] = Truncate(Funciones.sqlEscape(detalle.Clave), 500);
                        drdtComprobantesD["ClaveProdServ"] = Truncate(Funciones.sqlEscape(detalle.ClaveProdServ), 500);
                        drdtComprobantesD["ClaveUnidad"] = Truncate(Funciones.sqlEscape(detalle.ClaveUnidad), 500);
                        drdtComprobantesD["DescuentoConcepto"] = detalle.DescuentoC;
                        drdtComprobantesD["TrasladoBase"] = detalle.Tras_Base;
                        drdtComprobantesD["TrasladoImpuesto"] = Truncate(Funciones.sqlEscape(detalle.Tras_Impuesto), 500);
                        drdtComprobantesD["TrasladoTipoFactor"] = Truncate(Funciones.sqlEscape(detalle.Tras_TipoFactor), 500);
                        drdtComprobantesD["TrasladoTasaoCuota"] = detalle.Tras_TasaoCuota;
                        drdtComprobantesD["TrasladoImporte"] = detalle.Tras_Importe;
                        drdtComprobantesD["RetencionBase"] = detalle.Ret_Base;
                        drdtComprobantesD["RetencionImpuesto"] = Truncate(Funciones.sqlEscape(detalle.Ret_Impuesto), 500);
                        drdtComprobantesD["RetencionTipoFactor"] = Truncate(Funciones.sqlEscape(detalle.Ret_TipoFactor), 500);
                        drdtComprobantesD["RetencionTasaoCuota"] = detalle.Ret_TasaoCuota;
                        drdtComprobantesD["RetencionImporte"] = detalle.Ret_Importe;
                        dtComprobantesD.Rows.Add(drdtComprobantesD);
                    }
                }
            }

            //IMPUESTOS TRASLADOS
            foreach (var item in ImpuestosTrasladados)
            {
                // Each row takes the current idimptras, and the counter is incremented after the
                // row is added. With idimptras at 10 and two items, the rows get 10 and 11, and
                // the caller sees 12 afterwards.
                DataRow drdtImpuestosTras = dtImpuestosTras.NewRow();
                drdtImpuestosTras["NUM_DOC"] = idimptras;
                drdtImpuestosTras["CVE_BLOQ"] = 0;
                drdtImpuestosTras["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                drdtImpuestosTras["USUARIO"] = gUsuario.Iniciales;
                drdtImpuestosTras["NUMDOCPADRE"] = 0;
                drdtImpuestosTras["BLQPADRE"] = 0;
                drdtImpuestosTras["CONT_ENC"] = 1;
                // The tax row links to idmaestra, the master key, not to idcomprob.
                drdtImpuestosTras["IdComprobante"] = idmaestra;
                drdtImpuestosTras["impuesto"] = Truncate(Funciones.sqlEscape(item.impuesto), 250);
                drdtImpuestosTras["tasa"] = item.tasa;
                drdtImpuestosTras["importe"] = item.importe;
                dtImpuestosTras.Rows.Add(drdtImpuestosTras);
                idimptras = idimptras + 1;
            }

            //IMPUESTOS RETENIDOS
            foreach (var item in ImpuestosRetenidos)
            {
                // Same numbering pattern as the transferred taxes, using its own counter idimpret.
                // These rows carry no tasa column.
                DataRow drdtImpuestosRet = dtImpuestosRet.NewRow();
                drdtImpuestosRet["NUM_DOC"] = idimpret;
                drdtImpuestosRet["CVE_BLOQ"] = 0;
                drdtImpuestosRet["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                drdtImpuestosRet["USUARIO"] = gUsuario.Iniciales;
                drdtImpuestosRet["NUMDOCPADRE"] = 0;
                drdtImpuestosRet["BLQPADRE"] = 0;
                drdtImpuestosRet["CONT_ENC"] = 1;
                drdtImpuestosRet["IdComprobante"] = idmaestra;
                drdtImpuestosRet["impuesto"] = Truncate(Funciones.sqlEscape(item.impuesto), 250);
                drdtImpuestosRet["importe"] = item.importe;
                dtImpuestosRet.Rows.Add(drdtImpuestosRet);
                idimpret = idimpret + 1;
            }

            //Complementos pago

            if (Pagos != null && Pagos.Count > 0)
            {
                foreach (var pago in Pagos)
                {
                    DataRow drdtPagos = dtPagos.NewRow();
                    // The payment row takes the current idpago, which is advanced only after the
                    // row is added. Its child rows therefore refer to it as idpago - 1.
                    drdtPagos["NUM_DOC"] = idpago;
                    drdtPagos["CVE_BLOQ"] = 0;
                    drdtPagos["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                    drdtPagos["USUARIO"] = gUsuario.Iniciales;
                    drdtPagos["NUMDOCPADRE"] = 0;
                    drdtPagos["BLQPADRE"] = 0;
                    drdtPagos["CONT_ENC"] = 1;
                    // The payment fields are passed through as text, with limits of 50 to 500
                    // characters, except CadPago and FechaPago, which are escaped but not
                    // truncated.
                    drdtPagos["CadPagoSAT"] = Funciones.sqlEscape(pago.CadPago);
                    drdtPagos["CertPagoSAT"] = Truncate(Funciones.sqlEscape(pago.CertPago), 500);
                    drdtPagos["CtaBeneficiarioSAT"] = Truncate(Funciones.sqlEscape(pago.CtaBeneficiario), 50);
                    drdtPagos["CtaOrdenanteSAT"] = Truncate(Funciones.sqlEscape(pago.CtaOrdenante), 50);
                    drdtPagos["FechaPagoSAT"] = Funciones.sqlEscape(pago.FechaPago);
                    drdtPagos["FormaDePagoPSAT"] = Truncate(Funciones.sqlEscape(pago.FormaDePagoP), 50);
                    drdtPagos["MonedaPSAT"] = Truncate(Funciones.sqlEscape(pago.MonedaP), 50);
                    drdtPagos["MontoSAT"] = Truncate(Funciones.sqlEscape(pago.Monto), 50);
                    drdtPagos["NomBancoOrdExtSAT"] = Truncate(Funciones.sqlEscape(pago.NomBancoOrdExt), 300);
                    drdtPagos["NumOperacionSAT"] = Truncate(Funciones.sqlEscape(pago.NumOperacion), 100);
                    // Links the payment to the master row by idmaestra, the same key the header
                    // and tax rows use.
                    drdtPagos["OperacionIdSAT"] = idmaestra;
                    drdtPagos["RFCSAT"] = Truncate(Funciones.sqlEscape(pago.RFC), 50);
                    drdtPagos["RfcEmisorCtaBenSAT"] = Truncate(Funciones.sqlEscape(pago.RfcEmisorCtaBen), 50);
                    drdtPagos["RfcEmisorCtaOrdSAT"] = Truncate(Funciones.sqlEscape(pago.RfcEmisorCtaOrd), 50);
                    drdtPagos["SelloPagoSAT"] = Truncate(Funciones.sqlEscape(pago.SelloPago), 500);
                    drdtPagos["TipoCadPagoSAT"] = Truncate(Funciones.sqlEscape(pago.TipoCadPago), 50);
                    drdtPagos["TipoCambioPSAT"] = Truncate(Funciones.sqlEscape(pago.TipoCambioP), 50);

                    dtPagos.Rows.Add(drdtPagos);

                    // The increment happens before the document and tax loops. That ordering is
                    // why those loops compute the parent key as idpago - 1 instead of using idpago
                    // directly.
                    idpago = idpago + 1;

                    // Documentos is enumerated without a null check, unlike Impuestos below, so a
                    // payment with a null Documentos list throws here.
                    foreach (var pagodocs in pago.Documentos)
                    {
                        DataRow drtPagosDocs = dtPagosDocs.NewRow();
                        drtPagosDocs["NUM_DOC"] = idpagodoc;
                        drtPagosDocs["CVE_BLOQ"] = 0;
                        drtPagosDocs["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                        drtPagosDocs["USUARIO"] = gUsuario.Iniciales;
                        drtPagosDocs["NUMDOCPADRE"] = 0;
                        drtPagosDocs["BLQPADRE"] = 0;
                        drtPagosDocs["CONT_ENC"] = 1;
                        drtPagosDocs["FolioSAT"] = Truncate(Funciones.sqlEscape(pagodocs.Folio), 50);
                        drtPagosDocs["IdDocumentoSAT"] = Truncate(Funciones.sqlEscape(pagodocs.IdDocumento), 50);
                        drtPagosDocs["ImpPagadoSAT"] = Truncate(Funciones.sqlEscape(pagodocs.ImpPagado), 50);
                        drtPagosDocs["ImpSaldoAntSAT"] = Truncate(Funciones.sqlEscape(pagodocs.ImpSaldoAnt), 50);
                        drtPagosDocs["ImpSaldoInsolutoSAT"] = Truncate(Funciones.sqlEscape(pagodocs.ImpSaldoInsoluto), 50);
                        drtPagosDocs["MetodoDePagoDRSAT"] = Truncate(Funciones.sqlEscape(pagodocs.MetodoDePagoDR), 50);
                        drtPagosDocs["MonedaDRSAT"] = Truncate(Funciones.sqlEscape(pagodocs.MonedaDR), 50);
                        drtPagosDocs["NumParcialidadSAT"] = Truncate(Funciones.sqlEscape(pagodocs.NumParcialidad), 50);
                        // Trace: idpago enters at 5, the payment row gets 5, the counter becomes
                        // 6, and each of its documents gets 6 - 1 = 5 as OperacionIdSAT. Documents
                        // keep their own counter, idpagodoc, for NUM_DOC.
                        drtPagosDocs["OperacionIdSAT"] = idpago - 1;
                        drtPagosDocs["SerieSAT"] = Truncate(Funciones.sqlEscape(pagodocs.Serie), 50);
                        drtPagosDocs["TipoCambioDRSAT"] = Truncate(Funciones.sqlEscape(pagodocs.TipoCambioDR), 50);

                        dtPagosDocs.Rows.Add(drtPagosDocs);

                        idpagodoc = idpagodoc + 1;
                    }

                    // The catch rethrows the same exception with its stack intact, so the try
                    // changes nothing about error flow. Rows already added to any table before the
                    // exception are not removed.
                    try
                    {
                        // This if has no braces; it guards only the foreach that follows. A null
                        // Impuestos list is skipped silently.
                        if (pago.Impuestos != null)
                        foreach (var impuesto in pago.Impuestos)
                        {
                            DataRow drtPagosImp = dtPagosImpuestos.NewRow();
                            drtPagosImp["NUM_DOC"] = idpagoimp;
                            drtPagosImp["CVE_BLOQ"] = 0;
                            drtPagosImp["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drtPagosImp["USUARIO"] = gUsuario.Iniciales;
                            drtPagosImp["NUMDOCPADRE"] = 0;
                            drtPagosImp["BLQPADRE"] = 0;
                            drtPagosImp["CONT_ENC"] = 1;
                            // Links each tax-total row to the current payment through idpago - 1,
                            // the key assigned before the increment.
                            drtPagosImp["OperacionIdSAT"] = idpago - 1;
                            drtPagosImp["TotalImpuestosRetenidosSAT"] = Funciones.sqlEscape(impuesto.TotalImpuestosRetenidos);
                            drtPagosImp["TotalImpuestosTrasladadosSAT"] = Funciones.sqlEscape(impuesto.TotalImpuestosTrasladados);

                            dtPagosImpuestos.Rows.Add(drtPagosImp);

                            // idpagoimp advances before the retention and transfer loops, which
                            // therefore refer to this tax-total row as idpagoimp - 1.
                            idpagoimp = idpagoimp + 1;

                            // This is also a braceless guard. A null Retenciones list adds no rows
                            // and leaves idpagoimpret unchanged.
                            if (impuesto.Retenciones != null)
                            foreach (var retenciones in impuesto.Retenciones)
                            {
                                DataRow drtPagosImpret = dtPagosRetenciones.NewRow();
                                // Retention rows number from idpagoimpret, separately from
                                // transfers. Trace: the tax-total row takes 7 and the counter
                                // becomes 8, so every retention and transfer under it gets
                                // OperacionIdSAT 8 - 1 = 7.
                                drtPagosImpret["NUM_DOC"] = idpagoimpret;
                                drtPagosImpret["CVE_BLOQ"] = 0;
                                drtPagosImpret["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                drtPagosImpret["USUARIO"] = gUsuario.Iniciales;
                                drtPagosImpret["NUMDOCPADRE"] = 0;
                                drtPagosImpret["BLQPADRE"] = 0;
                                drtPagosImpret["CONT_ENC"] = 1;
                                drtPagosImpret["OperacionIdSAT"] = idpagoimp - 1;
                                drtPagosImpret["ImporteSAT"] = Funciones.sqlEscape(retenciones.Importe);
                                drtPagosImpret["ImpuestoSAT"] = Funciones.sqlEscape(retenciones.Impuesto);

                                dtPagosRetenciones.Rows.Add(drtPagosImpret);

                                // Advanced per retention row, so across repeated calls the
                                // caller's idpagoimpret keeps growing and keys stay unique in
                                // dtPagosRetenciones.
                                idpagoimpret = idpagoimpret + 1;
                            }

                            // A null Traslados list is skipped the same way as Retenciones.
                            if (impuesto.Traslados != null)
                            foreach (var traslados in impuesto.Traslados)
                            {
                                DataRow drtPagosImptras = dtPagosTraslados.NewRow();
                                // Transfer rows use their own counter, idpagoimptras, which is the
                                // last ref parameter in the signature, after idpagoimpret.
                                drtPagosImptras["NUM_DOC"] = idpagoimptras;
                                drtPagosImptras["CVE_BLOQ"] = 0;
                                drtPagosImptras["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                drtPagosImptras["USUARIO"] = gUsuario.Iniciales;
                                drtPagosImptras["NUMDOCPADRE"] = 0;
                                drtPagosImptras["BLQPADRE"] = 0;
                                drtPagosImptras["CONT_ENC"] = 1;
                                drtPagosImptras["OperacionIdSAT"] = idpagoimp - 1;
                                drtPagosImptras["ImporteSAT"] = Funciones.sqlEscape(traslados.Importe);
                                drtPagosImptras["ImpuestoSAT"] = Funciones.sqlEscape(traslados.Impuesto);
                                // Unlike the retention rows, transfer rows also store TasaOCuota
                                // and TipoFactor, all as escaped text without truncation.
                                drtPagosImptras["TasaOCuotaSAT"] = Funciones.sqlEscape(traslados.TasaOCuota);
                                drtPagosImptras["TipoFactorSAT"] = Funciones.sqlEscape(traslados.TipoFactor);

                                dtPagosTraslados.Rows.Add(drtPagosImptras);

                                // After this loop, control returns to the next tax total of the
                                // same payment and, after all tax totals, to the next payment,
                                // which picks up the already advanced idpago.
                                idpagoimptras = idpagoimptras + 1;
                            }
                        }
                    }
                    catch (Exception)
                    {
                        throw;
                    }
                }
            }
            // The return value is constant and carries no status; callers must read the tables and
            // the ref counters.
            return "";
        }

    }
}
