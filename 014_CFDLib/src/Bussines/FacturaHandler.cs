using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;
using CFDLib.Entities;

namespace CFDLib.Bussines
{
    /// <summary>
    /// Builds CFD 2.x and CFDI 3.2 documents (the original string, the mandatory-field check and
    /// the CFD 2.x XML), writes and reads XML files, and reads the stamp (TimbreFiscalDigital)
    /// of a stamped CFDI.
    /// </summary>
    public partial class FacturaHandler
    {
        private const string CFDNamespace = "http://www.sat.gob.mx/cfd/2";
        private const string CFDSchemaLocation = "http://www.sat.gob.mx/cfd/2 http://www.sat.gob.mx/sitio_internet/cfd/2/cfdv22.xsd";
        private const string TimbreNamespace = "http://www.sat.gob.mx/TimbreFiscalDigital";

        /// <summary>
        /// Throws one exception listing every mandatory field the invoice leaves empty.
        /// </summary>
        public void VerificarCamposMandatorios(ComprobanteEntity comprobante, ConfiguracionEntity configuracion)
        {
            List<string> faltantes = new List<string>();
            if (string.IsNullOrEmpty(comprobante.Version)) faltantes.Add("Comprobante: version");
            if (string.IsNullOrEmpty(comprobante.NoCertificado)) faltantes.Add("Comprobante: noCertificado");
            if (string.IsNullOrEmpty(comprobante.FormaDePago)) faltantes.Add("Comprobante: formaDePago");
            if (string.IsNullOrEmpty(comprobante.MetodoDePago)) faltantes.Add("Comprobante: metodoDePago");
            if (string.IsNullOrEmpty(comprobante.LugarExpedicion)) faltantes.Add("Comprobante: LugarExpedicion");
            if (comprobante.Emisor == null || string.IsNullOrEmpty(comprobante.Emisor.RFC)) faltantes.Add("Emisor: rfc");
            if (comprobante.Emisor != null && string.IsNullOrEmpty(comprobante.Emisor.RegimenFiscal)) faltantes.Add("Emisor: RegimenFiscal");
            if (comprobante.Receptor == null || string.IsNullOrEmpty(comprobante.Receptor.RFC)) faltantes.Add("Receptor: rfc");
            if (comprobante.Conceptos == null || comprobante.Conceptos.Count == 0)
            {
                faltantes.Add("Conceptos: al menos un concepto");
            }
            else
            {
                for (int i = 0; i < comprobante.Conceptos.Count; i++)
                {
                    ConceptoEntity concepto = comprobante.Conceptos[i];
                    if (concepto.Cantidad <= 0) faltantes.Add(string.Format("Concepto {0}: cantidad", i + 1));
                    if (string.IsNullOrEmpty(concepto.Unidad)) faltantes.Add(string.Format("Concepto {0}: unidad", i + 1));
                    if (string.IsNullOrEmpty(concepto.Descripcion)) faltantes.Add(string.Format("Concepto {0}: descripcion", i + 1));
                }
            }
            if (faltantes.Count > 0)
            {
                throw new Exception("Faltan campos obligatorios del comprobante:\n" + string.Join("\n", faltantes.ToArray()));
            }
        }

