/*
 * Serializes a ComprobanteEntity into an indented UTF-8 XML invoice in the cfdi namespace and
 * returns the bytes. One XmlTextWriter streams into a MemoryStream, so every element is opened and
 * closed in document order. The root's namespace declarations and schemaLocation come first, then
 * its invoice attributes, then Emisor, Receptor, Conceptos and Impuestos, and last an optional
 * Complemento with the payroll, local tax, notary, vehicle, construction, foreign trade, INE,
 * payment and legend blocks. For most complements, presence is tested up to three times: for the
 * namespace, for the schema list and for the content. Most amounts share one format string built
 * from the requested decimal count.
 */
using CFDLib.Bussines;
using CFDLib.Entities;
using CFDLib.Entities.Timbrado;
using Evrera.PACWebServices;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;

namespace CFDLib
{
    public partial class CFD3
    {

        #region Metodos
        /// <summary>
        /// Produces the whole document in one pass and returns the MemoryStream's bytes.
        /// CantidadDecimales sets the decimal digits of most amounts, and configuracion only
        /// decides whether TipoCambio is emitted. Many values are trimmed or iterated with no null
        /// test before the call on them. Among these are Version, Sello, FormaDePago,
        /// NoCertificado, Emisor.RFC, Receptor.RFC, Receptor.Nombre and the Conceptos list, so the
        /// caller must fill them. Otherwise a NullReferenceException is raised and passes through
        /// the catch.
        /// </summary>
        public byte[] GeneraArchivoXml(ComprobanteEntity comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            // Any exception raised while writing is caught and thrown again, including a
            // NullReferenceException from a missing required value, so the caller never gets a
            // partly built array. The decimal count becomes a standard numeric format: 2 gives
            // "N2", so 1234.5 formats as 1,234.50 and, after the comma removal done at each use,
            // is written as 1234.50. That Replace removes group separators only when the current
            // culture groups digits with commas.
            try
            {
                //Obtenemos el numero de decimales que se ocuparan en todos los tag
                string decimales = string.Format("N{0}", CantidadDecimales);

                //Cree memorystream y xmltextwriter
                System.IO.MemoryStream m = new System.IO.MemoryStream();
                // The writer encodes as UTF-8, which covers attribute names such as Antigüedad,
                // NumAñosServicio and Año and any accented text in values. The MemoryStream is
                // read with ToArray only at the very end, after the writer has been closed and
                // flushed into it.
                System.Xml.XmlTextWriter w = new System.Xml.XmlTextWriter(m, System.Text.Encoding.UTF8);
                //Cree documento
                w.WriteStartDocument();
                // The XML declaration has just been written and must come before any element.
                // Indented formatting is switched on before the first element, so the whole tree
                // gets line breaks and indentation between elements. Attribute values are written
                // unchanged, so amounts and dates keep their exact text.
                w.Formatting = System.Xml.Formatting.Indented;

                //Abro elemento comprobante
                w.WriteStartElement("cfdi:Comprobante");
                // The root element has just been opened. Every attribute it carries must be
                // written before its first child element starts, since an XmlWriter cannot add
                // attributes once content begins: the namespace declarations, schemaLocation and
                // the invoice fields. The declarations are ordinary attributes, and each prefix
                // later used in an element name, such as cfdi, nomina12 or pago10, relies on a
                // declaration written in this group.
                w.WriteStartAttribute("xmlns:cfdi");
                w.WriteString("http://www.sat.gob.mx/cfd/3");
                w.WriteEndAttribute();

                // xsi is declared so that the xsi:schemaLocation attribute, written after the
                // namespace group, has a bound prefix; it is written unconditionally like cfdi.
                w.WriteStartAttribute("xmlns:xsi");
                w.WriteString("http://www.w3.org/2001/XMLSchema-instance");
                w.WriteEndAttribute();

                // Records whether xmlns:registroaduana has already been written on the root, so
                // the vehicle test that follows can skip it. Writing the same attribute twice on
                // one element would make the root malformed.
                bool registroAduanaDeclarado = false;
                //Comprobante 3.3 Requiere registros para complementos adicionales
                if (comprobante.Conceptos != null)
                {
                    // The registroaduana prefix is declared here when some concept with
                    // RegistroAduana also carries PorCuentadeTerceros. The break stops after the
                    // first match, so the attribute is written at most once however many concepts
                    // qualify.
                    if (comprobante.Conceptos.Find(c => c.RegistroAduana != null) != null)
                    {
                        // The concept list is filtered again to get every concept with a
                        // RegistroAduana. Only those whose ComplementoConcepto also has
                        // PorCuentadeTerceros declare the prefix. Example: concept A has
                        // RegistroAduana and no complement, concept B has RegistroAduana and
                        // PorCuentadeTerceros; A is passed over, B writes the declaration, and the
                        // loop stops.
                        List<ConceptoEntity> regAduana = comprobante.Conceptos.FindAll(c => c.RegistroAduana != null);
                        foreach (ConceptoEntity con in regAduana)
                        {
                            // ComplementoConcepto is tested before PorCuentadeTerceros is read, so
                            // a concept that has RegistroAduana but no complement object is simply
                            // passed over.
                            if (con.ComplementoConcepto != null)
                            {
                                if (con.ComplementoConcepto.PorCuentadeTerceros != null)
                                {
                                    //Registro De Aduana para tercero
                                    w.WriteStartAttribute("xmlns:registroaduana");
                                    w.WriteString("http://www.sat.gob.mx/registroaduana");
                                    w.WriteEndAttribute();
                                    // The flag is set before the break, which is what lets the
                                    // vehicle test below skip a second declaration of the same
                                    // prefix.
                                    registroAduanaDeclarado = true;
                                    break;
                                }
                            }
                        }
                    }
                }
                //Registro de aduana para vehiculos
                if (!registroAduanaDeclarado && comprobante.Complemento != null &&
                    ((comprobante.Complemento.VehiculoUsado != null && !string.IsNullOrEmpty(comprobante.Complemento.VehiculoUsado.AduanaNumero)) ||
                     (comprobante.Complemento.VentaVehiculos != null && !string.IsNullOrEmpty(comprobante.Complemento.VentaVehiculos.AduanaNumero))))
                {
                    // Reached only when no third-party concept declared the prefix and a
                    // used-vehicle or vehicle-sale complement has a non-empty AduanaNumero. The
                    // same AduanaNumero tests decide later whether a registroaduana:RegistroAduana
                    // element is nested inside those complements. Example: a VentaVehiculos with
                    // AduanaNumero set and no third-party concepts gets its single declaration
                    // here.
                    w.WriteStartAttribute("xmlns:registroaduana");
                    w.WriteString("http://www.sat.gob.mx/registroaduana");
                    w.WriteEndAttribute();
                }
                // implocal is declared when ImpuestosLocales exists. The same test adds the
                // implocal schema path and writes implocal:ImpuestosLocales inside
                // cfdi:Complemento, so a change to one test has to be copied to the other two.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    w.WriteStartAttribute("xmlns:implocal");
                    w.WriteString("http://www.sat.gob.mx/implocal");
                    w.WriteEndAttribute();
                }
                //detallista
                if (comprobante.ComplementoDetallista != null)
                {
                    // Tested on comprobante.ComplementoDetallista, a property separate from
                    // Complemento, so this runs even when Complemento is null. The detallista
                    // schema path is added on the same test.
                    w.WriteStartAttribute("xmlns:detallista");
                    w.WriteString("http://www.sat.gob.mx/detallista");
                    w.WriteEndAttribute();
                }
                //NominaEntity
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity != null)
                {
                    // Declares the prefix of the nomina:Nomina element that is written from the
                    // single NominaEntity object inside cfdi:Complemento. The nomina11 schema path
                    // is added on the same condition.
                    w.WriteStartAttribute("xmlns:nomina");
                    w.WriteString("http://www.sat.gob.mx/nomina");
                    w.WriteEndAttribute();
                }
                //Nomina12
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    // NominaEntity12 is a list: each entry later becomes its own nomina12:Nomina
                    // element, and all of them share this one declaration. Whenever it is
                    // non-null, it also forces TipoCambio and every concept's cantidad to the
                    // literal 1.
                    w.WriteStartAttribute("xmlns:nomina12");
                    w.WriteString("http://www.sat.gob.mx/nomina12");
                    w.WriteEndAttribute();
                }
                // This block writes xmlns:nomina12 only when the NominaEntity12 check above did
                // not already write it.
                if (comprobante.Complemento != null && comprobante.Complemento.Nomina12 != null && comprobante.Complemento.NominaEntity12 == null)
                {
                    w.WriteStartAttribute("xmlns:nomina12");
                    w.WriteString("http://www.sat.gob.mx/nomina12");
                    w.WriteEndAttribute();
                }
                //NotariosPublicosEntity
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicosEntity != null)
                {
                    // Declares notariospublicos for the NotariosPublicos element and its nested
                    // property, operation, notary, alienor and acquirer data in the complement
                    // section. The schema path is added on the same test.
                    w.WriteStartAttribute("xmlns:notariospublicos");
                    w.WriteString("http://www.sat.gob.mx/notariospublicos");
                    w.WriteEndAttribute();
                }
                //VehiculoUsado
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    // vehiculousado is declared whenever the VehiculoUsado object exists, whether
                    // or not it carries a customs number. The same test writes the
                    // vehiculousado:VehiculoUsado element.
                    w.WriteStartAttribute("xmlns:vehiculousado");
                    w.WriteString("http://www.sat.gob.mx/vehiculousado");
                    w.WriteEndAttribute();
                }
                //VentaVehiculos
                if (comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null)
                {
                    // ventavehiculos is declared here, but its element is written inside each
                    // concept's cfdi:ComplementoConcepto, not under cfdi:Complemento. This one
                    // declaration on the root covers every repetition of that element across the
                    // concepts.
                    w.WriteStartAttribute("xmlns:ventavehiculos");
                    w.WriteString("http://www.sat.gob.mx/ventavehiculos");
                    w.WriteEndAttribute();
                }
                //ServiciosParciales
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null)
                {
                    // The servicioparcial prefix is bound to the partial construction services
                    // namespace. Element names below must use the servicioparcial prefix, not the
                    // longer namespace name.
                    w.WriteStartAttribute("xmlns:servicioparcial");
                    w.WriteString("http://www.sat.gob.mx/servicioparcialconstruccion");
                    w.WriteEndAttribute();
                }
                //Comercio Exterior
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null)
                {
                    // When ComercioExteriorConstruccion is present it also switches every
                    // concept's importe to CFDConstants.L4GRFormat. That is why the declaration,
                    // the schema path and the format choice all test the same property.
                    w.WriteStartAttribute("xmlns:cce11");
                    w.WriteString("http://www.sat.gob.mx/ComercioExterior11");
                    w.WriteEndAttribute();
                }
                //INE
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    // Declares ine for the ine:INE elements written in the complement section, one
                    // per entry of INEConstruccion.
                    w.WriteStartAttribute("xmlns:ine");
                    w.WriteString("http://www.sat.gob.mx/ine");
                    w.WriteEndAttribute();
                }
                //Comprobante 3.3 Requiere registros para complementos adicionales
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    //RecepcionPagos
                    w.WriteStartAttribute("xmlns:pago10");
                    // pago10 is declared only when Pagos has at least one entry. A RecepcionPagos
                    // whose Pagos list is null or empty gets no declaration, no schema path and no
                    // pago10:Pagos element, because all three use the same non-empty test.
                    w.WriteString("http://www.sat.gob.mx/Pagos");
                    w.WriteEndAttribute();
                }
                //Comprobante 3.3 Requiere registros para complementos adicionales
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    //Leyendas Fiscales
                    w.WriteStartAttribute("xmlns:leyendasFisc");
                    // Fiscal legends follow the same non-empty rule. A LeyendasFiscales whose
                    // Leyendas list is null or empty produces no declaration, no schema path and
                    // no element.
                    w.WriteString("http://www.sat.gob.mx/leyendasFiscales");
                    w.WriteEndAttribute();
                }


                // The base schema path depends on the version. Only a Version equal to
                // CFDConstants.CFDVersion33 takes the first path; every other value, CFDVersion32
                // included, takes the second.
                string xmlns = comprobante.Version == CFDConstants.CFDVersion33 ? "http://www.sat.gob.mx/sitio_internet/cfd/3" : "http://www.sat.gob.mx/cfd/3";
                // rutaEsquema starts as that base, and each complement present adds a space and
                // its schema file path. The order of these appends is the order in which the paths
                // appear in xsi:schemaLocation.
                string rutaEsquema = xmlns;
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.ImpuestosLocales != null)
                    {
                        // Example: with ImpuestosLocales set and no other complement, the value
                        // becomes the base path, one space, and the implocal schema path.
                        string bufferxmlns = rutaEsquema + " http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd";
                        rutaEsquema = bufferxmlns;
                    }
                }
                if (comprobante.ComplementoDetallista != null)
                {
                    // Like its namespace, this append tests ComplementoDetallista directly and
                    // runs even when Complemento is null.
                    string bufferxmlns2 = rutaEsquema + " http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd";
                    rutaEsquema = bufferxmlns2;
                }
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity != null)
                {
                    // The payroll structures add different files: NominaEntity adds the nomina11
                    // schema and NominaEntity12 the nomina12 one. If both objects are set, both
                    // paths are added in that order.
                    rutaEsquema += " http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina11.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    rutaEsquema += " http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicosEntity != null)
                {
                    rutaEsquema += " http://www.sat.gob.mx/sitio_internet/cfd/notariospublicos/notariospublicos.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    rutaEsquema += " http://www.sat.gob.mx/sitio_internet/cfd/vehiculousado/vehiculousado.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null)
                {
                    // VentaVehiculos adds its schema path here, with the other complements, even
                    // though its element is written inside the concepts.
                    rutaEsquema += " http://www.sat.gob.mx/sitio_internet/cfd/ventavehiculos/ventavehiculos11.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null)
                {
                    rutaEsquema += " http://www.sat.gob.mx/sitio_internet/cfd/servicioparcialconstruccion/servicioparcialconstruccion.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null)
                {
                    rutaEsquema += " http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    rutaEsquema += " http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd";
                }
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    // The Pagos10 path uses the same non-empty Pagos test as the pago10
                    // declaration and the pago10:Pagos element.
                    rutaEsquema += " http://www.sat.gob.mx/sitio_internet/cfd/Pagos/Pagos10.xsd";
                }
                if (comprobante.Conceptos != null)
                {
                    if (comprobante.Conceptos.Find(c => c.RegistroAduana != null) != null)
                    {
                        foreach (ConceptoEntity con in comprobante.Conceptos.FindAll(c => c.RegistroAduana != null))
                        {
                            if (con.ComplementoConcepto != null && con.ComplementoConcepto.PorCuentadeTerceros != null)
                            {
                                //Esquema de registro de aduana para tercero
                                rutaEsquema += "";
                                break;
                            }
                        }
                    }
                }
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    // The legends path is the last one added, so when present it ends the list.
                    rutaEsquema += " http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd";
                }

                // Trim removes only whitespace at the two ends, and the single spaces between
                // paths remain. Example: base, implocal and ine give three paths separated by two
                // spaces.
                w.WriteStartAttribute("xsi:schemaLocation");
                w.WriteString(rutaEsquema.Trim());
                w.WriteEndAttribute();

                w.WriteStartAttribute("version");
                // Version must be non-null because it is trimmed here. It is also compared with
                // CFDVersion32 and CFDVersion33 to decide whether the expedition attributes and
                // RegimenFiscal are written.
                w.WriteString(comprobante.Version.Trim());
                w.WriteEndAttribute();

                // serie is optional: a null or empty Serie leaves the attribute out entirely
                // rather than writing it empty.
                if (!string.IsNullOrEmpty(comprobante.Serie))
                {
                    w.WriteStartAttribute("serie");
                    w.WriteString(comprobante.Serie.Trim());
                    w.WriteEndAttribute();
                }

                // folio is always written. The value goes through ToString and then Trim, so
                // whatever type Folio has, its text form is what appears.
                w.WriteStartAttribute("folio");
                w.WriteString(comprobante.Folio.ToString().Trim());
                w.WriteEndAttribute();

                // FechaFormatted is written as given after trimming. No date formatting happens in
                // this method, so the entity supplies the final text.
                w.WriteStartAttribute("fecha");
                w.WriteString(comprobante.FechaFormatted.Trim());
                w.WriteEndAttribute();

                // sello is copied from the entity as it stands; this method only places the value
                // and never computes it. The value must be non-null.
                w.WriteStartAttribute("sello");
                w.WriteString(comprobante.Sello.Trim());
                w.WriteEndAttribute();

                // formaDePago and the following noCertificado have no emptiness test, so both are
                // written on every document and both values must be non-null.
                w.WriteStartAttribute("formaDePago");
                w.WriteString(comprobante.FormaDePago.Trim());
                w.WriteEndAttribute();

                w.WriteStartAttribute("noCertificado");
                w.WriteString(comprobante.NoCertificado.Trim());
                w.WriteEndAttribute();

                // Only an exact empty string leaves certificado out. Any other value is trimmed
                // and written, so the property must be non-null for the comparison and the Trim to
                // succeed.
                if (comprobante.Certificado != string.Empty)
                {
                    w.WriteStartAttribute("certificado");
                    w.WriteString(comprobante.Certificado.Trim());
                    w.WriteEndAttribute();
                }

                // condicionesDePago follows the same rule as certificado: only an exact empty
                // string omits it, and the value must be non-null.
                if (comprobante.CondicionesDePago != string.Empty)
                {
                    w.WriteStartAttribute("condicionesDePago");
                    w.WriteString(comprobante.CondicionesDePago.Trim());
                    w.WriteEndAttribute();
                }

                // subTotal is always written with the shared format. Example with 2 decimals:
                // 15000 formats as 15,000.00 and is written as 15000.00.
                w.WriteStartAttribute("subTotal");
                w.WriteString(comprobante.SubTotal.ToString(decimales).Replace(",", String.Empty).Trim());
                w.WriteEndAttribute();



                // descuento has no zero test, so every document carries it. A zero discount with 2
                // decimals is written as 0.00, and with 0 decimals as 0.
                w.WriteStartAttribute("descuento");
                w.WriteString(comprobante.Descuento.ToString(decimales).Replace(",", String.Empty).Trim());
                w.WriteEndAttribute();

                //Sólo escribe el motivo del descuento si se indicó
                if (!string.IsNullOrEmpty(comprobante.MotivoDescuento))
                {
                    w.WriteStartAttribute("MotivoDescuento");
                    w.WriteString(comprobante.MotivoDescuento.Trim());
                    w.WriteEndAttribute();
                }

                // configuracion must be non-null because HideExchangeRate is read without a check.
                // When it is true, TipoCambio is left out altogether, payroll documents included.
                if (!configuracion.HideExchangeRate)
                {
                    w.WriteStartAttribute("TipoCambio");
                    // When NominaEntity12 is present the exchange rate is forced to the literal 1;
                    // otherwise TipoCambio is formatted. The null-conditional sends a null
                    // Complemento to the formatted branch. Example: TipoCambio 17.5 with 2
                    // decimals and no payroll gives 17.50, and the same document with
                    // NominaEntity12 gives 1.
                    w.WriteString(comprobante.Complemento?.NominaEntity12 != null ? "1" : comprobante.TipoCambio.ToString(decimales).Replace(",", String.Empty).Trim());
                    w.WriteEndAttribute();
                }

                // Moneda is optional and is written after TipoCambio; the writer keeps attributes
                // in the order they are written.
                if (!string.IsNullOrEmpty(comprobante.Moneda))
                {
                    w.WriteStartAttribute("Moneda");
                    w.WriteString(comprobante.Moneda.Trim());
                    w.WriteEndAttribute();
                }


                // total uses the same format as subTotal, so both always show the same number of
                // decimals.
                w.WriteStartAttribute("total");
                w.WriteString(comprobante.Total.ToString(decimales).Replace(",", String.Empty).Trim());
                w.WriteEndAttribute();

                // metodoDePago is optional and omitted when null or empty, unlike formaDePago,
                // which is always written.
                if (!string.IsNullOrEmpty(comprobante.MetodoDePago))
                {
                    w.WriteStartAttribute("metodoDePago");
                    w.WriteString(comprobante.MetodoDePago.Trim());
                    w.WriteEndAttribute();
                }

                // tipoDeComprobante is the ToString text of TipoDeComprobante, trimmed, so the
                // written value is whatever that type's ToString returns.
                w.WriteStartAttribute("tipoDeComprobante");
                w.WriteString(comprobante.TipoDeComprobante.ToString().Trim());
                w.WriteEndAttribute();

                // The original-folio attributes, NumCtaPago and LugarExpedicion are written only
                // for the two versions tested here. Any other version skips this whole group.
                if (comprobante.Version == CFDConstants.CFDVersion32 || comprobante.Version == CFDConstants.CFDVersion33)
                {
                    // A zero or negative MontoFolioFiscalOrig counts as not set and leaves the
                    // attribute out. A positive value uses the shared format.
                    if (comprobante.MontoFolioFiscalOrig > 0)
                    {
                        w.WriteStartAttribute("montoFolioFiscalOrig");
                        w.WriteString(comprobante.MontoFolioFiscalOrig.ToString(decimales).Replace(",", String.Empty).Trim());
                        w.WriteEndAttribute();
                    }

                    // Dates on or before the cutoff count as not set. An unassigned DateTime holds
                    // its minimum default value, which fails the test, so no fechaFolioFiscalOrig
                    // is written for it.
                    if (comprobante.FechaFolioFiscalOrig > new DateTime(1950, 01, 01))
                    {
                        w.WriteStartAttribute("fechaFolioFiscalOrig");
                        // A new FacturaHandler is created just to format this date, and the exact
                        // text comes from its FormatDateISO8601.
                        w.WriteString(new FacturaHandler().FormatDateISO8601(comprobante.FechaFolioFiscalOrig));
                        w.WriteEndAttribute();
                    }

                    // The original folio series, the original folio and the account number are
                    // tested one by one, so any of them can appear without the others.
                    if (!string.IsNullOrEmpty(comprobante.SerieFolioFiscalOrig))
                    {
                        w.WriteStartAttribute("serieFolioFiscalOrig");
                        w.WriteString(comprobante.SerieFolioFiscalOrig.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.FolioFiscalOrig))
                    {
                        w.WriteStartAttribute("folioFiscalOrig");
                        w.WriteString(comprobante.FolioFiscalOrig.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.NumCtaPago))
                    {
                        w.WriteStartAttribute("NumCtaPago");
                        w.WriteString(comprobante.NumCtaPago.Trim());
                        w.WriteEndAttribute();
                    }
                    // Inside this version branch LugarExpedicion has no emptiness test, so for
                    // these versions it is always written and must be non-null.
                    w.WriteStartAttribute("LugarExpedicion");
                    w.WriteString(comprobante.LugarExpedicion.Trim());
                    w.WriteEndAttribute();
                }
                //Emisor
                w.WriteStartElement("cfdi:Emisor");
                // rfc is required and trimmed. nombre, tested below, is optional and left out when
                // null or empty.
                w.WriteStartAttribute("rfc");
                w.WriteString(comprobante.Emisor.RFC.Trim());
                w.WriteEndAttribute();

                if (!string.IsNullOrEmpty(comprobante.Emisor.Nombre))
                {
                    w.WriteStartAttribute("nombre");
                    w.WriteString(comprobante.Emisor.Nombre.Trim());
                    w.WriteEndAttribute();
                }

                // DomicilioFiscal is optional as a whole. When present, calle, municipio, estado,
                // pais and codigoPostal are written without tests and must be non-null.
                // noExterior, noInterior, colonia, localidad and referencia are left out when null
                // or empty.
                if (comprobante.Emisor.DomicilioFiscal != null)
                {
                    w.WriteStartElement("cfdi:DomicilioFiscal");

                    w.WriteStartAttribute("calle");
                    w.WriteString(comprobante.Emisor.DomicilioFiscal.Calle.Trim());
                    w.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoExterior))
                    {
                        w.WriteStartAttribute("noExterior");
                        w.WriteString(comprobante.Emisor.DomicilioFiscal.NoExterior.Trim());
                        w.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.NoInterior))
                    {
                        w.WriteStartAttribute("noInterior");
                        w.WriteString(comprobante.Emisor.DomicilioFiscal.NoInterior.Trim());
                        w.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Colonia))
                    {
                        w.WriteStartAttribute("colonia");
                        w.WriteString(comprobante.Emisor.DomicilioFiscal.Colonia.Trim());
                        w.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Localidad))
                    {
                        w.WriteStartAttribute("localidad");
                        w.WriteString(comprobante.Emisor.DomicilioFiscal.Localidad.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.DomicilioFiscal.Referencia))
                    {
                        w.WriteStartAttribute("referencia");
                        w.WriteString(comprobante.Emisor.DomicilioFiscal.Referencia.Trim());
                        w.WriteEndAttribute();
                    }


                    // municipio is the first of the four address attributes after referencia that
                    // are always written once DomicilioFiscal exists.
                    w.WriteStartAttribute("municipio");
                    w.WriteString(comprobante.Emisor.DomicilioFiscal.Municipio.Trim());
                    w.WriteEndAttribute();

                    w.WriteStartAttribute("estado");
                    w.WriteString(comprobante.Emisor.DomicilioFiscal.Estado.Trim());
                    w.WriteEndAttribute();

                    w.WriteStartAttribute("pais");
                    w.WriteString(comprobante.Emisor.DomicilioFiscal.Pais.Trim());
                    w.WriteEndAttribute();

                    w.WriteStartAttribute("codigoPostal");
                    w.WriteString(comprobante.Emisor.DomicilioFiscal.CodigoPostal.Trim());
                    w.WriteEndAttribute();

                    // Closes cfdi:DomicilioFiscal, so ExpedidoEn becomes its sibling under Emisor
                    // and not its child.
                    w.WriteEndElement();
                }

                // ExpedidoEn is optional too, but here only pais has no test and must be non-null.
                // Every other field is left out when null or empty, which is looser than
                // DomicilioFiscal.
                if (comprobante.Emisor.ExpedidoEn != null)
                {
                    w.WriteStartElement("cfdi:ExpedidoEn");

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Calle))
                    {
                        w.WriteStartAttribute("calle");
                        w.WriteString(comprobante.Emisor.ExpedidoEn.Calle.Trim());
                        w.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoExterior))
                    {
                        w.WriteStartAttribute("noExterior");
                        w.WriteString(comprobante.Emisor.ExpedidoEn.NoExterior.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.NoInterior))
                    {
                        w.WriteStartAttribute("noInterior");
                        w.WriteString(comprobante.Emisor.ExpedidoEn.NoInterior.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Colonia))
                    {
                        w.WriteStartAttribute("colonia");
                        w.WriteString(comprobante.Emisor.ExpedidoEn.Colonia.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Localidad))
                    {
                        w.WriteStartAttribute("localidad");
                        w.WriteString(comprobante.Emisor.ExpedidoEn.Localidad.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Referencia))
                    {
                        w.WriteStartAttribute("referencia");
                        w.WriteString(comprobante.Emisor.ExpedidoEn.Referencia.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Municipio))
                    {
                        w.WriteStartAttribute("municipio");
                        w.WriteString(comprobante.Emisor.ExpedidoEn.Municipio.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.Estado))
                    {
                        w.WriteStartAttribute("estado");
                        w.WriteString(comprobante.Emisor.ExpedidoEn.Estado.Trim());
                        w.WriteEndAttribute();
                    }
                    // pais is the only ExpedidoEn attribute written without a test.
                    w.WriteStartAttribute("pais");
                    w.WriteString(comprobante.Emisor.ExpedidoEn.Pais.Trim());
                    w.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(comprobante.Emisor.ExpedidoEn.CodigoPostal))
                    {
                        w.WriteStartAttribute("codigoPostal");
                        w.WriteString(comprobante.Emisor.ExpedidoEn.CodigoPostal.Trim());
                        w.WriteEndAttribute();
                    }

                    // Closes cfdi:ExpedidoEn before RegimenFiscal, so both are direct children of
                    // Emisor.
                    w.WriteEndElement();
                }

                // RegimenFiscal is a child of Emisor and is written for the same two versions as
                // the expedition attributes. Emisor.RegimenFiscal must then be non-null, because
                // it is trimmed without a test.
                if (comprobante.Version == CFDConstants.CFDVersion32 || comprobante.Version == CFDConstants.CFDVersion33)
                {
                    #region RegimenFiscal
                    w.WriteStartElement("cfdi:RegimenFiscal");

                    w.WriteStartAttribute("Regimen");
                    w.WriteString(comprobante.Emisor.RegimenFiscal.Trim());
                    w.WriteEndAttribute();

                    w.WriteEndElement();
                    #endregion
                }

                // Closes cfdi:Emisor. RegimenFiscal is written before this call, so it nests
                // inside Emisor; moving the call earlier would make RegimenFiscal a child of the
                // root instead.
                w.WriteEndElement();

                //Receptor
                w.WriteStartElement("cfdi:Receptor");

                // The Receptor element has just been opened. rfc and nombre are both written
                // without tests, so Receptor and both strings must be non-null.
                w.WriteStartAttribute("rfc");
                w.WriteString(comprobante.Receptor.RFC.Trim());
                w.WriteEndAttribute();

                w.WriteStartAttribute("nombre");
                w.WriteString(comprobante.Receptor.Nombre.Trim());
                w.WriteEndAttribute();

                // The receptor's address is optional. Inside it only pais is required, and the
                // other fields follow the skip-when-empty rule used for ExpedidoEn.
                if (comprobante.Receptor.Domicilio != null)
                {
                    w.WriteStartElement("cfdi:Domicilio");

                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Calle))
                    {
                        w.WriteStartAttribute("calle");
                        w.WriteString(comprobante.Receptor.Domicilio.Calle.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoExterior))
                    {
                        w.WriteStartAttribute("noExterior");
                        w.WriteString(comprobante.Receptor.Domicilio.NoExterior.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.NoInterior))
                    {
                        w.WriteStartAttribute("noInterior");
                        w.WriteString(comprobante.Receptor.Domicilio.NoInterior.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Colonia))
                    {
                        w.WriteStartAttribute("colonia");
                        w.WriteString(comprobante.Receptor.Domicilio.Colonia.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Localidad))
                    {
                        w.WriteStartAttribute("localidad");
                        w.WriteString(comprobante.Receptor.Domicilio.Localidad.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Referencia))
                    {
                        w.WriteStartAttribute("referencia");
                        w.WriteString(comprobante.Receptor.Domicilio.Referencia.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Municipio))
                    {
                        w.WriteStartAttribute("municipio");
                        w.WriteString(comprobante.Receptor.Domicilio.Municipio.Trim());
                        w.WriteEndAttribute();
                    }
                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.Estado))
                    {
                        w.WriteStartAttribute("estado");
                        w.WriteString(comprobante.Receptor.Domicilio.Estado.Trim());
                        w.WriteEndAttribute();
                    }

                    // pais is written without a test and must be non-null whenever Domicilio is
                    // present.
                    w.WriteStartAttribute("pais");
                    w.WriteString(comprobante.Receptor.Domicilio.Pais.Trim());
                    w.WriteEndAttribute();

                    if (!string.IsNullOrEmpty(comprobante.Receptor.Domicilio.CodigoPostal))
                    {
                        w.WriteStartAttribute("codigoPostal");
                        w.WriteString(comprobante.Receptor.Domicilio.CodigoPostal.Trim());
                        w.WriteEndAttribute();
                    }

                    w.WriteEndElement();
                }
                // Closes cfdi:Receptor after the optional Domicilio, so the address stays nested
                // inside it.
                w.WriteEndElement();

                //Conceptos
                w.WriteStartElement("cfdi:Conceptos");

                // The cfdi:Conceptos container has just been opened, and the concept list is
                // iterated without a null check, so it must exist. An empty list yields an empty
                // cfdi:Conceptos element. Each entry becomes one cfdi:Concepto: first its
                // attributes, then its customs entries, property accounts and optional complement.
                foreach (ConceptoEntity concepto in comprobante.Conceptos)
                {
                    w.WriteStartElement("cfdi:Concepto");

                    w.WriteStartAttribute("cantidad");
                    // Like TipoCambio, cantidad is forced to 1 on payroll documents with
                    // NominaEntity12, whatever Cantidad holds. Otherwise it uses the shared
                    // format: 3 with 2 decimals becomes 3.00.
                    w.WriteString(comprobante.Complemento?.NominaEntity12 != null ? "1" : concepto.Cantidad.ToString(decimales).Replace(",", String.Empty).Trim());
                    w.WriteEndAttribute();

                    // unidad and noIdentificacion are optional and left out when null or empty.
                    if (!string.IsNullOrEmpty(concepto.Unidad))
                    {
                        w.WriteStartAttribute("unidad");
                        w.WriteString(concepto.Unidad.Trim());
                        w.WriteEndAttribute();
                    }

                    if (!string.IsNullOrEmpty(concepto.NoIdentificacion))
                    {
                        w.WriteStartAttribute("noIdentificacion");
                        w.WriteString(concepto.NoIdentificacion.Trim());
                        w.WriteEndAttribute();
                    }

                    //Descripcion
                    w.WriteStartAttribute("descripcion");
                    // descripcion is always written and must be non-null; it is trimmed but
                    // otherwise written as given.
                    w.WriteString(concepto.Descripcion.Trim());
                    w.WriteEndAttribute();

                    //Valor Unitario
                    w.WriteStartAttribute("valorUnitario");
                    // valorUnitario always uses the shared format, even when the foreign trade
                    // complement changes the format of importe.
                    w.WriteString(concepto.ValorUnitario.ToString(decimales).Replace(",", String.Empty).Trim());
                    w.WriteEndAttribute();

                    //Importe
                    w.WriteStartAttribute("importe");
                    // importe is the only concept amount whose format depends on a complement.
                    // With ComercioExteriorConstruccion present it uses CFDConstants.L4GRFormat,
                    // otherwise the shared format. cantidad and valorUnitario keep the shared
                    // format in both cases, so they can show a different number of decimals than
                    // importe.
                    w.WriteString(concepto.Importe.ToString(comprobante.Complemento != null && comprobante.Complemento.ComercioExteriorConstruccion != null ? CFDConstants.L4GRFormat : decimales).Replace(",", String.Empty).Trim());
                    w.WriteEndAttribute();

                    //Informacion Aduanera
                    if (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0)
                    {
                        // Each customs entry becomes its own cfdi:InformacionAduanera child of the
                        // concept. numero, fecha and aduana are written without tests, and fecha
                        // is a string written as given, not a formatted date.
                        foreach (InformacionAduaneraEntity registroAduanero in concepto.InformacionAduanera)
                        {
                            w.WriteStartElement("cfdi:InformacionAduanera");

                            w.WriteStartAttribute("numero");
                            w.WriteString(registroAduanero.Numero.Trim());
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("fecha");
                            w.WriteString(registroAduanero.Fecha.Trim());
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("aduana");
                            w.WriteString(registroAduanero.Aduana.Trim());
                            w.WriteEndAttribute();

                            w.WriteEndElement();
                        }
                    }
                    //CuentaPredial
                    if (concepto.CuentaPredial != null)
                    {
                        // CuentaPredial is only checked for null, so an empty list writes nothing.
                        // Each entry's CuentaPredial string becomes the numero attribute of its
                        // own cfdi:CuentaPredial element.
                        foreach (CuentaPredialEntity cuenta in concepto.CuentaPredial)
                        {
                            w.WriteStartElement("cfdi:CuentaPredial");

                            w.WriteStartAttribute("numero");
                            w.WriteString(cuenta.CuentaPredial.Trim());
                            w.WriteEndAttribute();

                            w.WriteEndElement();
                        }
                    }
                    //Comprobante 3.3 Requiere registros para complementos adicionales
                    //si es aduana by tercero
                    if ((comprobante.Complemento != null && comprobante.Complemento.VentaVehiculos != null) ||
                    (concepto.ComplementoConcepto != null && concepto.ComplementoConcepto.PorCuentadeTerceros != null))
                    {
                        // cfdi:ComplementoConcepto opens when the document has VentaVehiculos or
                        // this concept has PorCuentadeTerceros. Example: three concepts,
                        // VentaVehiculos on the document and a third-party complement on the
                        // second; all three get ComplementoConcepto with VentaVehiculos inside,
                        // and only the second also gets AduanaPorCuentaTerceros.
                        w.WriteStartElement("cfdi:ComplementoConcepto");
                        if (comprobante.Complemento != null)
                        {
                            // The document-level VentaVehiculos is written inside every concept's
                            // complement, so its data is repeated once per concept rather than
                            // once per document.
                            if (comprobante.Complemento.VentaVehiculos != null)
                            {
                                Entities.Complementos.VentaVehiculosEntity complemobtoVentavehiculos = comprobante.Complemento.VentaVehiculos;

                                w.WriteStartElement("ventavehiculos:VentaVehiculos");

                                // version is trimmed and must be non-null. ClaveVehicular, written
                                // next, gets neither a test nor a Trim and is written exactly as
                                // stored.
                                w.WriteStartAttribute("version");
                                w.WriteString(complemobtoVentavehiculos.Version.Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("ClaveVehicular");
                                w.WriteString(complemobtoVentavehiculos.ClaveVehicular);
                                w.WriteEndAttribute();

                                // NIV is optional and is written under the attribute name Niv, in
                                // that mixed case.
                                if (!string.IsNullOrEmpty(complemobtoVentavehiculos.NIV))
                                {
                                    w.WriteStartAttribute("Niv");
                                    w.WriteString(complemobtoVentavehiculos.NIV);
                                    w.WriteEndAttribute();
                                }

                                // A customs number triggers the nested
                                // registroaduana:RegistroAduana element; the root declared that
                                // prefix on the same AduanaNumero test. AduanaFecha is written as
                                // yyyy-MM-dd whatever its time part, and aduana is optional.
                                if (!string.IsNullOrEmpty(complemobtoVentavehiculos.AduanaNumero))
                                {
                                    w.WriteStartElement("registroaduana:RegistroAduana");

                                    w.WriteStartAttribute("numero");
                                    w.WriteString(complemobtoVentavehiculos.AduanaNumero);
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("fecha");
                                    w.WriteString(complemobtoVentavehiculos.AduanaFecha.ToString("yyyy-MM-dd"));
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(complemobtoVentavehiculos.Aduana))
                                    {
                                        w.WriteStartAttribute("aduana");
                                        w.WriteString(complemobtoVentavehiculos.Aduana);
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteEndElement();
                                }

                                // Closes ventavehiculos:VentaVehiculos before the third-party
                                // block, so both sit side by side in the same ComplementoConcepto.
                                w.WriteEndElement();
                            }
                        }

                            // The third-party block runs independently of VentaVehiculos, and a
                            // concept can get both. All of its elements use the registroaduana
                            // prefix.
                            if (concepto.ComplementoConcepto != null)
                            {
                                if (concepto.ComplementoConcepto.PorCuentadeTerceros != null)
                                {
                                    // Opens registroaduana:AduanaPorCuentaTerceros. Its version
                                    // and rfc are required and trimmed, while nombre is optional.
                                    w.WriteStartElement("registroaduana:AduanaPorCuentaTerceros");

                                    w.WriteStartAttribute("version");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.Version.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("rfc");
                                    w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.RFC.Trim());
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.Nombre))
                                    {
                                        w.WriteStartAttribute("nombre");
                                        w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    // InformacionFiscalTercero is optional, and each of its
                                    // attributes, pais included, is left out when null or empty.
                                    // An object with no fields set still yields an empty element.
                                    if (concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero != null)
                                    {
                                        w.WriteStartElement("registroaduana:InformacionFiscalTercero");

                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle))
                                        {
                                            w.WriteStartAttribute("calle");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior))
                                        {
                                            w.WriteStartAttribute("noExterior");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior))
                                        {
                                            w.WriteStartAttribute("noInterior");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia))
                                        {
                                            w.WriteStartAttribute("colonia");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad))
                                        {
                                            w.WriteStartAttribute("localidad");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia))
                                        {
                                            w.WriteStartAttribute("referencia");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio))
                                        {
                                            w.WriteStartAttribute("municipio");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado))
                                        {
                                            w.WriteStartAttribute("estado");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais))
                                        {
                                            w.WriteStartAttribute("pais");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal))
                                        {
                                            w.WriteStartAttribute("codigoPostal");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        w.WriteEndElement();
                                    }

                                    // Here InformacionAduanera is a single object, not a list as
                                    // on the concept itself. Each of its three attributes is
                                    // optional.
                                    if (concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera != null)
                                    {
                                        w.WriteStartElement("registroaduana:InformacionAduanera");

                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero))
                                        {
                                            w.WriteStartAttribute("numero");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        // DateTime.MinValue marks an unset date and suppresses
                                        // fecha; any other value is written as yyyy-MM-dd,
                                        // dropping the time part.
                                        if (concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha != DateTime.MinValue)
                                        {
                                            w.WriteStartAttribute("fecha");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha.ToString("yyyy-MM-dd"));
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana))
                                        {
                                            w.WriteStartAttribute("aduana");
                                            w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        w.WriteEndElement();
                                    }

                                    // Each Parte becomes a registroaduana:Parte element with its
                                    // own nested customs entries. The block is skipped when the
                                    // list is null or empty.
                                    if (concepto.ComplementoConcepto.PorCuentadeTerceros.Parte != null && concepto.ComplementoConcepto.PorCuentadeTerceros.Parte.Count > 0)
                                    {
                                        foreach (Entities.Complementos.PagoTerceros.CLS_Parte parte in concepto.ComplementoConcepto.PorCuentadeTerceros.Parte)
                                        {
                                            w.WriteStartElement("registroaduana:Parte");

                                            w.WriteStartAttribute("cantidad");
                                            // cantidad uses the fixed F4 format rather than the
                                            // shared one, so it always shows four decimals without
                                            // grouping, whatever CantidadDecimales is. Example:
                                            // 2.5 becomes 2.5000.
                                            w.WriteString(parte.Cantidad.ToString("F4").Replace(",", String.Empty));
                                            w.WriteEndAttribute();

                                            if (!string.IsNullOrEmpty(parte.Unidad))
                                            {
                                                w.WriteStartAttribute("unidad");
                                                w.WriteString(parte.Unidad.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            // noIdentificacion is required and trimmed.
                                            // descripcion is required too but is written without
                                            // trimming.
                                            w.WriteStartAttribute("noIdentificacion");
                                            w.WriteString(parte.NoIdentificacion.Trim());
                                            w.WriteEndAttribute();
                                            w.WriteStartAttribute("descripcion");
                                            // Unlike almost every other text value in this method,
                                            // descripcion is not trimmed, so any surrounding
                                            // spaces reach the output.
                                            w.WriteString(parte.Descripcion); ;
                                            w.WriteEndAttribute();
                                            // valorUnitario and importe are written only when
                                            // positive, so a zero value leaves the attribute out
                                            // instead of printing 0.00.
                                            if (parte.ValorUnitario > 0)
                                            {
                                                w.WriteStartAttribute("valorUnitario");
                                                w.WriteString(parte.ValorUnitario.ToString(decimales).Replace(",", String.Empty));
                                                w.WriteEndAttribute();
                                            }
                                            if (parte.Importe > 0)
                                            {
                                                w.WriteStartAttribute("importe");
                                                w.WriteString(parte.Importe.ToString(decimales).Replace(",", String.Empty));
                                                w.WriteEndAttribute();
                                            }
                                            // A part can carry several customs entries. Each gets
                                            // its own registroaduana:InformacionAduanera with the
                                            // same optional attributes and MinValue date rule as
                                            // the single entry above.
                                            if (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0)
                                            {
                                                foreach (Entities.Complementos.PagoTerceros.CLS_InformacionAduanera infAduanera in parte.InformacionAduanera)
                                                {
                                                    w.WriteStartElement("registroaduana:InformacionAduanera");
                                                    if (!string.IsNullOrEmpty(infAduanera.Numero))
                                                    {
                                                        w.WriteStartAttribute("numero");
                                                        w.WriteString(infAduanera.Numero.Trim());
                                                        w.WriteEndAttribute();
                                                    }
                                                    if (infAduanera.Fecha != DateTime.MinValue)
                                                    {
                                                        w.WriteStartAttribute("fecha");
                                                        w.WriteString(infAduanera.Fecha.ToString("yyyy-MM-dd"));
                                                        w.WriteEndAttribute();
                                                    }
                                                    if (!string.IsNullOrEmpty(infAduanera.Aduana))
                                                    {
                                                        w.WriteStartAttribute("aduana");
                                                        w.WriteString(infAduanera.Aduana.Trim());
                                                        w.WriteEndAttribute();
                                                    }
                                                    w.WriteEndElement();
                                                }
                                            }
                                            // Closes the current registroaduana:Parte, so the next
                                            // part opens as a sibling.
                                            w.WriteEndElement();
                                        }
                                    }

                                    // The third-party property account is a single object, and its
                                    // Numero is required once the object exists.
                                    if (concepto.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial != null)
                                    {
                                        w.WriteStartElement("registroaduana:CuentaPredial");

                                        w.WriteStartAttribute("numero");
                                        w.WriteString(concepto.ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim());
                                        w.WriteEndAttribute();

                                        w.WriteEndElement();
                                    }

                                    // The third-party Impuestos element is written whenever its
                                    // object exists, even if both lists are empty; in that case it
                                    // has no children.
                                    if (concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos != null)
                                    {
                                        w.WriteStartElement("registroaduana:Impuestos");

                                        if (concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones != null && concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones.Count > 0)
                                        {
                                            w.WriteStartElement("registroaduana:Retenciones");

                                            foreach (Entities.Complementos.PagoTerceros.CLS_Retencion retencion in concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones)
                                            {
                                                w.WriteStartElement("registroaduana:Retencion");

                                                w.WriteStartAttribute("impuesto");
                                                // The tax code is the name of the
                                                // enumImpuestoRetencion member whose value matches
                                                // retencion.Impuesto. Enum.GetName returns null for
                                                // a value that is no defined member, and Trim on
                                                // that null throws.
                                                w.WriteString(Enum.GetName(typeof(Enumerations.enumImpuestoRetencion), retencion.Impuesto).Trim());
                                                w.WriteEndAttribute();

                                                w.WriteStartAttribute("importe");
                                                w.WriteString(retencion.Importe.ToString(decimales).Replace(",", String.Empty));
                                                w.WriteEndAttribute();

                                                w.WriteEndElement();
                                            }
                                            w.WriteEndElement();
                                        }
                                        if (concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados != null && concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados.Count > 0)
                                        {
                                            w.WriteStartElement("registroaduana:Traslados");

                                            foreach (Entities.Complementos.PagoTerceros.CLS_Traslado traslado in concepto.ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados)
                                            {
                                                w.WriteStartElement("registroaduana:Traslado");

                                                w.WriteStartAttribute("impuesto");
                                                // Unlike the retentions, the transfer tax is already
                                                // a string and is written after trimming. tasa and
                                                // importe use the shared format.
                                                w.WriteString(traslado.Impuesto.Trim());
                                                w.WriteEndAttribute();

                                                w.WriteStartAttribute("tasa");
                                                w.WriteString(traslado.Tasa.ToString(decimales).Replace(",", String.Empty));
                                                w.WriteEndAttribute();

                                                w.WriteStartAttribute("importe");
                                                w.WriteString(traslado.Importe.ToString(decimales).Replace(",", String.Empty));
                                                w.WriteEndAttribute();

                                                w.WriteEndElement();
                                            }
                                            w.WriteEndElement();
                                        }
                                        w.WriteEndElement();
                                    }
                                    // Closes registroaduana:AduanaPorCuentaTerceros after all of
                                    // its optional children, so the parts, account and taxes stay
                                    // inside it.
                                    w.WriteEndElement();
                                } //fin PorCuentadeTerceros

                            }
                        // Closes cfdi:ComplementoConcepto. Its opening and closing sit inside the
                        // same condition, so each concept either gets a whole complement or none.
                        w.WriteEndElement(); //cierre ComplementoConcepto
                    } //fin complementos concepto

                    // Closes the current cfdi:Concepto, so the next iteration opens a sibling.
                    w.WriteEndElement();
                }

                // Closes cfdi:Conceptos before the document-level taxes are written.
                w.WriteEndElement();

                //Impuestos
                w.WriteStartElement("cfdi:Impuestos");
                // The cfdi:Impuestos element itself is always written. When comprobante.Impuestos
                // is null it stays empty, with no attributes or children.
                if (comprobante.Impuestos != null)
                {
                    // The retained total is written only when it has a value and at least one
                    // retention exists. Example: TotalImpuestosRetenidos 160 with an empty
                    // Retenciones list writes no attribute, while one retention and 2 decimals
                    // give 160.00.
                    if (comprobante.Impuestos.TotalImpuestosRetenidos != null && comprobante.Impuestos.Retenciones.Count > 0)
                    {
                        w.WriteStartAttribute("totalImpuestosRetenidos");
                        w.WriteString(comprobante.Impuestos.TotalImpuestosRetenidos.Value.ToString(decimales).Replace(",", String.Empty).Trim());
                        w.WriteEndAttribute();
                    }
                    // The transferred total follows the same rule: it needs a value and at least
                    // one entry in Traslados.
                    if (comprobante.Impuestos.TotalImpuestosTrasladados != null && comprobante.Impuestos.Traslados.Count > 0)
                    {
                        w.WriteStartAttribute("totalImpuestosTrasladados");
                        w.WriteString(comprobante.Impuestos.TotalImpuestosTrasladados.Value.ToString(decimales).Replace(",", String.Empty).Trim());
                        w.WriteEndAttribute();
                    }

                    // From here on Retenciones and Traslados are read without null checks, so both
                    // lists must exist whenever Impuestos is set. An empty list writes no wrapper
                    // element.
                    if (comprobante.Impuestos.Retenciones.Count > 0)
                    {
                        w.WriteStartElement("cfdi:Retenciones");

                        foreach (RetencionEntity retencion in comprobante.Impuestos.Retenciones)
                        {
                            w.WriteStartElement("cfdi:Retencion");

                            w.WriteStartAttribute("impuesto");
                            // impuesto is the ToString text of the retention's Impuesto value, so
                            // the written code depends on that type.
                            w.WriteString(retencion.Impuesto.ToString().Trim());
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("importe");
                            w.WriteString(retencion.Importe.ToString(decimales).Replace(",", String.Empty).Trim());
                            w.WriteEndAttribute();

                            w.WriteEndElement();
                        }

                        w.WriteEndElement();
                    }

                    // The transfer wrapper is written only when Traslados has entries, and it
                    // comes after the retentions wrapper.
                    if (comprobante.Impuestos.Traslados.Count > 0)
                    {
                        w.WriteStartElement("cfdi:Traslados");

                        foreach (TrasladoEntity traslado in comprobante.Impuestos.Traslados)
                        {
                            w.WriteStartElement("cfdi:Traslado");

                            w.WriteStartAttribute("impuesto");
                            w.WriteString(traslado.Impuesto.ToString().Trim());
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("tasa");
                            // tasa uses the shared format like every amount here. Example: 0.16
                            // with 2 decimals gives 0.16, while 0 decimals would print 0.
                            w.WriteString(traslado.Tasa.ToString(decimales).Replace(",", String.Empty).Trim());
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("importe");
                            w.WriteString(traslado.Importe.ToString(decimales).Replace(",", String.Empty).Trim());
                            w.WriteEndAttribute();

                            w.WriteEndElement();
                        }

                        w.WriteEndElement();
                    }
                }

                // Closes cfdi:Impuestos after both wrappers, which keeps them inside it.
                w.WriteEndElement();

                //Complemento
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.ImpuestosLocales != null ||
                        comprobante.Complemento.NominaEntity != null ||
                         comprobante.Complemento.NominaEntity12 != null ||
                         comprobante.Complemento.NotariosPublicosEntity != null ||
                         comprobante.Complemento.VehiculoUsado != null ||
                         comprobante.Complemento.ServiciosParcialesContruccion != null ||
                         comprobante.Complemento.ComercioExteriorConstruccion != null ||
                         comprobante.Complemento.INEConstruccion != null ||
                         (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0) ||
                         (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0))
                    {
                        // cfdi:Complemento opens only when at least one complement in the test
                        // above is present. VentaVehiculos is not part of that test; its content
                        // goes inside the concepts. So a document whose only complement is
                        // VentaVehiculos gets no cfdi:Complemento element. Pagos and Leyendas
                        // count only with a non-empty list.
                        w.WriteStartElement("cfdi:Complemento");

                        // Local taxes become a single implocal:ImpuestosLocales element. Its
                        // amounts always use CFDConstants.L4GRFormat, never the CantidadDecimales
                        // format.
                        if (comprobante.Complemento.ImpuestosLocales != null)
                        {
                            //implocal
                            w.WriteStartElement("implocal:ImpuestosLocales");

                            w.WriteStartAttribute("version");
                            w.WriteString(comprobante.Complemento.ImpuestosLocales.Version.Trim());
                            w.WriteEndAttribute();

                            // Both totals are nullable and are left out when they have no value; a
                            // value of zero is still written.
                            if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                            {
                                w.WriteStartAttribute("TotaldeRetenciones");
                                w.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString(CFDConstants.L4GRFormat).Replace(",", String.Empty).Trim());
                                w.WriteEndAttribute();
                            }

                            if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                            {
                                w.WriteStartAttribute("TotaldeTraslados");
                                w.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString(CFDConstants.L4GRFormat).Replace(",", String.Empty).Trim());
                                w.WriteEndAttribute();
                            }

                            // RetencionesLocales and TrasladosLocales are read without null
                            // checks, so both lists must exist. Each entry becomes its own
                            // implocal:RetencionesLocales or implocal:TrasladosLocales element
                            // directly under ImpuestosLocales, with no wrapper for the group.
                            if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                            {
                                foreach (RetencionLocalEntity retencionLocal in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                                {
                                    //Retenciones
                                    w.WriteStartElement("implocal:RetencionesLocales");

                                    // ImpLocRetenido is required and trimmed, and TasadeRetencion
                                    // and Importe use the fixed local-tax format.
                                    w.WriteStartAttribute("ImpLocRetenido");
                                    w.WriteString(retencionLocal.ImpLocRetenido.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("TasadeRetencion");
                                    w.WriteString(retencionLocal.TasadeRetencion.ToString(CFDConstants.L4GRFormat).Replace(",", String.Empty).Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Importe");
                                    w.WriteString(retencionLocal.Importe.ToString(CFDConstants.L4GRFormat).Replace(",", String.Empty).Trim());
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }
                            }

                            if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                            {
                                foreach (TrasladoLocalEntity trasladoLocal in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                                {
                                    w.WriteStartElement("implocal:TrasladosLocales");

                                    w.WriteStartAttribute("ImpLocTrasladado");
                                    w.WriteString(trasladoLocal.ImpLocTrasladado.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("TasadeTraslado");
                                    w.WriteString(trasladoLocal.TasadeTraslado.ToString(CFDConstants.L4GRFormat).Replace(",", String.Empty).Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Importe");
                                    w.WriteString(trasladoLocal.Importe.ToString(CFDConstants.L4GRFormat).Replace(",", String.Empty).Trim());
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }
                            }

                            // Closes implocal:ImpuestosLocales after the retention and transfer
                            // entries.
                            w.WriteEndElement();
                        }

                        // Version 1.1 payroll: a single nomina:Nomina element from one
                        // NominaEntity. Dates, paid days, the relation start date, seniority and
                        // salary attributes are required. Percepciones, Deducciones, Incapacidades
                        // and HorasExtras are optional children.
                        if (comprobante.Complemento.NominaEntity != null)
                        {
                            NominaEntity n = comprobante.Complemento.NominaEntity;

                            //nomina
                            w.WriteStartElement("nomina:Nomina");
                            // Version is trimmed, but most other text attributes of this element
                            // are written untrimmed after an emptiness test.
                            w.WriteStartAttribute("Version");
                            w.WriteString(n.Version.Trim());
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(n.RegistroPatronal))
                            {
                                w.WriteStartAttribute("RegistroPatronal");
                                w.WriteString(n.RegistroPatronal);
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(n.NumEmpleado))
                            {
                                w.WriteStartAttribute("NumEmpleado");
                                w.WriteString(n.NumEmpleado);
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(n.Curp))
                            {
                                w.WriteStartAttribute("CURP");
                                w.WriteString(n.Curp);
                                w.WriteEndAttribute();
                            }
                            w.WriteStartAttribute("TipoRegimen");
                            // TipoRegimen is written through ToString, with no test, on every
                            // payroll element.
                            w.WriteString(n.TipoRegimen.ToString());
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(n.NumSeguridadSocial))
                            {
                                w.WriteStartAttribute("NumSeguridadSocial");
                                w.WriteString(n.NumSeguridadSocial);
                                w.WriteEndAttribute();
                            }

                            // FechaPago, FechaInicialPago and FechaFinalPago are always written as
                            // yyyy-MM-dd, with no unset-date test in this structure.
                            w.WriteStartAttribute("FechaPago");
                            w.WriteString(n.FechaPago.ToString("yyyy-MM-dd"));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("FechaInicialPago");
                            w.WriteString(n.FechaInicialPago.ToString("yyyy-MM-dd"));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("FechaFinalPago");
                            w.WriteString(n.FechaFinalPago.ToString("yyyy-MM-dd"));
                            w.WriteEndAttribute();

                            // NumDiasPagados uses the shared format, so 15 with 2 decimals becomes
                            // 15.00. The 1.2 structure writes the same value with F3 instead.
                            w.WriteStartAttribute("NumDiasPagados");
                            w.WriteString(n.NumDiasPagados.ToString(decimales).Replace(",", String.Empty));
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(n.Departamento))
                            {
                                w.WriteStartAttribute("Departamento");
                                w.WriteString(n.Departamento);
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(n.Clabe))
                            {
                                // Clabe and Banco are strings, so their ToString calls return the
                                // same text; both are optional.
                                w.WriteStartAttribute("CLABE");
                                w.WriteString(n.Clabe.ToString());
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(n.Banco))
                            {
                                w.WriteStartAttribute("Banco");
                                w.WriteString(n.Banco.ToString());
                                w.WriteEndAttribute();
                            }

                            // FechaInicioRelLaboral is always written, and Antiguedad follows,
                            // written through ToString without a format.
                            w.WriteStartAttribute("FechaInicioRelLaboral");
                            w.WriteString(n.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("Antiguedad");
                            w.WriteString(n.Antiguedad.ToString());
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(n.Puesto))
                            {
                                w.WriteStartAttribute("Puesto");
                                w.WriteString(n.Puesto);
                                w.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(n.TipoContrato))
                            {
                                w.WriteStartAttribute("TipoContrato");
                                w.WriteString(n.TipoContrato);
                                w.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(n.TipoJornada))
                            {
                                w.WriteStartAttribute("TipoJornada");
                                w.WriteString(n.TipoJornada);
                                w.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(n.PeriodicidadPago))
                            {
                                w.WriteStartAttribute("PeriodicidadPago");
                                w.WriteString(n.PeriodicidadPago);
                                w.WriteEndAttribute();
                            }

                            // The value comes from the SalarioBaseCotApoor property but is written
                            // under the attribute name SalarioBaseCotApor.
                            w.WriteStartAttribute("SalarioBaseCotApor");
                            w.WriteString(n.SalarioBaseCotApoor.ToString(decimales).Replace(",", String.Empty));
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(n.RiesgoPuesto))
                            {
                                w.WriteStartAttribute("RiesgoPuesto");
                                w.WriteString(n.RiesgoPuesto.ToString());
                                w.WriteEndAttribute();
                            }

                            w.WriteStartAttribute("SalarioDiarioIntegrado");
                            w.WriteString(n.SalarioDiarioIntegrado.ToString(decimales).Replace(",", String.Empty));
                            w.WriteEndAttribute();

                            // Percepciones is written only when the object exists and its
                            // PersepcionEntity list has entries; that list must be non-null
                            // whenever the object is set. TotalGravado and TotalExento are copied
                            // from the object, not summed here.
                            if (n.PercepcionesEntity != null && n.PercepcionesEntity.PersepcionEntity.Count > 0)
                            {
                                w.WriteStartElement("nomina:Percepciones");

                                w.WriteStartAttribute("TotalGravado");
                                w.WriteString(n.PercepcionesEntity.TotalGravado.ToString(decimales).Replace(",", String.Empty));
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("TotalExento");
                                w.WriteString(n.PercepcionesEntity.TotalExento.ToString(decimales).Replace(",", String.Empty));
                                w.WriteEndAttribute();

                                foreach (PercepcionEntity percepcion in n.PercepcionesEntity.PersepcionEntity)
                                {
                                    //percepcion
                                    w.WriteStartElement("nomina:Percepcion");

                                    // TipoPercepcion goes through ToString. Clave and Concepto are
                                    // optional in this structure, and both amounts are always
                                    // written.
                                    w.WriteStartAttribute("TipoPercepcion");
                                    w.WriteString(percepcion.TipoPercepcion.ToString());
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(percepcion.Clave))
                                    {
                                        w.WriteStartAttribute("Clave");
                                        w.WriteString(percepcion.Clave);
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(percepcion.Concepto))
                                    {
                                        w.WriteStartAttribute("Concepto");
                                        w.WriteString(percepcion.Concepto);
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("ImporteGravado");
                                    w.WriteString(percepcion.ImporteGravado.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("ImporteExento");
                                    w.WriteString(percepcion.ImporteExento.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }

                                w.WriteEndElement();
                            }

                            // Deductions mirror perceptions: the wrapper needs a non-empty list,
                            // and each entry writes its type, optional Clave and Concepto, and
                            // both amounts.
                            if (n.DeduccionesEntity != null && n.DeduccionesEntity.DeduccionEntity.Count > 0)
                            {
                                w.WriteStartElement("nomina:Deducciones");

                                w.WriteStartAttribute("TotalGravado");
                                w.WriteString(n.DeduccionesEntity.TotalGravado.ToString(decimales).Replace(",", String.Empty));
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("TotalExento");
                                w.WriteString(n.DeduccionesEntity.TotalExento.ToString(decimales).Replace(",", String.Empty));
                                w.WriteEndAttribute();

                                foreach (DeduccionEntity deduccion in n.DeduccionesEntity.DeduccionEntity)
                                {
                                    w.WriteStartElement("nomina:Deduccion");

                                    w.WriteStartAttribute("TipoDeduccion");
                                    w.WriteString(deduccion.TipoDeduccion.ToString());
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(deduccion.Clave))
                                    {
                                        w.WriteStartAttribute("Clave");
                                        w.WriteString(deduccion.Clave);
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(deduccion.Concepto))
                                    {
                                        w.WriteStartAttribute("Concepto");
                                        w.WriteString(deduccion.Concepto);
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("ImporteGravado");
                                    w.WriteString(deduccion.ImporteGravado.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("ImporteExento");
                                    w.WriteString(deduccion.ImporteExento.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }

                                w.WriteEndElement();
                            }

                            // Disability entries go inside a nomina:Incapacidades wrapper. Here
                            // DiasIncapacidad uses the shared decimal format, while the 1.2
                            // structure writes it with plain ToString.
                            if (n.IncapacidadEntity != null && n.IncapacidadEntity.Count > 0)
                            {
                                w.WriteStartElement("nomina:Incapacidades");

                                foreach (IncapacidadEntity incapacidad in n.IncapacidadEntity)
                                {
                                    w.WriteStartElement("nomina:Incapacidad");

                                    w.WriteStartAttribute("DiasIncapacidad");
                                    w.WriteString(incapacidad.DiasIncapacidad.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("TipoIncapacidad");
                                    w.WriteString(incapacidad.TipoIncapacidad.ToString());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Descuento");
                                    w.WriteString(incapacidad.Descuento.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }

                                w.WriteEndElement();
                            }

                            // Overtime entries sit in a nomina:HorasExtras wrapper with one
                            // nomina:HorasExtra each. Dias and HorasExtra use plain ToString, and
                            // TipoHoras is required.
                            if (n.HorasExtraEntity != null && n.HorasExtraEntity.Count > 0)
                            {
                                w.WriteStartElement("nomina:HorasExtras");

                                foreach (HoraExtraEntity horaExtra in n.HorasExtraEntity)
                                {
                                    w.WriteStartElement("nomina:HorasExtra");

                                    w.WriteStartAttribute("Dias");
                                    w.WriteString(horaExtra.Dias.ToString());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("TipoHoras");
                                    w.WriteString(horaExtra.TipoHoras);
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("HorasExtra");
                                    w.WriteString(horaExtra.HorasExtra.ToString());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("ImportePagado");
                                    w.WriteString(horaExtra.ImportePagado.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }

                                w.WriteEndElement();
                            }

                            // Closes nomina:Nomina after its optional child groups.
                            w.WriteEndElement();
                        }

                        // NominaEntity12 is a list: each entry opens its own nomina12:Nomina under
                        // the same cfdi:Complemento. For example, two entries produce two sibling
                        // Nomina elements.
                        if (comprobante.Complemento.NominaEntity12 != null)
                        {
                            foreach (Entities.Complementos.Nomina12.NominaEntity n1 in comprobante.Complemento.NominaEntity12)
                            {
                                w.WriteStartElement("nomina12:Nomina");

                                w.WriteStartAttribute("Version");
                                // Version and TipoNomina are required and trimmed, and the three
                                // dates that follow are always written as yyyy-MM-dd.
                                w.WriteString(n1.Version.Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("TipoNomina");
                                w.WriteString(n1.TipoNomina.Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("FechaPago");
                                w.WriteString(n1.FechaPago.ToString("yyyy-MM-dd"));
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("FechaInicialPago");
                                w.WriteString(n1.FechaInicialPago.ToString("yyyy-MM-dd"));
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("FechaFinalPago");
                                w.WriteString(n1.FechaFinalPago.ToString("yyyy-MM-dd"));
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("NumDiasPagados");
                                // NumDiasPagados uses the fixed F3 format here, independent of
                                // CantidadDecimales: 15 becomes 15.000 and 7.5 becomes 7.500.
                                w.WriteString(n1.NumDiasPagados.ToString("F3").Replace(",", String.Empty));
                                w.WriteEndAttribute();

                                // Each of the three totals is left out when it is exactly zero. A
                                // payroll without deductions therefore has no TotalDeducciones
                                // attribute rather than one reading 0.00.
                                if (n1.TotalPercepciones != 0)
                                {
                                    w.WriteStartAttribute("TotalPercepciones");
                                    w.WriteString(n1.TotalPercepciones.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();
                                }

                                if (n1.TotalDeducciones != 0)
                                {
                                    w.WriteStartAttribute("TotalDeducciones");
                                    w.WriteString(n1.TotalDeducciones.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();
                                }

                                if (n1.TotalOtrosPagos != 0)
                                {
                                    w.WriteStartAttribute("TotalOtrosPagos");
                                    w.WriteString(n1.TotalOtrosPagos.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();
                                }

                                // The payroll Emisor is optional, and its three attributes are
                                // each left out when null or empty. EntidadSNCF nests inside it
                                // when present.
                                if (n1.Emisor != null)
                                {
                                    w.WriteStartElement("nomina12:Emisor");

                                    if (!string.IsNullOrEmpty(n1.Emisor.Curp))
                                    {
                                        w.WriteStartAttribute("Curp");
                                        w.WriteString(n1.Emisor.Curp);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n1.Emisor.RegistroPatronal))
                                    {
                                        w.WriteStartAttribute("RegistroPatronal");
                                        w.WriteString(n1.Emisor.RegistroPatronal);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n1.Emisor.RfcPatronOrigen))
                                    {
                                        w.WriteStartAttribute("RfcPatronOrigen");
                                        w.WriteString(n1.Emisor.RfcPatronOrigen);
                                        w.WriteEndAttribute();
                                    }

                                    if (n1.Emisor.EntidadSNCF != null)
                                    {
                                        w.WriteStartElement("nomina12:EntidadSNCF");

                                        // OrigenRecurso is required and trimmed, and
                                        // MontoRecursoPropio is always written with the shared
                                        // format.
                                        w.WriteStartAttribute("OrigenRecurso");
                                        w.WriteString(n1.Emisor.EntidadSNCF.OrigenRecurso.Trim());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("MontoRecursoPropio");
                                        w.WriteString(n1.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteEndElement();
                                    }
                                    w.WriteEndElement();
                                }

                                // The payroll Receptor is optional. When present,
                                // FechaInicioRelLaboral, Antigüedad, TipoContrato, TipoRegimen,
                                // NumEmpleado, PeriodicidadPago and ClaveEntFed are written
                                // without tests, so the strings among them must be non-null.
                                if (n1.Receptor != null)
                                {
                                    w.WriteStartElement("nomina12:Receptor");

                                    if (!string.IsNullOrEmpty(n1.Receptor.Curp))
                                    {
                                        w.WriteStartAttribute("Curp");
                                        w.WriteString(n1.Receptor.Curp.Trim());
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(n1.Receptor.NumSeguridadSocial))
                                    {
                                        w.WriteStartAttribute("NumSeguridadSocial");
                                        w.WriteString(n1.Receptor.NumSeguridadSocial.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("FechaInicioRelLaboral");
                                    w.WriteString(n1.Receptor.FechaInicioRelLaboral.ToString("yyyy-MM-dd"));
                                    w.WriteEndAttribute();

                                    // The attribute name contains ü and relies on the writer's
                                    // UTF-8 encoding. The value is a string and is trimmed.
                                    w.WriteStartAttribute("Antigüedad");
                                    w.WriteString(n1.Receptor.Antigüedad.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("TipoContrato");
                                    w.WriteString(n1.Receptor.TipoContrato);
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(n1.Receptor.Sindicalizado))
                                    {
                                        w.WriteStartAttribute("Sindicalizado");
                                        w.WriteString(n1.Receptor.Sindicalizado);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n1.Receptor.TipoJornada))
                                    {
                                        w.WriteStartAttribute("TipoJornada");
                                        w.WriteString(n1.Receptor.TipoJornada.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("TipoRegimen");
                                    w.WriteString(n1.Receptor.TipoRegimen.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("NumEmpleado");
                                    w.WriteString(n1.Receptor.NumEmpleado);
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(n1.Receptor.Departamento))
                                    {
                                        w.WriteStartAttribute("Departamento");
                                        w.WriteString(n1.Receptor.Departamento);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n1.Receptor.Puesto))
                                    {
                                        w.WriteStartAttribute("Puesto");
                                        w.WriteString(n1.Receptor.Puesto);
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n1.Receptor.RiesgoPuesto))
                                    {
                                        w.WriteStartAttribute("RiesgoPuesto");
                                        w.WriteString(n1.Receptor.RiesgoPuesto.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("PeriodicidadPago");
                                    w.WriteString(n1.Receptor.PeriodicidadPago);
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(n1.Receptor.Banco))
                                    {
                                        w.WriteStartAttribute("Banco");
                                        w.WriteString(n1.Receptor.Banco.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(n1.Receptor.CuentaBancaria))
                                    {
                                        w.WriteStartAttribute("CuentaBancaria");
                                        w.WriteString(n1.Receptor.CuentaBancaria.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    // The two salary attributes are left out when exactly zero,
                                    // like the payroll totals.
                                    if (n1.Receptor.SalarioBaseCotApor != 0)
                                    {
                                        w.WriteStartAttribute("SalarioBaseCotApor");
                                        w.WriteString(n1.Receptor.SalarioBaseCotApor.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();
                                    }

                                    if (n1.Receptor.SalarioDiarioIntegrado != 0)
                                    {
                                        w.WriteStartAttribute("SalarioDiarioIntegrado");
                                        w.WriteString(n1.Receptor.SalarioDiarioIntegrado.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("ClaveEntFed");
                                    w.WriteString(n1.Receptor.ClaveEntFed.Trim());
                                    w.WriteEndAttribute();

                                    if (n1.Receptor.SubContrataciones != null && n1.Receptor.SubContrataciones.Count > 0)
                                    {
                                        // Each subcontracting entry is written as its own
                                        // nomina12:SubContratacion element.
                                        foreach (Entities.Complementos.Nomina12.SubContratacionEntity subContratacion in n1.Receptor.SubContrataciones)
                                        {
                                            w.WriteStartElement("nomina12:SubContratacion");

                                            w.WriteStartAttribute("RfcLaboral");
                                            // RfcLaboral is filled from the RfcLabora property.
                                            // PorcentajeTiempo uses the shared format, so 50 with
                                            // 2 decimals becomes 50.00.
                                            w.WriteString(subContratacion.RfcLabora.Trim());
                                            w.WriteEndAttribute();

                                            w.WriteStartAttribute("PorcentajeTiempo");
                                            w.WriteString(subContratacion.PorcentajeTiempo.ToString(decimales).Replace(",", String.Empty));
                                            w.WriteEndAttribute();

                                            w.WriteEndElement();
                                        }
                                    }
                                    // Closes nomina12:Receptor after the subcontracting entries,
                                    // which keeps them nested inside it.
                                    w.WriteEndElement();
                                }

                                // Percepciones needs the object and a non-empty inner list. The
                                // three special totals are left out at zero, while TotalGravado
                                // and TotalExento are always written.
                                if (n1.Percepciones != null && n1.Percepciones.Percepciones.Count > 0)
                                {
                                    w.WriteStartElement("nomina12:Percepciones");

                                    if (n1.Percepciones.TotalSueldos != 0)
                                    {
                                        w.WriteStartAttribute("TotalSueldos");
                                        w.WriteString(n1.Percepciones.TotalSueldos.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();
                                    }

                                    if (n1.Percepciones.TotalSeparacionIndemnizacion != 0)
                                    {
                                        w.WriteStartAttribute("TotalSeparacionIndemnizacion");
                                        w.WriteString(n1.Percepciones.TotalSeparacionIndemnizacion.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();
                                    }

                                    if (n1.Percepciones.TotalJubilacionPensionRetiro != 0)
                                    {
                                        w.WriteStartAttribute("TotalJubilacionPensionRetiro");
                                        w.WriteString(n1.Percepciones.TotalJubilacionPensionRetiro.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("TotalGravado");
                                    w.WriteString(n1.Percepciones.TotalGravado.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("TotalExento");
                                    w.WriteString(n1.Percepciones.TotalExento.ToString(decimales).Replace(",", String.Empty));
                                    w.WriteEndAttribute();

                                    foreach (Entities.Complementos.Nomina12.PercepcionEntity percepcion in n1.Percepciones.Percepciones)
                                    {
                                        w.WriteStartElement("nomina12:Percepcion");

                                        w.WriteStartAttribute("TipoPercepcion");
                                        w.WriteString(percepcion.TipoPercepcion.ToString());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Clave");
                                        // In this structure Clave and Concepto have no tests,
                                        // unlike in 1.1, so every perception writes both
                                        // attributes and both must be non-null.
                                        w.WriteString(percepcion.Clave);
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Concepto");
                                        w.WriteString(percepcion.Concepto);
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("ImporteGravado");
                                        w.WriteString(percepcion.ImporteGravado.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("ImporteExento");
                                        w.WriteString(percepcion.ImporteExento.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        // AccionesOTitulos nests inside the perception it belongs
                                        // to, and both of its prices use the shared format.
                                        if (percepcion.AccionesOTitulos != null)
                                        {
                                            w.WriteStartElement("nomina12:AccionesOTitulos");

                                            w.WriteStartAttribute("ValorMercado");
                                            w.WriteString(percepcion.AccionesOTitulos.ValorMercado.ToString(decimales).Replace(",", String.Empty));
                                            w.WriteEndAttribute();

                                            w.WriteStartAttribute("PrecioAlOtorgarse");
                                            w.WriteString(percepcion.AccionesOTitulos.PrecioAlOtorgarse.ToString(decimales).Replace(",", String.Empty));
                                            w.WriteEndAttribute();

                                            w.WriteEndElement();
                                        }

                                        // In the 1.2 structure, overtime sits directly under its
                                        // nomina12:Percepcion with no wrapper element, one
                                        // nomina12:HorasExtra per entry.
                                        if (percepcion.HorasExtra != null && percepcion.HorasExtra.Count > 0)
                                        {
                                            foreach (Entities.Complementos.Nomina12.HorasExtraEntity horaExtra in percepcion.HorasExtra)
                                            {
                                                w.WriteStartElement("nomina12:HorasExtra");

                                                w.WriteStartAttribute("Dias");
                                                w.WriteString(horaExtra.Dias.ToString());
                                                w.WriteEndAttribute();

                                                w.WriteStartAttribute("TipoHoras");
                                                w.WriteString(horaExtra.TipoHoras);
                                                w.WriteEndAttribute();

                                                w.WriteStartAttribute("HorasExtra");
                                                w.WriteString(horaExtra.HorasExtra.ToString());
                                                w.WriteEndAttribute();

                                                w.WriteStartAttribute("ImportePagado");
                                                w.WriteString(horaExtra.ImportePagado.ToString(decimales).Replace(",", String.Empty));
                                                w.WriteEndAttribute();

                                                w.WriteEndElement();
                                            }
                                        }

                                        // Closes the current nomina12:Percepcion after its
                                        // optional shares and overtime children.
                                        w.WriteEndElement();
                                    }

                                    // JubilacionPensionRetiro and SeparacionIndemnizacion are
                                    // children of Percepciones, written after all perception
                                    // entries. In the first, the three optional amounts are left
                                    // out at zero, and both income amounts are always written.
                                    if (n1.Percepciones.JubilacionPensionRetiro != null)
                                    {
                                        w.WriteStartElement("nomina12:JubilacionPensionRetiro");

                                        if (n1.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != 0)
                                        {
                                            w.WriteStartAttribute("TotalUnaExhibicion");
                                            w.WriteString(n1.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(decimales).Replace(",", String.Empty));
                                            w.WriteEndAttribute();
                                        }

                                        if (n1.Percepciones.JubilacionPensionRetiro.TotalParcialidad != 0)
                                        {
                                            w.WriteStartAttribute("TotalParcialidad");
                                            w.WriteString(n1.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(decimales).Replace(",", String.Empty));
                                            w.WriteEndAttribute();
                                        }

                                        if (n1.Percepciones.JubilacionPensionRetiro.MontoDiario != 0)
                                        {
                                            w.WriteStartAttribute("MontoDiario");
                                            w.WriteString(n1.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(decimales).Replace(",", String.Empty));
                                            w.WriteEndAttribute();
                                        }

                                        w.WriteStartAttribute("IngresoAcumulable");
                                        w.WriteString(n1.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("IngresoNoAcumulable");
                                        w.WriteString(n1.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteEndElement();
                                    }

                                    if (n1.Percepciones.SeparacionIndemnizacion != null)
                                    {
                                        w.WriteStartElement("nomina12:SeparacionIndemnizacion");

                                        w.WriteStartAttribute("TotalPagado");
                                        w.WriteString(n1.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("NumAñosServicio");
                                        // NumAñosServicio uses plain ToString, so no decimals are
                                        // forced. Its attribute name contains ñ and relies on the
                                        // UTF-8 encoding.
                                        w.WriteString(n1.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("UltimoSueldoMensOrd");
                                        w.WriteString(n1.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("IngresoAcumulable");
                                        w.WriteString(n1.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("IngresoNoAcumulable");
                                        w.WriteString(n1.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteEndElement();
                                    }
                                    // Closes nomina12:Percepciones after the retirement and
                                    // separation children.
                                    w.WriteEndElement();
                                }

                                // Deducciones needs a non-empty list. Its two totals are left out
                                // at zero, and each deduction always writes TipoDeduccion, Clave,
                                // Concepto and Importe.
                                if (n1.Deducciones != null && n1.Deducciones.Deducciones.Count > 0)
                                {
                                    w.WriteStartElement("nomina12:Deducciones");

                                    if (n1.Deducciones.TotalOtrasDeducciones != 0)
                                    {
                                        w.WriteStartAttribute("TotalOtrasDeducciones");
                                        w.WriteString(n1.Deducciones.TotalOtrasDeducciones.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();
                                    }

                                    if (n1.Deducciones.TotalImpuestosRetenidos != 0)
                                    {
                                        w.WriteStartAttribute("TotalImpuestosRetenidos");
                                        w.WriteString(n1.Deducciones.TotalImpuestosRetenidos.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();
                                    }

                                    foreach (Entities.Complementos.Nomina12.DeduccionEntity deduccion in n1.Deducciones.Deducciones)
                                    {
                                        w.WriteStartElement("nomina12:Deduccion");

                                        w.WriteStartAttribute("TipoDeduccion");
                                        w.WriteString(deduccion.TipoDeduccion.ToString());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Clave");
                                        w.WriteString(deduccion.Clave);
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Concepto");
                                        w.WriteString(deduccion.Concepto);
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Importe");
                                        w.WriteString(deduccion.Importe.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteEndElement();
                                    }

                                    w.WriteEndElement();
                                }

                                // Each other-payment entry writes its type, Clave, Concepto and
                                // Importe without tests. SubsidioAlEmpleo and
                                // CompensacionSaldosAFavor nest inside it when present.
                                if (n1.OtrosPagos != null && n1.OtrosPagos.Count > 0)
                                {
                                    w.WriteStartElement("nomina12:OtrosPagos");

                                    foreach (Entities.Complementos.Nomina12.OtroPagoEntity otroPago in n1.OtrosPagos)
                                    {
                                        w.WriteStartElement("nomina12:OtroPago");

                                        w.WriteStartAttribute("TipoOtroPago");
                                        w.WriteString(otroPago.TipoOtroPago.ToString());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Clave");
                                        w.WriteString(otroPago.Clave.ToString());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Concepto");
                                        w.WriteString(otroPago.Concepto.ToString());
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("Importe");
                                        w.WriteString(otroPago.Importe.ToString(decimales).Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        if (otroPago.SubsidioAlEmpleo != null)
                                        {
                                            w.WriteStartElement("nomina12:SubsidioAlEmpleo");
                                            w.WriteStartAttribute("SubsidioCausado");
                                            w.WriteString(otroPago.SubsidioAlEmpleo.SubsidioCausado.ToString(decimales).Replace(",", String.Empty));
                                            w.WriteEndAttribute();
                                            w.WriteEndElement();
                                        }

                                        if (otroPago.CompensacionSaldosAFavor != null)
                                        {
                                            w.WriteStartElement("nomina12:CompensacionSaldosAFavor");
                                            w.WriteStartAttribute("SaldoAFavor");
                                            w.WriteString(otroPago.CompensacionSaldosAFavor.SaldoAFavor.ToString(decimales).Replace(",", String.Empty));
                                            w.WriteEndAttribute();
                                            w.WriteStartAttribute("Año");
                                            // Año uses plain ToString, while SaldoAFavor and
                                            // RemanenteSalFav use the shared decimal format.
                                            w.WriteString(otroPago.CompensacionSaldosAFavor.Año.ToString().Replace(",", String.Empty));
                                            w.WriteEndAttribute();
                                            w.WriteStartAttribute("RemanenteSalFav");
                                            w.WriteString(otroPago.CompensacionSaldosAFavor.RemanenteSalFav.ToString(decimales).Replace(",", String.Empty));
                                            w.WriteEndAttribute();
                                            w.WriteEndElement();
                                        }
                                        w.WriteEndElement();
                                    }

                                    w.WriteEndElement();
                                }

                                // Here DiasIncapacidad uses plain ToString, and ImporteMonetario
                                // is left out when exactly zero.
                                if (n1.Incapacidades != null && n1.Incapacidades.Count > 0)
                                {
                                    w.WriteStartElement("nomina12:Incapacidades");

                                    foreach (Entities.Complementos.Nomina12.IncapacidadEntity incapacidad in n1.Incapacidades)
                                    {
                                        w.WriteStartElement("nomina12:Incapacidad");

                                        w.WriteStartAttribute("DiasIncapacidad");
                                        w.WriteString(incapacidad.DiasIncapacidad.ToString().Replace(",", String.Empty));
                                        w.WriteEndAttribute();

                                        w.WriteStartAttribute("TipoIncapacidad");
                                        w.WriteString(incapacidad.TipoIncapacidad.ToString());
                                        w.WriteEndAttribute();

                                        if (incapacidad.ImporteMonetario != 0)
                                        {
                                            w.WriteStartAttribute("ImporteMonetario");
                                            w.WriteString(incapacidad.ImporteMonetario.ToString(decimales).Replace(",", String.Empty));
                                            w.WriteEndAttribute();
                                        }

                                        w.WriteEndElement();
                                    }

                                    w.WriteEndElement();
                                }

                                // Closes the current nomina12:Nomina, so the next list entry
                                // starts a sibling element.
                                w.WriteEndElement();
                            }
                        }

                        // Notary complement: one notariospublicos:NotariosPublicos holds the
                        // property descriptions, operation data, notary data, alienor and
                        // acquirer, in that order. Version is required.
                        if (comprobante.Complemento.NotariosPublicosEntity != null)
                        {
                            Entities.NotariosPublicosEntity.NotariosPublicosEntity n = comprobante.Complemento.NotariosPublicosEntity;
                            w.WriteStartElement("notariospublicos:NotariosPublicos");
                            w.WriteStartAttribute("Version");
                            w.WriteString(n.Version.Trim());
                            w.WriteEndAttribute();

                            // DescInmuebles is opened and closed whatever its list holds, so a
                            // null or empty list still leaves an empty
                            // notariospublicos:DescInmuebles element.
                            w.WriteStartElement("notariospublicos:DescInmuebles");
                            if (n.DescInmuebles != null)
                            {
                                if (n.DescInmuebles.Count > 0)
                                {
                                    foreach (Entities.NotariosPublicosEntity.DescInmueble descInmueble in n.DescInmuebles)
                                    {
                                        // Each attribute of a property description is optional and
                                        // trimmed. The first is spelled tipoInmueble, starting
                                        // lowercase, while the rest start with a capital.
                                        w.WriteStartElement("notariospublicos:DescInmueble");

                                        if (!string.IsNullOrEmpty(descInmueble.TipoInmueble))
                                        {
                                            w.WriteStartAttribute("tipoInmueble");
                                            w.WriteString(descInmueble.TipoInmueble.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(descInmueble.Calle))
                                        {
                                            w.WriteStartAttribute("Calle");
                                            w.WriteString(descInmueble.Calle.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(descInmueble.NoExterior))
                                        {
                                            w.WriteStartAttribute("NoExterior");
                                            w.WriteString(descInmueble.NoExterior.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(descInmueble.NoInterior))
                                        {
                                            w.WriteStartAttribute("NoInterior");
                                            w.WriteString(descInmueble.NoInterior.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(descInmueble.Colonia))
                                        {
                                            w.WriteStartAttribute("Colonia");
                                            w.WriteString(descInmueble.Colonia.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(descInmueble.Localidad))
                                        {
                                            w.WriteStartAttribute("Localidad");
                                            w.WriteString(descInmueble.Localidad.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(descInmueble.Referencia))
                                        {
                                            w.WriteStartAttribute("Referencia");
                                            w.WriteString(descInmueble.Referencia.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(descInmueble.Municipio))
                                        {
                                            w.WriteStartAttribute("Municipio");
                                            w.WriteString(descInmueble.Municipio.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(descInmueble.Estado))
                                        {
                                            w.WriteStartAttribute("Estado");
                                            w.WriteString(descInmueble.Estado.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(descInmueble.Pais))
                                        {
                                            w.WriteStartAttribute("Pais");
                                            w.WriteString(descInmueble.Pais.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        if (!string.IsNullOrEmpty(descInmueble.CodigoPostal))
                                        {
                                            w.WriteStartAttribute("CodigoPostal");
                                            w.WriteString(descInmueble.CodigoPostal.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        w.WriteEndElement();
                                    }
                                }
                            }
                            w.WriteEndElement();
                            // DatosOperacion is read from the DatosOeracion property. Once that
                            // object exists, fechaInstNotarial, montoOperacion, subtotal and IVA
                            // are always written.
                            if (n.DatosOeracion != null)
                            {
                                w.WriteStartElement("notariospublicos:DatosOperacion");
                                // numInstrumentoNotarial is converted with Convert.ToString before
                                // the emptiness test, so the test applies to its text form.
                                if (!string.IsNullOrEmpty(Convert.ToString(n.DatosOeracion.NumInstrumentoNotarial)))
                                {
                                    w.WriteStartAttribute("numInstrumentoNotarial");
                                    w.WriteString(Convert.ToString(n.DatosOeracion.NumInstrumentoNotarial));
                                    w.WriteEndAttribute();
                                }
                                w.WriteStartAttribute("fechaInstNotarial");
                                w.WriteString(n.DatosOeracion.FechaInstNotarial.ToString("yyyy-MM-dd"));
                                w.WriteEndAttribute();
                                w.WriteStartAttribute("montoOperacion");
                                w.WriteString(n.DatosOeracion.MontoOperacion.ToString(decimales).Replace(",", String.Empty));
                                w.WriteEndAttribute();
                                w.WriteStartAttribute("subtotal");
                                w.WriteString(n.DatosOeracion.Subtotal.ToString(decimales).Replace(",", String.Empty));
                                w.WriteEndAttribute();
                                w.WriteStartAttribute("IVA");
                                w.WriteString(n.DatosOeracion.IVA.ToString(decimales).Replace(",", String.Empty));
                                w.WriteEndAttribute();
                                w.WriteEndElement();
                            }
                            // Each notary attribute is optional and written untrimmed, and
                            // numNotaria goes through Convert.ToString like the instrument number.
                            if (n.DatosNotario != null)
                            {
                                w.WriteStartElement("notariospublicos:DatosNotario");
                                if (!string.IsNullOrEmpty(n.DatosNotario.CURP))
                                {
                                    w.WriteStartAttribute("CURP");
                                    w.WriteString(n.DatosNotario.CURP);
                                    w.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(Convert.ToString(n.DatosNotario.NumNotaria)))
                                {
                                    w.WriteStartAttribute("numNotaria");
                                    w.WriteString(Convert.ToString(n.DatosNotario.NumNotaria));
                                    w.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(n.DatosNotario.EntidadFederativa))
                                {
                                    w.WriteStartAttribute("entidadFederativa");
                                    w.WriteString(n.DatosNotario.EntidadFederativa);
                                    w.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(n.DatosNotario.Adscripcion))
                                {
                                    w.WriteStartAttribute("adscripcion");
                                    w.WriteString(n.DatosNotario.Adscripcion);
                                    w.WriteEndAttribute();
                                }
                                w.WriteEndElement();
                            }
                            if (n.DatosEnajenante != null)
                            {
                                w.WriteStartElement("notariospublicos:DatosEnajenante");

                                // DatosEnajenante always carries EnCalidadDe: the entity's
                                // CoproSocConyugalE when set, otherwise the literal ENAJENANTE.
                                w.WriteStartAttribute("EnCalidadDe");
                                if (!string.IsNullOrEmpty(n.DatosEnajenante.CoproSocConyugalE))
                                {
                                    w.WriteString(n.DatosEnajenante.CoproSocConyugalE);
                                }
                                else
                                {
                                    w.WriteString("ENAJENANTE");
                                }
                                w.WriteEndAttribute();

                                // The single-alienor element is optional, and each of its five
                                // attributes is left out when null or empty.
                                if (n.DatosEnajenante.DatosUnEnajenante != null)
                                {
                                    w.WriteStartElement("notariospublicos:DatosUnEnajenante");
                                    if (!string.IsNullOrEmpty(n.DatosEnajenante.DatosUnEnajenante.Nombre))
                                    {
                                        w.WriteStartAttribute("Nombre");
                                        w.WriteString(n.DatosEnajenante.DatosUnEnajenante.Nombre);
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(n.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno))
                                    {
                                        w.WriteStartAttribute("apellidoPaterno");
                                        w.WriteString(n.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(n.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno))
                                    {
                                        w.WriteStartAttribute("apellidoMaterno");
                                        w.WriteString(n.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(n.DatosEnajenante.DatosUnEnajenante.RFC))
                                    {
                                        w.WriteStartAttribute("RFC");
                                        w.WriteString(n.DatosEnajenante.DatosUnEnajenante.RFC);
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(n.DatosEnajenante.DatosUnEnajenante.CURP))
                                    {
                                        w.WriteStartAttribute("CURP");
                                        w.WriteString(n.DatosEnajenante.DatosUnEnajenante.CURP);
                                        w.WriteEndAttribute();
                                    }
                                    w.WriteEndElement();
                                }
                                // Co-owner or spouse entries go inside one
                                // notariospublicos:DatosEnajenanteCopSC wrapper, with one
                                // notariospublicos:DatosConyugSocEnaj per entry. Nothing is
                                // written for a null or empty list.
                                if (n.DatosEnajenante.DatosEnajenanteCopSC != null)
                                {
                                    if (n.DatosEnajenante.DatosEnajenanteCopSC.Count > 0)
                                    {
                                        w.WriteStartElement("notariospublicos:DatosEnajenanteCopSC");
                                        foreach (Entities.NotariosPublicosEntity.DatosEnajenanteCopSC datosEnajenanteCopSC in n.DatosEnajenante.DatosEnajenanteCopSC)
                                        {
                                            w.WriteStartElement("notariospublicos:DatosConyugSocEnaj");
                                            if (!string.IsNullOrEmpty(datosEnajenanteCopSC.Nombre))
                                            {
                                                w.WriteStartAttribute("Nombre");
                                                w.WriteString(datosEnajenanteCopSC.Nombre);
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(datosEnajenanteCopSC.ApellidoPaterno))
                                            {
                                                w.WriteStartAttribute("apellidoPaterno");
                                                w.WriteString(datosEnajenanteCopSC.ApellidoPaterno);
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(datosEnajenanteCopSC.ApellidoMaterno))
                                            {
                                                w.WriteStartAttribute("apellidoMaterno");
                                                w.WriteString(datosEnajenanteCopSC.ApellidoMaterno);
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(datosEnajenanteCopSC.RFC))
                                            {
                                                w.WriteStartAttribute("RFC");
                                                w.WriteString(datosEnajenanteCopSC.RFC);
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(datosEnajenanteCopSC.CURP))
                                            {
                                                w.WriteStartAttribute("CURP");
                                                w.WriteString(datosEnajenanteCopSC.CURP);
                                                w.WriteEndAttribute();
                                            }
                                            // A formatted Porcentaje is never an empty string, so
                                            // porcentaje is written for every entry. Example: 50
                                            // with 2 decimals becomes 50.00.
                                            if (!string.IsNullOrEmpty(datosEnajenanteCopSC.Porcentaje.ToString(decimales).Replace(",", String.Empty)))
                                            {
                                                w.WriteStartAttribute("porcentaje");
                                                w.WriteString(datosEnajenanteCopSC.Porcentaje.ToString(decimales).Replace(",", String.Empty));
                                                w.WriteEndAttribute();
                                            }
                                            w.WriteEndElement();
                                        }
                                        w.WriteEndElement();
                                    }
                                }
                                w.WriteEndElement();
                            }

                            // The acquirer's EnCalidadDe appears only when CoproSocConyugalE is
                            // set; unlike the alienor, there is no default value.
                            if (n.DatosAdquiriente != null)
                            {
                                w.WriteStartElement("notariospublicos:DatosAdquiriente");
                                if (!string.IsNullOrEmpty(n.DatosAdquiriente.CoproSocConyugalE))
                                {
                                    w.WriteStartAttribute("EnCalidadDe");
                                    w.WriteString(n.DatosAdquiriente.CoproSocConyugalE);
                                    w.WriteEndAttribute();
                                }
                                if (n.DatosAdquiriente.DatosUnAdquiriente != null)
                                {
                                    w.WriteStartElement("notariospublicos:DatosUnAdquiriente");
                                    if (!string.IsNullOrEmpty(n.DatosAdquiriente.DatosUnAdquiriente.Nombre))
                                    {
                                        w.WriteStartAttribute("Nombre");
                                        w.WriteString(n.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(n.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno))
                                    {
                                        w.WriteStartAttribute("apellidoPaterno");
                                        w.WriteString(n.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(n.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno))
                                    {
                                        w.WriteStartAttribute("apellidoMaterno");
                                        w.WriteString(n.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(n.DatosAdquiriente.DatosUnAdquiriente.RFC))
                                    {
                                        w.WriteStartAttribute("RFC");
                                        w.WriteString(n.DatosAdquiriente.DatosUnAdquiriente.RFC);
                                        w.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(n.DatosAdquiriente.DatosUnAdquiriente.CURP))
                                    {
                                        w.WriteStartAttribute("CURP");
                                        w.WriteString(n.DatosAdquiriente.DatosUnAdquiriente.CURP);
                                        w.WriteEndAttribute();
                                    }
                                    w.WriteEndElement();
                                }
                                if (n.DatosAdquiriente.DatosAdquirientesCopSC != null)
                                {
                                    if (n.DatosAdquiriente.DatosAdquirientesCopSC.Count > 0)
                                    {
                                        // Acquirer co-owners use the wrapper
                                        // notariospublicos:DatosAdqCopSC with one
                                        // notariospublicos:DatosConyugSocAdq per entry, with the
                                        // same optional attributes as the alienor side.
                                        w.WriteStartElement("notariospublicos:DatosAdqCopSC");
                                        foreach (Entities.NotariosPublicosEntity.DatosAdquirientesCopSC datosAdquirientesCopSC in n.DatosAdquiriente.DatosAdquirientesCopSC)
                                        {
                                            w.WriteStartElement("notariospublicos:DatosConyugSocAdq");
                                            if (!string.IsNullOrEmpty(datosAdquirientesCopSC.Nombre))
                                            {
                                                w.WriteStartAttribute("Nombre");
                                                w.WriteString(datosAdquirientesCopSC.Nombre);
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(datosAdquirientesCopSC.ApellidoPaterno))
                                            {
                                                w.WriteStartAttribute("apellidoPaterno");
                                                w.WriteString(datosAdquirientesCopSC.ApellidoPaterno);
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(datosAdquirientesCopSC.ApellidoMaterno))
                                            {
                                                w.WriteStartAttribute("apellidoMaterno");
                                                w.WriteString(datosAdquirientesCopSC.ApellidoMaterno);
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(datosAdquirientesCopSC.RFC))
                                            {
                                                w.WriteStartAttribute("RFC");
                                                w.WriteString(datosAdquirientesCopSC.RFC);
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(datosAdquirientesCopSC.CURP))
                                            {
                                                w.WriteStartAttribute("CURP");
                                                w.WriteString(datosAdquirientesCopSC.CURP);
                                                w.WriteEndAttribute();
                                            }
                                            // As on the alienor side, the formatted percentage is
                                            // never empty, so porcentaje appears on every acquirer
                                            // entry.
                                            if (!string.IsNullOrEmpty(datosAdquirientesCopSC.Porcentaje.ToString(decimales).Replace(",", String.Empty)))
                                            {
                                                w.WriteStartAttribute("porcentaje");
                                                w.WriteString(datosAdquirientesCopSC.Porcentaje.ToString(decimales).Replace(",", String.Empty));
                                                w.WriteEndAttribute();
                                            }
                                            w.WriteEndElement();
                                        }
                                        w.WriteEndElement();
                                    }
                                }
                                w.WriteEndElement();
                            }
                            // Closes notariospublicos:NotariosPublicos after the acquirer data.
                            w.WriteEndElement();
                        }

                        // Used-vehicle complement: both amounts and valor use the shared format.
                        // claveVehicular, marca, tipo and modelo are written untrimmed with no
                        // tests. numeroMotor, numeroSerie and NIV are optional.
                        if (comprobante.Complemento.VehiculoUsado != null)
                        {
                            Entities.Complementos.VehiculoUsadoEntity vc = comprobante.Complemento.VehiculoUsado;

                            w.WriteStartElement("vehiculousado:VehiculoUsado");
                            w.WriteStartAttribute("Version");
                            w.WriteString(vc.Version.Trim());
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("montoAdquisicion");
                            w.WriteString(vc.MontoAdquisicion.ToString(decimales).Replace(",", String.Empty));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("montoEnajenacion");
                            w.WriteString(vc.MontoEnajenacion.ToString(decimales).Replace(",", String.Empty));
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("claveVehicular");
                            w.WriteString(vc.ClaveVehicular);
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("marca");
                            w.WriteString(vc.Marca);
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("tipo");
                            w.WriteString(vc.Tipo);
                            w.WriteEndAttribute();

                            w.WriteStartAttribute("modelo");
                            w.WriteString(vc.Modelo);
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(vc.NumeroMotor))
                            {
                                w.WriteStartAttribute("numeroMotor");
                                w.WriteString(vc.NumeroMotor);
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(vc.NumeroSerie))
                            {
                                w.WriteStartAttribute("numeroSerie");
                                w.WriteString(vc.NumeroSerie);
                                w.WriteEndAttribute();
                            }

                            if (!string.IsNullOrEmpty(vc.NIV))
                            {
                                w.WriteStartAttribute("NIV");
                                w.WriteString(vc.NIV);
                                w.WriteEndAttribute();
                            }

                            w.WriteStartAttribute("valor");
                            w.WriteString(vc.Valor.ToString(decimales).Replace(",", String.Empty));
                            w.WriteEndAttribute();

                            if (!string.IsNullOrEmpty(vc.AduanaNumero))
                            {
                                // A customs number adds a nested registroaduana:RegistroAduana.
                                // numero is written as stored, fecha always as yyyy-MM-dd, and
                                // aduana is optional.
                                w.WriteStartElement("registroaduana:RegistroAduana");
                                w.WriteStartAttribute("numero");
                                w.WriteString(vc.AduanaNumero);
                                w.WriteEndAttribute();
                                w.WriteStartAttribute("fecha");
                                // The customs registry inside the used-vehicle complement uses the
                                // registroaduana prefix. That prefix is declared on the root when
                                // a customs number is present.
                                w.WriteString(vc.AduanaFecha.ToString("yyyy-MM-dd"));
                                w.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(vc.Aduana))
                                {
                                    w.WriteStartAttribute("aduana");
                                    w.WriteString(vc.Aduana);
                                    w.WriteEndAttribute();
                                }
                                w.WriteEndElement();
                            }
                            // Closes vehiculousado:VehiculoUsado after the optional customs
                            // registry.
                            w.WriteEndElement();
                        }


                        //servicios parciales construccion
                        if (comprobante.Complemento.ServiciosParcialesContruccion != null)
                        {
                            // ServiciosParcialesContruccion is a list: each entry becomes its own
                            // servicioparcial:parcialesconstruccion element with a required
                            // Version.
                            foreach (Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity servicioPartial in comprobante.Complemento.ServiciosParcialesContruccion)
                            {
                                w.WriteStartElement("servicioparcial:parcialesconstruccion");

                                w.WriteStartAttribute("Version");
                                w.WriteString(servicioPartial.Version.Trim());
                                w.WriteEndAttribute();

                                w.WriteStartAttribute("numeroPermisoOAutorizacion");
                                // numeroPermisoOAutorizacion is filled from the NumPerLicoAut
                                // property and is required.
                                w.WriteString(servicioPartial.NumPerLicoAut.Trim());
                                w.WriteEndAttribute();

                                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParcialesContruccion != null && servicioPartial.Inmueble != null)
                                {
                                    w.WriteStartElement("servicioparcial:InformacionLocalInmueble");

                                    //campos del inmueble
                                    w.WriteStartAttribute("Calle");
                                    // Once Inmueble exists, Calle, Municipio, Estado and
                                    // CodigoPostal are required. NoExterior, NoInterior, Colonia,
                                    // Localidad and Referencia are optional.
                                    w.WriteString(servicioPartial.Inmueble.Calle.Trim());
                                    w.WriteEndAttribute();

                                    if (!string.IsNullOrEmpty(servicioPartial.Inmueble.NoExterior))
                                    {
                                        w.WriteStartAttribute("NoExterior");
                                        w.WriteString(servicioPartial.Inmueble.NoExterior.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(servicioPartial.Inmueble.NoInterior))
                                    {
                                        w.WriteStartAttribute("NoInterior");
                                        w.WriteString(servicioPartial.Inmueble.NoInterior.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(servicioPartial.Inmueble.Colonia))
                                    {
                                        w.WriteStartAttribute("Colonia");
                                        w.WriteString(servicioPartial.Inmueble.Colonia.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(servicioPartial.Inmueble.Localidad))
                                    {
                                        w.WriteStartAttribute("Localidad");
                                        w.WriteString(servicioPartial.Inmueble.Localidad.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    if (!string.IsNullOrEmpty(servicioPartial.Inmueble.Referencia))
                                    {
                                        w.WriteStartAttribute("Referencia");
                                        w.WriteString(servicioPartial.Inmueble.Referencia.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteStartAttribute("Municipio");
                                    w.WriteString(servicioPartial.Inmueble.Municipio.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("Estado");
                                    w.WriteString(servicioPartial.Inmueble.Estado.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteStartAttribute("CodigoPostal");
                                    w.WriteString(servicioPartial.Inmueble.CodigoPostal.Trim());
                                    w.WriteEndAttribute();

                                    w.WriteEndElement();
                                }

                                //fin servicios parciales

                                w.WriteEndElement();

                            }
                        }
                        //COMERCIO EXTERIOR CONSTRUCCION
                        if (comprobante.Complemento.ComercioExteriorConstruccion != null)
                        {
                            // ComercioExteriorConstruccion is a list: each entry becomes its own
                            // cce11:ComercioExterior. Version and TipoOperacion are required.
                            foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity ComercioExterior in comprobante.Complemento.ComercioExteriorConstruccion)
                            {
                                w.WriteStartElement("cce11:ComercioExterior");

                                w.WriteStartAttribute("Version");
                                w.WriteString(ComercioExterior.Version.Trim());
                                w.WriteEndAttribute();
                                w.WriteStartAttribute("TipoOperacion");
                                w.WriteString(ComercioExterior.TipoOperacion.Trim());
                                w.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(ComercioExterior.ClaveDePedimento))
                                {
                                    w.WriteStartAttribute("ClaveDePedimento");
                                    w.WriteString(ComercioExterior.ClaveDePedimento.Trim());
                                    w.WriteEndAttribute();
                                }
                                // CertificadoOrigen and, below, Subdivision are tested against
                                // null and written through ToString, so their text comes from that
                                // type.
                                if (ComercioExterior.CertificadoOrigen != null)
                                {
                                    w.WriteStartAttribute("CertificadoOrigen");
                                    w.WriteString(ComercioExterior.CertificadoOrigen.ToString());
                                    w.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(ComercioExterior.NumCertificadoOrigen))
                                {
                                    w.WriteStartAttribute("NumCertificadoOrigen");
                                    w.WriteString(ComercioExterior.NumCertificadoOrigen.Trim());
                                    w.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(ComercioExterior.NumeroExportadorConfiable))
                                {
                                    w.WriteStartAttribute("NumeroExportadorConfiable");
                                    w.WriteString(ComercioExterior.NumeroExportadorConfiable.Trim());
                                    w.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(ComercioExterior.Incoterm))
                                {
                                    w.WriteStartAttribute("Incoterm");
                                    w.WriteString(ComercioExterior.Incoterm.Trim());
                                    w.WriteEndAttribute();
                                }
                                if (ComercioExterior.Subdivision != null)
                                {
                                    w.WriteStartAttribute("Subdivision");
                                    w.WriteString(ComercioExterior.Subdivision.ToString());
                                    w.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(ComercioExterior.Observaciones))
                                {
                                    w.WriteStartAttribute("Observaciones");
                                    w.WriteString(ComercioExterior.Observaciones.Trim());
                                    w.WriteEndAttribute();
                                }
                                // TipoCambioUSD uses plain ToString and keeps whatever precision
                                // the value has, while TotalUSD uses CFDConstants.L4GRFormat. Both
                                // are left out when exactly zero.
                                if (ComercioExterior.TipoCambioUSD != 0)
                                {
                                    w.WriteStartAttribute("TipoCambioUSD");
                                    w.WriteString(ComercioExterior.TipoCambioUSD.ToString().Replace(",", String.Empty));
                                    w.WriteEndAttribute();
                                }
                                if (ComercioExterior.TotalUSD != 0)
                                {
                                    w.WriteStartAttribute("TotalUSD");
                                    w.WriteString(ComercioExterior.TotalUSD.ToString(CFDConstants.L4GRFormat).Replace(",", String.Empty).Trim());
                                    w.WriteEndAttribute();
                                }
                                // The Emisor element is written when the object exists and its
                                // Curp is not exactly the empty string. Example: a null Curp
                                // passes this test but fails the inner IsNullOrEmpty test, so an
                                // empty cce11:Emisor element is written.
                                if (ComercioExterior.Emisor != null && ComercioExterior.Emisor.Curp != string.Empty)
                                {
                                    w.WriteStartElement("cce11:Emisor");
                                    if (!string.IsNullOrEmpty(ComercioExterior.Emisor.Curp))
                                    {
                                        w.WriteStartAttribute("Curp");
                                        w.WriteString(ComercioExterior.Emisor.Curp.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    w.WriteEndElement();
                                }
                                // cce11:Receptor is written for every entry. Receptor and its
                                // NumRegIdTrib must be non-null, and Curp is optional.
                                w.WriteStartElement("cce11:Receptor");
                                if (!string.IsNullOrEmpty(ComercioExterior.Receptor.Curp))
                                {
                                    w.WriteStartAttribute("Curp");
                                    w.WriteString(ComercioExterior.Receptor.Curp.Trim());
                                    w.WriteEndAttribute();
                                }
                                w.WriteStartAttribute("NumRegIdTrib");
                                w.WriteString(ComercioExterior.Receptor.NumRegIdTrib.Trim());
                                w.WriteEndAttribute();
                                w.WriteEndElement();
                                if (ComercioExterior.Destinatario != null)
                                {
                                    // Destinatario is written when any of its four text fields or
                                    // its street is not exactly the empty string. Domicilio is
                                    // read here without a check, so it must be non-null whenever
                                    // Destinatario is set.
                                    if (ComercioExterior.Destinatario.NumRegIdTrib != string.Empty
                                        || ComercioExterior.Destinatario.Rfc != string.Empty
                                        || ComercioExterior.Destinatario.Curp != string.Empty
                                        || ComercioExterior.Destinatario.Nombre != string.Empty
                                        || ComercioExterior.Destinatario.Domicilio.Calle != string.Empty)
                                    {
                                        w.WriteStartElement("cce11:Destinatario");
                                        if (!string.IsNullOrEmpty(ComercioExterior.Destinatario.NumRegIdTrib))
                                        {
                                            w.WriteStartAttribute("NumRegIdTrib");
                                            w.WriteString(ComercioExterior.Destinatario.NumRegIdTrib.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ComercioExterior.Destinatario.Rfc))
                                        {
                                            w.WriteStartAttribute("Rfc");
                                            w.WriteString(ComercioExterior.Destinatario.Rfc.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ComercioExterior.Destinatario.Curp))
                                        {
                                            w.WriteStartAttribute("Curp");
                                            w.WriteString(ComercioExterior.Destinatario.Curp.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(ComercioExterior.Destinatario.Nombre))
                                        {
                                            w.WriteStartAttribute("Nombre");
                                            w.WriteString(ComercioExterior.Destinatario.Nombre.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        // The recipient's address is written only when Calle is
                                        // not exactly empty. Inside it Estado, Pais and
                                        // CodigoPostal are required, and the other parts are
                                        // optional.
                                        if (ComercioExterior.Destinatario.Domicilio.Calle != string.Empty)
                                        {
                                            w.WriteStartElement("cce11:Domicilio");
                                            w.WriteStartAttribute("Calle");
                                            w.WriteString(ComercioExterior.Destinatario.Domicilio.Calle.Trim());
                                            w.WriteEndAttribute();
                                            if (!string.IsNullOrEmpty(ComercioExterior.Destinatario.Domicilio.NumeroExterior))
                                            {
                                                w.WriteStartAttribute("NumeroExterior");
                                                w.WriteString(ComercioExterior.Destinatario.Domicilio.NumeroExterior.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ComercioExterior.Destinatario.Domicilio.NumeroInterior))
                                            {
                                                w.WriteStartAttribute("NumeroInterior");
                                                w.WriteString(ComercioExterior.Destinatario.Domicilio.NumeroInterior.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ComercioExterior.Destinatario.Domicilio.Colonia))
                                            {
                                                w.WriteStartAttribute("Colonia");
                                                w.WriteString(ComercioExterior.Destinatario.Domicilio.Colonia.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ComercioExterior.Destinatario.Domicilio.Localidad))
                                            {
                                                w.WriteStartAttribute("Localidad");
                                                w.WriteString(ComercioExterior.Destinatario.Domicilio.Localidad.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ComercioExterior.Destinatario.Domicilio.Referencia))
                                            {
                                                w.WriteStartAttribute("Referencia");
                                                w.WriteString(ComercioExterior.Destinatario.Domicilio.Referencia.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(ComercioExterior.Destinatario.Domicilio.Municipio))
                                            {
                                                w.WriteStartAttribute("Municipio");
                                                w.WriteString(ComercioExterior.Destinatario.Domicilio.Municipio.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            w.WriteStartAttribute("Estado");
                                            w.WriteString(ComercioExterior.Destinatario.Domicilio.Estado.Trim());
                                            w.WriteEndAttribute();
                                            w.WriteStartAttribute("Pais");
                                            w.WriteString(ComercioExterior.Destinatario.Domicilio.Pais.Trim());
                                            w.WriteEndAttribute();
                                            w.WriteStartAttribute("CodigoPostal");
                                            w.WriteString(ComercioExterior.Destinatario.Domicilio.CodigoPostal.Trim());
                                            w.WriteEndAttribute();
                                            w.WriteEndElement();
                                        }
                                        w.WriteEndElement();
                                    }
                                }
                                //Mercancias
                                if (ComercioExterior.Mercancias != null)
                                {
                                    // The cce11:Mercancias wrapper appears only when the list has
                                    // entries. Each item requires NoIdentificacion, and
                                    // FraccionArancelaria and UnidadAduana are optional.
                                    if (ComercioExterior.Mercancias.Count > 0)
                                    {
                                        w.WriteStartElement("cce11:Mercancias");
                                        foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_Mercancia mercancia in ComercioExterior.Mercancias)
                                        {
                                            w.WriteStartElement("cce11:Mercancia");
                                            w.WriteStartAttribute("NoIdentificacion");
                                            w.WriteString(mercancia.NoIdentificacion.Trim());
                                            w.WriteEndAttribute();
                                            if (!string.IsNullOrEmpty(mercancia.FraccionArancelaria))
                                            {
                                                w.WriteStartAttribute("FraccionArancelaria");
                                                w.WriteString(mercancia.FraccionArancelaria.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            // CantidadAduana and ValorUnitarioAduana are left out
                                            // at zero and written with plain ToString.
                                            // ValorDolares is always written with
                                            // CFDConstants.L4GRFormat.
                                            if (mercancia.CantidadAduana != 0)
                                            {
                                                w.WriteStartAttribute("CantidadAduana");
                                                w.WriteString(mercancia.CantidadAduana.ToString().Replace(",", String.Empty));
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(mercancia.UnidadAduana))
                                            {
                                                w.WriteStartAttribute("UnidadAduana");
                                                w.WriteString(mercancia.UnidadAduana.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (mercancia.ValorUnitarioAduana != 0)
                                            {
                                                w.WriteStartAttribute("ValorUnitarioAduana");
                                                w.WriteString(mercancia.ValorUnitarioAduana.ToString().Replace(",", String.Empty));
                                                w.WriteEndAttribute();
                                            }
                                            w.WriteStartAttribute("ValorDolares");
                                            w.WriteString(mercancia.ValorDolares.ToString(CFDConstants.L4GRFormat).Replace(",", String.Empty));
                                            w.WriteEndAttribute();

                                            // DescripcionesEspecificas is iterated without a null
                                            // check, so it must exist. Each entry becomes its own
                                            // cce11:DescripcionesEspecificas element with a
                                            // required Marca.
                                            foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica des in mercancia.DescripcionesEspecificas)
                                            {
                                                w.WriteStartElement("cce11:DescripcionesEspecificas");
                                                w.WriteStartAttribute("Marca");
                                                w.WriteString(des.Marca.Trim());
                                                w.WriteEndAttribute();
                                                if (!string.IsNullOrEmpty(des.Modelo))
                                                {
                                                    w.WriteStartAttribute("Modelo");
                                                    w.WriteString(des.Modelo.Trim());
                                                    w.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(des.SubModelo))
                                                {
                                                    w.WriteStartAttribute("SubModelo");
                                                    w.WriteString(des.SubModelo.Trim());
                                                    w.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(des.NumeroSerie))
                                                {
                                                    w.WriteStartAttribute("NumeroSerie");
                                                    w.WriteString(des.NumeroSerie.Trim());
                                                    w.WriteEndAttribute();
                                                }
                                                w.WriteEndElement();
                                            }
                                            w.WriteEndElement();
                                        }
                                        w.WriteEndElement();
                                    }
                                }
                                // Closes the current cce11:ComercioExterior before the next list
                                // entry.
                                w.WriteEndElement();
                            }
                        }

                        //INE
                        if (comprobante.Complemento.INEConstruccion != null)
                        {
                            // Each INEConstruccion entry becomes its own ine:INE element. Version
                            // and TipoProceso are required, TipoComite is optional, and
                            // IdContabilidad is left out when zero.
                            foreach (Entities.INEConstruccion.CLS_INEEntity INE in comprobante.Complemento.INEConstruccion)
                            {
                                w.WriteStartElement("ine:INE");

                                w.WriteStartAttribute("Version");
                                w.WriteString(INE.Version.Trim());
                                w.WriteEndAttribute();
                                w.WriteStartAttribute("TipoProceso");
                                w.WriteString(INE.TipoProceso.Trim());
                                w.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(INE.TipoComite))
                                {
                                    w.WriteStartAttribute("TipoComite");
                                    w.WriteString(INE.TipoComite.Trim());
                                    w.WriteEndAttribute();
                                }
                                if (INE.IdContabilidad != 0)
                                {
                                    w.WriteStartAttribute("IdContabilidad");
                                    w.WriteString(INE.IdContabilidad.ToString());
                                    w.WriteEndAttribute();
                                }
                                // Entidad and each entity's Contabilidad list are iterated without
                                // null checks. Every ine:Entidad needs ClaveEntidad and holds one
                                // ine:Contabilidad per accounting entry.
                                foreach (Entities.INEConstruccion.CLS_Entidad entidad in INE.Entidad)
                                {
                                    w.WriteStartElement("ine:Entidad");
                                    w.WriteStartAttribute("ClaveEntidad");
                                    w.WriteString(entidad.ClaveEntidad.Trim());
                                    w.WriteEndAttribute();
                                    if (!string.IsNullOrEmpty(entidad.Ambito))
                                    {
                                        w.WriteStartAttribute("Ambito");
                                        w.WriteString(entidad.Ambito.Trim());
                                        w.WriteEndAttribute();
                                    }
                                    foreach (Entities.INEConstruccion.CLS_Contabilidad contabilidad in entidad.Contabilidad)
                                    {
                                        w.WriteStartElement("ine:Contabilidad");
                                        w.WriteStartAttribute("IdContabilidad");
                                        w.WriteString(contabilidad.IdContabilidad.ToString());
                                        w.WriteEndAttribute();
                                        w.WriteEndElement();
                                    }
                                    w.WriteEndElement();
                                }
                                w.WriteEndElement();
                            }
                        }
                        //Pagos
                        if (comprobante.Complemento.RecepcionPagos != null)
                        {
                            if (comprobante.Complemento.RecepcionPagos.Pagos != null)
                            {
                                if (comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                                {
                                    // pago10:Pagos wraps every payment, and its Version is
                                    // optional.
                                    w.WriteStartElement("pago10:Pagos");
                                    if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                                    {
                                        w.WriteStartAttribute("Version");
                                        w.WriteString(comprobante.Complemento.RecepcionPagos.Version.Trim());
                                        w.WriteEndAttribute();
                                    }

                                    foreach (Entities.Complementos.RecepcionPagos.CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos)
                                    {
                                        w.WriteStartElement("pago10:Pago");
                                        // Each payment value arrives as a string and is trimmed
                                        // and written exactly as the caller formatted it. No
                                        // decimal formatting applies here, and each attribute is
                                        // left out when null or empty.
                                        if (!string.IsNullOrEmpty(pago.FechaPago))
                                        {
                                            w.WriteStartAttribute("FechaPago");
                                            w.WriteString(pago.FechaPago.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.FormaDePagoP))
                                        {
                                            w.WriteStartAttribute("FormaDePagoP");
                                            w.WriteString(pago.FormaDePagoP.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.MonedaP))
                                        {
                                            w.WriteStartAttribute("MonedaP");
                                            w.WriteString(pago.MonedaP.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.TipoCambioP))
                                        {
                                            w.WriteStartAttribute("TipoCambioP");
                                            w.WriteString(pago.TipoCambioP.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.Monto))
                                        {
                                            w.WriteStartAttribute("Monto");
                                            w.WriteString(pago.Monto.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.NumOperacion))
                                        {
                                            w.WriteStartAttribute("NumOperacion");
                                            w.WriteString(pago.NumOperacion.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.RfcEmisorCtaOrd))
                                        {
                                            w.WriteStartAttribute("RfcEmisorCtaOrd");
                                            w.WriteString(pago.RfcEmisorCtaOrd.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.NomBancoOrdExt))
                                        {
                                            w.WriteStartAttribute("NomBancoOrdExt");
                                            w.WriteString(pago.NomBancoOrdExt.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.CtaOrdenante))
                                        {
                                            w.WriteStartAttribute("CtaOrdenante");
                                            w.WriteString(pago.CtaOrdenante.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.RfcEmisorCtaBen))
                                        {
                                            w.WriteStartAttribute("RfcEmisorCtaBen");
                                            w.WriteString(pago.RfcEmisorCtaBen.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.CtaBeneficiario))
                                        {
                                            w.WriteStartAttribute("CtaBeneficiario");
                                            w.WriteString(pago.CtaBeneficiario.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.TipoCadPago))
                                        {
                                            w.WriteStartAttribute("TipoCadPago");
                                            w.WriteString(pago.TipoCadPago.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.CertPago))
                                        {
                                            w.WriteStartAttribute("CertPago");
                                            w.WriteString(pago.CertPago.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.CadPago))
                                        {
                                            w.WriteStartAttribute("CadPago");
                                            w.WriteString(pago.CadPago.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(pago.SelloPago))
                                        {
                                            w.WriteStartAttribute("SelloPago");
                                            w.WriteString(pago.SelloPago.Trim());
                                            w.WriteEndAttribute();
                                        }

                                        // Documentos and Impuestos are iterated without null
                                        // checks, so both lists must exist on every payment. Each
                                        // related document becomes a pago10:DoctoRelacionado.
                                        foreach (Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado documento in pago.Documentos)
                                        {
                                            w.WriteStartElement("pago10:DoctoRelacionado");
                                            if (!string.IsNullOrEmpty(documento.IdDocumento))
                                            {
                                                w.WriteStartAttribute("IdDocumento");
                                                w.WriteString(documento.IdDocumento.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(documento.Serie))
                                            {
                                                w.WriteStartAttribute("Serie");
                                                w.WriteString(documento.Serie.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(documento.Folio))
                                            {
                                                w.WriteStartAttribute("Folio");
                                                w.WriteString(documento.Folio.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(documento.MonedaDR))
                                            {
                                                w.WriteStartAttribute("MonedaDR");
                                                w.WriteString(documento.MonedaDR.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(documento.TipoCambioDR))
                                            {
                                                w.WriteStartAttribute("TipoCambioDR");
                                                w.WriteString(documento.TipoCambioDR.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(documento.MetodoDePagoDR))
                                            {
                                                w.WriteStartAttribute("MetodoDePagoDR");
                                                w.WriteString(documento.MetodoDePagoDR.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(documento.NumParcialidad))
                                            {
                                                w.WriteStartAttribute("NumParcialidad");
                                                w.WriteString(documento.NumParcialidad.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(documento.ImpSaldoAnt))
                                            {
                                                w.WriteStartAttribute("ImpSaldoAnt");
                                                w.WriteString(documento.ImpSaldoAnt.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(documento.ImpPagado))
                                            {
                                                w.WriteStartAttribute("ImpPagado");
                                                w.WriteString(documento.ImpPagado.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(documento.ImpSaldoInsoluto))
                                            {
                                                w.WriteStartAttribute("ImpSaldoInsoluto");
                                                w.WriteString(documento.ImpSaldoInsoluto.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            w.WriteEndElement();
                                        }
                                        // Each CLS_Impuestos entry produces its own
                                        // pago10:Impuestos element, with optional totals and
                                        // optional Retenciones and Traslados wrappers.
                                        foreach (Entities.Complementos.RecepcionPagos.CLS_Impuestos impuestos in pago.Impuestos)
                                        {
                                            w.WriteStartElement("pago10:Impuestos");

                                            if (!string.IsNullOrEmpty(impuestos.TotalImpuestosRetenidos))
                                            {
                                                w.WriteStartAttribute("TotalImpuestosRetenidos");
                                                w.WriteString(impuestos.TotalImpuestosRetenidos.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(impuestos.TotalImpuestosTrasladados))
                                            {
                                                w.WriteStartAttribute("TotalImpuestosTrasladados");
                                                w.WriteString(impuestos.TotalImpuestosTrasladados.Trim());
                                                w.WriteEndAttribute();
                                            }
                                            if (impuestos.Retenciones != null)
                                            {
                                                if (impuestos.Retenciones.Count > 0)
                                                {
                                                    w.WriteStartElement("pago10:Retenciones");
                                                    foreach (Entities.Complementos.RecepcionPagos.CLS_Retencion retenciones in impuestos.Retenciones)
                                                    {
                                                        w.WriteStartElement("pago10:Retencion");
                                                        if (!string.IsNullOrEmpty(retenciones.Impuesto))
                                                        {
                                                            w.WriteStartAttribute("Impuesto");
                                                            w.WriteString(retenciones.Impuesto.Trim());
                                                            w.WriteEndAttribute();
                                                        }
                                                        if (!string.IsNullOrEmpty(retenciones.Importe))
                                                        {
                                                            w.WriteStartAttribute("Importe");
                                                            w.WriteString(retenciones.Importe.Trim());
                                                            w.WriteEndAttribute();
                                                        }
                                                        w.WriteEndElement();
                                                    }
                                                    w.WriteEndElement();
                                                }
                                            }
                                            if (impuestos.Traslados != null)
                                            {
                                                if (impuestos.Traslados.Count > 0)
                                                {
                                                    w.WriteStartElement("pago10:Traslados");
                                                    foreach (Entities.Complementos.RecepcionPagos.CLS_Traslado traslados in impuestos.Traslados)
                                                    {
                                                        w.WriteStartElement("pago10:Traslado");
                                                        if (!string.IsNullOrEmpty(traslados.Impuesto))
                                                        {
                                                            w.WriteStartAttribute("Impuesto");
                                                            w.WriteString(traslados.Impuesto.Trim());
                                                            w.WriteEndAttribute();
                                                        }
                                                        if (!string.IsNullOrEmpty(traslados.TipoFactor))
                                                        {
                                                            w.WriteStartAttribute("TipoFactor");
                                                            w.WriteString(traslados.TipoFactor.Trim());
                                                            w.WriteEndAttribute();
                                                        }
                                                        if (!string.IsNullOrEmpty(traslados.TasaOCuota))
                                                        {
                                                            w.WriteStartAttribute("TasaOCuota");
                                                            w.WriteString(traslados.TasaOCuota.Trim());
                                                            w.WriteEndAttribute();
                                                        }
                                                        if (!string.IsNullOrEmpty(traslados.Importe))
                                                        {
                                                            w.WriteStartAttribute("Importe");
                                                            w.WriteString(traslados.Importe.Trim());
                                                            w.WriteEndAttribute();
                                                        }
                                                        w.WriteEndElement();
                                                    }
                                                    w.WriteEndElement();
                                                }
                                            }
                                            w.WriteEndElement();
                                        }
                                        // Closes the current pago10:Pago after its documents and
                                        // taxes.
                                        w.WriteEndElement();
                                    }
                                    // Closes pago10:Pagos once all payments are written.
                                    w.WriteEndElement();
                                }
                            }
                        }
                        //fin de Pagos

                        //LEYENDAS
                        if (comprobante.Complemento.LeyendasFiscales != null)
                        {
                            if (comprobante.Complemento.LeyendasFiscales.Leyendas != null)
                            {
                                if (comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                                {
                                    // The legends wrapper is written only for a non-empty list,
                                    // the same test used for its namespace and schema path.
                                    w.WriteStartElement("leyendasFisc:LeyendasFiscales");

                                    w.WriteStartAttribute("version");
                                    // version is required and trimmed. Each leyendasFisc:Leyenda
                                    // follows as a child.
                                    w.WriteString(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                                    w.WriteEndAttribute();

                                    foreach (Entities.Complementos.CLS_Leyenda leyenda in comprobante.Complemento.LeyendasFiscales.Leyendas)
                                    {
                                        w.WriteStartElement("leyendasFisc:Leyenda");

                                        // disposicionFiscal and norma are checked for null before
                                        // trimming, so null and whitespace-only values are both
                                        // left out. textoLeyenda is trimmed without a null check
                                        // and must be non-null.
                                        if (leyenda.disposicionFiscal != null)
                                        {
                                            if (!string.IsNullOrEmpty(leyenda.disposicionFiscal.Trim()))
                                            {
                                                w.WriteStartAttribute("disposicionFiscal");
                                                w.WriteString(leyenda.disposicionFiscal.Trim());
                                                w.WriteEndAttribute();
                                            }
                                        }
                                        if (leyenda.norma != null)
                                        {
                                            if (!string.IsNullOrEmpty(leyenda.norma.Trim()))
                                            {
                                                w.WriteStartAttribute("norma");
                                                w.WriteString(leyenda.norma.Trim());
                                                w.WriteEndAttribute();
                                            }
                                        }
                                        if (!string.IsNullOrEmpty(leyenda.textoLeyenda.Trim()))
                                        {
                                            w.WriteStartAttribute("textoLeyenda");
                                            w.WriteString(leyenda.textoLeyenda.Trim());
                                            w.WriteEndAttribute();
                                        }
                                        w.WriteEndElement();
                                    }
                                    w.WriteEndElement();
                                }
                            }
                        }
                        //fin LEYENDAS

                        w.WriteEndElement();
                    }
                }

                // Closes the cfdi:Comprobante root. The complement block is already closed by now,
                // so this is the last element ended.
                w.WriteEndElement();

                // Closing the writer flushes its buffered output into the MemoryStream and closes
                // it. ToArray still returns the full content after the stream is closed.
                w.Close();
                return m.ToArray();
            }
            catch (Exception ex)
            {
                // Rethrows the failure from any step above, so the caller gets the exception
                // instead of a byte array.
                throw ex;
            }
        }
        #endregion
    }
}
