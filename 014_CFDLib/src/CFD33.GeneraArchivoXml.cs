/*
 * Serializes one Comprobante object graph into an indented, UTF-8 CFDI XML document held in memory
 * and returns its bytes. A single XmlTextWriter walks the graph top-down. It writes the root
 * attributes first, including namespace and schema-location declarations whose presence depends on
 * which complements are filled in. Then come CfdiRelacionados, Emisor, Receptor, Conceptos, the
 * document-level Impuestos, and finally a Complemento element holding whichever complements pass
 * their tests. An XML writer accepts attributes only before an element's child content, so every
 * element gets all its attributes before its children. Any exception is caught and rethrown to the
 * caller.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using CFDLib.Entities.Complementos;
using CFDLib.Entities.ComercioExteriorConstruccion;
using CFDLib.Entities.INEConstruccion;
using CFDLib.Entities.NotariosPublicosEntity;
using CFDLib.Entities.Servicios_parciales_construccion;
using Nomina12 = CFDLib.Entities.Complementos.Nomina12;
using PagoTerceros = CFDLib.Entities.Complementos.PagoTerceros;
using RecepcionPagos = CFDLib.Entities.Complementos.RecepcionPagos;


namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// Builds the whole XML in one pass, so the order of statements is the order of nodes in
        /// the output. CantidadDecimales only fills the placeholder of ToolsCFD.XML_IMPORTES. The
        /// resulting pattern governs most monetary amounts, while quantities, unit values and rates
        /// use fixed patterns such as CFORMAT_6Dec or Xml_Formato4Decimales. Required members such
        /// as Version, Sello, NoCertificado, Certificado, Moneda, LugarExpedicion,
        /// TipoDeComprobante, Emisor, Receptor and Conceptos.Concepto are dereferenced without null
        /// checks, so a null one ends in a NullReferenceException that the catch rethrows.
        /// </summary>
        public byte[] GeneraArchivoXml(Comprobante comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            // Declared before the try. The MemoryStream is the writer's only sink, and its
            // contents become the return value once the writer has been closed.
            MemoryStream o = null;
            XmlTextWriter xmlMemoryWriter = null;
            try
            {
                // string.Format replaces the format item in the XML_IMPORTES template with the
                // decimal count. For CantidadDecimales = 2, the value 2 is inserted and the result
                // becomes the custom numeric pattern used for SubTotal, Total, Descuento, concept
                // Importe and most other amounts below. A template without a format item would
                // come back unchanged, and the decimal count would then have no effect.
                string importesFormat = string.Format(ToolsCFD.XML_IMPORTES, CantidadDecimales);

                o = new MemoryStream();

                // Encoding.UTF8 carries a byte-order-mark preamble, which XmlTextWriter writes at
                // the start of the stream. The same encoding is named in the XML declaration that
                // WriteStartDocument emits next.
                xmlMemoryWriter = new XmlTextWriter(o, Encoding.UTF8);
                xmlMemoryWriter.WriteStartDocument();
                // Setting Formatting after WriteStartDocument still applies to every element
                // written afterwards. Indentation adds whitespace between elements, never inside
                // attribute values, so it does not alter any value written below.
                xmlMemoryWriter.Formatting = Formatting.Indented;
                // Opens the root element. Everything until the first child element
                // (CfdiRelacionados or Emisor) has to be an attribute, because once a child is
                // written the root's start tag is closed and further attributes are rejected.
                xmlMemoryWriter.WriteStartElement(ToolsCFD.ComprobanteXmlTag);
                // Each attribute is written as a start, value and end triple. WriteString escapes
                // markup characters such as & and < inside the value, so callers pass raw text and
                // must not pre-escape it.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.XmlnsXsi);
                xmlMemoryWriter.WriteString(ToolsCFD.XmlnsXsiUrl);
                xmlMemoryWriter.WriteEndAttribute();
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.XsiSchemaLocation);
                xmlMemoryWriter.WriteString(ToolsCFD.SchemaLocationValue);
                xmlMemoryWriter.WriteEndAttribute();
                // The extra schema-location attribute needs two conditions. At least one concept
                // must have ClaveProdServValor50192000, and at least one, possibly another, must
                // have ClaveProdServValor84101500. Null Conceptos or a null concept list simply
                // skips the attribute here. The same two-code test is repeated further down to
                // append PostFixXmlnsSpei, so both places must change together.
                if (comprobante.Conceptos != null)
                {
                    if (comprobante.Conceptos.Concepto != null)
                    {
                        // List.Find returns the first element that matches the predicate, or null,
                        // so this is only a presence test; which concept matched does not matter.
                        if (comprobante.Conceptos.Concepto.Find(delegate (Concepto input) { return input.ClaveProdServ == ToolsCFD.ClaveProdServValor50192000; }) != null)
                        {
                            if (comprobante.Conceptos.Concepto.Find(delegate (Concepto input) { return input.ClaveProdServ == ToolsCFD.ClaveProdServValor84101500; }) != null)
                            {
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.XsiSchemaLocation2);
                                xmlMemoryWriter.WriteString(ToolsCFD.SchemaLocationValue2);
                                xmlMemoryWriter.WriteEndAttribute();
                            }
                        }
                    }
                }

                // Each namespace declaration from here on pairs with a complement that is written
                // near the end of the method. When the condition on one side changes, the other
                // should be kept in step so that declarations and written complements match.
                if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.XmlnsImplocal);
                    xmlMemoryWriter.WriteString(ToolsCFD.NameSpaceImplocal);
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // ComplementoDetallista is a member of the Comprobante itself, not of Complemento,
                // so it is tested without the Complemento null check that guards the others.
                if (comprobante.ComplementoDetallista != null)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.XmlnsDetallista);
                    xmlMemoryWriter.WriteString(ToolsCFD.NameSpaceDetallista);
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // A non-null ServiciosParciales list declares its namespace even when empty, while
                // the Complemento gate further down requires Count > 0 before that wrapper opens
                // on its own.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.XmlnsServPar);
                    xmlMemoryWriter.WriteString(ToolsCFD.NameSpaceServPar);
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // The commerce-exterior namespace needs a non-empty list. An empty list gets no
                // declaration, and the loop that writes the complement then has nothing to iterate
                // either.
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.XmlnsCceConst);
                    xmlMemoryWriter.WriteString(ToolsCFD.NameSpaceCceConst);
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // Unlike the commerce-exterior check, INEConstruccion only has to be non-null
                // here. The Complemento gate further down also requires Count > 0 before the list
                // alone can open the Complemento element.
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.XmlnsIneConst);
                    xmlMemoryWriter.WriteString(ToolsCFD.NameSpaceIneConst);
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // LeyendasFiscales needs the wrapper, its Leyendas list and at least one entry.
                // This matches exactly the test that later writes the complement, so declaration
                // and content appear together.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.XmlnsLeyendasFiscales);
                    xmlMemoryWriter.WriteString(ToolsCFD.NameSpaceLeyendasFiscales);
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // complementos accumulates a single attribute value: the fixed PrefixXmlns
                // followed by one postfix per populated complement, in the fixed order of the
                // checks below. For example, a document with ImpuestosLocales and a non-empty
                // RecepcionPagos yields PrefixXmlns + PostFixXmlnsImplocal + PostFixXmlnsPago.
                // Only the ends are trimmed later, so spacing between pieces has to come from the
                // ToolsCFD constants themselves.
                string complementos = ToolsCFD.PrefixXmlns;
                if (comprobante.Complemento != null)
                {
                    if (comprobante.Complemento.ImpuestosLocales != null)
                    {
                        complementos += ToolsCFD.PostFixXmlnsImplocal;
                    }
                }
                // Detallista contributes a postfix based only on ComplementoDetallista being
                // non-null, the same test as its namespace attribute above.
                if (comprobante.ComplementoDetallista != null)
                {
                    complementos += ToolsCFD.PostFixXmlnsDetallista;
                }

                // RecepcionPagos contributes only when it holds at least one Pago. A
                // RecepcionPagos object with an empty list adds nothing here, but it still
                // switches SubTotal, Total and concept amounts to plain ToString() below, because
                // those tests only check that RecepcionPagos is non-null.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    complementos += ToolsCFD.PostFixXmlnsPago;
                }
                if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0)
                {
                    complementos += ToolsCFD.PostFixXmlnsCceConst;
                }
                if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
                {
                    complementos += ToolsCFD.PostFixXmlnsIneConst;
                }
                // Nomina contributes here only with Count > 0, while its schema-location attribute
                // further down needs just a non-null list. An empty list therefore gets the
                // location attribute without this postfix.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null && comprobante.Complemento.NominaEntity12.Count > 0)
                {
                    complementos += ToolsCFD.PostFixXmlnsNomina;
                }
                // NotariosPublicos and VehiculoUsado are single objects, so mere presence adds
                // their postfix; the same presence test writes their schema locations and their
                // complements.
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    complementos += ToolsCFD.PostFixXmlnsNotarios;
                }
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    complementos += ToolsCFD.PostFixXmlnsVehiculoUsado;
                }
                // ServiciosParciales adds its postfix when the list is non-null, even if empty,
                // matching its namespace attribute above.
                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
                {
                    complementos += ToolsCFD.PostFixXmlnsServPar;
                }
                // This is the same two-product-code test as the schema-location attribute near the
                // top. PostFixXmlnsSpei is appended only when both codes occur among the concepts.
                if (comprobante.Conceptos != null && comprobante.Conceptos.Concepto != null)
                {
                    if (comprobante.Conceptos.Concepto.Find(delegate (Concepto m) { return m.ClaveProdServ == ToolsCFD.ClaveProdServValor50192000; }) != null)
                    {
                        if (comprobante.Conceptos.Concepto.Find(delegate (Concepto m) { return m.ClaveProdServ == ToolsCFD.ClaveProdServValor84101500; }) != null)
                        {
                            complementos += ToolsCFD.PostFixXmlnsSpei;
                        }
                    }
                }

                // LeyendasFiscales is the last postfix considered, so when present it always ends
                // the assembled value.
                if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                {
                    complementos += ToolsCFD.PostFixXmlnsLeyendasFiscales;
                }
                // All postfixes land in this one attribute, written once. XML forbids repeating an
                // attribute name on one element, which is why the value is assembled in a string
                // first instead of being written piece by piece.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.XmlnsCfdi);
                // Trim removes only whitespace at either end of the assembled value; spacing
                // between the pieces stays exactly as the constants supply it.
                xmlMemoryWriter.WriteString(complementos.Trim());
                xmlMemoryWriter.WriteEndAttribute();

                // Four complements get a schema-location attribute, each under its own
                // attribute-name constant: nomina, notarios, vehiculos and pagos. Nomina needs
                // only a non-null list here, and the others use the same tests as their postfixes.
                if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.SchemaLocation1);
                    xmlMemoryWriter.WriteString(ToolsCFD.SchemaLocationValueNomina);
                    xmlMemoryWriter.WriteEndAttribute();
                }
                if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.SchemaLocation3);
                    xmlMemoryWriter.WriteString(ToolsCFD.SchemaLocationValueNotarios);
                    xmlMemoryWriter.WriteEndAttribute();
                }
                if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.SchemaLocation2);
                    xmlMemoryWriter.WriteString(ToolsCFD.SchemaLocationValueVehiculos);
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // The pagos location requires a non-empty Pagos list, the same test that adds
                // PostFixXmlnsPago and writes the payments complement.
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.SchemaLocationPago);
                    xmlMemoryWriter.WriteString(ToolsCFD.SchemaLocationValuePagos);
                    xmlMemoryWriter.WriteEndAttribute();
                }

                // The root's own data attributes follow the namespace declarations. Version is
                // required, and a null value throws from Trim.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version);
                xmlMemoryWriter.WriteString(comprobante.Version.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                // Serie and Folio are optional: null or empty omits the attribute, while a
                // whitespace-only value passes the test and is written as an empty string after
                // Trim.
                if (!string.IsNullOrEmpty(comprobante.Serie))
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Serie);
                    xmlMemoryWriter.WriteString(comprobante.Serie.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Folio))
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Folio);
                    // Folio is already a string, so ToString returns the same text and only Trim
                    // changes it.
                    xmlMemoryWriter.WriteString(comprobante.Folio.ToString().Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Fecha);
                // Fecha is formatted with FormatDateTime and then post-processed: every space
                // becomes T and every slash becomes a hyphen. In a .NET custom pattern, a slash
                // prints the current culture's date separator. This Replace acts only on slash
                // characters that actually appear in the output, so the result depends on the
                // pattern and the culture together.
                xmlMemoryWriter.WriteString(comprobante.Fecha.ToString(ToolsCFD.FormatDateTime).Replace(' ', 'T').Replace('/', '-').Trim());
                xmlMemoryWriter.WriteEndAttribute();
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Sello);
                // Sello and Certificado are copied as supplied, and both are required. The
                // signature is not computed here, so whatever Sello holds when this method runs is
                // what the XML carries.
                xmlMemoryWriter.WriteString(comprobante.Sello.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                // FormaPago is gated on MetodoPago, not on FormaPago itself. It appears only when
                // MetodoPago is non-empty and TipoDeComprobante is neither TipoComprobanteTraslado
                // nor TipoComprobanteIngreso, compared ignoring case. When those conditions hold,
                // a null FormaPago throws from Trim.
                if (!string.IsNullOrEmpty(comprobante.MetodoPago) && string.Compare(comprobante.TipoDeComprobante, ToolsCFD.TipoComprobanteTraslado, true) != 0 && string.Compare(comprobante.TipoDeComprobante, ToolsCFD.TipoComprobanteIngreso, true) != 0)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_FormaPago);
                    xmlMemoryWriter.WriteString(comprobante.FormaPago.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // NoCertificado is required. Attributes appear in the output in write order, so
                // the statement order here fixes the attribute order on the root element.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NoCertificado);
                xmlMemoryWriter.WriteString(comprobante.NoCertificado.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Certificado);
                xmlMemoryWriter.WriteString(comprobante.Certificado.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                // CondicionesDePago is written only when there is no Complemento object or it has
                // no RecepcionPagos.
                if (!string.IsNullOrEmpty(comprobante.CondicionesDePago) && (comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null))
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_CondicionesPago);
                    xmlMemoryWriter.WriteString(comprobante.CondicionesDePago.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // SubTotal's format depends on whether a RecepcionPagos object exists. With it,
                // decimal.ToString() without a pattern keeps the value's own scale in the current
                // culture: 0m prints 0 and 0.00m prints 0.00. Without it, importesFormat fixes the
                // number of decimals. Either way, ToolsCFD.DOT is removed afterwards.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.SubTotal);
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    xmlMemoryWriter.WriteString(comprobante.SubTotal.ToString().Replace(ToolsCFD.DOT, string.Empty).Trim());
                }
                else
                {
                    xmlMemoryWriter.WriteString(comprobante.SubTotal.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty).Trim());
                }
                xmlMemoryWriter.WriteEndAttribute();
                // Descuento is omitted when zero or negative, so a zero discount leaves no
                // attribute at all rather than a formatted zero.
                if (comprobante.Descuento > 0)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Descuento);
                    xmlMemoryWriter.WriteString(comprobante.Descuento.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty).Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // Moneda is required; only Trim is applied, and no check is made against a list of
                // codes.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Moneda);
                xmlMemoryWriter.WriteString(comprobante.Moneda.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                // TipoCambio is written only when positive. Exactly 1 is formatted with
                // CODIGO_FORMATO_ARCHIVO, and any other positive rate with CFORMAT_6Dec, so 1 and
                // 19.5 follow different patterns. A zero or negative rate omits the attribute.
                if (comprobante.TipoCambio > 0)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.TipoCambio);
                    xmlMemoryWriter.WriteString((comprobante.TipoCambio == 1 ? comprobante.TipoCambio.ToString(ToolsCFD.CODIGO_FORMATO_ARCHIVO) : comprobante.TipoCambio.ToString(ToolsCFD.CFORMAT_6Dec)).Replace(ToolsCFD.DOT, string.Empty).Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // Total follows the same RecepcionPagos rule as SubTotal, so the two attributes
                // always take the same formatting path.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Total);
                if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                {
                    xmlMemoryWriter.WriteString(comprobante.Total.ToString().Replace(ToolsCFD.DOT, string.Empty).Trim());
                }
                else
                {
                    xmlMemoryWriter.WriteString(comprobante.Total.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty).Trim());
                }
                xmlMemoryWriter.WriteEndAttribute();
                // TipoDeComprobante is compared ignoring case elsewhere but written here only
                // trimmed. string.Compare accepts null without throwing, so a null value first
                // fails at this Trim.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_TipoComprobante);
                xmlMemoryWriter.WriteString(comprobante.TipoDeComprobante.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                // This is the same gate as FormaPago above. Changing one condition without the
                // other would let FormaPago and MetodoPago appear independently of each other.
                if (!string.IsNullOrEmpty(comprobante.MetodoPago) && string.Compare(comprobante.TipoDeComprobante, ToolsCFD.TipoComprobanteTraslado, true) != 0 && string.Compare(comprobante.TipoDeComprobante, ToolsCFD.TipoComprobanteIngreso, true) != 0)
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MetodoPago);
                    xmlMemoryWriter.WriteString(comprobante.MetodoPago.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // LugarExpedicion is required, while Confirmacion below is optional and omitted
                // when null or empty.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.LugarExpedicion);
                xmlMemoryWriter.WriteString(comprobante.LugarExpedicion.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.Confirmacion))
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Confirmacion);
                    xmlMemoryWriter.WriteString(comprobante.Confirmacion.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }

                // CfdiRelacionados is written only when its list has entries. TipoRelacion is then
                // required, and it is written before the loop because the attribute has to precede
                // the child elements.
                if (comprobante.CfdiRelacionados != null && comprobante.CfdiRelacionados.CfdiRelacionado != null && comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
                {
                    // CfdiRelacionados
                    xmlMemoryWriter.WriteStartElement(ToolsCFD.CfdiRelacionados);
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.TipoRelacion);
                    xmlMemoryWriter.WriteString(comprobante.CfdiRelacionados.TipoRelacion.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                    // Entries with a null or empty UUID are skipped. If every entry is skipped,
                    // the wrapper is still written and closes as an empty element carrying only
                    // TipoRelacion.
                    foreach (CfdiRelacionado cfdiRelacionado in comprobante.CfdiRelacionados.CfdiRelacionado)
                    {
                        if (!string.IsNullOrEmpty(cfdiRelacionado.UUID))
                        {
                            // cfdi relacionado
                            xmlMemoryWriter.WriteStartElement(ToolsCFD.CfdiRelacionado);
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.UUID);
                            xmlMemoryWriter.WriteString(cfdiRelacionado.UUID.Trim());
                            xmlMemoryWriter.WriteEndAttribute();
                            xmlMemoryWriter.WriteEndElement();
                            // fin cfdi relacionado
                        }
                    }
                    xmlMemoryWriter.WriteEndElement();
                    // fin CfdiRelacionados
                }

                // emisor
                xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_Emisor);
                // Rfc and RegimenFiscal are required and Nombre is optional. The Emisor element
                // has no children, so it closes as an empty element that carries only attributes.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Emisor_Rfc);
                xmlMemoryWriter.WriteString(comprobante.Emisor.Rfc.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.Emisor.Nombre))
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Emisor_Nombre);
                    xmlMemoryWriter.WriteString(comprobante.Emisor.Nombre.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Emisor_RegimenFiscal);
                xmlMemoryWriter.WriteString(comprobante.Emisor.RegimenFiscal.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                xmlMemoryWriter.WriteEndElement();
                // fin emisor

                // receptor
                xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_Receptor);
                // The receptor's RFC and name reuse the Emisor_Rfc and Emisor_Nombre
                // attribute-name constants. Both elements therefore share the same attribute
                // names, and changing one constant renames the attribute in both.
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Emisor_Rfc);
                xmlMemoryWriter.WriteString(comprobante.Receptor.Rfc.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                if (!string.IsNullOrEmpty(comprobante.Receptor.Nombre))
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Emisor_Nombre);
                    xmlMemoryWriter.WriteString(comprobante.Receptor.Nombre.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                // ResidenciaFiscal and NumRegIdTrib are optional and independent, so either can
                // appear without the other. UsoCFDI after them is required.
                if (!string.IsNullOrEmpty(comprobante.Receptor.ResidenciaFiscal))
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Receptor_ResidenciaFiscal);
                    xmlMemoryWriter.WriteString(comprobante.Receptor.ResidenciaFiscal.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                if (!string.IsNullOrEmpty(comprobante.Receptor.NumRegIdTrib))
                {
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumRegIdTrib);
                    xmlMemoryWriter.WriteString(comprobante.Receptor.NumRegIdTrib.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                }
                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Receptor_UsoCFDI);
                xmlMemoryWriter.WriteString(comprobante.Receptor.UsoCFDI.Trim());
                xmlMemoryWriter.WriteEndAttribute();
                xmlMemoryWriter.WriteEndElement();
                // fin receptor

                // conceptos
                xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_Conceptos);
                // j indexes the concept list. Conceptos and Concepto are dereferenced here without
                // a null check, unlike the namespace tests at the top, so a comprobante without
                // concepts fails at this loop.
                int j;
                for (j = 0; j < comprobante.Conceptos.Concepto.Count; j++)
                {
                    // Each concept element is opened here and closed at the end of the loop body.
                    // In between, all attributes come first, followed in order by the Impuestos,
                    // InformacionAduanera, CuentaPredial, ComplementoConcepto and Parte children.
                    xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_ConceptosConcepto);
                    // Informacion del concepto
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ClaveProdServ);
                    xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ClaveProdServ.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                    // NoIdentificacion is optional; ClaveProdServ above is required and throws on
                    // null.
                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].NoIdentificacion))
                    {
                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NoIdentificacion);
                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].NoIdentificacion.Trim());
                        xmlMemoryWriter.WriteEndAttribute();
                    }

                    // Cantidad has two effective formats. When a Complemento holds RecepcionPagos
                    // or NominaEntity12, plain ToString() is written and ToolsCFD.DOT is left in
                    // place. Otherwise CFORMAT_6Dec is used and DOT is stripped. So a payroll
                    // document prints a Cantidad of 1m as 1, while an ordinary invoice uses the
                    // six-decimal pattern.
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_Cantidad);

                    if (comprobante.Complemento != null)
                    {
                        if (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null)
                        {
                            xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Cantidad.ToString());
                        }
                        else
                        {
                            xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Cantidad.ToString(ToolsCFD.CFORMAT_6Dec).Replace(ToolsCFD.DOT, string.Empty));
                        }
                    }
                    else
                    {
                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Cantidad.ToString(ToolsCFD.CFORMAT_6Dec).Replace(ToolsCFD.DOT, string.Empty));
                    }

                    xmlMemoryWriter.WriteEndAttribute();

                    // ClaveUnidad is required, Unidad is optional, and Descripcion below is
                    // required and trimmed.
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ClaveUnidad);
                    xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ClaveUnidad.Trim());
                    xmlMemoryWriter.WriteEndAttribute();
                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].Unidad))
                    {
                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_Unidad);
                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Unidad.Trim());
                        xmlMemoryWriter.WriteEndAttribute();
                    }
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_Descripcion);
                    xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Descripcion.Trim());
                    xmlMemoryWriter.WriteEndAttribute();

                    // ValorUnitario makes the same two-way choice as Cantidad, with RecepcionPagos
                    // or NominaEntity12 selecting plain ToString(), but here DOT is removed on
                    // both paths.
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ValorUnitario);
                    if (comprobante.Complemento != null)
                    {
                        if (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null)
                        {
                            xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ValorUnitario.ToString().Replace(ToolsCFD.DOT, string.Empty));
                        }
                        else
                        {
                            xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ValorUnitario.ToString(ToolsCFD.CFORMAT_6Dec).Replace(ToolsCFD.DOT, string.Empty));
                        }
                    }
                    else
                    {
                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ValorUnitario.ToString(ToolsCFD.CFORMAT_6Dec).Replace(ToolsCFD.DOT, string.Empty));
                    }
                    xmlMemoryWriter.WriteEndAttribute();
                    // Importe uses only RecepcionPagos to select plain ToString(). A payroll
                    // document without payments therefore uses importesFormat here, even though
                    // its Cantidad and ValorUnitario were written as plain text.
                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Importe);
                    if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
                    {
                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Importe.ToString().Replace(ToolsCFD.DOT, string.Empty));
                    }
                    else
                    {
                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                    }
                    xmlMemoryWriter.WriteEndAttribute();
                    // A concept Descuento appears only when positive and always uses
                    // importesFormat, whatever complements exist.
                    if (comprobante.Conceptos.Concepto[j].Descuento > 0)
                    {
                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Descuento);
                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Descuento.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                        xmlMemoryWriter.WriteEndAttribute();
                    }
                    // Concept-level taxes are written for every document type except
                    // TipoComprobanteTraslado. They also need an Impuestos object with at least
                    // one traslado or retención; the && pairs bind before the ||. Once a wrapper
                    // is non-null, its inner Traslado or Retencion list is read directly, so a
                    // wrapper with a null list throws.
                    if ((string.Compare(comprobante.TipoDeComprobante, ToolsCFD.TipoComprobanteTraslado, true) != 0) &&
                        comprobante.Conceptos.Concepto[j].Impuestos != null)
                    {
                        // Impuesto Concepto
                        if (comprobante.Conceptos.Concepto[j].Impuestos.Traslados != null &&
                            comprobante.Conceptos.Concepto[j].Impuestos.Traslados.Traslado.Count > 0 ||
                            (comprobante.Conceptos.Concepto[j].Impuestos.Retenciones != null &&
                                comprobante.Conceptos.Concepto[j].Impuestos.Retenciones.Retencion.Count > 0))
                        {
                            // Inside the concept's Impuestos, the traslados block is written
                            // before the retenciones block, and that order carries into the
                            // output.
                            xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_ConceptosConceptoImpuestos);
                            //traslados
                            if (comprobante.Conceptos.Concepto[j].Impuestos.Traslados != null &&
                              comprobante.Conceptos.Concepto[j].Impuestos.Traslados.Traslado.Count > 0)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoImpuestosTraslados);
                                foreach (Traslado traslado in comprobante.Conceptos.Concepto[j].Impuestos.Traslados.Traslado)
                                {
                                    // traslado
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTraslado);
                                    // Base is omitted when zero or negative instead of being
                                    // written as zero.
                                    if (traslado.Base > 0)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoBase);
                                        xmlMemoryWriter.WriteString(traslado.Base.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    // Impuesto and TipoFactor are required for each traslado and
                                    // trimmed; a null in either throws.
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoImpuesto);
                                    xmlMemoryWriter.WriteString(traslado.Impuesto.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoTipoFactor);
                                    xmlMemoryWriter.WriteString(traslado.TipoFactor.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();

                                    // TasaOCuota appears when it is positive, or when TipoFactor
                                    // differs, case-sensitively, from NON_MODIFIED_TYPE_FACTOR.
                                    // Tracing: that factor with rate 0 omits it; the same factor
                                    // with rate 0.16 writes it; any other factor writes it even at
                                    // 0. The rate uses CFORMAT_6Dec and, unlike the amounts, keeps
                                    // DOT.
                                    if (traslado.TasaOCuota > 0 || (traslado.TipoFactor != ToolsCFD.NON_MODIFIED_TYPE_FACTOR))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoTasaOCuota);
                                        xmlMemoryWriter.WriteString(traslado.TasaOCuota.ToString(ToolsCFD.CFORMAT_6Dec).Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    // Importe must pass two tests. First, it must be positive or
                                    // TipoFactor must equal NON_MODIFIED_TYPE_FACTOR_EXENTO,
                                    // case-sensitively. Then TipoFactor must differ from
                                    // NON_MODIFIED_TYPE_FACTOR, ignoring case. So a factor equal
                                    // to NON_MODIFIED_TYPE_FACTOR never gets an Importe whatever
                                    // its amount, and a zero Importe is written only for the
                                    // EXENTO factor.
                                    if (traslado.Importe > 0 || (traslado.TipoFactor == ToolsCFD.NON_MODIFIED_TYPE_FACTOR_EXENTO))
                                    {
                                        if (string.Compare(traslado.TipoFactor, ToolsCFD.NON_MODIFIED_TYPE_FACTOR, true) != 0)
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Importe);
                                            xmlMemoryWriter.WriteString(traslado.Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                    }
                                    xmlMemoryWriter.WriteEndElement(); // traslado
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }

                            //retenciones
                            if (comprobante.Conceptos.Concepto[j].Impuestos.Retenciones != null &&
                                  comprobante.Conceptos.Concepto[j].Impuestos.Retenciones.Retencion.Count > 0)
                            {
                                // Each retención writes all five attributes unconditionally,
                                // reusing the traslado attribute-name constants. Unlike in
                                // traslados, a zero Base is written here.
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoImpuestosRetenciones);
                                foreach (Retencion retencion in comprobante.Conceptos.Concepto[j].Impuestos.Retenciones.Retencion)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoImpuestosRetencionesRetencion);
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoBase);
                                    xmlMemoryWriter.WriteString(retencion.Base.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoImpuesto);
                                    xmlMemoryWriter.WriteString(retencion.Impuesto.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoTipoFactor);
                                    xmlMemoryWriter.WriteString(retencion.TipoFactor.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoTasaOCuota);
                                    // TasaOCuota for a retención uses CFORMAT_6Dec and keeps DOT,
                                    // while Base and Importe have it stripped.
                                    xmlMemoryWriter.WriteString(retencion.TasaOCuota.ToString(ToolsCFD.CFORMAT_6Dec).Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Importe);
                                    xmlMemoryWriter.WriteString(retencion.Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                            xmlMemoryWriter.WriteEndElement();
                        }
                        // fin traslados y retenciones
                    }
                    int r;
                    // InformacionAduanera is a list at concept level. Each entry becomes a
                    // separate element carrying only NumeroPedimento, written without Trim. r is
                    // reused below as the Parte index.
                    if (comprobante.Conceptos.Concepto[j].InformacionAduanera != null)
                    {
                        if (comprobante.Conceptos.Concepto[j].InformacionAduanera.Count > 0)
                        {
                            for (r = 0; r < comprobante.Conceptos.Concepto[j].InformacionAduanera.Count; r++)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoInformacionAduanera);
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumeroPedimento);
                                xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].InformacionAduanera[r].NumeroPedimento);
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteEndElement();
                            }
                        }
                    }
                    // Once CuentaPredial exists, its Numero is required. The attribute name is
                    // trimmed as well, like the third-party names further down.
                    if (comprobante.Conceptos.Concepto[j].CuentaPredial != null)
                    {
                        xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoCuentaPredial);
                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoCuentaPredialNumero.Trim());
                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].CuentaPredial.Numero.Trim());
                        xmlMemoryWriter.WriteEndAttribute();
                        xmlMemoryWriter.WriteEndElement();
                    }
                    #region PorCuentadeTerceros
                    // complemento concepto
                    if (comprobante.Conceptos.Concepto[j].ComplementoConcepto != null)
                    {
                        // ComplementoConcepto is written only for PorCuentadeTerceros, so a
                        // ComplementoConcepto object without it produces nothing, not even an
                        // empty wrapper. The outer element is closed after the PagoaTerceros
                        // element nested inside it.
                        if (comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros != null)
                        {
                            xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoComplementoConcepto);
                            if (comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros != null)
                            {
                                // encabezado pago a terceros
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoComplementoConceptoPagoaTerceros);
                                // Each header attribute trims before testing for emptiness. A
                                // whitespace-only Version, RFC or Nombre is omitted, while a null
                                // one throws NullReferenceException from Trim before IsNullOrEmpty
                                // runs.
                                if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Version.Trim()))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version.Trim());
                                    xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Version.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.RFC.Trim()))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoComplementoConceptoPagoaTercerosRFC.Trim());
                                    xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.RFC.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim()))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoComplementoConceptoPagoaTercerosNombre.Trim());
                                    xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Nombre.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                // All ten InformacionFiscalTercero fields use the trim-then-test
                                // pattern. Once this object is present, each field must be
                                // non-null, though empty is fine.
                                if (comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero != null)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoComplementoConceptoPagoaTercerosInformacionFiscal);
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosCalle.Trim());
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Calle.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosNoExterior.Trim());
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoExterior.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosNoInterior.Trim());
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.NoInterior.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosColonia.Trim());
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Colonia.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosLocalidad.Trim());
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Localidad.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosReferencia.Trim());
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Referencia.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosMunicipio.Trim());
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Municipio.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosEstado.Trim());
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Estado.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosPais.Trim());
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.Pais.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosCodigoPostal.Trim());
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionFiscalTercero.CodigoPostal.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }

                                // This InformacionAduanera is a single object with Numero, Fecha
                                // and Aduana, unlike the concept's list above, and its element
                                // name is a literal. Numero and Aduana are tested for null or
                                // empty before Trim, so null is tolerated here.
                                if (comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera != null)
                                {
                                    xmlMemoryWriter.WriteStartElement("InformacionAduanera");
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosNumeroPedimento);
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Numero.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    // DateTime.MinValue marks an unset date. Only a date other
                                    // than MinValue is written, using
                                    // PorCuentadeTercerosFormatoFecha.
                                    if (comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha != DateTime.MinValue)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosFecha);
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Fecha.ToString(ToolsCFD.PorCuentadeTercerosFormatoFecha));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosAduana);
                                        xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.InformacionAduanera.Aduana.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }

                                // Each Parte becomes its own element directly inside
                                // PagoaTerceros. Cantidad is always written with CFORMAT_6Dec.
                                // Unidad, NoIdentificacion and Descripcion appear only when
                                // non-empty, and ValorUnitario and Importe only when greater than
                                // zero.
                                if (comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Parte != null && comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Parte.Count > 0)
                                {
                                    foreach (PagoTerceros.CLS_Parte Parte in comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Parte)
                                    {

                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.PorCuentadeTercerosParte.Trim());
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosCantidad.Trim());
                                        xmlMemoryWriter.WriteString(Parte.Cantidad.ToString(ToolsCFD.CFORMAT_6Dec).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        if (!string.IsNullOrEmpty(Parte.Unidad))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosUnidad.Trim());
                                            xmlMemoryWriter.WriteString(Parte.Unidad.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(Parte.NoIdentificacion))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosNoIdentificacion.Trim());
                                            xmlMemoryWriter.WriteString(Parte.NoIdentificacion.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(Parte.Descripcion))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosDescripcion.Trim());
                                            // Descripcion is written as supplied, without Trim,
                                            // unlike Unidad and NoIdentificacion just above.
                                            xmlMemoryWriter.WriteString(Parte.Descripcion);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }

                                        if (Parte.ValorUnitario > decimal.Zero)
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosValorUnitario.Trim());
                                            xmlMemoryWriter.WriteString(Parte.ValorUnitario.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (Parte.Importe > decimal.Zero)
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosImporte.Trim());
                                            xmlMemoryWriter.WriteString(Parte.Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }

                                        // The customs entries nested in each Parte repeat the same
                                        // three optional attributes and the MinValue date rule as
                                        // the header's single InformacionAduanera.
                                        if (Parte.InformacionAduanera != null && Parte.InformacionAduanera.Count > 0)
                                        {

                                            foreach (PagoTerceros.CLS_InformacionAduanera infoAduanera in Parte.InformacionAduanera)
                                            {
                                                xmlMemoryWriter.WriteStartElement("InformacionAduanera");
                                                if (!string.IsNullOrEmpty(infoAduanera.Numero))
                                                {
                                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosNumeroPedimento.Trim());
                                                    xmlMemoryWriter.WriteString(infoAduanera.Numero.Trim());
                                                    xmlMemoryWriter.WriteEndAttribute();
                                                }
                                                if (infoAduanera.Fecha != DateTime.MinValue)
                                                {
                                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosFecha.Trim());
                                                    xmlMemoryWriter.WriteString(infoAduanera.Fecha.ToString(ToolsCFD.PorCuentadeTercerosFormatoFecha));
                                                    xmlMemoryWriter.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(infoAduanera.Aduana))
                                                {
                                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosAduana.Trim());
                                                    xmlMemoryWriter.WriteString(infoAduanera.Aduana.Trim());
                                                    xmlMemoryWriter.WriteEndAttribute();
                                                }
                                                xmlMemoryWriter.WriteEndElement();

                                            }
                                        }
                                        xmlMemoryWriter.WriteEndElement();

                                    }
                                }
                                // CuentaPredial uses trim-then-test, so a null Numero throws while
                                // a blank one omits the whole element. Its attribute name is
                                // PorCuentadeTercerosNumeroPedimento, the same constant used for
                                // customs numbers.
                                if (comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.CuentaPredial != null)
                                {
                                    if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()))
                                    {
                                        xmlMemoryWriter.WriteStartElement("CuentaPredial");
                                        if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim()))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosNumeroPedimento);
                                            xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.CuentaPredial.Numero.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                }
                                // The third-party Impuestos wrapper is written whenever the object
                                // exists, even when both lists are empty. Retenciones come before
                                // traslados here, the opposite of the concept-level order.
                                if (comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Impuestos != null)
                                {
                                    xmlMemoryWriter.WriteStartElement("Impuestos");
                                    if (comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones != null && comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones.Count > 0)
                                    {
                                        xmlMemoryWriter.WriteStartElement("Retenciones");
                                        foreach (PagoTerceros.CLS_Retencion leyenda in comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Impuestos.Retenciones)
                                        {
                                            xmlMemoryWriter.WriteStartElement("Retencion");
                                            xmlMemoryWriter.WriteStartAttribute("impuesto");
                                            // Impuesto is an enum value turned into its member
                                            // name by Enum.GetName. GetName returns null for a
                                            // value with no named member, and Trim then throws.
                                            // Attribute names in this block are literals, not
                                            // ToolsCFD constants.
                                            xmlMemoryWriter.WriteString(Enum.GetName(typeof(Enumerations.enumImpuestoRetencion), leyenda.Impuesto).Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteStartAttribute("importe");
                                            xmlMemoryWriter.WriteString(leyenda.Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    if (comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados != null && comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados.Count > 0)
                                    {
                                        xmlMemoryWriter.WriteStartElement("Traslados");
                                        foreach (PagoTerceros.CLS_Traslado leyenda in comprobante.Conceptos.Concepto[j].ComplementoConcepto.PorCuentadeTerceros.Impuestos.Traslados)
                                        {
                                            xmlMemoryWriter.WriteStartElement("Traslado");
                                            xmlMemoryWriter.WriteStartAttribute("impuesto");
                                            xmlMemoryWriter.WriteString(leyenda.Impuesto.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteStartAttribute("tasa");
                                            // Tasa uses importesFormat, the amount pattern, rather
                                            // than the CFORMAT_6Dec rate pattern that
                                            // concept-level TasaOCuota uses.
                                            xmlMemoryWriter.WriteString(leyenda.Tasa.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteStartAttribute("importe");
                                            xmlMemoryWriter.WriteString(leyenda.Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                // Closes PagoaTerceros. The next WriteEndElement closes the
                                // ComplementoConcepto wrapper opened above it, keeping the nesting
                                // balanced.
                                xmlMemoryWriter.WriteEndElement(); // encabezado pago a terceros
                            }
                            xmlMemoryWriter.WriteEndElement();
                        }
                    }
                    #endregion
                    // fin complemento concepto

                    // ConceptosConceptoParte
                    if (comprobante.Conceptos.Concepto[j].Parte != null)
                    {
                        // Concept Parte entries are written after ComplementoConcepto, which makes
                        // them the last children of the concept. ClaveProdServ, Cantidad and
                        // Descripcion are always written; Descripcion is not trimmed, and Cantidad
                        // uses CFORMAT_6Dec.
                        if (comprobante.Conceptos.Concepto[j].Parte.Count > 0)
                        {
                            for (r = 0; r < comprobante.Conceptos.Concepto[j].Parte.Count; r++)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoParte);

                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoParteClaveProdServParte);
                                xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Parte[r].ClaveProdServ.Trim());
                                xmlMemoryWriter.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].Parte[r].NoIdentificacion))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NoIdentificacionParte);
                                    xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Parte[r].NoIdentificacion.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoParteCantidad);
                                xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Parte[r].Cantidad.ToString(ToolsCFD.CFORMAT_6Dec).Replace(ToolsCFD.DOT, string.Empty));
                                xmlMemoryWriter.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(comprobante.Conceptos.Concepto[j].Parte[r].Unidad))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoParteUnidad);
                                    xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Parte[r].Unidad.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoParteDescripcion);
                                xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Parte[r].Descripcion);
                                xmlMemoryWriter.WriteEndAttribute();
                                // ValorUnitario and Importe of a Parte are omitted unless greater
                                // than zero, and both use importesFormat.
                                if (comprobante.Conceptos.Concepto[j].Parte[r].ValorUnitario > decimal.Zero)
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoParteValorUnitario);
                                    xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Parte[r].ValorUnitario.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (comprobante.Conceptos.Concepto[j].Parte[r].Importe > decimal.Zero)
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoParteImporte);
                                    xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Parte[r].Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (comprobante.Conceptos.Concepto[j].Parte[r].InformacionAduanera != null)
                                {
                                    if (comprobante.Conceptos.Concepto[j].Parte[r].InformacionAduanera.Count > 0)
                                    {
                                        // r1 indexes the Parte's own customs list, because r
                                        // already holds the Parte index. Each entry writes only an
                                        // untrimmed NumeroPedimento.
                                        int r1;
                                        for (r1 = 0; r1 < comprobante.Conceptos.Concepto[j].Parte[r].InformacionAduanera.Count; r1++)
                                        {
                                            xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoInformacionAduanera);
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumeroPedimento);
                                            xmlMemoryWriter.WriteString(comprobante.Conceptos.Concepto[j].Parte[r].InformacionAduanera[r1].NumeroPedimento);
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                    }
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                        }
                    }
                    // Closes the concept opened at the top of the loop. Every element started
                    // inside the body has already been ended, so the writer is back at the
                    // Conceptos level.
                    xmlMemoryWriter.WriteEndElement();
                }
                // Closes Conceptos. The element is written even for an empty list, in which case
                // it closes as an empty element.
                xmlMemoryWriter.WriteEndElement();
                // fin conceptos

                // impuestos
                if ((string.Compare(comprobante.TipoDeComprobante, ToolsCFD.TipoComprobanteTraslado, true) != 0) &&
                    (string.Compare(comprobante.TipoDeComprobante, ToolsCFD.TipoComprobanteIngreso, true) != 0) && (string.Compare(comprobante.TipoDeComprobante, ToolsCFD.TipoComprobantePago, true) != 0))
                {

                    if (comprobante.Impuestos != null)
                    {
                        if ((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null &&
                            comprobante.Impuestos.Retenciones.Retencion.Count > 0) ||
                            (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null &&
                             comprobante.Impuestos.Traslados.Traslado.Count > 0))
                        {
                            xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_ConceptosConceptoImpuestos);

                            // TotalImpuestosRetenidos appears only when positive.
                            // TotalImpuestosTrasladados appears whenever the traslados list is
                            // non-empty, even if its total is zero.
                            if (comprobante.Impuestos.TotalImpuestosRetenidos > decimal.Zero)
                            {
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_TotalImpuestosRetenidos);
                                xmlMemoryWriter.WriteString(comprobante.Impuestos.TotalImpuestosRetenidos.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                xmlMemoryWriter.WriteEndAttribute();
                            }
                            if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                            {
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_TotalImpuestosTrasladados);
                                xmlMemoryWriter.WriteString(comprobante.Impuestos.TotalImpuestosTraslados.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                xmlMemoryWriter.WriteEndAttribute();
                            }
                            // retenciones
                            if (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoImpuestosRetenciones);
                                // At document level, each retención writes only Impuesto and
                                // Importe, with no Base, TipoFactor or rate. Impuesto uses the
                                // RetencionesRetencionImpuesto attribute-name constant rather than
                                // the traslado one used per concept.
                                foreach (Retencion retencion in comprobante.Impuestos.Retenciones.Retencion)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoImpuestosRetencionesRetencion);
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosRetencionesRetencionImpuesto);
                                    xmlMemoryWriter.WriteString(retencion.Impuesto.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Importe);
                                    xmlMemoryWriter.WriteString(retencion.Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                            // traslados
                            if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoImpuestosTraslados);
                                // Document-level traslados carry Impuesto, TipoFactor and
                                // conditional TasaOCuota and Importe, but no Base.
                                foreach (Traslado traslado in comprobante.Impuestos.Traslados.Traslado)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTraslado);
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoImpuesto);
                                    xmlMemoryWriter.WriteString(traslado.Impuesto.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoTipoFactor);
                                    xmlMemoryWriter.WriteString(traslado.TipoFactor.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    // At document level, TasaOCuota is tested with != zero instead
                                    // of > 0, so a negative rate is also written. Otherwise the
                                    // rule matches the concept level.
                                    if (traslado.TasaOCuota != decimal.Zero || (traslado.TipoFactor != ToolsCFD.NON_MODIFIED_TYPE_FACTOR))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoTasaOCuota);
                                        xmlMemoryWriter.WriteString(traslado.TasaOCuota.ToString(ToolsCFD.CFORMAT_6Dec).Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }

                                    // Importe depends only on TipoFactor here. It is omitted
                                    // exactly when TipoFactor equals NON_MODIFIED_TYPE_FACTOR,
                                    // ignoring case, and otherwise written even when zero.
                                    if (string.Compare(traslado.TipoFactor, ToolsCFD.NON_MODIFIED_TYPE_FACTOR, true) != 0)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Importe);
                                        xmlMemoryWriter.WriteString(traslado.Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }

                                    xmlMemoryWriter.WriteEndElement();
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                            xmlMemoryWriter.WriteEndElement();
                        }
                    }
                }
                // The Complemento element opens only if at least one complement passes its test,
                // and the tests differ in strictness. NominaEntity12, ImpuestosLocales,
                // NotariosPublicos and VehiculoUsado need only be non-null. RecepcionPagos needs a
                // non-empty Pagos list. ComercioExterior, INEConstruccion, ServiciosParciales and
                // Leyendas need Count > 0. Once the element is open, each section below applies
                // its own, sometimes looser, test.
                if (comprobante.Complemento != null)
                {
                    // complemento
                    if (comprobante.Complemento.NominaEntity12 != null ||
                        comprobante.Complemento.ImpuestosLocales != null ||
                       (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0) ||
                       (comprobante.Complemento.ComercioExterior != null && comprobante.Complemento.ComercioExterior.Count > 0) || (comprobante.Complemento.INEConstruccion != null && comprobante.Complemento.INEConstruccion.Count > 0) || comprobante.Complemento.NotariosPublicos != null || (comprobante.Complemento.ServiciosParciales != null && comprobante.Complemento.ServiciosParciales.Count > 0) || comprobante.Complemento.VehiculoUsado != null ||
                       (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0))
                    {

                        // Children are written in a fixed order: ImpuestosLocales, Nomina,
                        // Notarios, VehiculoUsado, ServiciosParciales, Pagos, ComercioExterior,
                        // INE, then LeyendasFiscales. This order is independent of the order of
                        // the namespace postfixes above.
                        xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_Complemento);

                        if (comprobante.Complemento.ImpuestosLocales != null)
                        {
                            xmlMemoryWriter.WriteStartElement(ToolsCFD.ImplocalImpuestosLocales);
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version);
                            xmlMemoryWriter.WriteString(comprobante.Complemento.ImpuestosLocales.Version.Trim());
                            xmlMemoryWriter.WriteEndAttribute();
                            // TotaldeRetenciones and TotaldeTraslados are nullable. Null omits the
                            // attribute, while any value, zero included, is written with
                            // Xml_Formato4Decimales.
                            if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
                            {
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.TotaldeRetenciones);
                                xmlMemoryWriter.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value.ToString(ToolsCFD.Xml_Formato4Decimales).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                xmlMemoryWriter.WriteEndAttribute();
                            }
                            if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
                            {
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.TotaldeTraslados);
                                xmlMemoryWriter.WriteString(comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value.ToString(ToolsCFD.Xml_Formato4Decimales).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                xmlMemoryWriter.WriteEndAttribute();
                            }
                            // RetencionesLocales and TrasladosLocales are read for Count without a
                            // null check, so both lists must exist whenever ImpuestosLocales does,
                            // even if empty. Every local-tax number uses Xml_Formato4Decimales
                            // rather than importesFormat.
                            if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
                            {
                                foreach (RetencionLocalEntity retencion in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.ImplocalRetencionLocal);
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.ImpLocLocRetenido);
                                    xmlMemoryWriter.WriteString(retencion.ImpLocRetenido.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.TasadeRetencion);
                                    xmlMemoryWriter.WriteString(retencion.TasadeRetencion.ToString(ToolsCFD.Xml_Formato4Decimales).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Implocal_Importe);
                                    xmlMemoryWriter.WriteString(retencion.Importe.ToString(ToolsCFD.Xml_Formato4Decimales).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteEndElement();
                                }
                            }

                            if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
                            {
                                foreach (TrasladoLocalEntity trasladoLocal in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
                                {
                                    // Each traslado local is a direct child of ImpuestosLocales
                                    // and comes after all retenciones locales, so in the output
                                    // every RetencionLocal precedes every TrasladoLocal.
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.ImplocaltrasladosLocales);
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.ImpLocTrasladado);
                                    xmlMemoryWriter.WriteString(trasladoLocal.ImpLocTrasladado.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.TasadeTraslado);
                                    xmlMemoryWriter.WriteString(trasladoLocal.TasadeTraslado.ToString(ToolsCFD.Xml_Formato4Decimales).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Implocal_Importe);
                                    xmlMemoryWriter.WriteString(trasladoLocal.Importe.ToString(ToolsCFD.Xml_Formato4Decimales).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteEndElement();
                                }
                            }
                            xmlMemoryWriter.WriteEndElement(); //fin implocal
                        }
                        // nomina
                        if (comprobante.Complemento.NominaEntity12 != null)
                        {
                            // Writes one Nomina element per list entry. An empty list writes none,
                            // though another complement may still have opened the Complemento
                            // element.
                            foreach (Nomina12.NominaEntity nominaEntity in comprobante.Complemento.NominaEntity12)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaNomina);
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version);
                                xmlMemoryWriter.WriteString(nominaEntity.Version.Trim());
                                xmlMemoryWriter.WriteEndAttribute();

                                // TipoNomina is required and trimmed, like Version before it.
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTipoNomina);
                                xmlMemoryWriter.WriteString(nominaEntity.TipoNomina.Trim());
                                xmlMemoryWriter.WriteEndAttribute();

                                // The three payment dates are written unconditionally with
                                // PorCuentadeTercerosFormatoFecha. An unset date therefore prints
                                // as DateTime.MinValue in that pattern rather than being omitted.
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaFechaPago);
                                xmlMemoryWriter.WriteString(nominaEntity.FechaPago.ToString(ToolsCFD.PorCuentadeTercerosFormatoFecha));
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaFechaInicialPago);
                                xmlMemoryWriter.WriteString(nominaEntity.FechaInicialPago.ToString(ToolsCFD.PorCuentadeTercerosFormatoFecha));
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaFechaFinalPago);
                                xmlMemoryWriter.WriteString(nominaEntity.FechaFinalPago.ToString(ToolsCFD.PorCuentadeTercerosFormatoFecha));
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaNumDiasPagados);
                                // NumDiasPagados uses Xml_Formato1Decimales, a pattern separate
                                // from the amount pattern, and then has DOT stripped.
                                xmlMemoryWriter.WriteString(nominaEntity.NumDiasPagados.ToString(ToolsCFD.Xml_Formato1Decimales).Replace(ToolsCFD.DOT, string.Empty));
                                xmlMemoryWriter.WriteEndAttribute();

                                // TotalPercepciones and TotalDeducciones are omitted only when
                                // exactly zero, so negative totals are still written.
                                if (nominaEntity.TotalPercepciones != decimal.Zero)
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalPercepciones);
                                    xmlMemoryWriter.WriteString(nominaEntity.TotalPercepciones.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (nominaEntity.TotalDeducciones != decimal.Zero)
                                {

                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalDeducciones);
                                    xmlMemoryWriter.WriteString(nominaEntity.TotalDeducciones.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                // TotalOtrosPagos requires a non-empty OtrosPagos list. A non-zero
                                // total is always written. A zero total is written only when there
                                // is exactly one OtroPago and its TipoOtroPago equals the literal
                                // 002. With two entries and a zero total, or one entry of another
                                // type, the attribute is omitted.
                                if (nominaEntity.OtrosPagos != null && nominaEntity.OtrosPagos.Count > 0)
                                {
                                    if (nominaEntity.TotalOtrosPagos != decimal.Zero)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalOtrosPagos);
                                        xmlMemoryWriter.WriteString(nominaEntity.TotalOtrosPagos.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    else {
                                        // Reading OtrosPagos[0] is safe because the enclosing test
                                        // already guarantees at least one entry.
                                        if (nominaEntity.OtrosPagos.Count == 1 && nominaEntity.OtrosPagos[0].TipoOtroPago == "002" && nominaEntity.TotalOtrosPagos == decimal.Zero)
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalOtrosPagos);
                                            xmlMemoryWriter.WriteString(nominaEntity.TotalOtrosPagos.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                    }
                                }
                                // The nomina Emisor holds three optional attributes, all written
                                // without Trim, and an optional EntidadSNCF child that follows
                                // them.
                                if (nominaEntity.Emisor != null)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaEmisor);
                                    if (!string.IsNullOrEmpty(nominaEntity.Emisor.Curp))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaEmisorCurp);
                                        xmlMemoryWriter.WriteString(nominaEntity.Emisor.Curp);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(nominaEntity.Emisor.RegistroPatronal))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaEmisorRegistroPatronal);
                                        xmlMemoryWriter.WriteString(nominaEntity.Emisor.RegistroPatronal);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(nominaEntity.Emisor.RfcPatronOrigen))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaEmisorRfcPatronOrigen);
                                        xmlMemoryWriter.WriteString(nominaEntity.Emisor.RfcPatronOrigen);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }

                                    // EntidadSNCF writes OrigenRecurso, trimmed and required, and
                                    // MontoRecursoPropio unconditionally, so a zero amount appears
                                    // as a formatted zero.
                                    if (nominaEntity.Emisor.EntidadSNCF != null)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaEntidadSNCF);
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaOrigenRecurso);
                                        xmlMemoryWriter.WriteString(nominaEntity.Emisor.EntidadSNCF.OrigenRecurso.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaMontoRecursoPropio);
                                        xmlMemoryWriter.WriteString(nominaEntity.Emisor.EntidadSNCF.MontoRecursoPropio.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                // The receptor mixes rules. Curp, NumSeguridadSocial, Antigüedad,
                                // TipoJornada, RiesgoPuesto, Banco and CuentaBancaria are optional
                                // and trimmed. Sindicalizado, Departamento and Puesto are optional
                                // and untrimmed. TipoContrato, NumEmpleado and PeriodicidadPago
                                // are always written, untrimmed. TipoRegimen and ClaveEntFed are
                                // always written and trimmed, so those two must be non-null.
                                if (nominaEntity.Receptor != null)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaReceptor);
                                    if (!string.IsNullOrEmpty(nominaEntity.Receptor.Curp))
                                    {
                                        // The receptor's Curp reuses the NominaEmisorCurp
                                        // attribute-name constant, so the emisor and receptor
                                        // share one attribute name.
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaEmisorCurp);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.Curp.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(nominaEntity.Receptor.NumSeguridadSocial))
                                    {

                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaNumSeguridadSocial);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.NumSeguridadSocial.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    // FechaInicioRelLaboral follows the MinValue convention: an
                                    // unset start date omits the attribute.
                                    if (nominaEntity.Receptor.FechaInicioRelLaboral != DateTime.MinValue)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaFechaInicioRelLaboral);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.FechaInicioRelLaboral.ToString(ToolsCFD.PorCuentadeTercerosFormatoFecha));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(nominaEntity.Receptor.Antigüedad))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaAntigüedad);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.Antigüedad.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTipoContrato);
                                    xmlMemoryWriter.WriteString(nominaEntity.Receptor.TipoContrato);
                                    xmlMemoryWriter.WriteEndAttribute();
                                    if (!string.IsNullOrEmpty(nominaEntity.Receptor.Sindicalizado))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaSindicalizado);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.Sindicalizado);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(nominaEntity.Receptor.TipoJornada))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTipoJornada);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.TipoJornada.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTipoRegimen);
                                    xmlMemoryWriter.WriteString(nominaEntity.Receptor.TipoRegimen.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaNumEmpleado);
                                    xmlMemoryWriter.WriteString(nominaEntity.Receptor.NumEmpleado);
                                    xmlMemoryWriter.WriteEndAttribute();
                                    if (!string.IsNullOrEmpty(nominaEntity.Receptor.Departamento))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaDepartamento);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.Departamento);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(nominaEntity.Receptor.Puesto))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaPuesto);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.Puesto);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(nominaEntity.Receptor.RiesgoPuesto))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaRiesgoPuesto);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.RiesgoPuesto.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaPeriodicidadPago);
                                    xmlMemoryWriter.WriteString(nominaEntity.Receptor.PeriodicidadPago);
                                    xmlMemoryWriter.WriteEndAttribute();
                                    if (!string.IsNullOrEmpty(nominaEntity.Receptor.Banco))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaBanco);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.Banco.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(nominaEntity.Receptor.CuentaBancaria))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaCuentaBancaria);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.CuentaBancaria.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    // SalarioBaseCotApor and SalarioDiarioIntegrado are omitted
                                    // only when exactly zero, and both use importesFormat.
                                    if (nominaEntity.Receptor.SalarioBaseCotApor != decimal.Zero)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaSalarioBaseCotApor);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.SalarioBaseCotApor.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (nominaEntity.Receptor.SalarioDiarioIntegrado != decimal.Zero)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaSalarioDiarioIntegrado);
                                        xmlMemoryWriter.WriteString(nominaEntity.Receptor.SalarioDiarioIntegrado.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaClaveEntFed);
                                    xmlMemoryWriter.WriteString(nominaEntity.Receptor.ClaveEntFed.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    // SubContratacion children come after every Receptor
                                    // attribute, as the writer requires. PorcentajeTiempo is
                                    // formatted with importesFormat, the same pattern as monetary
                                    // amounts.
                                    if (nominaEntity.Receptor.SubContrataciones != null && nominaEntity.Receptor.SubContrataciones.Count > 0)
                                    {
                                        // Each entry becomes its own SubContratacion element.
                                        foreach (Nomina12.SubContratacionEntity subContraOrden in nominaEntity.Receptor.SubContrataciones)
                                        {
                                            xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaSubContratacion);
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaRfcLabora);
                                            xmlMemoryWriter.WriteString(subContraOrden.RfcLabora.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaPorcentajeTiempo);
                                            xmlMemoryWriter.WriteString(subContraOrden.PorcentajeTiempo.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                // Percepciones requires the wrapper and at least one percepción,
                                // and the inner list must be non-null whenever the wrapper is set.
                                // The three category totals are omitted at zero, while
                                // TotalGravado and TotalExento are always written.
                                if (nominaEntity.Percepciones != null && nominaEntity.Percepciones.Percepciones.Count > 0)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaPercepciones);
                                    if (nominaEntity.Percepciones.TotalSueldos != decimal.Zero)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalSueldos);
                                        xmlMemoryWriter.WriteString(nominaEntity.Percepciones.TotalSueldos.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (nominaEntity.Percepciones.TotalSeparacionIndemnizacion != decimal.Zero)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalSeparacionIndemnizacion);
                                        xmlMemoryWriter.WriteString(nominaEntity.Percepciones.TotalSeparacionIndemnizacion.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (nominaEntity.Percepciones.TotalJubilacionPensionRetiro != decimal.Zero)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalJubilacionPensionRetiro);
                                        xmlMemoryWriter.WriteString(nominaEntity.Percepciones.TotalJubilacionPensionRetiro.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalGravado);
                                    xmlMemoryWriter.WriteString(nominaEntity.Percepciones.TotalGravado.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalExento);
                                    xmlMemoryWriter.WriteString(nominaEntity.Percepciones.TotalExento.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                    xmlMemoryWriter.WriteEndAttribute();
                                    // Each percepción writes its five attributes unconditionally,
                                    // with Clave and Concepto copied as supplied. AccionesOTitulos
                                    // and HorasExtra then become nested children.
                                    foreach (Nomina12.PercepcionEntity percepcion in nominaEntity.Percepciones.Percepciones)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaPercepcion);
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTipoPercepcion);
                                        xmlMemoryWriter.WriteString(percepcion.TipoPercepcion.ToString());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaClave);
                                        xmlMemoryWriter.WriteString(percepcion.Clave);
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaConcepto);
                                        xmlMemoryWriter.WriteString(percepcion.Concepto);
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaImporteGravado);
                                        xmlMemoryWriter.WriteString(percepcion.ImporteGravado.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaImporteExento);
                                        xmlMemoryWriter.WriteString(percepcion.ImporteExento.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();

                                        if (percepcion.AccionesOTitulos != null)
                                        {
                                            xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaAccionesOTitulos);
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaValorMercado);
                                            xmlMemoryWriter.WriteString(percepcion.AccionesOTitulos.ValorMercado.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaPrecioAlOtorgarse);
                                            xmlMemoryWriter.WriteString(percepcion.AccionesOTitulos.PrecioAlOtorgarse.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                        if (percepcion.HorasExtra != null && percepcion.HorasExtra.Count > 0)
                                        {
                                            foreach (Nomina12.HorasExtraEntity horasExtra in percepcion.HorasExtra)
                                            {
                                                xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaHorasExtra);
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaDias);
                                                // Dias and HorasExtra are written with plain
                                                // ToString(), so they get neither a fixed pattern
                                                // nor DOT stripping.
                                                xmlMemoryWriter.WriteString(horasExtra.Dias.ToString());
                                                xmlMemoryWriter.WriteEndAttribute();
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTipoHoras);
                                                xmlMemoryWriter.WriteString(horasExtra.TipoHoras);
                                                xmlMemoryWriter.WriteEndAttribute();
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaHorasExtrax);
                                                xmlMemoryWriter.WriteString(horasExtra.HorasExtra.ToString());
                                                xmlMemoryWriter.WriteEndAttribute();
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaImportePagado);
                                                xmlMemoryWriter.WriteString(horasExtra.ImportePagado.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                                xmlMemoryWriter.WriteEndAttribute();
                                                xmlMemoryWriter.WriteEndElement();
                                            }
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    // JubilacionPensionRetiro and SeparacionIndemnizacion follow
                                    // every Percepcion element as later children of Percepciones.
                                    // In the former, three amounts are optional at zero, while
                                    // IngresoAcumulable and IngresoNoAcumulable are always
                                    // written.
                                    if (nominaEntity.Percepciones.JubilacionPensionRetiro != null)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaJubilacionPensionRetiro);
                                        if (nominaEntity.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion != decimal.Zero)
                                        {

                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalUnaExhibicion);
                                            xmlMemoryWriter.WriteString(nominaEntity.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (nominaEntity.Percepciones.JubilacionPensionRetiro.TotalParcialidad != decimal.Zero)
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalParcialidad);
                                            xmlMemoryWriter.WriteString(nominaEntity.Percepciones.JubilacionPensionRetiro.TotalParcialidad.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (nominaEntity.Percepciones.JubilacionPensionRetiro.MontoDiario != decimal.Zero)
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaMontoDiario);
                                            xmlMemoryWriter.WriteString(nominaEntity.Percepciones.JubilacionPensionRetiro.MontoDiario.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaIngresoAcumulable);
                                        xmlMemoryWriter.WriteString(nominaEntity.Percepciones.JubilacionPensionRetiro.IngresoAcumulable.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaIngresoNoAcumulable);
                                        xmlMemoryWriter.WriteString(nominaEntity.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    // SeparacionIndemnizacion writes all five values
                                    // unconditionally. NumAñosServicio goes through plain
                                    // ToString() and then DOT stripping, unlike the formatted
                                    // amounts around it.
                                    if (nominaEntity.Percepciones.SeparacionIndemnizacion != null)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaSeparacionIndemnizacion);
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalPagado);
                                        xmlMemoryWriter.WriteString(nominaEntity.Percepciones.SeparacionIndemnizacion.TotalPagado.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaNumAñosServicio);
                                        xmlMemoryWriter.WriteString(nominaEntity.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaUltimoSueldoMensOrd);
                                        xmlMemoryWriter.WriteString(nominaEntity.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaIngresoAcumulable);
                                        xmlMemoryWriter.WriteString(nominaEntity.Percepciones.SeparacionIndemnizacion.IngresoAcumulable.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaIngresoNoAcumulable);
                                        xmlMemoryWriter.WriteString(nominaEntity.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                // Deducciones mirrors Percepciones. The wrapper needs a non-empty
                                // list, its two totals are omitted at zero, and each Deduccion
                                // writes TipoDeduccion, Clave, Concepto and Importe
                                // unconditionally.
                                if (nominaEntity.Deducciones != null && nominaEntity.Deducciones.Deducciones.Count > 0)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaDeducciones);
                                    if (nominaEntity.Deducciones.TotalOtrasDeducciones != decimal.Zero)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalOtrasDeducciones);
                                        xmlMemoryWriter.WriteString(nominaEntity.Deducciones.TotalOtrasDeducciones.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (nominaEntity.Deducciones.TotalImpuestosRetenidos != decimal.Zero)
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTotalImpuestosRetenidos);
                                        xmlMemoryWriter.WriteString(nominaEntity.Deducciones.TotalImpuestosRetenidos.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }

                                    foreach (Nomina12.DeduccionEntity deduccion in nominaEntity.Deducciones.Deducciones)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaDeduccion);
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTipoDeduccion);
                                        xmlMemoryWriter.WriteString(deduccion.TipoDeduccion.ToString());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaClave);
                                        xmlMemoryWriter.WriteString(deduccion.Clave);
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaConcepto);
                                        xmlMemoryWriter.WriteString(deduccion.Concepto);
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaImporte);
                                        xmlMemoryWriter.WriteString(deduccion.Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                // Each OtroPago writes four attributes, then optional
                                // SubsidioAlEmpleo and CompensacionSaldosAFavor children in that
                                // order. Clave and Concepto go through ToString(), so a null one
                                // throws.
                                if (nominaEntity.OtrosPagos != null && nominaEntity.OtrosPagos.Count > 0)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaOtrosPagos);
                                    foreach (Nomina12.OtroPagoEntity otroPago in nominaEntity.OtrosPagos)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaOtroPago);
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTipoOtroPago);
                                        xmlMemoryWriter.WriteString(otroPago.TipoOtroPago.ToString());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaClave);
                                        xmlMemoryWriter.WriteString(otroPago.Clave.ToString());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaConcepto);
                                        xmlMemoryWriter.WriteString(otroPago.Concepto.ToString());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaImporte);
                                        xmlMemoryWriter.WriteString(otroPago.Importe.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        if (otroPago.SubsidioAlEmpleo != null)
                                        {
                                            xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaSubsidioAlEmpleo);
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaSubsidioCausado);
                                            xmlMemoryWriter.WriteString(otroPago.SubsidioAlEmpleo.SubsidioCausado.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                        if (otroPago.CompensacionSaldosAFavor != null)
                                        {
                                            xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaCompensacionSaldosAFavor);
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaSaldoAFavor);
                                            xmlMemoryWriter.WriteString(otroPago.CompensacionSaldosAFavor.SaldoAFavor.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                            // Año goes through plain ToString() and DOT stripping,
                                            // while SaldoAFavor and RemanenteSalFav use
                                            // importesFormat.
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaAño);
                                            xmlMemoryWriter.WriteString(otroPago.CompensacionSaldosAFavor.Año.ToString().Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaRemanenteSalFav);
                                            xmlMemoryWriter.WriteString(otroPago.CompensacionSaldosAFavor.RemanenteSalFav.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                // Incapacidades come last in each Nomina. ImporteMonetario is
                                // omitted at zero, while DiasIncapacidad and TipoIncapacidad are
                                // always written.
                                if (nominaEntity.Incapacidades != null && nominaEntity.Incapacidades.Count > 0)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaIncapacidades);
                                    foreach (Nomina12.IncapacidadEntity incapacidadEntity in nominaEntity.Incapacidades)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.NominaIncapacidad);
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaDiasIncapacidad);
                                        xmlMemoryWriter.WriteString(incapacidadEntity.DiasIncapacidad.ToString().Replace(ToolsCFD.DOT, string.Empty));
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaTipoIncapacidad);
                                        xmlMemoryWriter.WriteString(incapacidadEntity.TipoIncapacidad.ToString());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        if (incapacidadEntity.ImporteMonetario != decimal.Zero)
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NominaImporteMonetario);
                                            xmlMemoryWriter.WriteString(incapacidadEntity.ImporteMonetario.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                // Closes one Nomina. When present, its children appear in the
                                // order Emisor, Receptor, Percepciones, Deducciones, OtrosPagos,
                                // Incapacidades.
                                xmlMemoryWriter.WriteEndElement();
                            }
                        }

                        //notarios
                        if (comprobante.Complemento.NotariosPublicos != null)
                        {
                            Entities.NotariosPublicosEntity.NotariosPublicosEntity notarios = comprobante.Complemento.NotariosPublicos;
                            xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosNotariosPublicos);
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version);
                            xmlMemoryWriter.WriteString(notarios.Version.Trim());
                            xmlMemoryWriter.WriteEndAttribute();
                            // DescInmuebles is always written once NotariosPublicos exists; with a
                            // null or empty list it closes as an empty element. Every inmueble
                            // attribute is optional and trimmed.
                            xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDescInmuebles);
                            if (notarios.DescInmuebles != null && notarios.DescInmuebles.Count > 0)
                            {
                                foreach (DescInmueble descInmueble in notarios.DescInmuebles)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDescInmueble);
                                    if (!string.IsNullOrEmpty(descInmueble.TipoInmueble))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosTipoInmueble);
                                        xmlMemoryWriter.WriteString(descInmueble.TipoInmueble.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(descInmueble.Calle))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosCalle);
                                        xmlMemoryWriter.WriteString(descInmueble.Calle.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(descInmueble.NoExterior))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosNoExterior);
                                        xmlMemoryWriter.WriteString(descInmueble.NoExterior.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(descInmueble.NoInterior))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosNoInterior);
                                        xmlMemoryWriter.WriteString(descInmueble.NoInterior.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(descInmueble.Colonia))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosColonia);
                                        xmlMemoryWriter.WriteString(descInmueble.Colonia.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(descInmueble.Localidad))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosLocalidad);
                                        xmlMemoryWriter.WriteString(descInmueble.Localidad.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(descInmueble.Referencia))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosReferencia);
                                        xmlMemoryWriter.WriteString(descInmueble.Referencia.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(descInmueble.Municipio))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosMunicipio);
                                        xmlMemoryWriter.WriteString(descInmueble.Municipio.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(descInmueble.Estado))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosEstado);
                                        xmlMemoryWriter.WriteString(descInmueble.Estado.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(descInmueble.Pais))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosPais);
                                        xmlMemoryWriter.WriteString(descInmueble.Pais.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(descInmueble.CodigoPostal))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosCodigoPostal);
                                        xmlMemoryWriter.WriteString(descInmueble.CodigoPostal.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                            }
                            xmlMemoryWriter.WriteEndElement();
                            // NumInstrumentoNotarial is optional, while FechaInstNotarial,
                            // MontoOperacion, Subtotal and IVA are always written, so zero amounts
                            // and an unset date still appear.
                            if (notarios.DatosOeracion != null)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDatosOperacion);
                                // Convert.ToString turns the value into text before the emptiness
                                // test, so the attribute is skipped only when that text is null or
                                // empty. A numeric value always yields non-empty text.
                                if (!string.IsNullOrEmpty(Convert.ToString(notarios.DatosOeracion.NumInstrumentoNotarial)))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosNumInstrumentoNotarial);
                                    xmlMemoryWriter.WriteString(Convert.ToString(notarios.DatosOeracion.NumInstrumentoNotarial));
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosFechaInstNotarial);
                                xmlMemoryWriter.WriteString(notarios.DatosOeracion.FechaInstNotarial.ToString(ToolsCFD.PorCuentadeTercerosFormatoFecha));
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosMontoOperacion);
                                xmlMemoryWriter.WriteString(notarios.DatosOeracion.MontoOperacion.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosSubtotal);
                                xmlMemoryWriter.WriteString(notarios.DatosOeracion.Subtotal.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosIVA);
                                xmlMemoryWriter.WriteString(notarios.DatosOeracion.IVA.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteEndElement();
                            }
                            // DatosNotario's four attributes are all optional and written
                            // untrimmed.
                            if (notarios.DatosNotario != null)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDatosNotario);
                                if (!string.IsNullOrEmpty(notarios.DatosNotario.CURP))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosCURP);
                                    xmlMemoryWriter.WriteString(notarios.DatosNotario.CURP);
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(Convert.ToString(notarios.DatosNotario.NumNotaria)))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosNumNotaria);
                                    xmlMemoryWriter.WriteString(Convert.ToString(notarios.DatosNotario.NumNotaria));
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(notarios.DatosNotario.EntidadFederativa))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosEntidadFederativa);
                                    xmlMemoryWriter.WriteString(notarios.DatosNotario.EntidadFederativa);
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(notarios.DatosNotario.Adscripcion))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosAdscripcion);
                                    xmlMemoryWriter.WriteString(notarios.DatosNotario.Adscripcion);
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                            // DatosEnajenante always writes CoproSocConyugalE: the supplied value
                            // when non-empty, otherwise ToolsCFD.ValorNotariosSi. The attribute is
                            // opened before the if so that both branches fill the same attribute.
                            if (notarios.DatosEnajenante != null)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDatosEnajenante);
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosCoproSocConyugalE);
                                if (!string.IsNullOrEmpty(notarios.DatosEnajenante.CoproSocConyugalE))
                                {
                                    xmlMemoryWriter.WriteString(notarios.DatosEnajenante.CoproSocConyugalE);
                                }
                                else
                                {
                                    xmlMemoryWriter.WriteString(ToolsCFD.ValorNotariosSi);
                                }
                                xmlMemoryWriter.WriteEndAttribute();
                                // DatosUnEnajenante and the co-owner list are independent, so both
                                // can appear, each after the CoproSocConyugalE attribute.
                                if (notarios.DatosEnajenante.DatosUnEnajenante != null)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDatosUnEnajenante);
                                    if (!string.IsNullOrEmpty(notarios.DatosEnajenante.DatosUnEnajenante.Nombre))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosNombre);
                                        xmlMemoryWriter.WriteString(notarios.DatosEnajenante.DatosUnEnajenante.Nombre);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notarios.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosApellidoPaterno);
                                        xmlMemoryWriter.WriteString(notarios.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notarios.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosApellidoMaterno);
                                        xmlMemoryWriter.WriteString(notarios.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notarios.DatosEnajenante.DatosUnEnajenante.RFC))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosRFC);
                                        xmlMemoryWriter.WriteString(notarios.DatosEnajenante.DatosUnEnajenante.RFC);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notarios.DatosEnajenante.DatosUnEnajenante.CURP))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosCURP);
                                        xmlMemoryWriter.WriteString(notarios.DatosEnajenante.DatosUnEnajenante.CURP);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                // Each co-owner becomes its own child of one DatosEnajenantesCopSC
                                // wrapper. Porcentaje always passes its test, because a formatted
                                // decimal is never empty.
                                if (notarios.DatosEnajenante.DatosEnajenanteCopSC != null && notarios.DatosEnajenante.DatosEnajenanteCopSC.Count > 0)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDatosEnajenanteCopSC);
                                    foreach (DatosEnajenanteCopSC datosEnajenanteCopSC in notarios.DatosEnajenante.DatosEnajenanteCopSC)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDatosEnajenanteConySC);
                                        if (!string.IsNullOrEmpty(datosEnajenanteCopSC.Nombre))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosNombre);
                                            xmlMemoryWriter.WriteString(datosEnajenanteCopSC.Nombre);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(datosEnajenanteCopSC.ApellidoPaterno))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosApellidoPaterno);
                                            xmlMemoryWriter.WriteString(datosEnajenanteCopSC.ApellidoPaterno);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(datosEnajenanteCopSC.ApellidoMaterno))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosApellidoMaterno);
                                            xmlMemoryWriter.WriteString(datosEnajenanteCopSC.ApellidoMaterno);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(datosEnajenanteCopSC.RFC))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosRFC);
                                            xmlMemoryWriter.WriteString(datosEnajenanteCopSC.RFC);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(datosEnajenanteCopSC.CURP))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosCURP);
                                            xmlMemoryWriter.WriteString(datosEnajenanteCopSC.CURP);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(datosEnajenanteCopSC.Porcentaje.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty)))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosPorcentaje);
                                            xmlMemoryWriter.WriteString(datosEnajenanteCopSC.Porcentaje.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                            // DatosAdquiriente differs from DatosEnajenante: an empty
                            // CoproSocConyugalE is omitted instead of falling back to
                            // ValorNotariosSi. Its single-acquirer child and co-owner list follow
                            // the same pattern as on the enajenante side.
                            if (notarios.DatosAdquiriente != null)
                            {

                                xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDatosAdquiriente);
                                if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.CoproSocConyugalE))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosCoproSocConyugalE);
                                    xmlMemoryWriter.WriteString(notarios.DatosAdquiriente.CoproSocConyugalE);
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (notarios.DatosAdquiriente.DatosUnAdquiriente != null)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDatosUnAdquiriente);
                                    if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.DatosUnAdquiriente.Nombre))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosNombre);
                                        xmlMemoryWriter.WriteString(notarios.DatosAdquiriente.DatosUnAdquiriente.Nombre);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosApellidoPaterno);
                                        xmlMemoryWriter.WriteString(notarios.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosApellidoMaterno);
                                        xmlMemoryWriter.WriteString(notarios.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.DatosUnAdquiriente.RFC))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosRFC);
                                        xmlMemoryWriter.WriteString(notarios.DatosAdquiriente.DatosUnAdquiriente.RFC);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(notarios.DatosAdquiriente.DatosUnAdquiriente.CURP))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosCURP);
                                        xmlMemoryWriter.WriteString(notarios.DatosAdquiriente.DatosUnAdquiriente.CURP);
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                if (notarios.DatosAdquiriente.DatosAdquirientesCopSC != null && notarios.DatosAdquiriente.DatosAdquirientesCopSC.Count > 0)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDatosAdquirienteCopSC);
                                    foreach (DatosAdquirientesCopSC datosAdquirientesCopSC in notarios.DatosAdquiriente.DatosAdquirientesCopSC)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.NotariosDatosAdquirienteConySC);
                                        if (!string.IsNullOrEmpty(datosAdquirientesCopSC.Nombre))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosNombre);
                                            xmlMemoryWriter.WriteString(datosAdquirientesCopSC.Nombre);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(datosAdquirientesCopSC.ApellidoPaterno))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosApellidoPaterno);
                                            xmlMemoryWriter.WriteString(datosAdquirientesCopSC.ApellidoPaterno);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(datosAdquirientesCopSC.ApellidoMaterno))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosApellidoMaterno);
                                            xmlMemoryWriter.WriteString(datosAdquirientesCopSC.ApellidoMaterno);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(datosAdquirientesCopSC.RFC))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosRFC);
                                            xmlMemoryWriter.WriteString(datosAdquirientesCopSC.RFC);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(datosAdquirientesCopSC.CURP))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosCURP);
                                            xmlMemoryWriter.WriteString(datosAdquirientesCopSC.CURP);
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(datosAdquirientesCopSC.Porcentaje.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty)))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NotariosPorcentaje);
                                            xmlMemoryWriter.WriteString(datosAdquirientesCopSC.Porcentaje.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                            // Closes NotariosPublicos. Its children appear in the order inmuebles,
                            // operation data, notary data, enajenante, adquiriente.
                            xmlMemoryWriter.WriteEndElement();
                        }

                        //VehiculoUsado
                        if (comprobante.Complemento.VehiculoUsado != null)
                        {
                            // VehiculoUsado writes Version, both amounts, ClaveVehicular, Marca,
                            // Tipo, Modelo and Valor unconditionally, and its text values are not
                            // trimmed. Valor comes after the three optional identifiers.
                            VehiculoUsadoEntity VehiculoUsado = comprobante.Complemento.VehiculoUsado;
                            xmlMemoryWriter.WriteStartElement(ToolsCFD.VehiculoUsadoConsumoDeCombustible);
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version);
                            xmlMemoryWriter.WriteString(VehiculoUsado.Version.Trim());
                            xmlMemoryWriter.WriteEndAttribute();
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.VehiculoUsadoMontoAdquisicion);
                            xmlMemoryWriter.WriteString(VehiculoUsado.MontoAdquisicion.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                            xmlMemoryWriter.WriteEndAttribute();
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.VehiculoUsadoMontoEnajenacion);
                            xmlMemoryWriter.WriteString(VehiculoUsado.MontoEnajenacion.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                            xmlMemoryWriter.WriteEndAttribute();
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.VehiculoUsadoClaveVehicular);
                            xmlMemoryWriter.WriteString(VehiculoUsado.ClaveVehicular);
                            xmlMemoryWriter.WriteEndAttribute();
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.VehiculoUsadoMarca);
                            xmlMemoryWriter.WriteString(VehiculoUsado.Marca);
                            xmlMemoryWriter.WriteEndAttribute();
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.VehiculoUsadoTipo);
                            xmlMemoryWriter.WriteString(VehiculoUsado.Tipo);
                            xmlMemoryWriter.WriteEndAttribute();
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.VehiculoUsadoModelo);
                            xmlMemoryWriter.WriteString(VehiculoUsado.Modelo);
                            xmlMemoryWriter.WriteEndAttribute();
                            if (!string.IsNullOrEmpty(VehiculoUsado.NumeroMotor))
                            {
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.VehiculoUsadoNumeroMotor);
                                xmlMemoryWriter.WriteString(VehiculoUsado.NumeroMotor);
                                xmlMemoryWriter.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(VehiculoUsado.NumeroSerie))
                            {
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.VehiculoUsadoNumeroSerie);
                                xmlMemoryWriter.WriteString(VehiculoUsado.NumeroSerie);
                                xmlMemoryWriter.WriteEndAttribute();
                            }
                            if (!string.IsNullOrEmpty(VehiculoUsado.NIV))
                            {
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.VehiculoUsadoNIV);
                                xmlMemoryWriter.WriteString(VehiculoUsado.NIV);
                                xmlMemoryWriter.WriteEndAttribute();
                            }
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.VehiculoUsadoValor);
                            xmlMemoryWriter.WriteString(VehiculoUsado.Valor.ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty));
                            xmlMemoryWriter.WriteEndAttribute();
                            // The customs child is controlled by AduanaNumero alone. When it is
                            // non-empty, AduanaFecha is always written, even if it holds
                            // DateTime.MinValue, and Aduana is optional.
                            if (!string.IsNullOrEmpty(VehiculoUsado.AduanaNumero))
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.VehiculoUsadoInformacionAduanera);
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosNumeroPedimento);
                                xmlMemoryWriter.WriteString(VehiculoUsado.AduanaNumero);
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosFecha);
                                xmlMemoryWriter.WriteString(VehiculoUsado.AduanaFecha.ToString(ToolsCFD.PorCuentadeTercerosFormatoFecha));
                                xmlMemoryWriter.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(VehiculoUsado.Aduana))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.PorCuentadeTercerosAduana);
                                    xmlMemoryWriter.WriteString(VehiculoUsado.Aduana);
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                            xmlMemoryWriter.WriteEndElement();
                        }

                        // serv parciales
                        if (comprobante.Complemento.ServiciosParciales != null)
                        {
                            // Writes one element per ServiciosParciales entry, with Version and
                            // NumPerLicoAut required. In the optional Inmueble child, Calle,
                            // Municipio, Estado and CodigoPostal are required and trimmed; the
                            // other address parts are optional.
                            foreach (CLS_ServiciosParcialesEntity serv_parEntity in comprobante.Complemento.ServiciosParciales)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.serviciosParciales);
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version);
                                xmlMemoryWriter.WriteString(serv_parEntity.Version.Trim());
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumPerLicoAut);
                                xmlMemoryWriter.WriteString(serv_parEntity.NumPerLicoAut.Trim());
                                xmlMemoryWriter.WriteEndAttribute();
                                if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null && serv_parEntity.Inmueble != null)
                                {
                                    // inmueble
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.InmuebleServiciosParciales);
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Calle);
                                    xmlMemoryWriter.WriteString(serv_parEntity.Inmueble.Calle.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    if (!string.IsNullOrEmpty(serv_parEntity.Inmueble.NoExterior))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NoExterior);
                                        xmlMemoryWriter.WriteString(serv_parEntity.Inmueble.NoExterior.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(serv_parEntity.Inmueble.NoInterior))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NoInterior);
                                        xmlMemoryWriter.WriteString(serv_parEntity.Inmueble.NoInterior.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(serv_parEntity.Inmueble.Colonia))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Colonia);
                                        xmlMemoryWriter.WriteString(serv_parEntity.Inmueble.Colonia.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(serv_parEntity.Inmueble.Localidad))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Localidad);
                                        xmlMemoryWriter.WriteString(serv_parEntity.Inmueble.Localidad.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (!string.IsNullOrEmpty(serv_parEntity.Inmueble.Referencia))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Referencia);
                                        xmlMemoryWriter.WriteString(serv_parEntity.Inmueble.Referencia.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Municipio);
                                    xmlMemoryWriter.WriteString(serv_parEntity.Inmueble.Municipio.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Estado);
                                    xmlMemoryWriter.WriteString(serv_parEntity.Inmueble.Estado.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_CodigoPostal);
                                    xmlMemoryWriter.WriteString(serv_parEntity.Inmueble.CodigoPostal.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteEndElement();
                                    // fin inmueble
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                        }
                        // fin serv parciales

                        // pagos
                        if (comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
                        {
                            // RecepcionPagos fields are strings. Text values are trimmed and
                            // copied. Numeric ones, namely TipoCambioP, Monto and the document
                            // balances, are parsed by Convert.ToDecimal in the current culture and
                            // reformatted, so a non-numeric string throws FormatException.
                            xmlMemoryWriter.WriteStartElement(ToolsCFD.CRecepcionPagos);
                            if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
                            {
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version);
                                xmlMemoryWriter.WriteString(comprobante.Complemento.RecepcionPagos.Version.Trim());
                                xmlMemoryWriter.WriteEndAttribute();
                            }
                            // Each Pago element writes only its non-empty attributes, in the fixed
                            // order shown, followed by its DoctoRelacionado children and then its
                            // ImpuestosP children.
                            foreach (RecepcionPagos.CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.CPago30);
                                if (!string.IsNullOrEmpty(pago.FechaPago))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CFechaPago);
                                    xmlMemoryWriter.WriteString(pago.FechaPago.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.FormaDePagoP))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CFormaDePagoP);
                                    xmlMemoryWriter.WriteString(pago.FormaDePagoP.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.MonedaP))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CMonedaP);
                                    xmlMemoryWriter.WriteString(pago.MonedaP.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.TipoCambioP))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CTipoCambioP);
                                    // TipoCambioP uses the six-decimal rate pattern, while Monto
                                    // below uses importesFormat. Both have DOT stripped after
                                    // reformatting.
                                    xmlMemoryWriter.WriteString(Convert.ToDecimal(pago.TipoCambioP).ToString(ToolsCFD.CFORMAT_6Dec).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.Monto))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CMonto30);
                                    xmlMemoryWriter.WriteString(Convert.ToDecimal(pago.Monto).ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.NumOperacion))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CNumOperacion);
                                    xmlMemoryWriter.WriteString(pago.NumOperacion.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.RfcEmisorCtaOrd))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CRfcEmisorCtaOrd);
                                    xmlMemoryWriter.WriteString(pago.RfcEmisorCtaOrd.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.NomBancoOrdExt))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CNomBancoOrdExt);
                                    xmlMemoryWriter.WriteString(pago.NomBancoOrdExt.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.CtaOrdenante))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CCtaOrdenante);
                                    xmlMemoryWriter.WriteString(pago.CtaOrdenante.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.RfcEmisorCtaBen))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CRfcEmisorCtaBen);
                                    xmlMemoryWriter.WriteString(pago.RfcEmisorCtaBen.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.CtaBeneficiario))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CCtaBeneficiario);
                                    xmlMemoryWriter.WriteString(pago.CtaBeneficiario.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                // TipoCadPago, CertPago, CadPago and SelloPago are each written
                                // only when non-empty, independently of one another.
                                if (!string.IsNullOrEmpty(pago.TipoCadPago))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_Pagos10_Pago_cert_TipoCadPago);
                                    xmlMemoryWriter.WriteString(pago.TipoCadPago.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.CertPago))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_Pagos10_Pago_cert_CertPago);
                                    xmlMemoryWriter.WriteString(pago.CertPago.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.CadPago))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_Pagos10_Pago_cert_CadPago);
                                    xmlMemoryWriter.WriteString(pago.CadPago.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(pago.SelloPago))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_Pagos10_Pago_cert_SelloPago);
                                    xmlMemoryWriter.WriteString(pago.SelloPago.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (pago.Documentos != null)
                                {
                                    // A DoctoRelacionado element is opened for every entry, even
                                    // if all its values are empty. TipoCambioDR and the three
                                    // balance amounts are parsed and reformatted, and Serie and
                                    // Folio reuse the root's Attr_Serie and Attr_Folio names.
                                    foreach (RecepcionPagos.CLS_DoctoRelacionado documento in pago.Documentos)
                                    {

                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.CDoctoRelacionado);
                                        if (!string.IsNullOrEmpty(documento.IdDocumento))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_Pagos10_Pago_doctoRelacionado_IdDocumento);
                                            xmlMemoryWriter.WriteString(documento.IdDocumento.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(documento.Serie))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Serie);
                                            xmlMemoryWriter.WriteString(documento.Serie.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(documento.Folio))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Folio);
                                            xmlMemoryWriter.WriteString(documento.Folio.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(documento.MonedaDR))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CMonedaDR);
                                            xmlMemoryWriter.WriteString(documento.MonedaDR.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(documento.TipoCambioDR))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CTipoCambioDR);
                                            xmlMemoryWriter.WriteString(Convert.ToDecimal(documento.TipoCambioDR).ToString(ToolsCFD.CFORMAT_6Dec).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(documento.MetodoDePagoDR))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CMetodoDePagoDR);
                                            xmlMemoryWriter.WriteString(documento.MetodoDePagoDR.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(documento.NumParcialidad))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CNumParcialidad);
                                            xmlMemoryWriter.WriteString(documento.NumParcialidad.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(documento.ImpSaldoAnt))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CImpSaldoAnt);
                                            xmlMemoryWriter.WriteString(Convert.ToDecimal(documento.ImpSaldoAnt).ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(documento.ImpPagado))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CImpPagado);
                                            xmlMemoryWriter.WriteString(Convert.ToDecimal(documento.ImpPagado).ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(documento.ImpSaldoInsoluto))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CImpSaldoInsoluto);
                                            xmlMemoryWriter.WriteString(Convert.ToDecimal(documento.ImpSaldoInsoluto).ToString(importesFormat).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                }
                                if (pago.Impuestos != null)
                                {
                                    // ImpuestosP values stay strings throughout. Totals, rates and
                                    // amounts are trimmed and written as given, with no parsing or
                                    // DOT stripping, unlike the parsed amounts above.
                                    foreach (RecepcionPagos.CLS_Impuestos imp in pago.Impuestos)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.CImpuestosP);
                                        if (!string.IsNullOrEmpty(imp.TotalImpuestosRetenidos))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.TotalImpuestosRetenidos);
                                            xmlMemoryWriter.WriteString(imp.TotalImpuestosRetenidos.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(imp.TotalImpuestosTrasladados))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.TotalImpuestosTrasladados);
                                            xmlMemoryWriter.WriteString(imp.TotalImpuestosTrasladados.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        // Retenciones precede traslados in each ImpuestosP. The
                                        // retención impuesto reuses a concept-level constant,
                                        // while traslados use a Pagos-specific constant for the
                                        // same attribute.
                                        if (imp.Retenciones != null && imp.Retenciones.Count > 0)
                                        {
                                            xmlMemoryWriter.WriteStartElement(ToolsCFD.CRetenciones);
                                            foreach (RecepcionPagos.CLS_Retencion retencion in imp.Retenciones)
                                            {
                                                xmlMemoryWriter.WriteStartElement(ToolsCFD.CRetencion);
                                                if (!string.IsNullOrEmpty(retencion.Impuesto))
                                                {
                                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoImpuesto);
                                                    xmlMemoryWriter.WriteString(retencion.Impuesto.Trim());
                                                    xmlMemoryWriter.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(retencion.Importe))
                                                {
                                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Importe);
                                                    xmlMemoryWriter.WriteString(retencion.Importe.Trim());
                                                    xmlMemoryWriter.WriteEndAttribute();
                                                }
                                                xmlMemoryWriter.WriteEndElement();
                                            }
                                            xmlMemoryWriter.WriteEndElement();
                                        }

                                        if (imp.Traslados != null && imp.Traslados.Count > 0)
                                        {
                                            xmlMemoryWriter.WriteStartElement(ToolsCFD.CTraslados);
                                            foreach (RecepcionPagos.CLS_Traslado traslado in imp.Traslados)
                                            {
                                                xmlMemoryWriter.WriteStartElement(ToolsCFD.CTraslado);
                                                if (!string.IsNullOrEmpty(traslado.Impuesto))
                                                {
                                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_Pagos10_Pago_Impuestos_Traslado_impuesto);
                                                    xmlMemoryWriter.WriteString(traslado.Impuesto.Trim());
                                                    xmlMemoryWriter.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(traslado.TipoFactor))
                                                {
                                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoTipoFactor);
                                                    xmlMemoryWriter.WriteString(traslado.TipoFactor.Trim());
                                                    xmlMemoryWriter.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(traslado.TasaOCuota))
                                                {
                                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Concepto_ConceptosConceptoImpuestosTrasladosTrasladoTasaOCuota);
                                                    xmlMemoryWriter.WriteString(traslado.TasaOCuota.Trim());
                                                    xmlMemoryWriter.WriteEndAttribute();
                                                }
                                                if (!string.IsNullOrEmpty(traslado.Importe))
                                                {
                                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Importe);
                                                    xmlMemoryWriter.WriteString(traslado.Importe.Trim());
                                                    xmlMemoryWriter.WriteEndAttribute();
                                                }
                                                xmlMemoryWriter.WriteEndElement();
                                            }
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                            xmlMemoryWriter.WriteEndElement();
                        }
                        // fin pagos

                        // comercio exterior construcciones
                        if (comprobante.Complemento.ComercioExterior != null)
                        {
                            // Each commerce-exterior entry becomes its own element, whose
                            // qualified name joins a prefix constant, a colon and a local-name
                            // constant. Version and TipoOperacion are required, and TotalUSD is
                            // always written with Xml_Formato4Decimales.
                            foreach (CLS_ComercioExteriorEntity cce in comprobante.Complemento.ComercioExterior)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst + ":" + ToolsCFD.ComercioExterior);
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version);
                                xmlMemoryWriter.WriteString(cce.Version.Trim());
                                xmlMemoryWriter.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(cce.MotivoTraslado))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_MotivoTraslado);
                                    xmlMemoryWriter.WriteString(cce.MotivoTraslado.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }

                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_TipoOperacion);
                                xmlMemoryWriter.WriteString(cce.TipoOperacion.Trim());
                                xmlMemoryWriter.WriteEndAttribute();

                                if (!string.IsNullOrEmpty(cce.ClaveDePedimento))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_ClaveDePedimento);
                                    xmlMemoryWriter.WriteString(cce.ClaveDePedimento.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                // CertificadoOrigen and Subdivision are tested against null and
                                // written through ToString(), so their text is whatever that
                                // conversion produces rather than a fixed pattern.
                                if (cce.CertificadoOrigen != null)
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_CertificadoOrigen);
                                    xmlMemoryWriter.WriteString(cce.CertificadoOrigen.ToString());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }

                                if (!string.IsNullOrEmpty(cce.NumCertificadoOrigen))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_NumeroCertificadoOrigen);
                                    xmlMemoryWriter.WriteString(cce.NumCertificadoOrigen.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(cce.NumeroExportadorConfiable))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_NumeroExportadorConfiable);
                                    xmlMemoryWriter.WriteString(cce.NumeroExportadorConfiable.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(cce.Incoterm))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_Incoterm);
                                    xmlMemoryWriter.WriteString(cce.Incoterm.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (cce.Subdivision != null)
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_Subdivision);
                                    xmlMemoryWriter.WriteString(cce.Subdivision.ToString());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(cce.Observaciones))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_Observaciones);
                                    xmlMemoryWriter.WriteString(cce.Observaciones.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                // TipoCambioUSD is omitted at zero. Otherwise it is written with
                                // plain ToString(), which keeps the decimal's own scale, and then
                                // has DOT stripped.
                                if (cce.TipoCambioUSD != decimal.Zero)
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_TipoCambioUsd);
                                    xmlMemoryWriter.WriteString(cce.TipoCambioUSD.ToString().Replace(ToolsCFD.DOT, string.Empty));
                                    xmlMemoryWriter.WriteEndAttribute();
                                }

                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_TotalUsd);
                                xmlMemoryWriter.WriteString(cce.TotalUSD.ToString(ToolsCFD.Xml_Formato4Decimales).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                xmlMemoryWriter.WriteEndAttribute();
                                // The Emisor child may hold an optional Curp and a Domicilio
                                // child. Domicilio must be non-null because its Calle is read
                                // directly. Calle is compared with string.Empty, so only an exact
                                // empty string skips the address; a null Calle enters the block
                                // and throws at Trim.
                                if (cce.Emisor != null)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_Complemento_ComercioExteriorConst_ComercioExterior_Emisor);

                                    if (!string.IsNullOrEmpty(cce.Emisor.Curp))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.CURP);
                                        xmlMemoryWriter.WriteString(cce.Emisor.Curp.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    if (cce.Emisor.Domicilio.Calle != string.Empty)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.Domicilio);
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Calle);
                                        xmlMemoryWriter.WriteString(cce.Emisor.Domicilio.Calle.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();

                                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.NumeroExterior))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumeroExterior);
                                            xmlMemoryWriter.WriteString(cce.Emisor.Domicilio.NumeroExterior.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.NumeroInterior))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumeroInterior);
                                            xmlMemoryWriter.WriteString(cce.Emisor.Domicilio.NumeroInterior.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Colonia))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Colonia);
                                            xmlMemoryWriter.WriteString(cce.Emisor.Domicilio.Colonia.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Localidad))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Localidad);
                                            xmlMemoryWriter.WriteString(cce.Emisor.Domicilio.Localidad.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Referencia))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Referencia);
                                            xmlMemoryWriter.WriteString(cce.Emisor.Domicilio.Referencia.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(cce.Emisor.Domicilio.Municipio))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Municipio);
                                            xmlMemoryWriter.WriteString(cce.Emisor.Domicilio.Municipio.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        // Estado, Pais and CodigoPostal are required inside every
                                        // Domicilio written in this complement, whereas the other
                                        // address parts are optional.
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Estado);
                                        xmlMemoryWriter.WriteString(cce.Emisor.Domicilio.Estado.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Pais);
                                        xmlMemoryWriter.WriteString(cce.Emisor.Domicilio.Pais.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_CodigoPostal);
                                        xmlMemoryWriter.WriteString(cce.Emisor.Domicilio.CodigoPostal.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }

                                // Propietario is written when its NumRegIdTrib is anything other
                                // than the empty string, and ResidenciaFiscal is then required.
                                if (cce.Propietario != null && cce.Propietario.PropietarioNumRegIdTrib != string.Empty)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.PropietarioCce);
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumRegIdTrib);
                                    xmlMemoryWriter.WriteString(cce.Propietario.PropietarioNumRegIdTrib.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.ResidenciaFiscal);
                                    xmlMemoryWriter.WriteString(cce.Propietario.ResidenciaFiscal.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    xmlMemoryWriter.WriteEndElement();
                                }

                                if (cce.Receptor != null)
                                {
                                    // The Receptor element opens when either NumRegIdTrib or the
                                    // street differs from the empty string. Inside, NumRegIdTrib
                                    // uses the null-or-empty test, so an address-only receptor
                                    // gets no NumRegIdTrib attribute.
                                    if (cce.Receptor.NumRegIdTrib != string.Empty || cce.Receptor.Domicilio.Calle != string.Empty)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.ReceptorCce);
                                        if (!string.IsNullOrEmpty(cce.Receptor.NumRegIdTrib))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumRegIdTrib);
                                            xmlMemoryWriter.WriteString(cce.Receptor.NumRegIdTrib.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (cce.Receptor.Domicilio.Calle != string.Empty)
                                        {
                                            xmlMemoryWriter.WriteStartElement(ToolsCFD.Domicilio);
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Calle);
                                            xmlMemoryWriter.WriteString(cce.Receptor.Domicilio.Calle.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();

                                            if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.NumeroExterior))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumeroExterior);
                                                xmlMemoryWriter.WriteString(cce.Receptor.Domicilio.NumeroExterior.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.NumeroInterior))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumeroInterior);
                                                xmlMemoryWriter.WriteString(cce.Receptor.Domicilio.NumeroInterior.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Colonia))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Colonia);
                                                xmlMemoryWriter.WriteString(cce.Receptor.Domicilio.Colonia.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Localidad))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Localidad);
                                                xmlMemoryWriter.WriteString(cce.Receptor.Domicilio.Localidad.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Referencia))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Referencia);
                                                xmlMemoryWriter.WriteString(cce.Receptor.Domicilio.Referencia.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(cce.Receptor.Domicilio.Municipio))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Municipio);
                                                xmlMemoryWriter.WriteString(cce.Receptor.Domicilio.Municipio.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Estado);
                                            xmlMemoryWriter.WriteString(cce.Receptor.Domicilio.Estado.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Pais);
                                            xmlMemoryWriter.WriteString(cce.Receptor.Domicilio.Pais.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_CodigoPostal);
                                            xmlMemoryWriter.WriteString(cce.Receptor.Domicilio.CodigoPostal.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                }
                                if (cce.Destinatario != null)
                                {
                                    // Destinatario opens when any of NumRegIdTrib, Rfc, Curp,
                                    // Nombre or Domicilio.Calle differs from the empty string.
                                    // Inside, only NumRegIdTrib, Nombre under the Emisor_Nombre
                                    // attribute name, and the address are written.
                                    if (cce.Destinatario.NumRegIdTrib != string.Empty || cce.Destinatario.Rfc != string.Empty || cce.Destinatario.Curp != string.Empty || cce.Destinatario.Nombre != string.Empty || cce.Destinatario.Domicilio.Calle != string.Empty)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.Destinatario);
                                        if (!string.IsNullOrEmpty(cce.Destinatario.NumRegIdTrib))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumRegIdTrib);
                                            xmlMemoryWriter.WriteString(cce.Destinatario.NumRegIdTrib.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(cce.Destinatario.Nombre))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Emisor_Nombre);
                                            xmlMemoryWriter.WriteString(cce.Destinatario.Nombre.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (cce.Destinatario.Domicilio.Calle != string.Empty)
                                        {
                                            xmlMemoryWriter.WriteStartElement(ToolsCFD.Domicilio);
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Calle);
                                            xmlMemoryWriter.WriteString(cce.Destinatario.Domicilio.Calle.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();

                                            if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.NumeroExterior))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumeroExterior);
                                                xmlMemoryWriter.WriteString(cce.Destinatario.Domicilio.NumeroExterior.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.NumeroInterior))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.NumeroInterior);
                                                xmlMemoryWriter.WriteString(cce.Destinatario.Domicilio.NumeroInterior.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Colonia))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Colonia);
                                                xmlMemoryWriter.WriteString(cce.Destinatario.Domicilio.Colonia.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Localidad))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Localidad);
                                                xmlMemoryWriter.WriteString(cce.Destinatario.Domicilio.Localidad.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Referencia))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Referencia);
                                                xmlMemoryWriter.WriteString(cce.Destinatario.Domicilio.Referencia.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(cce.Destinatario.Domicilio.Municipio))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Municipio);
                                                xmlMemoryWriter.WriteString(cce.Destinatario.Domicilio.Municipio.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Estado);
                                            xmlMemoryWriter.WriteString(cce.Destinatario.Domicilio.Estado.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_Pais);
                                            xmlMemoryWriter.WriteString(cce.Destinatario.Domicilio.Pais.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Attr_CodigoPostal);
                                            xmlMemoryWriter.WriteString(cce.Destinatario.Domicilio.CodigoPostal.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                }

                                // Mercancias is written only with at least one mercancía. Each
                                // writes a required NoIdentificacion, optional tariff and customs
                                // values, an always-present ValorDolares in Xml_Formato4Decimales,
                                // and then its DescripcionesEspecificas.
                                if (cce.Mercancias != null && cce.Mercancias.Count > 0)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.Mercancias);
                                    foreach (CLS_Mercancia mercancia in cce.Mercancias)
                                    {
                                        xmlMemoryWriter.WriteStartElement(ToolsCFD.Mercancia);
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MercanciaNoIdentificacion);
                                        xmlMemoryWriter.WriteString(mercancia.NoIdentificacion.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        if (!string.IsNullOrEmpty(mercancia.FraccionArancelaria))
                                        {

                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MercanciaFraccionArancelaria);
                                            xmlMemoryWriter.WriteString(mercancia.FraccionArancelaria.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        // CantidadAduana and ValorUnitarioAduana are omitted at
                                        // zero and otherwise written with plain ToString(), so
                                        // each keeps its own scale.
                                        if (mercancia.CantidadAduana != decimal.Zero)
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MercanciaCantidadAduana);
                                            xmlMemoryWriter.WriteString(mercancia.CantidadAduana.ToString().Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (!string.IsNullOrEmpty(mercancia.UnidadAduana))
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MercanciaUnidadAduana);
                                            xmlMemoryWriter.WriteString(mercancia.UnidadAduana.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        if (mercancia.ValorUnitarioAduana != decimal.Zero)
                                        {
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MercanciaValorUnitarioAduana);
                                            xmlMemoryWriter.WriteString(mercancia.ValorUnitarioAduana.ToString().Replace(ToolsCFD.DOT, string.Empty));
                                            xmlMemoryWriter.WriteEndAttribute();
                                        }
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MercanciaValorDolares);
                                        xmlMemoryWriter.WriteString(mercancia.ValorDolares.ToString(ToolsCFD.Xml_Formato4Decimales).Replace(ToolsCFD.DOT, string.Empty).Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        // DescripcionesEspecificas is iterated without a null
                                        // check, so every mercancía needs a list, possibly empty.
                                        // Each entry requires Marca and has optional Modelo,
                                        // SubModelo and NumeroSerie.
                                        foreach (CLS_DescripcionEspecifica descripcion in mercancia.DescripcionesEspecificas)
                                        {
                                            xmlMemoryWriter.WriteStartElement(ToolsCFD.DescripcionEspecifica);
                                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MercanciaMarca);
                                            xmlMemoryWriter.WriteString(descripcion.Marca.Trim());
                                            xmlMemoryWriter.WriteEndAttribute();
                                            if (!string.IsNullOrEmpty(descripcion.Modelo))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MercanciaModelo);
                                                xmlMemoryWriter.WriteString(descripcion.Modelo.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(descripcion.SubModelo))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MercanciaSubModelo);
                                                xmlMemoryWriter.WriteString(descripcion.SubModelo.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            if (!string.IsNullOrEmpty(descripcion.NumeroSerie))
                                            {
                                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.MercanciaNumeroSerie);
                                                xmlMemoryWriter.WriteString(descripcion.NumeroSerie.Trim());
                                                xmlMemoryWriter.WriteEndAttribute();
                                            }
                                            xmlMemoryWriter.WriteEndElement();
                                        }
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                        }
                        // fin comercio exterior construcciones

                        // ine construcciones
                        if (comprobante.Complemento.INEConstruccion != null)
                        {
                            // The INE section runs for any non-null list, even an empty one,
                            // although only a non-empty list can open Complemento on its own.
                            // Element names here mix literals carrying the ine prefix with
                            // ToolsCFD constants.
                            foreach (CLS_INEEntity ineEntity in comprobante.Complemento.INEConstruccion)
                            {
                                xmlMemoryWriter.WriteStartElement("ine:INE");
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version);
                                xmlMemoryWriter.WriteString(ineEntity.Version.Trim());
                                xmlMemoryWriter.WriteEndAttribute();
                                xmlMemoryWriter.WriteStartAttribute(ToolsCFD.INETipoProceso);
                                xmlMemoryWriter.WriteString(ineEntity.TipoProceso.Trim());
                                xmlMemoryWriter.WriteEndAttribute();
                                if (!string.IsNullOrEmpty(ineEntity.TipoComite))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.INETipoComite);
                                    xmlMemoryWriter.WriteString(ineEntity.TipoComite.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                // The top-level IdContabilidad is omitted when zero. Entidad and
                                // each entity's Contabilidad list are iterated without null
                                // checks, so both must exist.
                                if (ineEntity.IdContabilidad != 0)
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.INEIdContabilidad);
                                    xmlMemoryWriter.WriteString(ineEntity.IdContabilidad.ToString());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                foreach (CLS_Entidad entidadData in ineEntity.Entidad)
                                {
                                    xmlMemoryWriter.WriteStartElement(ToolsCFD.INEEntidad);
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.INEClaveEntidad);
                                    xmlMemoryWriter.WriteString(entidadData.ClaveEntidad.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                    if (!string.IsNullOrEmpty(entidadData.Ambito))
                                    {
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.INEAmbito);
                                        xmlMemoryWriter.WriteString(entidadData.Ambito.Trim());
                                        xmlMemoryWriter.WriteEndAttribute();
                                    }
                                    foreach (CLS_Contabilidad contabilidadData in entidadData.Contabilidad)
                                    {
                                        // Each Contabilidad child writes its IdContabilidad
                                        // unconditionally, zero included, unlike the top-level
                                        // attribute.
                                        xmlMemoryWriter.WriteStartElement("ine:Contabilidad");
                                        xmlMemoryWriter.WriteStartAttribute(ToolsCFD.INEIdContabilidad);
                                        xmlMemoryWriter.WriteString(contabilidadData.IdContabilidad.ToString());
                                        xmlMemoryWriter.WriteEndAttribute();
                                        xmlMemoryWriter.WriteEndElement();
                                    }
                                    xmlMemoryWriter.WriteEndElement();
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }

                        }
                        // fin ine construcciones


                        // LeyendasFiscales
                        if (comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
                        {
                            // Version is required. In each Leyenda, disposicionFiscal and norma
                            // are null-checked before Trim, so null and blank both omit the
                            // attribute, while textoLeyenda is trimmed directly and must be
                            // non-null.
                            xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_Complemento_LeyendasFiscales);
                            xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Version);
                            xmlMemoryWriter.WriteString(comprobante.Complemento.LeyendasFiscales.Version.Trim());
                            xmlMemoryWriter.WriteEndAttribute();
                            foreach (CLS_Leyenda leyenda in comprobante.Complemento.LeyendasFiscales.Leyendas)
                            {
                                xmlMemoryWriter.WriteStartElement(ToolsCFD.Comprobante_Complemento_LeyendasFiscales_Leyenda);
                                if (leyenda.disposicionFiscal != null && !string.IsNullOrEmpty(leyenda.disposicionFiscal.Trim()))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_LeyendasFiscales_Leyenda_disposicionFiscal);
                                    xmlMemoryWriter.WriteString(leyenda.disposicionFiscal.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (leyenda.norma != null && !string.IsNullOrEmpty(leyenda.norma.Trim()))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_LeyendasFiscales_Leyenda_norma);
                                    xmlMemoryWriter.WriteString(leyenda.norma.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                if (!string.IsNullOrEmpty(leyenda.textoLeyenda.Trim()))
                                {
                                    xmlMemoryWriter.WriteStartAttribute(ToolsCFD.Comprobante_Complemento_LeyendasFiscales_Leyenda_textoLeyenda);
                                    xmlMemoryWriter.WriteString(leyenda.textoLeyenda.Trim());
                                    xmlMemoryWriter.WriteEndAttribute();
                                }
                                xmlMemoryWriter.WriteEndElement();
                            }
                            xmlMemoryWriter.WriteEndElement();
                        }
                        // fin LeyendasFiscales 


                        xmlMemoryWriter.WriteEndElement();
                    }
                }
                // Closes the root element opened at the start, after the optional Complemento
                // element has already been closed.
                xmlMemoryWriter.WriteEndElement();
                // Close flushes buffered text into the MemoryStream and closes both. Calling
                // ToArray before this could miss buffered output, and MemoryStream.ToArray still
                // works on a closed stream.
                xmlMemoryWriter.Close();
                // ToArray copies exactly the written bytes, including the UTF-8 preamble, into a
                // new array that belongs to the caller.
                return o.ToArray();
            }
            catch (Exception e)
            {
                // Every exception raised while building the document reaches the caller from here,
                // so no partial XML is ever returned.
                throw e;
            }
        }
    }
}