        /// <summary>
        /// Cleans the text fields in place (control characters become spaces, ends are trimmed and
        /// runs of spaces collapse to one) and returns the same instance.
        /// </summary>
        public ComprobanteEntity VerificaCaracteresEspeciales(ComprobanteEntity comprobante, ConfiguracionEntity configuracion)
        {
            if (comprobante == null)
            {
                return null;
            }
            comprobante.Serie = LimpiaTexto(comprobante.Serie);
            comprobante.FormaDePago = LimpiaTexto(comprobante.FormaDePago);
            comprobante.CondicionesDePago = LimpiaTexto(comprobante.CondicionesDePago);
            comprobante.MetodoDePago = LimpiaTexto(comprobante.MetodoDePago);
            comprobante.LugarExpedicion = LimpiaTexto(comprobante.LugarExpedicion);
            if (comprobante.Emisor != null)
            {
                comprobante.Emisor.RFC = LimpiaTexto(comprobante.Emisor.RFC);
                comprobante.Emisor.Nombre = LimpiaTexto(comprobante.Emisor.Nombre);
                comprobante.Emisor.RegimenFiscal = LimpiaTexto(comprobante.Emisor.RegimenFiscal);
                LimpiaUbicacion(comprobante.Emisor.DomicilioFiscal);
                LimpiaUbicacion(comprobante.Emisor.ExpedidoEn);
            }
            if (comprobante.Receptor != null)
            {
                comprobante.Receptor.RFC = LimpiaTexto(comprobante.Receptor.RFC);
                comprobante.Receptor.Nombre = LimpiaTexto(comprobante.Receptor.Nombre);
                LimpiaUbicacion(comprobante.Receptor.Domicilio);
            }
            if (comprobante.Conceptos != null)
            {
                foreach (ConceptoEntity concepto in comprobante.Conceptos)
                {
                    concepto.Unidad = LimpiaTexto(concepto.Unidad);
                    concepto.NoIdentificacion = LimpiaTexto(concepto.NoIdentificacion);
                    concepto.Descripcion = LimpiaTexto(concepto.Descripcion);
                }
            }
            return comprobante;
        }

        /// <summary>
        /// The original string of a CFD 2.x or CFDI 3.2 invoice: its fields in the order of the
        /// SAT transformation, each one present between pipes, the whole wrapped in "||".
        /// Amounts carry CantidadDecimales decimals, as GeneraArchivoXml writes them.
        /// </summary>
        public string GeneraCadena(ComprobanteEntity comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            string importes = string.Format("N{0}", CantidadDecimales);
            List<string> campos = new List<string>();
            Action<string> agrega = delegate (string valor)
            {
                valor = LimpiaTexto(valor);
                if (!string.IsNullOrEmpty(valor))
                {
                    campos.Add(valor);
                }
            };
            Func<double, string> importe = delegate (double valor) { return Importe(valor, importes); };

            agrega(comprobante.Version);
            agrega(comprobante.Serie);
            agrega(comprobante.Folio.ToString(CultureInfo.InvariantCulture));
            agrega(comprobante.FechaFormatted);
            if (EsCFD(comprobante))
            {
                agrega(comprobante.NoAprobacion.ToString(CultureInfo.InvariantCulture));
                agrega(comprobante.AnoAprobacion.ToString(CultureInfo.InvariantCulture));
            }
            agrega(comprobante.TipoDeComprobante.ToString());
            agrega(comprobante.FormaDePago);
            agrega(comprobante.CondicionesDePago);
            agrega(importe(comprobante.SubTotal));
            if (comprobante.Descuento > 0) agrega(importe(comprobante.Descuento));
            if (comprobante.TipoCambio > 0) agrega(importe(comprobante.TipoCambio));
            agrega(comprobante.Moneda);
            agrega(importe(comprobante.Total));
            agrega(comprobante.MetodoDePago);
            agrega(comprobante.LugarExpedicion);
            agrega(comprobante.NumCtaPago);
            agrega(comprobante.FolioFiscalOrig);
            agrega(comprobante.SerieFolioFiscalOrig);
            if (comprobante.FechaFolioFiscalOrig > new DateTime(1950, 1, 1))
            {
                agrega(FormatDateISO8601(comprobante.FechaFolioFiscalOrig));
                agrega(importe(comprobante.MontoFolioFiscalOrig));
            }

            agrega(comprobante.Emisor.RFC);
            agrega(comprobante.Emisor.Nombre);
            AgregaUbicacion(agrega, comprobante.Emisor.DomicilioFiscal);
            AgregaUbicacion(agrega, comprobante.Emisor.ExpedidoEn);
            agrega(comprobante.Emisor.RegimenFiscal);

            agrega(comprobante.Receptor.RFC);
            agrega(comprobante.Receptor.Nombre);
            AgregaUbicacion(agrega, comprobante.Receptor.Domicilio);

            foreach (ConceptoEntity concepto in comprobante.Conceptos)
            {
                agrega(importe(concepto.Cantidad));
                agrega(concepto.Unidad);
                agrega(concepto.NoIdentificacion);
                agrega(concepto.Descripcion);
                agrega(importe(concepto.ValorUnitario));
                agrega(importe(concepto.Importe));
                if (concepto.InformacionAduanera != null)
                {
                    foreach (InformacionAduaneraEntity aduana in concepto.InformacionAduanera)
                    {
                        agrega(aduana.Numero);
                        agrega(aduana.Fecha);
                        agrega(aduana.Aduana);
                    }
                }
                if (concepto.CuentaPredial != null)
                {
                    foreach (CuentaPredialEntity cuenta in concepto.CuentaPredial)
                    {
                        agrega(cuenta.CuentaPredial);
                    }
                }
            }

            if (comprobante.Impuestos != null)
            {
                if (comprobante.Impuestos.Retenciones != null)
                {
                    foreach (RetencionEntity retencion in comprobante.Impuestos.Retenciones)
                    {
                        agrega(retencion.Impuesto.ToString());
                        agrega(importe(retencion.Importe));
                    }
                }
                if (comprobante.Impuestos.TotalImpuestosRetenidos.HasValue) agrega(importe(comprobante.Impuestos.TotalImpuestosRetenidos.Value));
                if (comprobante.Impuestos.Traslados != null)
                {
                    foreach (TrasladoEntity traslado in comprobante.Impuestos.Traslados)
                    {
                        agrega(traslado.Impuesto.ToString());
                        agrega(importe(traslado.Tasa));
                        agrega(importe(traslado.Importe));
                    }
                }
                if (comprobante.Impuestos.TotalImpuestosTrasladados.HasValue) agrega(importe(comprobante.Impuestos.TotalImpuestosTrasladados.Value));
            }

            return "||" + string.Join("|", campos.ToArray()) + "||";
        }

