/*
 * Maps a CFDI 3.2 comprobante into rows of the shared data DataSet. The comprobante arrives both
 * as a deserialized object and as the same XML read into a DataSet, which supplies the
 * TimbreFiscalDigital stamp and the raw fecha. The 3.2 loaders produce one gMaestra row, one
 * gComprobanteENC header, one gComprobanteDET row per concept, and one row per transferred or
 * withheld tax, and the ISH local tax is written onto the newest gMaestra row. Each loader numbers
 * its rows from its table's current row count, and the number returned for gMaestra is what links
 * header and tax rows back to it, so the gMaestra row must be loaded first. Load_gMaestra_33All
 * runs a similar chain for CFDI 3.3 and records the stage it reached, so a failure can pass the
 * partial ids to a bulk removal before rethrowing.
 */
using DevExpress.XtraEditors;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Builds and appends the summary gMaestra row for one 3.2 comprobante and returns its
        /// NUM_DOC, which callers pass on as IdMaestra to the header and tax loaders.
        /// </summary>
        private int Load_gMaestra_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, DataSet dataSetXml,string xmlcadena)
        {
            try 	
	        {	
		        int num_doc;
            
                // Numbering comes from the row count, so rows are numbered 1, 2, 3 in insertion
                // order; with two rows already present, this one gets 3. The header loader relies
                // on this when it reads gMaestra at index IdMaestra - 1.
                num_doc = data.Tables["gMaestra"].Rows.Count + 1;
                
                // NewRow only creates a detached row, so if any assignment below throws, the table
                // is left unchanged until Rows.Add runs at the end.
                DataRow dr = data.Tables["gMaestra"].NewRow();
                dr["CVE_BLOQ"] = DBNull.Value;
                dr["NUM_DOC"] = num_doc;
                dr["FHA_ALTA"] = System.DateTime.Now;
                dr["FHA_CAMBIO"] = DBNull.Value;
                dr["USUARIO"] = gUsuario.Login;
                dr["ULTIMOUSR"] = DBNull.Value;
                dr["ACTUALIZADO"] = DBNull.Value;
                dr["NUMDOCPADRE"] = 0;
                dr["BLQPADRE"] = 0;
                dr["CONT_ENC"] = 1;
                dr["Serie"] = Comprobante32.serie;
                dr["Version"] = Comprobante32.version;
                // The type is stored in lower case, and the same stored text is later read back to
                // choose the AgrupacionId.
                dr["TipoComprobante"] = Comprobante32.tipoDeComprobante.ToString().ToLower();
                dr["Folio"] = Comprobante32.folio;
                dr["Xml"] = XmlContent;
                
                // The "%K" format yields the zone part of the parsed value, which is empty only
                // when the stamp had no offset or Z. With an offset, the value is normalised
                // through DateTimeOffset, so 12:00:00-06:00 is stored as 18:00 UTC; without one,
                // the local wall time is stored as parsed.
                if (!string.IsNullOrEmpty(DateTime.Parse(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString()).ToString("%K")))
                    dr["FechaTimbrado"] = DateTimeOffset.Parse(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString()).UtcDateTime;
                else
                    dr["FechaTimbrado"] = DateTime.Parse(dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString());

                // Same offset test as for FechaTimbrado, applied to the comprobante's own fecha
                // attribute from the XML DataSet.
                if (!string.IsNullOrEmpty(DateTime.Parse(dataSetXml.Tables["Comprobante"].Rows[0]["fecha"].ToString()).ToString("%K")))
                    dr["FechaFacturacion"] = DateTimeOffset.Parse(dataSetXml.Tables["Comprobante"].Rows[0]["fecha"].ToString()).UtcDateTime;
                else
                    dr["FechaFacturacion"] = DateTime.Parse(dataSetXml.Tables["Comprobante"].Rows[0]["fecha"].ToString());

                dr["RFCEmisor"] = Comprobante32.Emisor.rfc;
                dr["RFCReceptor"] = Comprobante32.Receptor.rfc;
                dr["Subtotal"] = Convert.ToDouble(Comprobante32.subTotal);
                dr["Total"] = Convert.ToDouble(Comprobante32.total);
                dr["Descuento"] = Convert.ToDouble(Comprobante32.descuento);
                dr["UUID"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();

                // Se actualiza campo Iva
                double iva = 0;
                
                // IVA is the sum of the importe of every transferred tax whose impuesto text is
                // "002". Two such traslados of 16.00 and 4.50 give 20.5, and other tax codes are
                // ignored. With no traslados the value stays 0.
                if (Comprobante32.Impuestos.Traslados.Count > 0)
                {
                    foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTraslado impt in Comprobante32.Impuestos.Traslados)
                        if (impt.impuesto.ToString() == "002")
                            iva +=  Convert.ToDouble(impt.importe);
                }
                dr["Iva"] = iva;

                // Chooses which date drives Anio and Mes. The setting "Fecha de Timbrado" or an
                // empty setting selects the stamp date, and any other value selects the invoice
                // date.
                DateTime fecha = LoaderSettings.TipoFecha.Equals("Fecha de Timbrado") == true ? Convert.ToDateTime(dr["FechaTimbrado"])
                                : (string.IsNullOrEmpty(LoaderSettings.TipoFecha) == true ? Convert.ToDateTime(dr["FechaTimbrado"])
                                                                                         : Convert.ToDateTime(dr["FechaFacturacion"]));

                dr["RazonSocialEmisor"] = Comprobante32.Emisor.nombre;
                dr["RazonSocialReceptor"] = Comprobante32.Receptor.nombre;
                dr["Anio"] = fecha.Year;
                dr["Mes"] = GetMonthName(fecha);
                // Missing optional text attributes are stored as empty strings rather than nulls,
                // here and for FormaDePago, MetodoDePago and LugarExpedicion below.
                dr["Moneda"]= !string.IsNullOrEmpty(Comprobante32.Moneda) ? Comprobante32.Moneda : "";
                
                // TipoCambio is written only when its text parses as a double, so "18.5" stores
                // 18.5, while unparseable or missing text leaves the column at the table's default
                // for a new row.
                if (Comprobante32.TipoCambio != null && !string.IsNullOrEmpty(Comprobante32.TipoCambio.ToString()))
                {
                    double res;
                    if (double.TryParse(Comprobante32.TipoCambio.ToString(), out res))
                    {
                        dr["TipoCambio"] = Convert.ToDouble(Comprobante32.TipoCambio);
                    }
                }

                dr["FormaDePago"] = !string.IsNullOrEmpty(Comprobante32.formaDePago) ? Comprobante32.formaDePago : "";
                dr["MetodoDePago"] = !string.IsNullOrEmpty(Comprobante32.metodoDePago) ? Comprobante32.metodoDePago : "";
                dr["LugarExpedicion"] = !string.IsNullOrEmpty(Comprobante32.LugarExpedicion) ? Comprobante32.LugarExpedicion : "";
                dr["Origen"] = GetOrigen_32(Comprobante32, dataSetXml);
                // Origen and TipoComprobante are read back from the row just filled, so
                // GetAgrupacionId sees exactly the stored values, including the lower-cased type.
                string origenxml = dr["Origen"].ToString();
                string tipoComprobate = dr["TipoComprobante"].ToString();
                dr["AgrupacionId"] = GetAgrupacionId(origenxml, tipoComprobate);
                // New rows start as valid, with Estatus "0" and not cancelled.
                dr["IsValid"] = true;
                dr["Estatus"] = "0";
                dr["Cancelado"] = 0;

                dr.Table.Rows.Add(dr);

                return num_doc;
            
                
            }
            catch (Exception ex)
            {
                // Callers receive a new Exception carrying only the original message text.
                throw new Exception(ex.Message); 
            }
        }

        /// <summary>
        /// Writes ISH (hotel tax) rate and amount onto the last gMaestra row. It must run right
        /// after the gMaestra row for this same comprobante has been added, or it would update
        /// another document's row.
        /// </summary>
        private void Load_ImpuestoISH_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32)
        {
            try 	
	        {	
		         for (int x = 0; x <= Comprobante32.Complemento.Any.Count; x++)
                {
                    foreach (XmlElement element in Comprobante32.Complemento.Any)
                    {
                        // Only the implocal:ImpuestosLocales complement is inspected, and other
                        // complement elements are skipped.
                        if(element.Name == "implocal:ImpuestosLocales") {
                            if (element.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                            {
                                for (int y = 0; y <= element.GetElementsByTagName("implocal:TrasladosLocales").Count - 1; y++)
                                {
                                    XmlNode impl = element.GetElementsByTagName("implocal:TrasladosLocales").Item(y);
                                    // Each TrasladosLocales node is parsed on its own as an XML
                                    // fragment into a fresh DataSet, whose first table then holds
                                    // its attributes as columns. With XmlResolver set to null, no
                                    // external resources are fetched while reading.
                                    XmlTextReader stream = new XmlTextReader(impl.OuterXml, XmlNodeType.Element, null);
                                    stream.XmlResolver = null;

                                    DataSet dsImplocal = new DataSet();

                                    dsImplocal.ReadXml(stream);
                                    DataTable dtImplocal = dsImplocal.Tables[0];
                                    

                                    DataRow drImpuestoLocalRetenido = data.Tables["gMaestra"].NewRow();
                                    int idMaestra = data.Tables["gMaestra"].Rows.Count;
                                    // The target is located by position as the final gMaestra row,
                                    // not by any id.
                                    drImpuestoLocalRetenido = data.Tables["gMaestra"].Rows[idMaestra - 1];

                                    double tasaTraslado = 0;
                                    double importe = 0;
                                    foreach(DataRow dr_node in dtImplocal.Rows)
                                    {
                                        // The tax name comparison is upper-cased, so "ish", "Ish"
                                        // and the spelled-out name in any casing all match. Every
                                        // other local tax is ignored.
                                        if (dr_node["ImpLocTrasladado"].ToString().ToUpper() == "ISH" || dr_node["ImpLocTrasladado"].ToString().ToUpper() == "IMPUESTO SOBRE HOSPEDAJE")
                                        {
                                            // Rates and amounts of matching rows are added
                                            // together. Entries at 3 and 2 percent with amounts 30
                                            // and 20 give a rate of 5 and an amount of 50.
                                            tasaTraslado = tasaTraslado + Convert.ToDouble(dr_node["TasadeTraslado"]);
                                            importe = importe + Convert.ToDouble(dr_node["Importe"]);
                                        }
                                    }
                                    // A zero total is stored as DBNull rather than 0, so "no ISH"
                                    // stays distinguishable from a zero rate. When several
                                    // TrasladosLocales nodes exist, each pass overwrites these
                                    // columns, so the last node decides.
                                    if (tasaTraslado > 0)
                                        drImpuestoLocalRetenido["ISHPorcentaje"] = tasaTraslado;
                                    else
                                        drImpuestoLocalRetenido["ISHPorcentaje"] = DBNull.Value;

                                    if (importe > 0)
                                        drImpuestoLocalRetenido["ISHImporte"] = importe;
                                    else
                                        drImpuestoLocalRetenido["ISHImporte"] = DBNull.Value;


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
        /// Appends the gComprobanteENC header for a 3.2 comprobante, linked to gMaestra through
        /// IdgMaestra, and returns its own NUM_DOC for the concept loader.
        /// </summary>
        private int Load_gComprobanteEnc_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, DataSet dataSetXml, int IdMaestra)
        {

            try 	
	        {	
		        int num_doc;

                // Numbered like gMaestra, from count + 1, but counted independently, so the header
                // number and IdMaestra need not match.
                num_doc = data.Tables["gComprobanteENC"].Rows.Count + 1;

                DataRow dr = data.Tables["gComprobanteENC"].NewRow();
                dr["CVE_BLOQ"] = DBNull.Value;
                dr["NUM_DOC"] = num_doc;
                dr["FHA_ALTA"] = System.DateTime.Now;
                dr["FHA_CAMBIO"] = DBNull.Value;
                dr["USUARIO"] = gUsuario.Login;
                dr["ULTIMOUSR"] = DBNull.Value;
                dr["ACTUALIZADO"] = DBNull.Value;
                dr["NUMDOCPADRE"] = 0;
                dr["BLQPADRE"] = 0;
                dr["CONT_ENC"] = 1;
                dr["CondicionesDePago"] = Comprobante32.condicionesDePago;
                dr["Descuento"] =  Comprobante32.descuento;
                // Emisor.DomicilioFiscal and Receptor.Domicilio are dereferenced without checks,
                // so a comprobante lacking either address fails here and surfaces through the
                // catch.
                dr["EmisorCalle"] = Comprobante32.Emisor.DomicilioFiscal.calle;
                dr["EmisorCodigoPostal"] = Comprobante32.Emisor.DomicilioFiscal.codigoPostal;
                dr["EmisorColonia"] = Comprobante32.Emisor.DomicilioFiscal.colonia;
                dr["EmisorEstado"] = Comprobante32.Emisor.DomicilioFiscal.estado;
                dr["EmisorMunicipio"] = Comprobante32.Emisor.DomicilioFiscal.municipio;
                dr["EmisorNoExterior"] = Comprobante32.Emisor.DomicilioFiscal.noExterior;
                dr["EmisorPais"] =Comprobante32.Emisor.DomicilioFiscal.pais;
                dr["EmisorRazonSocial"] = Comprobante32.Emisor.nombre;
                dr["EmisorRFC"] = Comprobante32.Emisor.rfc;
                dr["FormaDePago"] = Comprobante32.formaDePago;
                dr["NoCertificado"] = Comprobante32.noCertificado;
                dr["ReceptorCalle"] = Comprobante32.Receptor.Domicilio.calle;
                dr["ReceptorCodigoPostal"] = Comprobante32.Receptor.Domicilio.codigoPostal;
                dr["ReceptorColonia"] = Comprobante32.Receptor.Domicilio.colonia;
                dr["ReceptorEstado"] =  Comprobante32.Receptor.Domicilio.estado;
                dr["ReceptorMunicipio"] = Comprobante32.Receptor.Domicilio.municipio;
                dr["ReceptorNoExterior"] =  Comprobante32.Receptor.Domicilio.noExterior;
                dr["ReceptorPais"] =  Comprobante32.Receptor.Domicilio.pais;
                dr["ReceptorRazonSocial"] = Comprobante32.Receptor.nombre;
                dr["ReceptorRFC"] = Comprobante32.Receptor.rfc;
                dr["Serie"] = Comprobante32.serie;
                dr["Folio"] = Comprobante32.folio;
                // Columns that only later CFDI versions carry are stored as DBNull for 3.2.
                dr["Confirmacion"] = DBNull.Value;
                dr["TipoRelacion"] = DBNull.Value;
                dr["CfdiRelacionadoUUID"] = DBNull.Value;
                dr["ReceptorResidenciafiscal"] = DBNull.Value;
                dr["ReceptorNumRegIdTrib"] = DBNull.Value;
                dr["ReceptorUsoCFDI"] = DBNull.Value;
      
                // Unlike gMaestra, the stamp date is copied as raw text, without offset
                // normalisation.
                dr["FechaTimbrado"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["FechaTimbrado"].ToString();
                dr["UUID"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["UUID"].ToString();
                dr["IdgMaestra"] = IdMaestra;
                // IVA is not recomputed; it is copied from the gMaestra row at index IdMaestra -
                // 1. This is correct only while gMaestra NUM_DOC values equal row position + 1.
                dr["Iva"] = Convert.ToDouble(data.Tables["gMaestra"].Rows[IdMaestra - 1]["Iva"].ToString());
                dr["Subtotal"] = Comprobante32.subTotal;
                dr["Total"] = Comprobante32.total;
                dr["Periodicidad"] = DBNull.Value;
                dr["Meses"] = DBNull.Value;
                dr["Anio"] = DBNull.Value;
                dr["EmisorFacAtrAdquirente"] = DBNull.Value;
                dr["Exportacion"] = DBNull.Value;
                dr["DomicilioFiscalReceptor"] = DBNull.Value;
                dr["RegimenFiscalReceptor"] = DBNull.Value;
                // Both seals come from the TimbreFiscalDigital stamp, and the Sello column
                // receives the SAT seal (SelloSAT).
                dr["SelloCFD"] = dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["SelloCFD"].ToString();
                dr["Sello"] =  dataSetXml.Tables["TimbreFiscalDigital"].Rows[0]["SelloSAT"].ToString();

                dr.Table.Rows.Add(dr);

                return num_doc;


	        }
	        catch (Exception ex)
	        {
		         throw new Exception(ex.Message); 
	        }
        }

        /// <summary>
        /// Adds one gComprobanteDET row per concept, with NUM_DOC set to the header number passed
        /// in, so all concepts of a comprobante share the same NUM_DOC.
        /// </summary>
        private void Load_gComprobanteDet_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, int IdComprobante)
        {
            try 	
	        {	
                foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto cptc in Comprobante32.Conceptos)
                {
                    // Each concept receives a fresh GUID, stored as ClaveGuidDet, which gives
                    // every detail row a distinct key even when concepts repeat.
                    Guid gConceptoId = Guid.NewGuid();
                    int num_doc;

                    num_doc = data.Tables["gComprobanteDET"].Rows.Count;

                    DataRow dr = data.Tables["gComprobanteDET"].NewRow();
                    dr["CVE_BLOQ"] = DBNull.Value;
                    dr["NUM_DOC"] = IdComprobante;
                    dr["FHA_ALTA"] = System.DateTime.Now;
                    dr["FHA_CAMBIO"] = DBNull.Value;
                    dr["ACTUALIZADO"] = DBNull.Value;
                    dr["USUARIO"] = gUsuario.Login;
                    dr["CONT_ENC"] = 1;
                    dr["Descripcion"] = cptc.descripcion;
                    dr["noIdentificacion"] = cptc.noIdentificacion;
                    dr["unidad"] = cptc.unidad;
                    // Product keys, unit keys and per-concept taxes are stored as DBNull for 3.2
                    // concepts.
                    dr["ClaveProducto"] = DBNull.Value;
                    dr["ClaveProdServ"] = DBNull.Value;
                    dr["ClaveUnidad"] = DBNull.Value;
                    dr["TrasladoImpuesto"] = DBNull.Value;
                    dr["TrasladoTipoFactor"] = DBNull.Value;
                    dr["RetencionImpuesto"] = DBNull.Value;
                    dr["RetencionTipoFactor"] = DBNull.Value;
                    dr["Cantidad"] = cptc.cantidad;
                    dr["Importe"] = cptc.importe;
                    dr["valorUnitario"] = cptc.valorUnitario;
                    dr["DescuentoConcepto"] = DBNull.Value;
                    dr["TrasladoBase"] = DBNull.Value;
                    dr["TrasladoTasaoCuota"] = DBNull.Value;
                    dr["TrasladoImporte"] = DBNull.Value;
                    dr["IvaTraslado"] = DBNull.Value;
                    dr["IEPSTraslado"] = DBNull.Value;
                    dr["RetencionBase"] = DBNull.Value;
                    dr["RetencionTasaoCuota"] = DBNull.Value;
                    dr["RetencionImporte"] = DBNull.Value;
                    dr["ObjetoImp"] = DBNull.Value;
                    dr["ClaveGuidDet"] = gConceptoId.ToString();

                    dr.Table.Rows.Add(dr);

                }

	        }
	        catch (Exception ex)
	        {
		         throw new Exception(ex.Message); 
	        }     
        }

        /// <summary>
        /// Adds one ImpuestosTraslados row per transferred tax of the comprobante, tied to the
        /// gMaestra number rather than to the header number.
        /// </summary>
        private void Load_ImpuestosTraslados_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, int IdMaestra)
        {
            try 	
	        {	
                foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTraslado imptsl in Comprobante32.Impuestos.Traslados)
                {
                    int num_doc;

                    num_doc = data.Tables["ImpuestosTraslados"].Rows.Count;

                    DataRow dr = data.Tables["ImpuestosTraslados"].NewRow();
                    // CVE_ENC and NUM_DOC both take the table's count + 1, so they run
                    // consecutively across every comprobante loaded into this table.
                    dr["CVE_ENC"] = num_doc + 1;
                    dr["CVE_BLOQ"] = DBNull.Value;
                    dr["NUM_DOC"] = num_doc + 1;
                    dr["FHA_ALTA"] = System.DateTime.Now;
                    dr["FHA_CAMBIO"] = DBNull.Value;
                    dr["USUARIO"] = gUsuario.Login;
                    dr["ULTIMOUSR"] = DBNull.Value;
                    dr["ACTUALIZADO"] = DBNull.Value;
                    dr["NUMDOCPADRE"] = 0;
                    dr["BLQPADRE"] = 0;
                    dr["CONT_ENC"] = 1;
                    dr["impuesto"] = imptsl.impuesto;
                    // The 3.2 traslado has no tipoFactor or Base, so both are stored as DBNull,
                    // and tasa and importe are copied as given.
                    dr["tipoFactor"] = DBNull.Value;
                    dr["IdComprobante"] = IdMaestra;
                    dr["tasa"] = imptsl.tasa;
                    dr["importe"] = imptsl.importe;
                    dr["Base"] = DBNull.Value;

                    dr.Table.Rows.Add(dr);

                }
	        }
	        catch (Exception ex)
	        {
		         throw new Exception(ex.Message); 
	        }     
        }

        /// <summary>
        /// Adds one ImpuestosRetenciones row per withheld tax, numbered like the traslados and
        /// linked by the gMaestra number. Only impuesto and importe are recorded.
        /// </summary>
        private void Load_ImpuestosRetenciones_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, int IdMaestra)
        {
            try 	
	        {	
                int num_docp;

                num_docp = data.Tables["gMaestra"].Rows.Count;

                foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosRetencion impr in Comprobante32.Impuestos.Retenciones)
                {
                     

                    int num_doc;

                    num_doc = data.Tables["ImpuestosRetenciones"].Rows.Count;

                    DataRow dr = data.Tables["ImpuestosRetenciones"].NewRow();
                    dr["CVE_ENC"] = num_doc + 1;
                    dr["CVE_BLOQ"] = DBNull.Value;
                    dr["NUM_DOC"] = num_doc + 1;
                    dr["FHA_ALTA"] = System.DateTime.Now;
                    dr["FHA_CAMBIO"] = DBNull.Value;
                    dr["USUARIO"] = gUsuario.Login;
                    dr["ULTIMOUSR"] = DBNull.Value;
                    dr["ACTUALIZADO"] = DBNull.Value;
                    dr["NUMDOCPADRE"] = 0;
                    dr["BLQPADRE"] = 0;
                    dr["CONT_ENC"] = 1;
                    dr["impuesto"] = impr.impuesto;
                    dr["IdComprobante"] = IdMaestra;
                    dr["importe"] = impr.importe;

                    dr.Table.Rows.Add(dr);

                }
	        }
	        catch (Exception ex)
	        {
		         throw new Exception(ex.Message); 
	        }     
        }

        /// <summary>
        /// Loads transferred taxes first and then withheld ones. A failure in either one stops the
        /// rest and is rethrown with this method's name prefixed to the message.
        /// </summary>
        private void LoadImpuestos32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante cfdi32, int IdMaestra)
        {
            try
            {
                Load_ImpuestosTraslados_32(cfdi32, IdMaestra);
                Load_ImpuestosRetenciones_32(cfdi32, IdMaestra);
            }
            catch (Exception ex)
            {
                throw new Exception("LoadImpuestos32: " + ex.Message);
            }
        }

        /// <summary>
        /// Drives the whole CFDI 3.3 load in a fixed order: master row, related CFDIs, header,
        /// concepts, taxes, the complements, and finally catalogs. The ids from the first and third
        /// steps are passed on to the later steps.
        /// </summary>
        private void Load_gMaestra_33All(
        System.Data.DataSet dataSetXml,
        LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante cfdi33,
        string xmlcadena,
        string xmlPath)
        {
            // These are declared outside the try so that the catch can report how far the load
            // got. If the first step throws, both ids are still 0.
            int id_maestra_enc = 0;
            int IdComprobante = 0;
            // errorStep is set before each stage, so its value at failure names the stage that
            // threw. For example, a failure while loading concepts reports 3, with both ids
            // already filled.
            int errorStep = 0;

            try
            {
                // 1. Cabecera maestra
                id_maestra_enc = 0; IdComprobante = 0; errorStep = 0;
                id_maestra_enc = Load_gMaestra_33(cfdi33, dataSetXml, xmlcadena);

                // 2. CFDI relacionados
                errorStep = 1;
                Load_CFDIRelacionados_33(cfdi33, id_maestra_enc);

                // 3. Comprobante encabezado
                errorStep = 2;
                IdComprobante = Load_gComprobanteEnc_33(cfdi33, dataSetXml, id_maestra_enc);

                // 4. Detalle de conceptos
                errorStep = 3;
                Load_gComprobanteDet_33(cfdi33, IdComprobante);

                // 5. Impuestos
                errorStep = 4;
                LoadImpuestos33(cfdi33, id_maestra_enc);

                // 6. Addenda
                errorStep = 5;
                Load_Addenda_32_33_40(xmlPath, id_maestra_enc);

                // 7. Vales de despensa
                errorStep = 6;
                Load_ValesDeDespensa_32_33_40(xmlPath, id_maestra_enc);

                // 8. Comercio exterior
                errorStep = 7;
                Load_ComplementosComercioExterior_33(cfdi33, id_maestra_enc);

                // 9. Estado de cuenta combustible
                errorStep = 8;
                Load_EstadoDeCuentaCombustible_33_40(xmlcadena, id_maestra_enc);

                // 10. Complementos de pago
                errorStep = 9;
                Load_ComplementosPagos_33(cfdi33, id_maestra_enc, IdComprobante);

                // 11. Recibos nomina
                errorStep = 10;
                // The receipts loader is shared across versions, so only the 3.3 comprobante is
                // supplied and the 3.2 and 4.0 slots receive typed nulls.
                Load_gRecibos_32_33_40(xmlPath, (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante)null, cfdi33, (CFDlibSerializer.Entities.Cfd40.Comprobante)null, id_maestra_enc, IdComprobante, dataSetXml);

                // 12. Catalogos
                errorStep = 11;
                // Origen is taken from the newest gMaestra row for use by the catalog loaders
                // below.
                string origen = data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["Origen"].ToString();

                // Each catalog is filled only when its LoaderSettings flag is enabled, and the
                // flags are checked independently.
                if (LoaderSettings.Clients) Load_eClient_33(cfdi33, origen);
                if (LoaderSettings.Suppliers) Load_eSupplier_33(cfdi33, origen);
                if (LoaderSettings.Employees) Load_eEmployee_33(dataSetXml, cfdi33, origen);
                if (LoaderSettings.Products) Load_eProduct_33(cfdi33, origen);
                if (LoaderSettings.ProductSuppliers) Load_eProductSupplier_33(cfdi33, origen);
                if (LoaderSettings.ProductEmployees) Load_eEmployeeConcept_33(dataSetXml, cfdi33, origen);
            }
            catch (Exception ex)
            {
                // Partial rows are handed to RemoveRowTablesBulk together with the ids and stage
                // reached, before the error is rethrown with this method's name prefixed.
                RemoveRowTablesBulk(id_maestra_enc, IdComprobante, errorStep, false);
                throw new Exception("Load_gMaestra_33All: " + ex.Message);
            }
        }
    }
}
