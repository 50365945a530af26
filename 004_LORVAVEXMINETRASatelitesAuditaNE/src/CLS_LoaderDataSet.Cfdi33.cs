/*
 * Flattens a deserialized CFDI 3.3 invoice, plus the DataSet read from its XML, into rows of the
 * shared `data` DataSet. The tables are gMaestra, gComprobanteENC, gComprobanteDET,
 * ImpuestosTraslados, ImpuestosRetenciones and ImpuestoProducto. Each key is the target table's
 * row count plus one, so the methods rely on rows only ever being appended. The header methods run
 * in a fixed order: Load_gMaestra_33 returns the master id, Load_gComprobanteEnc_33 reads that
 * master row back by index, and Load_gComprobanteDet_33 reads the ENC row back by index. Each
 * concept's detail row is tied to its ImpuestoProducto rows by a fresh GUID string rather than by
 * a numeric id. Tax rows, both federal and local, point at the master id through their
 * IdComprobante column.
 */
using System;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using System.Linq;
using static LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region Atributos
        #endregion
        #region 3.3
        /// <summary>
        /// Builds and appends one gMaestra row from the invoice and returns its key. The key is the
        /// gMaestra row count before insertion plus one, so with 4 existing rows it returns 5.
        /// Later loaders use that value both as a foreign key and as the 1-based index back into
        /// gMaestra. dataSetXml must contain a TimbreFiscalDigital table and a Comprobante table,
        /// each with at least one row, since row 0 of each is read unguarded.
        /// </summary>
        private int Load_gMaestra_33(Comprobante comprobante, DataSet dataSetXml, string xmlcadena)
        {
            try
            {
                // CVE_ENC and NUM_DOC both get this same value, so downstream code can treat
                // either one as the row's position plus one.
                int IdMaestra = data.Tables["gMaestra"].Rows.Count + 1;
                DataRow rowMaestra = data.Tables["gMaestra"].NewRow();
                rowMaestra["CVE_ENC"] = IdMaestra;
                rowMaestra["CVE_BLOQ"] = DBNull.Value;
                rowMaestra["NUM_DOC"] = IdMaestra;
                rowMaestra["FHA_ALTA"] = DateTime.Now;
                rowMaestra["FHA_CAMBIO"] = DBNull.Value;
                rowMaestra["USUARIO"] = gUsuario.Login;
                rowMaestra["ULTIMOUSR"] = DBNull.Value;
                rowMaestra["ACTUALIZADO"] = DBNull.Value;
                rowMaestra["NUMDOCPADRE"] = 0;
                rowMaestra["BLQPADRE"] = 0;
                rowMaestra["CONT_ENC"] = 1;
                rowMaestra["Serie"] = comprobante.Serie;
                rowMaestra["Version"] = comprobante.Version;
                rowMaestra["TipoComprobante"] =
                        GetTipoComprobante(comprobante.TipoDeComprobante.ToString());
                rowMaestra["Folio"] = comprobante.Folio;
                // The "%K" format gives an empty string only when the parsed DateTime has
                // Unspecified kind, which means the text carried no offset or "Z". With an offset,
                // the value is normalized to UTC through DateTimeOffset, so "12:00:00-06:00" is
                // stored as 18:00 UTC. Without an offset, the text is stored as parsed, in local
                // wall-clock terms.
                if (!string.IsNullOrEmpty(System.DateTime.Parse(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString()).ToString("%K")))
                    rowMaestra["FechaTimbrado"] = DateTimeOffset.Parse(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString()).UtcDateTime;
                else
                    rowMaestra["FechaTimbrado"] = System.DateTime.Parse(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString());
                // The invoice issue date follows the same rule as FechaTimbrado. It is read from
                // the "fecha" column of the XML's Comprobante table, not from the typed object.
                if (!string.IsNullOrEmpty(System.DateTime.Parse(dataSetXml.Tables["Comprobante"].Rows[0]["fecha"].ToString()).ToString("%K")))
                    rowMaestra["FechaFacturacion"] = DateTimeOffset.Parse(dataSetXml.Tables["Comprobante"].Rows[0]["fecha"].ToString()).UtcDateTime;
                else
                    rowMaestra["FechaFacturacion"] = System.DateTime.Parse(dataSetXml.Tables["Comprobante"].Rows[0]["fecha"].ToString());
                rowMaestra["RFCEmisor"] = comprobante.Emisor.Rfc;
                rowMaestra["RFCReceptor"] = comprobante.Receptor.Rfc;
                // SubTotal and Total are converted to double for gMaestra, whereas the ENC row
                // stores the raw values.
                rowMaestra["Subtotal"] = System.Convert.ToDouble(comprobante.SubTotal);
                rowMaestra["Total"] = System.Convert.ToDouble(comprobante.Total);
                // This header-level Descuento is provisional and is replaced further down by the
                // sum of the concept discounts.
                rowMaestra["Descuento"] = System.Convert.ToDouble(comprobante.Descuento);
                rowMaestra["UUID"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();
                rowMaestra["Xml"] = xmlcadena;
                double Iva = 0;
                // If Impuestos is present, its Traslados collection must be non-null here, because
                // Count is read without a null check. Only transfers whose tax code renders as
                // "002" add to the IVA total. For example, transfers of 16.00 (002) and 8.00 (003)
                // give an Iva of 16.00.
                if (comprobante.Impuestos != null && comprobante.Impuestos.Traslados.Count > 0)
                {

                    foreach (ComprobanteImpuestosTraslado traslado in comprobante.Impuestos.Traslados)
                    {
                        if (traslado.Impuesto.ToString() == "002")//002: IVA
                            Iva += System.Convert.ToDouble(traslado.Importe);
                    }
                }
                rowMaestra["Iva"] = Iva;
                // Chooses which date drives Anio and Mes. An empty setting, or "Fecha de
                // Timbrado", selects the stamping date, and any other non-empty value selects the
                // issue date. TipoFecha must not be null, since Equals is called on it before the
                // empty check.
                DateTime Dato = LoaderSettings.TipoFecha.Equals("Fecha de Timbrado") ?
                        System.Convert.ToDateTime(rowMaestra["FechaTimbrado"]) :
                        String.IsNullOrEmpty(
                        LoaderSettings.TipoFecha) ?
                        System.Convert.ToDateTime(rowMaestra["FechaTimbrado"]) :
                        System.Convert.ToDateTime(rowMaestra["FechaFacturacion"]);
                rowMaestra["RazonSocialEmisor"] = comprobante.Emisor.Nombre;
                rowMaestra["RazonSocialReceptor"] = comprobante.Receptor.Nombre;
                rowMaestra["Anio"] = Dato.Year;
                // GetMonthName receives the full DateTime chosen above. Anio and Mes therefore
                // always describe the same date.
                rowMaestra["Mes"] = GetMonthName(Dato);
                // Null or empty optional text attributes are stored as "" rather than DBNull, and
                // the same applies to FormaDePago, MetodoDePago and LugarExpedicion.
                rowMaestra["Moneda"] = !string.IsNullOrEmpty(comprobante.Moneda) ? comprobante.Moneda : "";
                // TipoCambio is written only when its text form is non-empty and parses as a
                // double. In any other case the column keeps the row's default value.
                if (!(string.IsNullOrEmpty(comprobante.TipoCambio.ToString())))
                {
                    double check;
                    if (double.TryParse(comprobante.TipoCambio.ToString(), out check))
                    {

                        rowMaestra["TipoCambio"] = System.Convert.ToDouble(comprobante.TipoCambio);
                    }
                }
                rowMaestra["FormaDePago"] = !string.IsNullOrEmpty(comprobante.FormaPago) ? comprobante.FormaPago : "";
                rowMaestra["MetodoDePago"] = !string.IsNullOrEmpty(comprobante.MetodoPago) ? comprobante.MetodoPago : "";
                rowMaestra["Cancelado"] = 0;
                rowMaestra["LugarExpedicion"] = !string.IsNullOrEmpty(comprobante.LugarExpedicion) ? comprobante.LugarExpedicion : "";
                // Origen must be assigned before AgrupacionId, because the grouping lookup reads
                // the stored Origen back as a string together with the stored TipoComprobante.
                rowMaestra["Origen"] = GetOrigen_33(comprobante, dataSetXml);
                string origen = rowMaestra["Origen"].ToString();
                string TipoComprobante = rowMaestra["TipoComprobante"].ToString();
                rowMaestra["AgrupacionId"] = GetAgrupacionId(origen, TipoComprobante);
                rowMaestra["IsValid"] = true;
                double Descuento = 0;
                // Adds up each concept's Descuento, treating zero as zero, and overwrites the
                // header value written earlier. Concepts with discounts of 10 and 5.5 store 15.5,
                // whatever the invoice header said.
                for (var i = 0; i < comprobante.Conceptos.Count; i++)
                {
                    Descuento += comprobante.Conceptos[i].Descuento != 0 ?
                        System.Convert.ToDouble(comprobante.Conceptos[i].Descuento) :
                        System.Convert.ToDouble(0);
                }
                rowMaestra["Descuento"] = Descuento;
                rowMaestra["Estatus"] = "0";
                rowMaestra["Cancelado"] = 0;

                // The row is appended only after every column is set, so a failure partway leaves
                // gMaestra untouched and the row count, and with it the next id, unchanged.
                data.Tables["gMaestra"].Rows.Add(rowMaestra);

                return IdMaestra;
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a plain Exception that carries only the original
                // message.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Appends one gComprobanteENC row that mirrors the invoice header and links it to its
        /// master row, then returns the new key, computed as row count plus one. The master row for
        /// IdMaestra must already be in gMaestra, because its Iva is read back through index
        /// IdMaestra - 1. Comprobante.CfdiRelacionados must be non-null, since its TipoRelacion is
        /// read unconditionally.
        /// </summary>
        private int Load_gComprobanteEnc_33(Comprobante Comprobante, DataSet dataSetXml, int IdMaestra)
        {

            try
            {
                int IdComprobante = data.Tables["gComprobanteENC"].Rows.Count + 1;
                DataRow rowComprobante = data.Tables["gComprobanteENC"].NewRow();
                rowComprobante["CVE_ENC"] = IdComprobante;
                rowComprobante["CVE_BLOQ"] = DBNull.Value;
                rowComprobante["NUM_DOC"] = IdComprobante;
                rowComprobante["FHA_ALTA"] = DateTime.Now;
                rowComprobante["FHA_CAMBIO"] = DBNull.Value;
                rowComprobante["USUARIO"] = gUsuario.Login;
                rowComprobante["ULTIMOUSR"] = DBNull.Value;
                rowComprobante["ACTUALIZADO"] = DBNull.Value;
                rowComprobante["NUMDOCPADRE"] = 0;
                rowComprobante["BLQPADRE"] = 0;
                rowComprobante["CONT_ENC"] = 1;
                rowComprobante["CondicionesDePago"] = Comprobante.CondicionesDePago;
                // Unlike gMaestra, this row keeps the header's own Descuento instead of the sum of
                // the concept discounts.
                rowComprobante["Descuento"] = Comprobante.Descuento;
                // Address columns for issuer and receiver are always DBNull, because this loader
                // never fills them.
                rowComprobante["EmisorCalle"] = System.DBNull.Value;
                rowComprobante["EmisorCodigoPostal"] = System.DBNull.Value;
                rowComprobante["EmisorColonia"] = System.DBNull.Value;
                rowComprobante["EmisorEstado"] = System.DBNull.Value;
                rowComprobante["EmisorMunicipio"] = System.DBNull.Value;
                rowComprobante["EmisorNoExterior"] = System.DBNull.Value;
                rowComprobante["EmisorPais"] = System.DBNull.Value;
                rowComprobante["EmisorRazonSocial"] = Comprobante.Emisor.Nombre;
                rowComprobante["EmisorRFC"] = Comprobante.Emisor.Rfc;
                rowComprobante["FormaDePago"] = Comprobante.FormaPago;
                rowComprobante["NoCertificado"] = Comprobante.NoCertificado;
                rowComprobante["ReceptorCalle"] = DBNull.Value;
                rowComprobante["ReceptorCodigoPostal"] = DBNull.Value;
                rowComprobante["ReceptorColonia"] = DBNull.Value;
                rowComprobante["ReceptorEstado"] = DBNull.Value;
                rowComprobante["ReceptorMunicipio"] = DBNull.Value;
                rowComprobante["ReceptorNoExterior"] = DBNull.Value;
                rowComprobante["ReceptorPais"] = DBNull.Value;
                rowComprobante["ReceptorRazonSocial"] = Comprobante.Receptor.Nombre;
                rowComprobante["ReceptorRFC"] = Comprobante.Receptor.Rfc;
                rowComprobante["Serie"] = Comprobante.Serie;
                rowComprobante["Folio"] = Comprobante.Folio;
                rowComprobante["Confirmacion"] = Comprobante.Confirmacion;
                rowComprobante["TipoRelacion"] = Comprobante.CfdiRelacionados.TipoRelacion;



                // Only the first related UUID is stored. Any further related CFDIs are not
                // recorded in this row.
                if (Comprobante.CfdiRelacionados.CfdiRelacionado != null && Comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                {
                    rowComprobante["CfdiRelacionadoUUID"] = Comprobante.CfdiRelacionados.CfdiRelacionado.ElementAt(0).UUID;
                }
                rowComprobante["ReceptorResidenciafiscal"] = Comprobante.Receptor.ResidenciaFiscal;
                rowComprobante["ReceptorNumRegIdTrib"] = Comprobante.Receptor.NumRegIdTrib;
                rowComprobante["ReceptorUsoCFDI"] = Comprobante.Receptor.UsoCFDI;
                // The stamping date is copied as the raw attribute text, without the UTC
                // normalization applied in gMaestra.
                rowComprobante["FechaTimbrado"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString();
                rowComprobante["UUID"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();
                rowComprobante["SelloCFD"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["SelloCFD"].ToString();
                // The Sello column receives the SAT seal (SelloSAT), while the issuer's seal goes
                // to SelloCFD.
                rowComprobante["Sello"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["SelloSAT"].ToString();
                rowComprobante["IdgMaestra"] = IdMaestra;
                // IVA is not recomputed here. It is copied from the master row through a string
                // round trip, so both tables carry the same total.
                rowComprobante["Iva"] = System.Convert.ToDouble(data.Tables["gMaestra"].Rows[IdMaestra-1]["Iva"].ToString());
                rowComprobante["Subtotal"] =  Comprobante.SubTotal;
                rowComprobante["Total"] = Comprobante.Total;
                // These columns are always DBNull for version 3.3 invoices.
                rowComprobante["Periodicidad"] = DBNull.Value;
                rowComprobante["Meses"] = DBNull.Value;
                rowComprobante["Anio"] = DBNull.Value;
                rowComprobante["EmisorFacAtrAdquirente"] = DBNull.Value;
                rowComprobante["Exportacion"] = DBNull.Value;
                rowComprobante["DomicilioFiscalReceptor"] = DBNull.Value;
                rowComprobante["RegimenFiscalReceptor"] = DBNull.Value;

                data.Tables["gComprobanteENC"].Rows.Add(rowComprobante);

                return IdComprobante;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Appends one gComprobanteDET row per concept, in document order, and then writes that
        /// concept's individual taxes to ImpuestoProducto. IdComprobante must be the key returned
        /// by Load_gComprobanteEnc_33, because the ENC row is read back at index IdComprobante - 1.
        /// An empty Conceptos collection adds nothing.
        /// </summary>
        private void Load_gComprobanteDet_33(Comprobante Comprobante, int IdComprobante)
        {
            try
            {
                foreach (ComprobanteConcepto Concepto in Comprobante.Conceptos)
                {
                    // A new GUID per concept is the only link between this detail row and its
                    // ImpuestoProducto rows. Both sides store the same ToString() text in
                    // ClaveGuidDet.
                    Guid ClaveGUID = Guid.NewGuid();
                    int IdComprobanteDET = data.Tables["gComprobanteDET"].Rows.Count + 1;
                    DataRow rowComprobante = data.Tables["gComprobanteDET"].NewRow();
                    rowComprobante["CVE_BLOQ"] = DBNull.Value;
                    rowComprobante["NUM_DOC"] = IdComprobante;
                    rowComprobante["FHA_ALTA"] = DateTime.Now;
                    rowComprobante["FHA_CAMBIO"] = DBNull.Value;
                    rowComprobante["ACTUALIZADO"] = DBNull.Value;
                    rowComprobante["USUARIO"] = gUsuario.Login;
                    rowComprobante["CONT_ENC"] = 1;
                    // This assignment overwrites the NUM_DOC set a few lines above. The ENC row's
                    // NUM_DOC was set equal to its key, so the stored value ends up being
                    // IdComprobante either way.
                    rowComprobante["NUM_DOC"] = System.Convert.ToInt32(data.Tables["gComprobanteENC"].Rows[IdComprobante - 1]["NUM_DOC"]);
                    rowComprobante["Descripcion"] = Concepto.Descripcion;
                    rowComprobante["noIdentificacion"] = Concepto.NoIdentificacion;
                    rowComprobante["unidad"] = Concepto.Unidad;
                    rowComprobante["ClaveProducto"] = DBNull.Value;
                    rowComprobante["ClaveProdServ"] = Concepto.ClaveProdServ;
                    rowComprobante["ClaveUnidad"] = Concepto.ClaveUnidad;
                    rowComprobante["ClaveGuidDet"] = ClaveGUID.ToString();
                    // The flat Traslado* columns describe only the first transfer of the concept.
                    // The full list goes to ImpuestoProducto through Load_ImpuestoProducto_33.
                    if (Concepto.Impuestos != null && Concepto.Impuestos.Traslados != null)
                    {
                        if (Concepto.Impuestos.Traslados.Count > 0)
                        {
                            var traslados = (ComprobanteConceptoImpuestosTraslado)Concepto.Impuestos.Traslados.ElementAt(0);
                            rowComprobante["TrasladoImpuesto"] = traslados.Impuesto;
                            rowComprobante["TrasladoTipoFactor"] = traslados.TipoFactor;
                            rowComprobante["TrasladoBase"] = traslados.Base;
                            rowComprobante["TrasladoTasaoCuota"] = traslados.TasaOCuota;
                            rowComprobante["TrasladoImporte"] = traslados.Importe;
                        }
                    }
                    // The Retencion* columns likewise show only the first withholding, and remain
                    // unset when the concept has none.
                    if (Concepto.Impuestos != null && Concepto.Impuestos.Retenciones != null)
                    {
                        if (Concepto.Impuestos.Retenciones.Count > 0)
                        {
                            var retenciones = (ComprobanteConceptoImpuestosRetencion)Concepto.Impuestos.Retenciones.ElementAt(0);
                            rowComprobante["RetencionImpuesto"] = retenciones.Impuesto;
                            rowComprobante["RetencionTipoFactor"] = retenciones.TipoFactor;
                            rowComprobante["RetencionBase"] = retenciones.Base;
                            rowComprobante["RetencionTasaoCuota"] = retenciones.TasaOCuota;
                            rowComprobante["RetencionImporte"] = retenciones.Importe;
                        }
                    }
                    rowComprobante["Cantidad"] = Concepto.Cantidad;
                    rowComprobante["Importe"] = Concepto.Importe;
                    rowComprobante["valorUnitario"] = Concepto.ValorUnitario;
                    rowComprobante["DescuentoConcepto"] = Concepto.Descuento;
                    double Iva = 0;

                    // Sums every transfer whose tax code compares equal to 2, which is IVA
                    // according to the inline note. Two IVA transfers of 3.20 and 1.60 give 4.80.
                    if (Concepto.Impuestos != null && Concepto.Impuestos.Traslados != null)
                    foreach (ComprobanteConceptoImpuestosTraslado traslado in Concepto.Impuestos.Traslados)
                    {
                        if (traslado.Impuesto == 002)//002: Si es iva
                            Iva += System.Convert.ToDouble(traslado.Importe);
                    }
                    // A total of exactly zero is stored as DBNull, so a concept whose IVA
                    // transfers all have a zero Importe looks the same as one with no IVA.
                    if (Iva.Equals(0))
                        rowComprobante["IvaTraslado"] = System.DBNull.Value;
                    else
                        rowComprobante["IvaTraslado"] = Iva;
                    double Ieps = 0;
                    // IEPS is summed in the same way, over transfers whose code compares equal to
                    // 3, and zero again becomes DBNull.
                    if (Concepto.Impuestos != null && Concepto.Impuestos.Traslados != null)
                    foreach (ComprobanteConceptoImpuestosTraslado traslado in Concepto.Impuestos.Traslados)
                    {
                        if (traslado.Impuesto == 003)//003: Si es IEPS
                            Ieps += System.Convert.ToDouble(traslado.Importe);
                    }
                    if (Ieps.Equals(0))
                        rowComprobante["IEPSTraslado"] = System.DBNull.Value;
                    else
                        rowComprobante["IEPSTraslado"] = Ieps;

                    rowComprobante["ObjetoImp"] = DBNull.Value;
                    // The detail row is added before its per-tax rows. An exception in
                    // Load_ImpuestoProducto_33 therefore leaves this row already in the table.
                    data.Tables["gComprobanteDET"].Rows.Add(rowComprobante);
                    #region Load ImpuestoProducto
                    // Load_ImpuestoProducto_33 dereferences Concepto.Impuestos directly, so this
                    // null guard is what keeps it from being called without taxes.
                    if (Concepto.Impuestos != null)
                    {
                        Load_ImpuestoProducto_33(Concepto, ClaveGUID.ToString());
                    }
                    #endregion
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Writes the invoice-level transfers first and the withholdings second. Any failure is
        /// rethrown with a "LoadImpuestos33: " prefix, so the message tells which group of loaders
        /// failed.
        /// </summary>
        private void LoadImpuestos33(Comprobante cfdi33, int IdMaestra)
        {
            try
            {
                Load_ImpuestosTraslados_33(cfdi33, IdMaestra);
                Load_ImpuestosRetenciones_33(cfdi33, IdMaestra);
            }
            catch (Exception e)
            {
                throw new Exception("LoadImpuestos33: " + e.Message);
            }
        }

        /// <summary>
        /// Metodo que llena los impuestos traslados del cfdi33
        /// </summary>
        private void Load_ImpuestosTraslados_33(Comprobante Comprobante, int idMaestra)
        {
            // A null Impuestos writes nothing. When Impuestos is present, Traslados must be
            // non-null, because it is enumerated unguarded.
            try
            {
                if (Comprobante.Impuestos != null)
                foreach (var traslado in Comprobante.Impuestos.Traslados)
                {
                    // The key is again row count plus one. Local transfers from
                    // LoadTrasladosLocales33 go into the same table and share this numbering.
                    int IdClsImpuestosTraslados = data.Tables["ImpuestosTraslados"].Rows.Count;
                    DataRow rowTraslado = data.Tables["ImpuestosTraslados"].NewRow();
                    rowTraslado["CVE_ENC"] = IdClsImpuestosTraslados + 1;
                    rowTraslado["CVE_BLOQ"] = DBNull.Value;
                    rowTraslado["NUM_DOC"] = IdClsImpuestosTraslados + 1;
                    rowTraslado["FHA_ALTA"] = DateTime.Now;
                    rowTraslado["FHA_CAMBIO"] = DBNull.Value;
                    rowTraslado["USUARIO"] = gUsuario.Login;
                    rowTraslado["ULTIMOUSR"] = DBNull.Value;
                    rowTraslado["ACTUALIZADO"] = DBNull.Value;
                    rowTraslado["NUMDOCPADRE"] = 0;
                    rowTraslado["BLQPADRE"] = 0;
                    rowTraslado["CONT_ENC"] = 1;
                    rowTraslado["impuesto"] = traslado.Impuesto;
                    rowTraslado["tipoFactor"] = traslado.TipoFactor;
                    // IdComprobante receives the gMaestra key, not the gComprobanteENC key.
                    rowTraslado["IdComprobante"] = idMaestra;
                    rowTraslado["tasa"] = traslado.TasaOCuota;
                    rowTraslado["importe"] = traslado.Importe;
                    // Base is always DBNull for invoice-level transfers.
                    rowTraslado["Base"] = DBNull.Value;
                    data.Tables["ImpuestosTraslados"].Rows.Add(rowTraslado);
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Metodo que llena los impuestos retenciones del CFDI33
        /// </summary>
        private void Load_ImpuestosRetenciones_33(Comprobante Comprobante, int IdMaestra)
        {
            // This mirrors the transfer loader, except that only the tax code and Importe are
            // stored. When Impuestos is present, Retenciones must be non-null.
            try
            {
                if (Comprobante.Impuestos != null)
                foreach (var retencion in Comprobante.Impuestos.Retenciones)
                {
                    int IdClsImpuestosRetenciones = data.Tables["ImpuestosRetenciones"].Rows.Count;
                    DataRow rowRetenciones = data.Tables["ImpuestosRetenciones"].NewRow();
                    rowRetenciones["CVE_ENC"] = IdClsImpuestosRetenciones + 1;
                    rowRetenciones["CVE_BLOQ"] = DBNull.Value;
                    rowRetenciones["NUM_DOC"] = IdClsImpuestosRetenciones + 1;
                    rowRetenciones["FHA_ALTA"] = DateTime.Now;
                    rowRetenciones["FHA_CAMBIO"] = DBNull.Value;
                    rowRetenciones["USUARIO"] = gUsuario.Login;
                    rowRetenciones["ULTIMOUSR"] = DBNull.Value;
                    rowRetenciones["ACTUALIZADO"] = DBNull.Value;
                    rowRetenciones["NUMDOCPADRE"] = 0;
                    rowRetenciones["BLQPADRE"] = 0;
                    rowRetenciones["CONT_ENC"] = 1;
                    rowRetenciones["impuesto"] = retencion.Impuesto;
                    // As with transfers, the row points at the master key.
                    rowRetenciones["IdComprobante"] = IdMaestra;
                    rowRetenciones["importe"] = retencion.Importe;
                    data.Tables["ImpuestosRetenciones"].Rows.Add(rowRetenciones);
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }
        /// <summary>
        /// Reads local-tax transfers from an ImpuestosLocales complement and appends them to
        /// ImpuestosTraslados with the master key as IdComprobante. Comprobante.Complemento must be
        /// non-null, since its Any list is enumerated unguarded. The complement is found by its
        /// qualified element Name, so it is recognized only when the XML uses the "implocal"
        /// prefix.
        /// </summary>
        public void LoadTrasladosLocales33(Comprobante Comprobante, int IdMaestra)
        {

            try
            {
                foreach (XmlElement complemento in Comprobante.Complemento.Any)
                {
                    if (complemento.Name == "implocal:ImpuestosLocales")
                    {
                        if (complemento.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                        {
                            for (int i = 0; i < complemento.GetElementsByTagName("implocal:TrasladosLocales").Count; i++)
                            {
                                //si tienen traslados locales entonces los extraemos a una tabla
                                var xmlNode = complemento.GetElementsByTagName("implocal:TrasladosLocales").Item(i);
                                // Each TrasladosLocales element is parsed on its own into a
                                // temporary DataSet. ReadXml turns the element into a table whose
                                // columns are its attributes, so every element contributes one row
                                // there. The row must have ImpLocTrasladado and Importe columns,
                                // or indexing them throws.
                                XmlTextReader xtr = new XmlTextReader(xmlNode.OuterXml, XmlNodeType.Element, null);
                                DataSet ds = new DataSet();
                                ds.ReadXml(xtr);
                                DataTable dt = ds.Tables[0];
                                foreach (DataRow row in dt.Rows)
                                {
                                    int IdClsImpuestosTraslados = data.Tables["ImpuestosTraslados"].Rows.Count;
                                    DataRow rowTraslado = data.Tables["ImpuestosTraslados"].NewRow();
                                    CLS_ImpuestosTrasladosInfo traslados = new CLS_ImpuestosTrasladosInfo();
                                    // Matching is case-insensitive because the name is upper-cased
                                    // first. "Dersan" and "Derecho de saneamiento" are both stored
                                    // as "DERSAN", and any other name is stored upper-cased as
                                    // given.
                                    switch (row["ImpLocTrasladado"].ToString().ToUpper())
                                    {
                                        case "DERSAN":
                                            traslados.impuesto = "DERSAN";
                                            // Importe is narrowed to a single-precision float, so
                                            // an amount such as 1234567.89 loses its last digits
                                            // before it is stored.
                                            traslados.importe = System.Convert.ToSingle(row["Importe"]);
                                            traslados.tasa = 0;
                                            break;
                                        case "DERECHO DE SANEAMIENTO":
                                            traslados.impuesto = "DERSAN";
                                            traslados.importe = System.Convert.ToSingle(row["Importe"]);
                                            traslados.tasa = 0;
                                            break;
                                        default:
                                            traslados.impuesto = row["ImpLocTrasladado"].ToString().ToUpper();
                                            traslados.importe = System.Convert.ToSingle(row["Importe"]);
                                            traslados.tasa = 0;
                                            break;
                                    }

                                    rowTraslado["CVE_ENC"] = IdClsImpuestosTraslados + 1;
                                    rowTraslado["CVE_BLOQ"] = DBNull.Value;
                                    rowTraslado["NUM_DOC"] = IdClsImpuestosTraslados + 1;
                                    rowTraslado["FHA_ALTA"] = DateTime.Now;
                                    rowTraslado["FHA_CAMBIO"] = DBNull.Value;
                                    rowTraslado["USUARIO"] = gUsuario.Login;
                                    rowTraslado["ULTIMOUSR"] = DBNull.Value;
                                    rowTraslado["ACTUALIZADO"] = DBNull.Value;
                                    rowTraslado["NUMDOCPADRE"] = 0;
                                    rowTraslado["BLQPADRE"] = 0;
                                    rowTraslado["CONT_ENC"] = 1;
                                    rowTraslado["impuesto"] = traslados.impuesto;
                                    // tipoFactor is never set on this object, so the column gets
                                    // whatever a freshly constructed CLS_ImpuestosTrasladosInfo
                                    // holds. The rate is always 0 for local transfers.
                                    rowTraslado["tipoFactor"] = traslados.tipoFactor;
                                    rowTraslado["IdComprobante"] = IdMaestra;
                                    rowTraslado["tasa"] = traslados.tasa;
                                    rowTraslado["importe"] = traslados.importe;
                                    rowTraslado["Base"] = DBNull.Value;
                                    data.Tables["ImpuestosTraslados"].Rows.Add(rowTraslado);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Unlike the federal loaders, this rethrow embeds the full exception text,
                // including the stack trace, after the "SetTrasladosLocales33: " prefix.
                throw new Exception(string.Format("SetTrasladosLocales33: {0}", ex));
            }

        }


        /// <summary>
        /// Appends local withholdings from the same ImpuestosLocales complement to
        /// ImpuestosRetenciones, keyed to the master id. Complemento must be non-null, and the
        /// element is matched by its prefixed name.
        /// </summary>
        public void LoadRetencionesLocales33(Comprobante Comprobante, int IdMaestra)
        {

            try
            {
                foreach (XmlElement complemento in Comprobante.Complemento.Any)
                {
                    if (complemento.Name == "implocal:ImpuestosLocales")
                    {
                        if (complemento.GetElementsByTagName("implocal:RetencionesLocales").Count > 0)
                        {
                            // Every RetencionesLocales element is read, as in the transfer
                            // loader.
                            for (int i = 0; i < complemento.GetElementsByTagName("implocal:RetencionesLocales").Count; i++)
                            {
                            // The element becomes a one-row table whose ImpLocRetenido and Importe
                            // attributes are read as columns.
                            var xmlNode = complemento.GetElementsByTagName("implocal:RetencionesLocales").Item(i);
                            XmlTextReader xtr = new XmlTextReader(xmlNode.OuterXml, XmlNodeType.Element, null);
                            DataSet ds = new DataSet();
                            ds.ReadXml(xtr);
                            DataTable dt = ds.Tables[0];
                            // One info object is reused for every row. Both of its fields are
                            // reassigned before each use, so values from one row never carry into
                            // the next.
                            var RetencionesLocales = new CLS_ImpuestosRetencionesInfo();

                            foreach (DataRow row in dt.Rows)
                            {
                                int IdClsImpuestosTraslados = data.Tables["ImpuestosRetenciones"].Rows.Count;
                                DataRow rowTraslado = data.Tables["ImpuestosRetenciones"].NewRow();
                                // The "ISN" case matches only exact upper case. A lower-case "isn"
                                // still ends up stored as "ISN", because the default branch
                                // upper-cases the name.
                                switch (row["ImpLocRetenido"].ToString())
                                {
                                    case "ISN":
                                        RetencionesLocales.impuesto = "ISN";
                                        // Importe is narrowed to single precision here as well.
                                        RetencionesLocales.importe =
                                                System.Convert.ToSingle(row["Importe"]);
                                        break;
                                    default:
                                        RetencionesLocales.impuesto =
                                                row["ImpLocRetenido"].ToString().ToUpper();
                                        RetencionesLocales.importe =
                                                System.Convert.ToSingle(row["Importe"]);
                                        break;
                                }

                                rowTraslado["CVE_ENC"] = IdClsImpuestosTraslados + 1;
                                rowTraslado["CVE_BLOQ"] = DBNull.Value;
                                rowTraslado["NUM_DOC"] = IdClsImpuestosTraslados + 1;
                                rowTraslado["FHA_ALTA"] = DateTime.Now;
                                rowTraslado["FHA_CAMBIO"] = DBNull.Value;
                                rowTraslado["USUARIO"] = gUsuario.Login;
                                rowTraslado["ULTIMOUSR"] = DBNull.Value;
                                rowTraslado["ACTUALIZADO"] = DBNull.Value;
                                rowTraslado["NUMDOCPADRE"] = 0;
                                rowTraslado["BLQPADRE"] = 0;
                                rowTraslado["CONT_ENC"] = 1;
                                rowTraslado["impuesto"] = RetencionesLocales.impuesto;
                                rowTraslado["IdComprobante"] = IdMaestra;
                                rowTraslado["importe"] = RetencionesLocales.importe;
                                data.Tables["ImpuestosRetenciones"].Rows.Add(rowTraslado);

                            }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are rethrown with the full exception text under a
                // "GetRetencionesLocales33: " prefix.
                throw new Exception(string.Format("GetRetencionesLocales33: {0}", ex));
            }
        }

        /// <summary>
        /// Metodo que llena la clase auxiliar de impuestos del cfdi33
        /// </summary>
        private void Load_ImpuestoProducto_33(ComprobanteConcepto Concepto,
            string ClaveGUIDDET)
        {
            try
            {
                if (Concepto.Impuestos.Traslados != null)
                {
                    if (Concepto.Impuestos.Traslados.Count > 0)
                    {
                       
                        foreach (var traslado in Concepto.Impuestos.Traslados)
                        {
                            // Keys continue from the current row count, so rows from all concepts
                            // and invoices share a single numbering sequence.
                            int IdClsImpuestosProductos = data.Tables["ImpuestoProducto"].Rows.Count;
                            DataRow rowImpuestoProducto = data.Tables["ImpuestoProducto"].NewRow();

                            rowImpuestoProducto["CVE_ENC"] = IdClsImpuestosProductos + 1;
                            rowImpuestoProducto["CVE_BLOQ"] = DBNull.Value;
                            rowImpuestoProducto["NUM_DOC"] = IdClsImpuestosProductos + 1;
                            rowImpuestoProducto["FHA_ALTA"] = DateTime.Now;
                            rowImpuestoProducto["FHA_CAMBIO"] = DBNull.Value;
                            rowImpuestoProducto["USUARIO"] = gUsuario.Login;
                            rowImpuestoProducto["ULTIMOUSR"] = DBNull.Value;
                            rowImpuestoProducto["ACTUALIZADO"] = DBNull.Value;
                            rowImpuestoProducto["NUMDOCPADRE"] = 0;
                            rowImpuestoProducto["BLQPADRE"] = 0;
                            rowImpuestoProducto["CONT_ENC"] = 1;
                            // IdDetalle is always 0. The detail row is found by matching
                            // ClaveGuidDet, not by a numeric id.
                            rowImpuestoProducto["IdDetalle"] = 0;
                            rowImpuestoProducto["Tipo"] = "Traslado";
                            rowImpuestoProducto["Impuesto"] = traslado.Impuesto;
                            rowImpuestoProducto["TipoFactor"] = traslado.TipoFactor;
                            rowImpuestoProducto["Base"] = traslado.Base;
                            rowImpuestoProducto["Importe"] = traslado.Importe;
                            rowImpuestoProducto["TasaOCuota"] = traslado.TasaOCuota;
                            rowImpuestoProducto["ClaveGuidDet"] = ClaveGUIDDET;
                            data.Tables["ImpuestoProducto"].Rows.Add(rowImpuestoProducto);
                        }

                    }
                }
                // Withholdings are handled after transfers, so within a concept the "Retencion"
                // rows always get higher keys than its "Traslado" rows.
                if (Concepto.Impuestos.Retenciones != null)
                {
                    if (Concepto.Impuestos.Retenciones.Count > 0)
                    {
                        foreach (var retenciones in Concepto.Impuestos.Retenciones)
                        {
                            int IdClsComprobantesEnc = data.Tables["gComprobanteENC"].Rows.Count;
                            int IdClsImpuestosProductos = data.Tables["ImpuestoProducto"].Rows.Count;
                            DataRow rowImpuestoProducto = data.Tables["ImpuestoProducto"].NewRow();
                            rowImpuestoProducto["CVE_ENC"] = IdClsImpuestosProductos + 1;
                            rowImpuestoProducto["CVE_BLOQ"] = DBNull.Value;
                            rowImpuestoProducto["NUM_DOC"] = IdClsImpuestosProductos + 1;
                            rowImpuestoProducto["FHA_ALTA"] = DateTime.Now;
                            rowImpuestoProducto["FHA_CAMBIO"] = DBNull.Value;
                            rowImpuestoProducto["USUARIO"] = gUsuario.Login;
                            rowImpuestoProducto["ULTIMOUSR"] = DBNull.Value;
                            rowImpuestoProducto["ACTUALIZADO"] = DBNull.Value;
                            rowImpuestoProducto["NUMDOCPADRE"] = 0;
                            rowImpuestoProducto["BLQPADRE"] = 0;
                            rowImpuestoProducto["CONT_ENC"] = 1;
                            rowImpuestoProducto["IdDetalle"] = 0;
                            rowImpuestoProducto["Tipo"] = "Retencion";
                            rowImpuestoProducto["Impuesto"] = retenciones.Impuesto;
                            rowImpuestoProducto["TipoFactor"] = retenciones.TipoFactor;
                            rowImpuestoProducto["Base"] = retenciones.Base;
                            rowImpuestoProducto["Importe"] = retenciones.Importe;
                            rowImpuestoProducto["TasaOCuota"] = retenciones.TasaOCuota;
                            rowImpuestoProducto["ClaveGuidDet"] = ClaveGUIDDET;
                            data.Tables["ImpuestoProducto"].Rows.Add(rowImpuestoProducto);
                        }

                    }
                }
            }
            catch (Exception e)
            {
                // As in the other loaders, only the original message is carried into the new
                // exception.
                throw new Exception(e.Message);
            }
        }
        #endregion
    }
}