        /// <summary>
        /// Writes a CFD 2.x document (namespace cfd/2) with the fields GeneraCadena covers and
        /// returns it as UTF-8 bytes.
        /// </summary>
        public byte[] GeneraArchivoXml(ComprobanteEntity comprobante, short CantidadDecimales, ConfiguracionEntity configuracion)
        {
            string importes = string.Format("N{0}", CantidadDecimales);
            using (MemoryStream stream = new MemoryStream())
            {
                XmlTextWriter w = new XmlTextWriter(stream, Encoding.UTF8);
                w.WriteStartDocument();
                w.Formatting = Formatting.Indented;
                w.WriteStartElement("cfd:Comprobante");
                Atributo(w, "xmlns:cfd", CFDNamespace);
                Atributo(w, "xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance");
                Atributo(w, "xsi:schemaLocation", CFDSchemaLocation);
                Atributo(w, "version", comprobante.Version);
                Atributo(w, "serie", comprobante.Serie);
                Atributo(w, "folio", comprobante.Folio.ToString(CultureInfo.InvariantCulture));
                Atributo(w, "fecha", comprobante.FechaFormatted);
                Atributo(w, "sello", comprobante.Sello ?? string.Empty, true);
                Atributo(w, "noAprobacion", comprobante.NoAprobacion.ToString(CultureInfo.InvariantCulture));
                Atributo(w, "anoAprobacion", comprobante.AnoAprobacion.ToString(CultureInfo.InvariantCulture));
                Atributo(w, "formaDePago", comprobante.FormaDePago);
                Atributo(w, "noCertificado", comprobante.NoCertificado);
                Atributo(w, "certificado", comprobante.Certificado);
                Atributo(w, "condicionesDePago", comprobante.CondicionesDePago);
                Atributo(w, "subTotal", Importe(comprobante.SubTotal, importes));
                if (comprobante.Descuento > 0) Atributo(w, "descuento", Importe(comprobante.Descuento, importes));
                if (comprobante.TipoCambio > 0) Atributo(w, "TipoCambio", Importe(comprobante.TipoCambio, importes));
                Atributo(w, "Moneda", comprobante.Moneda);
                Atributo(w, "total", Importe(comprobante.Total, importes));
                Atributo(w, "tipoDeComprobante", comprobante.TipoDeComprobante.ToString());
                Atributo(w, "metodoDePago", comprobante.MetodoDePago);
                Atributo(w, "LugarExpedicion", comprobante.LugarExpedicion);
                Atributo(w, "NumCtaPago", comprobante.NumCtaPago);
                Atributo(w, "FolioFiscalOrig", comprobante.FolioFiscalOrig);
                Atributo(w, "SerieFolioFiscalOrig", comprobante.SerieFolioFiscalOrig);
                if (comprobante.FechaFolioFiscalOrig > new DateTime(1950, 1, 1))
                {
                    Atributo(w, "FechaFolioFiscalOrig", FormatDateISO8601(comprobante.FechaFolioFiscalOrig));
                    Atributo(w, "MontoFolioFiscalOrig", Importe(comprobante.MontoFolioFiscalOrig, importes));
                }

                w.WriteStartElement("cfd:Emisor");
                Atributo(w, "rfc", comprobante.Emisor.RFC);
                Atributo(w, "nombre", comprobante.Emisor.Nombre);
                Ubicacion(w, "cfd:DomicilioFiscal", comprobante.Emisor.DomicilioFiscal);
                Ubicacion(w, "cfd:ExpedidoEn", comprobante.Emisor.ExpedidoEn);
                if (!string.IsNullOrEmpty(comprobante.Emisor.RegimenFiscal))
                {
                    w.WriteStartElement("cfd:RegimenFiscal");
                    Atributo(w, "Regimen", comprobante.Emisor.RegimenFiscal);
                    w.WriteEndElement();
                }
                w.WriteEndElement();

                w.WriteStartElement("cfd:Receptor");
                Atributo(w, "rfc", comprobante.Receptor.RFC);
                Atributo(w, "nombre", comprobante.Receptor.Nombre);
                Ubicacion(w, "cfd:Domicilio", comprobante.Receptor.Domicilio);
                w.WriteEndElement();

                w.WriteStartElement("cfd:Conceptos");
                foreach (ConceptoEntity concepto in comprobante.Conceptos)
                {
                    w.WriteStartElement("cfd:Concepto");
                    Atributo(w, "cantidad", Importe(concepto.Cantidad, importes));
                    Atributo(w, "unidad", concepto.Unidad);
                    Atributo(w, "noIdentificacion", concepto.NoIdentificacion);
                    Atributo(w, "descripcion", concepto.Descripcion);
                    Atributo(w, "valorUnitario", Importe(concepto.ValorUnitario, importes));
                    Atributo(w, "importe", Importe(concepto.Importe, importes));
                    if (concepto.InformacionAduanera != null)
                    {
                        foreach (InformacionAduaneraEntity aduana in concepto.InformacionAduanera)
                        {
                            w.WriteStartElement("cfd:InformacionAduanera");
                            Atributo(w, "numero", aduana.Numero);
                            Atributo(w, "fecha", aduana.Fecha);
                            Atributo(w, "aduana", aduana.Aduana);
                            w.WriteEndElement();
                        }
                    }
                    if (concepto.CuentaPredial != null)
                    {
                        foreach (CuentaPredialEntity cuenta in concepto.CuentaPredial)
                        {
                            w.WriteStartElement("cfd:CuentaPredial");
                            Atributo(w, "numero", cuenta.CuentaPredial);
                            w.WriteEndElement();
                        }
                    }
                    w.WriteEndElement();
                }
                w.WriteEndElement();

                w.WriteStartElement("cfd:Impuestos");
                if (comprobante.Impuestos != null)
                {
                    if (comprobante.Impuestos.TotalImpuestosRetenidos.HasValue)
                        Atributo(w, "totalImpuestosRetenidos", Importe(comprobante.Impuestos.TotalImpuestosRetenidos.Value, importes));
                    if (comprobante.Impuestos.TotalImpuestosTrasladados.HasValue)
                        Atributo(w, "totalImpuestosTrasladados", Importe(comprobante.Impuestos.TotalImpuestosTrasladados.Value, importes));
                    if (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Count > 0)
                    {
                        w.WriteStartElement("cfd:Retenciones");
                        foreach (RetencionEntity retencion in comprobante.Impuestos.Retenciones)
                        {
                            w.WriteStartElement("cfd:Retencion");
                            Atributo(w, "impuesto", retencion.Impuesto.ToString());
                            Atributo(w, "importe", Importe(retencion.Importe, importes));
                            w.WriteEndElement();
                        }
                        w.WriteEndElement();
                    }
                    if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Count > 0)
                    {
                        w.WriteStartElement("cfd:Traslados");
                        foreach (TrasladoEntity traslado in comprobante.Impuestos.Traslados)
                        {
                            w.WriteStartElement("cfd:Traslado");
                            Atributo(w, "impuesto", traslado.Impuesto.ToString());
                            Atributo(w, "tasa", Importe(traslado.Tasa, importes));
                            Atributo(w, "importe", Importe(traslado.Importe, importes));
                            w.WriteEndElement();
                        }
                        w.WriteEndElement();
                    }
                }
                w.WriteEndElement();

                w.WriteEndElement();
                w.WriteEndDocument();
                w.Flush();
                return stream.ToArray();
            }
        }

