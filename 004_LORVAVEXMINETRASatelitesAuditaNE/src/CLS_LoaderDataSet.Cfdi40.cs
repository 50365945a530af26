/*
 * Turns one deserialized version-4.0 comprobante into new rows of the shared `data` DataSet.
 * Load_gMaestra_40 appends the master row and returns its NUM_DOC. That number is then passed as
 * IdMaestra to Load_gComprobanteEnc_40 and CargarComplementosComercioExterior40, which store it as
 * a link on their own rows. Load_ImpuestoISH_40 writes into whichever gMaestra row is last, so it
 * has to run after the master row for the same comprobante is added. Each table numbers its rows
 * as the current row count plus one, so rows must only be appended and never removed.
 */
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.Linq;
using System.Xml;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Adds one ComercioExterior row for each top-level complement element named exactly
        /// "cce11:ComercioExterior", then one ComercioExteriorMercancia row per Mercancia inside
        /// it, then one MercanciaDescripcionEspecifica row per description inside each Mercancia.
        /// Each child row stores its parent's NUM_DOC in OperacionId, so the three tables form a
        /// chain: operation IdMaestra → comercio → mercancia → description. If the comprobante has
        /// no complement elements, nothing is added.
        /// </summary>
        private void CargarComplementosComercioExterior40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, int IdMaestra)
        {
            try
            {
                // A null or empty Any array means there are no complement elements, so the method
                // returns without touching any table.
                if (Comprobante40.Complemento.Any != null)
                {
                    if (Comprobante40.Complemento.Any.Length != 0)
                    {
                        foreach (System.Xml.XmlElement element in Comprobante40.Complemento.Any)
                        {
                            // The match is on the qualified name, so the prefix must be exactly
                            // "cce11". The same element bound to another prefix would be skipped.
                            if (element.Name == "cce11:ComercioExterior")
                            {
                                // The number is taken before the row is added at the end of this
                                // block, so each ComercioExterior element gets the next free
                                // number. For example, with 3 existing rows this one gets 4, and a
                                // second element in the same comprobante gets 5.
                                int Num_doc_comercio = data.Tables["ComercioExterior"].Rows.Count + 1;
                                DataRow row_comercio = data.Tables["ComercioExterior"].NewRow();
                                // These audit columns are filled the same way in every loader
                                // here: creation time and login of gUsuario, no change data, and
                                // parent/block values of 0 with CONT_ENC 1.
                                row_comercio["CVE_BLOQ"] = DBNull.Value;
                                row_comercio["NUM_DOC"] = Num_doc_comercio;
                                row_comercio["FHA_ALTA"] = DateTime.Now;
                                row_comercio["FHA_CAMBIO"] = DBNull.Value;
                                row_comercio["USUARIO"] = gUsuario.Login;
                                row_comercio["ULTIMOUSR"] = DBNull.Value;
                                row_comercio["ACTUALIZADO"] = DBNull.Value;
                                row_comercio["NUMDOCPADRE"] = 0;
                                row_comercio["BLQPADRE"] = 0;
                                row_comercio["CONT_ENC"] = 1;
                                // Links this row to the master row returned by Load_gMaestra_40.
                                row_comercio["OperacionId"] = IdMaestra;
                                // Attribute names are lowercased before matching, so "TotalUSD"
                                // and "totalusd" land in the same column. Attributes not listed
                                // are ignored, and their columns keep the new row's defaults.
                                foreach (XmlAttribute atributo in element.Attributes)
                                {
                                    switch (atributo.Name.ToLower())
                                    {
                                        case "certificadoorigen":
                                            // Convert.ToInt32 and Convert.ToDecimal use the
                                            // current culture and throw on text that is not a
                                            // number. The catch at the end rethrows that failure
                                            // as a plain Exception carrying only the message.
                                            row_comercio["CertificadoOrigen"] = Convert.ToInt32(atributo.Value);
                                            break;
                                        case "clavedepedimento":
                                            row_comercio["ClaveDePedimento"] = atributo.Value;
                                            break;
                                        case "incoterm":
                                            row_comercio["Incoterm"] = atributo.Value;
                                            break;
                                        case "motivotraslado":
                                            row_comercio["MotivoTraslado"] = atributo.Value;
                                            break;
                                        case "numcertificadoorigen":
                                            row_comercio["NumCertificadoOrigen"] = atributo.Value;
                                            break;
                                        case "numeroexportadorconfiable":
                                            row_comercio["NumeroExportadorConfiable"] = atributo.Value;
                                            break;
                                        case "subdivision":
                                            row_comercio["Subdivision"] = Convert.ToInt32(atributo.Value);
                                            break;
                                        case "tipocambiousd":
                                            row_comercio["TipoCambioUSD"] = Convert.ToDecimal(atributo.Value);
                                            break;
                                        case "tipooperacion":
                                            row_comercio["TipoOperacion"] = atributo.Value;
                                            break;
                                        case "totalusd":
                                            row_comercio["TotalUSD"] = Convert.ToDecimal(atributo.Value);
                                            break;
                                        case "version":
                                            row_comercio["Version"] = atributo.Value;
                                            break;
                                        case "observaciones":
                                            row_comercio["Observaciones"] = atributo.Value;
                                            break;
                                    }
                                }

                                // GetElementsByTagName searches every descendant of the element,
                                // not only direct children. If more than one Emisor matches, each
                                // later one overwrites the columns written by the earlier one.
                                foreach (System.Xml.XmlNode cn in element.GetElementsByTagName("cce11:Emisor"))
                                {
                                    foreach (XmlAttribute atributo in cn.Attributes)
                                    {
                                        switch (atributo.Name.ToLower())
                                        {
                                            case "curp":
                                                row_comercio["EmisorCurp"] = atributo.Value;
                                                break;
                                        }
                                    }

                                    // Only direct children named "cce11:Domicilio" feed the
                                    // address columns. Other child nodes, including text and
                                    // whitespace nodes, are skipped.
                                    foreach (System.Xml.XmlNode nodoDomicilio in cn.ChildNodes)
                                    {
                                        if (nodoDomicilio.Name != "cce11:Domicilio")
                                        {
                                            continue;
                                        }

                                        foreach (XmlAttribute atributo in nodoDomicilio.Attributes)
                                        {
                                            switch (atributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    row_comercio["EmisorCalle"] = atributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    row_comercio["EmisorNumeroExterior"] = atributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    row_comercio["EmisorNumeroInterior"] = atributo.Value;
                                                    break;
                                                case "colonia":
                                                    row_comercio["EmisorColonia"] = atributo.Value;
                                                    break;
                                                case "localidad":
                                                    row_comercio["EmisorLocalidad"] = atributo.Value;
                                                    break;
                                                case "referencia":
                                                    row_comercio["EmisorReferencia"] = atributo.Value;
                                                    break;
                                                case "municipio":
                                                    row_comercio["EmisorMunicipio"] = atributo.Value;
                                                    break;
                                                case "estado":
                                                    row_comercio["EmisorEstado"] = atributo.Value;
                                                    break;
                                                case "pais":
                                                    row_comercio["EmisorPais"] = atributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    row_comercio["EmisorCodigoPostal"] = atributo.Value;
                                                    break;
                                            }
                                        }
                                    }
                                }

                                // Propietario nodes fill only the tax-id and fiscal-residence
                                // columns. As with Emisor, the last matching node wins.
                                foreach (System.Xml.XmlNode cn in element.GetElementsByTagName("cce11:Propietario"))
                                {
                                    foreach (XmlAttribute atributo in cn.Attributes)
                                    {
                                        switch (atributo.Name.ToLower())
                                        {
                                            case "numregidtrib":
                                                row_comercio["PropietarioNumRegIdTrib"] = atributo.Value;
                                                break;
                                            case "residenciafiscal":
                                                row_comercio["PropietarioResidenciaFiscal"] = atributo.Value;
                                                break;
                                        }
                                    }
                                }

                                // Receptor nodes contribute curp and tax id from their own
                                // attributes, and address fields from their Domicilio children,
                                // using the same column-prefix pattern as Emisor.
                                foreach (System.Xml.XmlNode cn in element.GetElementsByTagName("cce11:Receptor"))
                                {
                                    foreach (XmlAttribute atributo in cn.Attributes)
                                    {
                                        switch (atributo.Name.ToLower())
                                        {
                                            case "curp":
                                                row_comercio["ReceptorCurp"] = atributo.Value;
                                                break;
                                            case "numregidtrib":
                                                row_comercio["ReceptorNumRegIdTrib"] = atributo.Value;
                                                break;
                                        }
                                    }

                                    foreach (System.Xml.XmlNode nodoDomicilio in cn.ChildNodes)
                                    {
                                        if (nodoDomicilio.Name != "cce11:Domicilio")
                                        {
                                            continue;
                                        }

                                        foreach (XmlAttribute atributo in nodoDomicilio.Attributes)
                                        {
                                            switch (atributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    row_comercio["ReceptorCalle"] = atributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    row_comercio["ReceptorNumeroExterior"] = atributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    row_comercio["ReceptorNumeroInterior"] = atributo.Value;
                                                    break;
                                                case "colonia":
                                                    row_comercio["ReceptorColonia"] = atributo.Value;
                                                    break;
                                                case "localidad":
                                                    row_comercio["ReceptorLocalidad"] = atributo.Value;
                                                    break;
                                                case "referencia":
                                                    row_comercio["ReceptorReferencia"] = atributo.Value;
                                                    break;
                                                case "municipio":
                                                    row_comercio["ReceptorMunicipio"] = atributo.Value;
                                                    break;
                                                case "estado":
                                                    row_comercio["ReceptorEstado"] = atributo.Value;
                                                    break;
                                                case "pais":
                                                    row_comercio["ReceptorPais"] = atributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    row_comercio["ReceptorCodigoPostal"] = atributo.Value;
                                                    break;
                                            }
                                        }
                                    }
                                }

                                // Destinatario also reads rfc and nombre besides curp and tax id.
                                // When several Destinatario nodes exist, the columns end up
                                // holding the values of the last one.
                                foreach (System.Xml.XmlNode cn in element.GetElementsByTagName("cce11:Destinatario"))
                                {
                                    foreach (XmlAttribute atributo in cn.Attributes)
                                    {
                                        switch (atributo.Name.ToLower())
                                        {
                                            case "curp":
                                                row_comercio["DestinatarioCurp"] = atributo.Value;
                                                break;
                                            case "numregidtrib":
                                                row_comercio["DestinatarioNumRegIdTrib"] = atributo.Value;
                                                break;
                                            case "rfc":
                                                row_comercio["DestinatarioRfc"] = atributo.Value;
                                                break;
                                            case "nombre":
                                                row_comercio["DestinatarioNombre"] = atributo.Value;
                                                break;
                                        }
                                    }

                                    foreach (System.Xml.XmlNode nodoDomicilio in cn.ChildNodes)
                                    {
                                        if (nodoDomicilio.Name != "cce11:Domicilio")
                                        {
                                            continue;
                                        }

                                        foreach (XmlAttribute atributo in nodoDomicilio.Attributes)
                                        {
                                            switch (atributo.Name.ToLower())
                                            {
                                                case "calle":
                                                    row_comercio["DestinatarioCalle"] = atributo.Value;
                                                    break;
                                                case "numeroexterior":
                                                    row_comercio["DestinatarioNumeroExterior"] = atributo.Value;
                                                    break;
                                                case "numerointerior":
                                                    row_comercio["DestinatarioNumeroInterior"] = atributo.Value;
                                                    break;
                                                case "colonia":
                                                    row_comercio["DestinatarioColonia"] = atributo.Value;
                                                    break;
                                                case "localidad":
                                                    row_comercio["DestinatarioLocalidad"] = atributo.Value;
                                                    break;
                                                case "referencia":
                                                    row_comercio["DestinatarioReferencia"] = atributo.Value;
                                                    break;
                                                case "municipio":
                                                    row_comercio["DestinatarioMunicipio"] = atributo.Value;
                                                    break;
                                                case "estado":
                                                    row_comercio["DestinatarioEstado"] = atributo.Value;
                                                    break;
                                                case "pais":
                                                    row_comercio["DestinatarioPais"] = atributo.Value;
                                                    break;
                                                case "codigopostal":
                                                    row_comercio["DestinatarioCodigoPostal"] = atributo.Value;
                                                    break;
                                            }
                                        }
                                    }
                                }

                                // The comercio row is appended before its goods are read. Its
                                // NUM_DOC was already fixed at the top, so the mercancia rows
                                // below can reference it through OperacionId.
                                row_comercio.Table.Rows.Add(row_comercio);

                                // Produces one ComercioExteriorMercancia row per "cce11:Mercancia"
                                // descendant, in document order.
                                foreach (System.Xml.XmlNode cn in element.GetElementsByTagName("cce11:Mercancia"))
                                {
                                    // The count is read before this row is added, and the add
                                    // happens at the end of each pass. This gives consecutive
                                    // numbers, e.g. 10, 11, 12 for three goods when 9 rows exist.
                                    // Moving the Rows.Add out of the loop would give every good
                                    // the same number.
                                    int Num_doc_Mercancia = data.Tables["ComercioExteriorMercancia"].Rows.Count + 1;
                                    DataRow row_mercancia = data.Tables["ComercioExteriorMercancia"].NewRow();
                                    row_mercancia["CVE_BLOQ"] = DBNull.Value;
                                    row_mercancia["NUM_DOC"] = Num_doc_Mercancia;
                                    row_mercancia["FHA_ALTA"] = DateTime.Now;
                                    row_mercancia["FHA_CAMBIO"] = DBNull.Value;
                                    row_mercancia["USUARIO"] = gUsuario.Login;
                                    row_mercancia["ULTIMOUSR"] = DBNull.Value;
                                    row_mercancia["ACTUALIZADO"] = DBNull.Value;
                                    row_mercancia["NUMDOCPADRE"] = 0;
                                    row_mercancia["BLQPADRE"] = 0;
                                    row_mercancia["CONT_ENC"] = 1;
                                    // Stores the parent comercio's NUM_DOC, not IdMaestra, so
                                    // goods point to their ComercioExterior row.
                                    row_mercancia["OperacionId"] = Num_doc_comercio;
                                    foreach (XmlAttribute atributo in cn.Attributes)
                                    {
                                        switch (atributo.Name.ToLower())
                                        {
                                            case "noidentificacion":
                                                row_mercancia["NoIdentificacion"] = atributo.Value;
                                                break;
                                            case "fraccionarancelaria":
                                                row_mercancia["FraccionArancelaria"] = atributo.Value;
                                                break;
                                            case "cantidadaduana":
                                                // Quantity, unit value and dollar value are parsed
                                                // as decimal. A malformed value aborts the whole
                                                // method through the catch below.
                                                row_mercancia["CantidadAduana"] = Convert.ToDecimal(atributo.Value);
                                                break;
                                            case "unidadaduana":
                                                row_mercancia["UnidadAduana"] = atributo.Value;
                                                break;
                                            case "valorunitarioaduana":
                                                row_mercancia["ValorUnitarioAduana"] = Convert.ToDecimal(atributo.Value);
                                                break;
                                            case "valordolares":
                                                row_mercancia["ValorDolares"] = Convert.ToDecimal(atributo.Value);
                                                break;
                                        }
                                    }

                                    // Only direct children named "cce11:DescripcionesEspecificas"
                                    // create description rows. Each such child becomes its own
                                    // row, so one good can have several.
                                    foreach (System.Xml.XmlNode nodoDescripcion in cn.ChildNodes)
                                    {
                                        if (nodoDescripcion.Name != "cce11:DescripcionesEspecificas")
                                        {
                                            continue;
                                        }

                                        DataRow row_mercancia_des_especifica = data.Tables["MercanciaDescripcionEspecifica"].NewRow();
                                        // Numbered from the description table's own row count,
                                        // independent of the mercancia and comercio numbering.
                                        int Num_doc = data.Tables["MercanciaDescripcionEspecifica"].Rows.Count + 1;
                                        row_mercancia_des_especifica["CVE_BLOQ"] = DBNull.Value;
                                        row_mercancia_des_especifica["NUM_DOC"] = Num_doc;
                                        row_mercancia_des_especifica["FHA_ALTA"] = DateTime.Now;
                                        row_mercancia_des_especifica["FHA_CAMBIO"] = DBNull.Value;
                                        row_mercancia_des_especifica["USUARIO"] = gUsuario.Login;
                                        row_mercancia_des_especifica["ULTIMOUSR"] = DBNull.Value;
                                        row_mercancia_des_especifica["ACTUALIZADO"] = DBNull.Value;
                                        row_mercancia_des_especifica["NUMDOCPADRE"] = 0;
                                        row_mercancia_des_especifica["BLQPADRE"] = 0;
                                        row_mercancia_des_especifica["CONT_ENC"] = 1;
                                        // Points the description to its Mercancia row through that
                                        // row's NUM_DOC, even though the Mercancia row itself is
                                        // added only after all of its descriptions.
                                        row_mercancia_des_especifica["OperacionId"] = Num_doc_Mercancia;
                                        foreach (XmlAttribute atributo in nodoDescripcion.Attributes)
                                        {
                                            switch (atributo.Name.ToLower())
                                            {
                                                case "marca":
                                                    row_mercancia_des_especifica["Marca"] = atributo.Value;
                                                    break;

                                                case "modelo":
                                                    row_mercancia_des_especifica["Modelo"] = atributo.Value;
                                                    break;

                                                case "submodelo":
                                                    row_mercancia_des_especifica["SubModelo"] = atributo.Value;
                                                    break;

                                                case "numeroserie":
                                                    row_mercancia_des_especifica["NumeroSerie"] = atributo.Value;
                                                    break;
                                            }
                                        }

                                        // Appending inside the loop keeps the next description's
                                        // Rows.Count + 1 unique.
                                        row_mercancia_des_especifica.Table.Rows.Add(row_mercancia_des_especifica);
                                    }

                                    // Added after its descriptions. Because these are separate
                                    // tables, the order does not change any of the numbers already
                                    // assigned.
                                    row_mercancia.Table.Rows.Add(row_mercancia);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Every failure surfaces as a base Exception with the original message only; the
                // original type and stack are not kept.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Builds and appends the gMaestra row for one comprobante and returns that row's NUM_DOC,
        /// which the other loaders use as IdMaestra. It reads amounts, names and codes from the
        /// deserialized object, and stamp and invoice dates from dataSetXml. dataSetXml must
        /// contain "TimbreFiscalDigital" and "Comprobante" tables with at least one row each; only
        /// row 0 is read.
        /// </summary>
        private int Load_gMaestra_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, DataSet dataSetXml, string xmlcadena)
        {
            try
            {
                // Since rows are only ever appended, this number also equals the row's index plus
                // one. Load_gComprobanteEnc_40 relies on that when it reads Iva back through
                // Rows[IdMaestra - 1].
                int Num_Doc_gmaestra = data.Tables["gMaestra"].Rows.Count + 1;
                DataRow row_maestra = data.Tables["gMaestra"].NewRow();

                row_maestra["CVE_BLOQ"] = DBNull.Value;
                row_maestra["NUM_DOC"] = Num_Doc_gmaestra;
                row_maestra["FHA_ALTA"] = DateTime.Now;
                row_maestra["FHA_CAMBIO"] = DBNull.Value;
                row_maestra["USUARIO"] = gUsuario.Login;
                row_maestra["ULTIMOUSR"] = DBNull.Value;
                row_maestra["ACTUALIZADO"] = DBNull.Value;
                row_maestra["NUMDOCPADRE"] = 0;
                row_maestra["BLQPADRE"] = 0;
                row_maestra["CONT_ENC"] = 1;
                row_maestra["Serie"] = Comprobante40.Serie;
                row_maestra["Version"] = Comprobante40.Version;
                // The enum value is passed to GetTipoComprobante as its ToString name, and the
                // column stores whatever that method returns.
                row_maestra["TipoComprobante"] = this.GetTipoComprobante(Comprobante40.TipoDeComprobante.ToString());
                row_maestra["Folio"] = Comprobante40.Folio;
                row_maestra["Xml"] = this.XmlContent;
                // The "%K" specifier prints the time-zone part of the parsed DateTime. It is empty
                // only when the text had no offset (Kind Unspecified). With an offset, the text is
                // re-read as DateTimeOffset and stored in UTC; for example, 10:00 at -06:00 is
                // stored as 16:00. Without an offset, the parsed time is stored unchanged.
                if (!string.IsNullOrEmpty(DateTime.Parse(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString()).ToString("%K")))
                    row_maestra["FechaTimbrado"] = DateTimeOffset.Parse(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString()).UtcDateTime;
                else
                    row_maestra["FechaTimbrado"] = DateTime.Parse(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString());

                // The invoice date uses the same rule: text with an offset is normalized to UTC,
                // and text without one is kept as written.
                if (!string.IsNullOrEmpty(DateTime.Parse(dataSetXml.Tables["Comprobante"].Rows[0]["fecha"].ToString()).ToString("%K")))
                    row_maestra["FechaFacturacion"] = DateTimeOffset.Parse(dataSetXml.Tables["Comprobante"].Rows[0]["fecha"].ToString()).UtcDateTime;
                else
                    row_maestra["FechaFacturacion"] = DateTime.Parse(dataSetXml.Tables["Comprobante"].Rows[0]["fecha"].ToString());

                row_maestra["RFCEmisor"] = Comprobante40.Emisor.Rfc;
                row_maestra["RFCReceptor"] = Comprobante40.Receptor.Rfc;
                row_maestra["Subtotal"] = Convert.ToDouble(Comprobante40.SubTotal);
                row_maestra["Total"] = Convert.ToDouble(Comprobante40.Total);
                // This header discount is replaced further down by the sum of the concept
                // discounts, so only that later value reaches the table.
                row_maestra["Descuento"] = Convert.ToDouble(Comprobante40.Descuento);
                row_maestra["UUID"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();
                // Iva adds up only the transferred-tax entries whose tax code prints as "002". For
                // example, entries of 160 and 16 with that code plus 50 with another code give
                // 176. If there is no tax node or no transfers, the value is 0.
                double iva = 0;
                if (Comprobante40.Impuestos != null)
                {
                    if (Comprobante40.Impuestos.Traslados != null && Comprobante40.Impuestos.Traslados.Count > 0)
                    {
                        foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteImpuestosTraslado traslado in Comprobante40.Impuestos.Traslados)
                        {
                            if (traslado.Impuesto.ToString() == "002")
                            {
                                iva = iva + Convert.ToDouble(traslado.Importe);
                            }
                        }
                    }
                }

                row_maestra["Iva"] = iva;
                // Picks the date that drives Anio and Mes. The stamp date is used when the
                // TipoFecha setting is "Fecha de Timbrado" or empty; any other value selects the
                // invoice date. Both values come from the columns just filled, so they are already
                // UTC when the source text had an offset.
                DateTime fechaf = this.LoaderSettings.TipoFecha.Equals("Fecha de Timbrado") ? Convert.ToDateTime(row_maestra["FechaTimbrado"]) : (string.IsNullOrEmpty(this.LoaderSettings.TipoFecha) ? Convert.ToDateTime(row_maestra["FechaTimbrado"]) : Convert.ToDateTime(row_maestra["FechaFacturacion"]));
                row_maestra["RazonSocialEmisor"] = Comprobante40.Emisor.Nombre;
                row_maestra["RazonSocialReceptor"] = Comprobante40.Receptor.Nombre;
                row_maestra["Anio"] = fechaf.Year;
                // GetMonthName formats the chosen date; the column receives whatever it returns.
                row_maestra["Mes"] = this.GetMonthName(fechaf);
                row_maestra["Moneda"] = !string.IsNullOrEmpty(Comprobante40.Moneda) ? Comprobante40.Moneda : string.Empty;

                // TipoCambio is written only when its text form parses as a double under the
                // current culture. Otherwise the column keeps the new row's default.
                if (!string.IsNullOrEmpty(Comprobante40.TipoCambio.ToString()))
                {
                    Double result;

                    if (Double.TryParse(Comprobante40.TipoCambio.ToString(), out result))
                    {
                        row_maestra["TipoCambio"] = Convert.ToDouble(Comprobante40.TipoCambio);
                    }
                }

                // Null payment form, payment method and place of issue are stored as empty strings
                // rather than DBNull.
                row_maestra["FormaDePago"] = !string.IsNullOrEmpty(Comprobante40.FormaPago) ? Comprobante40.FormaPago : string.Empty;
                row_maestra["MetodoDePago"] = !string.IsNullOrEmpty(Comprobante40.MetodoPago) ? Comprobante40.MetodoPago : string.Empty;
                row_maestra["LugarExpedicion"] = !string.IsNullOrEmpty(Comprobante40.LugarExpedicion) ? Comprobante40.LugarExpedicion : string.Empty;
                // GetOrigen_40 receives both sources. Its result is read back as text together
                // with TipoComprobante to compute AgrupacionId, so Origen and TipoComprobante must
                // be set before that line.
                row_maestra["Origen"] = this.GetOrigen_40(Comprobante40, dataSetXml);

                string Origen = row_maestra["Origen"].ToString();
                string TipoComrpobante = row_maestra["TipoComprobante"].ToString();

                row_maestra["AgrupacionId"] = GetAgrupacionId(Origen, TipoComrpobante);

                row_maestra["IsValid"] = true;
                // Sums each concept's own Descuento, counting zero values as 0. For example,
                // concepts with 5 and 2.5 give 7.5, which then overwrites the header discount
                // written earlier.
                double descuento = 0;
                for (int j = 0; j < Comprobante40.Conceptos.Count; j++)
                {
                    descuento = descuento + (Comprobante40.Conceptos[j].Descuento != decimal.Zero ? Convert.ToDouble(Comprobante40.Conceptos[j].Descuento) : 0);
                }

                row_maestra["Descuento"] = descuento;
                // New rows start with Estatus "0", not cancelled, and IsValid true. Nothing in
                // this method sets them otherwise.
                row_maestra["Estatus"] = "0";
                row_maestra["Cancelado"] = 0;

                // The row is appended only after every column is set, so any earlier exception
                // leaves gMaestra without a partial row and keeps the count-based numbering
                // intact.
                row_maestra.Table.Rows.Add(row_maestra);
                return Num_Doc_gmaestra;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Records hotel-tax rate and amount from the "implocal:ImpuestosLocales" complement onto
        /// the most recently added gMaestra row. It assumes Load_gMaestra_40 has already appended
        /// the row for this comprobante; with an empty gMaestra the index lookup fails.
        /// Comprobantes without that complement leave the row untouched.
        /// </summary>
        private void Load_ImpuestoISH_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40)
        {
            try
            {
                for (int i = 0; i <= Comprobante40.Complemento.Any.Length; i++)
                {
                    foreach (XmlElement element in Comprobante40.Complemento.Any)
                    {
                        if (element.Name == "implocal:ImpuestosLocales")
                        {
                            // Each "implocal:TrasladosLocales" node is handled separately, and its
                            // totals start again from zero. The values stored in the row are
                            // therefore those of the last node processed.
                            if (element.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                            {
                                for (int j = 0; j <= element.GetElementsByTagName("implocal:TrasladosLocales").Count - 1; j++)
                                {
                                    XmlNode nodo_imp_loc = element.GetElementsByTagName("implocal:TrasladosLocales").Item(j);
                                    // The node's OuterXml is parsed as an element fragment and
                                    // loaded into a throwaway DataSet. ReadXml infers a table
                                    // whose columns are the node's attribute names, so attributes
                                    // such as ImpLocTrasladado, TasadeTraslado and Importe become
                                    // readable row fields.
                                    XmlTextReader reader_implocal = new XmlTextReader(nodo_imp_loc.OuterXml, XmlNodeType.Element, null);
                                    DataSet ds_implocal = new DataSet();
                                    ds_implocal.ReadXml(reader_implocal);
                                    DataTable dt_implocal = ds_implocal.Tables[0];
                                    DataRow row = data.Tables["gMaestra"].NewRow();
                                    int NextRowFromEncabezado = data.Tables["gMaestra"].Rows.Count;
                                    // Count - 1 selects the last row in gMaestra. That is the
                                    // right master row only if no other comprobante has been
                                    // appended since Load_gMaestra_40 ran.
                                    row = data.Tables["gMaestra"].Rows[NextRowFromEncabezado - 1];
                                    double TasaTraslado = 0.0;
                                    double Importe = 0.0;
                                    foreach (DataRow _row in dt_implocal.Rows)
                                    {
                                        // Both the short name and the long name count, compared in
                                        // upper case. Rates and amounts of all matching rows in
                                        // this node are added together; for example, two ISH
                                        // entries of 2 and 1 give a rate of 3.
                                        if (_row["ImpLocTrasladado"].ToString().ToUpper() == "ISH" || _row["ImpLocTrasladado"].ToString().ToUpper() == "IMPUESTO SOBRE HOSPEDAJE")
                                        {
                                            TasaTraslado += Convert.ToDouble(_row["TasadeTraslado"]);
                                            Importe += Convert.ToDouble(_row["Importe"]);
                                        }
                                    }

                                    // A total of zero or less is stored as DBNull rather than 0,
                                    // so "no hotel tax" and "zero hotel tax" cannot be told apart
                                    // in these columns.
                                    if (TasaTraslado > 0)
                                        row["ISHPorcentaje"] = TasaTraslado;
                                    else
                                        row["ISHPorcentaje"] = DBNull.Value;
                                    if (Importe > 0)
                                        row["ISHImporte"] = Importe;
                                    else
                                        row["ISHImporte"] = DBNull.Value;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Builds and appends the gComprobanteENC header row linked to master row IdMaestra, and
        /// returns the header's own NUM_DOC. Names, tax ids and amounts come from the deserialized
        /// comprobante, and stamp data comes from row 0 of dataSetXml's "TimbreFiscalDigital"
        /// table. It must run after Load_gMaestra_40, because it reads that row's Iva.
        /// </summary>
        private int Load_gComprobanteEnc_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, DataSet dataSetXml, int IdMaestra)
        {
            try
            {
                // Same numbering rule as the other tables: row count plus one, taken before the
                // row is added at the end.
                int Num_Doc = data.Tables["gComprobanteENC"].Rows.Count + 1;
                DataRow row_enc = data.Tables["gComprobanteENC"].NewRow();
                row_enc["CVE_BLOQ"] = DBNull.Value;
                row_enc["NUM_DOC"] = Num_Doc;
                row_enc["FHA_ALTA"] = DateTime.Now;
                row_enc["FHA_CAMBIO"] = DBNull.Value;
                row_enc["USUARIO"] = gUsuario.Login;
                row_enc["ULTIMOUSR"] = DBNull.Value;
                row_enc["ACTUALIZADO"] = DBNull.Value;
                row_enc["NUMDOCPADRE"] = 0;
                row_enc["BLQPADRE"] = 0;
                row_enc["CONT_ENC"] = 1;
                row_enc["CondicionesDePago"] = Comprobante40.CondicionesDePago;
                row_enc["Descuento"] = Comprobante40.Descuento;
                // Street-level address columns for issuer and receiver are always set to DBNull
                // here; only names, tax ids and the receiver's fiscal-domicile fields are filled.
                row_enc["EmisorCalle"] = DBNull.Value;
                row_enc["EmisorCodigoPostal"] = DBNull.Value;
                row_enc["EmisorColonia"] = DBNull.Value;
                row_enc["EmisorEstado"] = DBNull.Value;
                row_enc["EmisorMunicipio"] = DBNull.Value;
                row_enc["EmisorNoExterior"] = DBNull.Value;
                row_enc["EmisorPais"] = DBNull.Value;
                row_enc["EmisorRazonSocial"] = Comprobante40.Emisor.Nombre;
                row_enc["EmisorRFC"] = Comprobante40.Emisor.Rfc;
                row_enc["FormaDePago"] = Comprobante40.FormaPago;
                row_enc["NoCertificado"] = Comprobante40.NoCertificado;
                row_enc["ReceptorCalle"] = DBNull.Value;
                row_enc["ReceptorCodigoPostal"] = DBNull.Value;
                row_enc["ReceptorColonia"] = DBNull.Value;
                row_enc["ReceptorEstado"] = DBNull.Value;
                row_enc["ReceptorMunicipio"] = DBNull.Value;
                row_enc["ReceptorNoExterior"] = DBNull.Value;
                row_enc["ReceptorPais"] = DBNull.Value;
                row_enc["ReceptorRazonSocial"] = Comprobante40.Receptor.Nombre;
                row_enc["ReceptorRFC"] = Comprobante40.Receptor.Rfc;
                row_enc["Serie"] = Comprobante40.Serie;
                row_enc["Folio"] = Comprobante40.Folio;
                row_enc["Confirmacion"] = Comprobante40.Confirmacion;
                // Only the first related-documents group is read. Its type goes to TipoRelacion
                // and its UUIDs are joined with ", "; for example, two UUIDs A and B give "A, B".
                // Any further groups are ignored.
                if (Comprobante40.CfdiRelacionados.Count > 0)
                {
                    row_enc["TipoRelacion"] = Comprobante40.CfdiRelacionados.Count > 0 ? Comprobante40.CfdiRelacionados.ElementAt(0).TipoRelacion.ToString() : string.Empty;
                    row_enc["CfdiRelacionadoUUID"] = row_enc["CfdiRelacionadoUUID"] + string.Join(", ", Comprobante40.CfdiRelacionados.ElementAt(0).CfdiRelacionado.Select(_x => _x.UUID).ToArray());
                }

                row_enc["ReceptorResidenciafiscal"] = Comprobante40.Receptor.ResidenciaFiscal;
                row_enc["ReceptorNumRegIdTrib"] = Comprobante40.Receptor.NumRegIdTrib;
                row_enc["ReceptorUsoCFDI"] = Comprobante40.Receptor.UsoCFDI;
                // Unlike gMaestra, the stamp date is stored here as the raw text from the XML,
                // with no parsing or UTC conversion.
                row_enc["FechaTimbrado"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString();
                row_enc["UUID"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();
                // The master row's NUM_DOC links the header back to gMaestra.
                row_enc["IdgMaestra"] = IdMaestra;
                // Looks up the master row by position, relying on gMaestra NUM_DOC always
                // equalling row index plus one. If rows were ever removed or inserted out of
                // order, this would read another comprobante's Iva.
                row_enc["Iva"] = Convert.ToDouble(data.Tables["gMaestra"].Rows[IdMaestra - 1]["Iva"].ToString());
                row_enc["Subtotal"] = Comprobante40.SubTotal;
                row_enc["Total"] = Comprobante40.Total;
                row_enc["SelloCFD"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["SelloCFD"].ToString();
                row_enc["Sello"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["SelloSAT"].ToString();
                // Periodicidad, Meses and Anio are written only when the comprobante carries
                // global information; otherwise these columns keep their defaults.
                if (Comprobante40.InformacionGlobal != null)
                {
                    row_enc["Periodicidad"] = Comprobante40.InformacionGlobal?.Periodicidad;
                    row_enc["Meses"] = Comprobante40.InformacionGlobal?.Meses;
                    row_enc["Anio"] = Comprobante40.InformacionGlobal?.Año;
                }
                row_enc["EmisorFacAtrAdquirente"] = !string.IsNullOrEmpty(Comprobante40.Emisor.FacAtrAdquirente) ? Comprobante40.Emisor.FacAtrAdquirente : string.Empty;
                row_enc["Exportacion"] = Comprobante40.Exportacion;
                row_enc["DomicilioFiscalReceptor"] = Comprobante40.Receptor.DomicilioFiscalReceptor;
                // The enum's name has the text "Item" removed, so a member named Item followed by
                // digits is stored as just those digits.
                row_enc["RegimenFiscalReceptor"] = Comprobante40.Receptor.RegimenFiscalReceptor.ToString().Replace("Item", string.Empty);

                // Appended last, so an exception anywhere above leaves no partial header row and
                // keeps the numbering consistent.
                row_enc.Table.Rows.Add(row_enc);
                return Num_Doc;
            }
            catch (Exception ex)
            {
                // Rethrows with only the message, like the other loaders, so callers see a base
                // Exception whatever actually failed.
                throw new Exception(ex.Message);
            }
        }
    }
}