        /// <summary>Writes the XML bytes to the file, replacing it.</summary>
        public void GrabarArchivoXml(string XmlFilePath, byte[] Xml)
        {
            File.WriteAllBytes(XmlFilePath, Xml);
        }

        /// <summary>The XML bytes as text, without the byte order mark.</summary>
        public string GetArchivoXmlEx(byte[] Xml)
        {
            string texto = Encoding.UTF8.GetString(Xml);
            return texto.TrimStart('\uFEFF');
        }

        /// <summary>
        /// Reads the stamp of a stamped CFDI. An XML without a stamp, or a text that is no XML
        /// (a provider's error message), gives an entity with an empty UUID.
        /// </summary>
        public TimbreFiscalDigitalEntity GetTimbreFiscalDigital(string CFDXML)
        {
            TimbreFiscalDigitalEntity timbre = new TimbreFiscalDigitalEntity();
            XmlDocument documento = new XmlDocument();
            try
            {
                documento.LoadXml(CFDXML.TrimStart('\uFEFF'));
            }
            catch (XmlException)
            {
                return timbre;
            }
            XmlNodeList nodos = documento.GetElementsByTagName("TimbreFiscalDigital", TimbreNamespace);
            if (nodos.Count == 0)
            {
                return timbre;
            }
            XmlElement nodo = (XmlElement)nodos[0];
            timbre.UUID = nodo.GetAttribute("UUID");
            DateTime fecha;
            if (DateTime.TryParse(nodo.GetAttribute("FechaTimbrado"), CultureInfo.InvariantCulture, DateTimeStyles.None, out fecha))
            {
                timbre.FechaTimbrado = fecha;
            }
            timbre.selloCFD = Atributo(nodo, "SelloCFD", "selloCFD");
            timbre.noCertificadoSAT = Atributo(nodo, "NoCertificadoSAT", "noCertificadoSAT");
            timbre.selloSAT = Atributo(nodo, "SelloSAT", "selloSAT");
            return timbre;
        }

        /// <summary>The date as yyyy-MM-ddTHH:mm:ss.</summary>
        public string FormatDateISO8601(DateTime fecha)
        {
            return fecha.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture);
        }

        private static bool EsCFD(ComprobanteEntity comprobante)
        {
            return comprobante.Version != null && comprobante.Version.StartsWith("2");
        }

        private static string Importe(double valor, string formato)
        {
            return valor.ToString(formato, CultureInfo.InvariantCulture).Replace(",", string.Empty);
        }

        private static void AgregaUbicacion(Action<string> agrega, UbicacionEntity ubicacion)
        {
            if (ubicacion == null)
            {
                return;
            }
            agrega(ubicacion.Calle);
            agrega(ubicacion.NoExterior);
            agrega(ubicacion.NoInterior);
            agrega(ubicacion.Colonia);
            agrega(ubicacion.Localidad);
            agrega(ubicacion.Referencia);
            agrega(ubicacion.Municipio);
            agrega(ubicacion.Estado);
            agrega(ubicacion.Pais);
            agrega(ubicacion.CodigoPostal);
        }

        private static void Ubicacion(XmlTextWriter w, string elemento, UbicacionEntity ubicacion)
        {
            if (ubicacion == null)
            {
                return;
            }
            w.WriteStartElement(elemento);
            Atributo(w, "calle", ubicacion.Calle);
            Atributo(w, "noExterior", ubicacion.NoExterior);
            Atributo(w, "noInterior", ubicacion.NoInterior);
            Atributo(w, "colonia", ubicacion.Colonia);
            Atributo(w, "localidad", ubicacion.Localidad);
            Atributo(w, "referencia", ubicacion.Referencia);
            Atributo(w, "municipio", ubicacion.Municipio);
            Atributo(w, "estado", ubicacion.Estado);
            Atributo(w, "pais", ubicacion.Pais);
            Atributo(w, "codigoPostal", ubicacion.CodigoPostal);
            w.WriteEndElement();
        }

        private static void Atributo(XmlTextWriter w, string nombre, string valor, bool siempre = false)
        {
            valor = LimpiaTexto(valor);
            if (siempre || !string.IsNullOrEmpty(valor))
            {
                w.WriteAttributeString(nombre, valor ?? string.Empty);
            }
        }

        private static string Atributo(XmlElement nodo, string nombre, string nombreAnterior)
        {
            return nodo.HasAttribute(nombre) ? nodo.GetAttribute(nombre) : nodo.GetAttribute(nombreAnterior);
        }

        private static void LimpiaUbicacion(UbicacionEntity ubicacion)
        {
            if (ubicacion == null)
            {
                return;
            }
            ubicacion.Calle = LimpiaTexto(ubicacion.Calle);
            ubicacion.NoExterior = LimpiaTexto(ubicacion.NoExterior);
            ubicacion.NoInterior = LimpiaTexto(ubicacion.NoInterior);
            ubicacion.Colonia = LimpiaTexto(ubicacion.Colonia);
            ubicacion.Localidad = LimpiaTexto(ubicacion.Localidad);
            ubicacion.Referencia = LimpiaTexto(ubicacion.Referencia);
            ubicacion.Municipio = LimpiaTexto(ubicacion.Municipio);
            ubicacion.Estado = LimpiaTexto(ubicacion.Estado);
            ubicacion.Pais = LimpiaTexto(ubicacion.Pais);
            ubicacion.CodigoPostal = LimpiaTexto(ubicacion.CodigoPostal);
        }

        private static string LimpiaTexto(string texto)
        {
            if (string.IsNullOrEmpty(texto))
            {
                return texto;
            }
            StringBuilder limpio = new StringBuilder(texto.Length);
            foreach (char c in texto)
            {
                limpio.Append(char.IsControl(c) ? ' ' : c);
            }
            texto = limpio.ToString().Trim();
            while (texto.Contains("  "))
            {
                texto = texto.Replace("  ", " ");
            }
            return texto;
        }
    }
}
