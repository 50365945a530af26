using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using Cryptography.Components;
using CFDLib.Entities;
using CFDLib.Entities.Retenciones;
using CFDLib.Entities.Retenciones.Complemento;

namespace CFDLib.Bussines
{
    /// <summary>
    /// The CFDI of withholdings and payments (Retenciones 1.0): builds, seals and writes the
    /// document of a RetencionesEntity, and cancels one at the PACs the satellite works with.
    /// </summary>
    public class RetencionHandler
    {
        public const string RetencionesNamespace = "http://www.sat.gob.mx/esquemas/retencionpago/1";
        private const string Prefijo = "retenciones";

        /// <summary>
        /// Each complement's root element; its prefix is the name in lower case and its namespace
        /// the document's followed by that prefix.
        /// </summary>
        private static readonly Dictionary<RetencionesEntity.TipoComplementos, string> Complementos = new Dictionary<RetencionesEntity.TipoComplementos, string>
        {
            { RetencionesEntity.TipoComplementos.ENAJENACION_DE_ACCIONES, "EnajenaciondeAcciones" },
            { RetencionesEntity.TipoComplementos.DIVIDENDOS, "Dividendos" },
            { RetencionesEntity.TipoComplementos.INTERESES, "Intereses" },
            { RetencionesEntity.TipoComplementos.ARRENDAMIENTO_EN_FIDEICOMISO, "Arrendamientoenfideicomiso" },
            { RetencionesEntity.TipoComplementos.PAGOS_A_EXTRANJEROS, "Pagosaextranjeros" },
            { RetencionesEntity.TipoComplementos.PREMIOS, "Premios" },
            { RetencionesEntity.TipoComplementos.FIDEICOMISO_NO_EMPRESARIAL, "Fideicomisonoempresarial" },
            { RetencionesEntity.TipoComplementos.PLANES_DE_RETIRO, "Planesderetiro" },
            { RetencionesEntity.TipoComplementos.INTERESES_HIPOTECARIOS, "Intereseshipotecarios" },
            { RetencionesEntity.TipoComplementos.OPERACIONES_CON_DERIVADOS, "Operacionesconderivados" },
            { RetencionesEntity.TipoComplementos.SECTOR_FINANCIERO, "SectorFinanciero" }
        };

        /// <summary>
        /// Fills the document's certificate and folio, builds its original string, seals it with the
        /// private key (SHA-256) when the configuration asks, and writes the XML (also to
        /// XmlFilePath when one is given). Rejects a document dated past the key's expiry.
        /// </summary>
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, RetencionesEntity Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration)
        {
            FirebirdCryptography crypto = new FirebirdCryptography { PrivateKeySize = Certificado.PrivateKeyLength };
            BaseRetencionEntity retencion = Comprobante.Retenciones;
            if (retencion.FechaExp >= crypto.GetDateOfExpiry(PrivateKeyPath))
            {
                throw new Exception("La fecha del comprobante es posterior a la vigencia de la Llave Privada, certificado vencido");
            }
            retencion.NumCert = Certificado.SerialNumber;
            retencion.Cert = Certificado.Data;
            retencion.Serie = Folios.Serie;
            retencion.FolioInt = Folios.NextFolio.ToString(CultureInfo.InvariantCulture);

            XmlDocument document = GeneraDocumento(Comprobante, Configuration.CantidadDecimalesEnCFD);
            List<string> valores = new List<string>();
            ValoresCadena(document.DocumentElement, valores);
            Comprobante.CadenaOriginal = "||" + string.Join("|", valores) + "||";
            if (Configuration.SellarComprobante)
            {
                retencion.Sello = crypto.EncryptDataSHA256(Comprobante.CadenaOriginal, PrivateKeyPath);
            }
            // The seal and the certificate stand after the folio, outside the original string.
            XmlAttribute anterior = document.DocumentElement.GetAttributeNode("FolioInt");
            foreach (KeyValuePair<string, string> atributo in new[] {
                new KeyValuePair<string, string>("Sello", retencion.Sello), new KeyValuePair<string, string>("NumCert", retencion.NumCert), new KeyValuePair<string, string>("Cert", retencion.Cert) })
            {
                XmlAttribute nuevo = document.CreateAttribute(atributo.Key);
                nuevo.Value = atributo.Value ?? string.Empty;
                anterior = document.DocumentElement.Attributes.InsertAfter(nuevo, anterior);
            }

            FacturaHandler factura = new FacturaHandler();
            CfdEntity cfd = new CfdEntity
            {
                Version = retencion.Version,
                NoCertificado = retencion.NumCert,
                Serie = retencion.Serie,
                Folio = Folios.NextFolio,
                Fecha = retencion.FechaExp,
                CadenaOriginal = Comprobante.CadenaOriginal,
                Sello = retencion.Sello,
                Xml = new UTF8Encoding(false).GetBytes(document.OuterXml)
            };
            if (!string.IsNullOrEmpty(XmlFilePath))
            {
                factura.GrabarArchivoXml(XmlFilePath, cfd.Xml);
            }
            cfd.CFDXML = factura.GetArchivoXmlEx(cfd.Xml);
            return cfd;
        }

        /// <summary>Cancels a withholding CFDI at Comercio Digital with the CSD; returns the service's answer.</summary>
        public string ComercioDigitalCancelaCFDIRetencion(string rfcEmisor, string uuid, string keyPassword, byte[] key, byte[] certificate, bool enProduccion)
        {
            return lib_rest2.H.cancela_uuid(string.Empty, string.Empty, rfcEmisor, uuid, certificate, key, keyPassword, !enProduccion, true);
        }

        /// <summary>
        /// Cancels a withholding CFDI at Solución Factible with the CSD; returns the SAT's
        /// acknowledgement, and throws the service's message when it did not cancel (status other
        /// than 200). The library holds one client of that service, whose address its settings give,
        /// for both modes.
        /// </summary>
        public string SolucionFactibleCancelarCFDIRetencion(string usuario, string password, string keyPassword, string rfcEmisor, string uuid, byte[] key, byte[] certificate, bool enProduccion)
        {
            using (CFDISolucionFactibleCancelarRetencionProduccion.Cancelacion service = new CFDISolucionFactibleCancelarRetencionProduccion.Cancelacion())
            {
                var respuesta = service.cancelar(usuario, password, rfcEmisor, new[] { uuid }, certificate, key, keyPassword, null);
                if (respuesta == null || respuesta.status != 200)
                {
                    throw new Exception(respuesta == null ? "Sin respuesta del servicio de cancelación." : respuesta.mensaje);
                }
                return respuesta.acuseSat == null ? respuesta.mensaje : Encoding.UTF8.GetString(respuesta.acuseSat);
            }
        }

        /// <summary>
        /// Cancels withholding CFDIs at InvoiceOne with the CSD in PFX form; returns the
        /// acknowledgement, and throws when any UUID was not cancelled.
        /// </summary>
        public string InvoiceOneCancelaCFDIRetencion(string usuario, string password, string rfcEmisor, string[] uuids, byte[] pfx, string pfxPassword)
        {
            string acuse = string.Empty;
            new FacturaHandler().InvoiceOneCancelaCFDI(usuario, password, rfcEmisor, uuids, pfx, pfxPassword, ref acuse);
            if (string.IsNullOrEmpty(acuse))
            {
                throw new Exception("InvoiceOne no canceló el comprobante de retenciones.");
            }
            return acuse;
        }

        private static XmlDocument GeneraDocumento(RetencionesEntity comprobante, short decimales)
        {
            XmlDocument document = new XmlDocument();
            document.AppendChild(document.CreateXmlDeclaration("1.0", "UTF-8", null));
            XmlElement raiz = Elemento(document, document, "Retenciones");
            XmlAttribute ubicacion = document.CreateAttribute("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance");
            ubicacion.Value = RetencionesNamespace + " " + RetencionesNamespace + "/retencionpagov1.xsd";
            raiz.Attributes.Append(ubicacion);
            BaseRetencionEntity retencion = comprobante.Retenciones;
            Atributos(raiz, "Version", retencion.Version, "FolioInt", retencion.FolioInt, "FechaExp", retencion.FechaFormatted,
                "CveRetenc", retencion.CveRetenc, "DescRetenc", retencion.DescRetenc);
            Atributos(Elemento(document, raiz, "Emisor"), "RFCEmisor", comprobante.Emisor.RFCEmisor, "NomDenRazSocE", comprobante.Emisor.NomDenRazSocE,
                "CURPE", comprobante.Emisor.CURPE);
            XmlElement receptor = Elemento(document, raiz, "Receptor");
            if (comprobante.Receptor.Extranjero != null)
            {
                Atributos(receptor, "Nacionalidad", "Extranjero");
                Atributos(Elemento(document, receptor, "Extranjero"), "NumRegIdTrib", comprobante.Receptor.Extranjero.NumRegIdTrib,
                    "NomDenRazSocR", comprobante.Receptor.Extranjero.NomDenRazSocR);
            }
            else
            {
                Atributos(receptor, "Nacionalidad", "Nacional");
                Atributos(Elemento(document, receptor, "Nacional"), "RFCRecep", comprobante.Receptor.Nacional.RFCRecep,
                    "NomDenRazSocR", comprobante.Receptor.Nacional.NomDenRazSocR, "CURPR", comprobante.Receptor.Nacional.CURPR);
            }
            Atributos(Elemento(document, raiz, "Periodo"), "MesIni", Texto(comprobante.Periodo.MesIni, decimales),
                "MesFin", Texto(comprobante.Periodo.MesFin, decimales), "Ejerc", Texto(comprobante.Periodo.Ejerc, decimales));
            TotalesEntity totales = comprobante.Totales;
            XmlElement elementoTotales = Elemento(document, raiz, "Totales");
            Atributos(elementoTotales, "montoTotOperacion", Texto(totales.MontoTotOperacion, decimales), "montoTotGrav", Texto(totales.MontoTotGrav, decimales),
                "montoTotExent", Texto(totales.MontoTotExent, decimales), "montoTotRet", Texto(totales.MontTotRet, decimales));
            foreach (ImpRetenidos impuesto in totales.ImpuestosRetenidos ?? new List<ImpRetenidos>())
            {
                Atributos(Elemento(document, elementoTotales, "ImpRetenidos"), "BaseRet", Texto(impuesto.BaseRet, decimales), "Impuesto", impuesto.Impuesto,
                    "montoRet", Texto(impuesto.MontoRet, decimales), "TipoPagoRet", impuesto.TipoPagoRet);
            }
            if (comprobante.Complementos != null && comprobante.Complementos.Count > 0)
            {
                XmlElement complemento = Elemento(document, raiz, "Complemento");
                foreach (IComplementoEntity item in comprobante.Complementos)
                {
                    string nombre = Complementos[item.Tipo];
                    AgregaEntidad(document, complemento, nombre.ToLowerInvariant(), RetencionesNamespace + "/" + nombre.ToLowerInvariant(), nombre, item, decimales);
                }
            }
            return document;
        }

        private static XmlElement Elemento(XmlDocument document, XmlNode padre, string nombre)
        {
            return (XmlElement)padre.AppendChild(document.CreateElement(Prefijo, nombre, RetencionesNamespace));
        }

        /// <summary>Sets the attributes given as name and value pairs, leaving out empty values.</summary>
        private static void Atributos(XmlElement elemento, params string[] pares)
        {
            for (int i = 0; i < pares.Length; i += 2)
            {
                if (!string.IsNullOrEmpty(pares[i + 1]))
                {
                    elemento.SetAttribute(pares[i], pares[i + 1]);
                }
            }
        }

        /// <summary>A complement's part: its simple properties as attributes, its parts and lists as child elements named as the property.</summary>
        private static void AgregaEntidad(XmlDocument document, XmlElement padre, string prefijo, string ns, string nombre, object entidad, short decimales)
        {
            XmlElement elemento = (XmlElement)padre.AppendChild(document.CreateElement(prefijo, nombre, ns));
            foreach (PropertyInfo propiedad in entidad.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                if (propiedad.Name == "Tipo" || propiedad.GetIndexParameters().Length > 0)
                {
                    continue;
                }
                object valor = propiedad.GetValue(entidad, null);
                if (valor == null)
                {
                    continue;
                }
                if (valor is string || valor.GetType().IsPrimitive || valor is decimal)
                {
                    Atributos(elemento, propiedad.Name, Texto(valor, decimales));
                }
                else if (valor is IEnumerable lista)
                {
                    foreach (object item in lista)
                    {
                        AgregaEntidad(document, elemento, prefijo, ns, propiedad.Name, item, decimales);
                    }
                }
                else
                {
                    AgregaEntidad(document, elemento, prefijo, ns, propiedad.Name, valor, decimales);
                }
            }
        }

        /// <summary>Amounts with the configured decimals, whole numbers and texts as they are.</summary>
        private static string Texto(object valor, short decimales)
        {
            if (valor is decimal || valor is double || valor is float)
            {
                return Convert.ToDecimal(valor).ToString("F" + decimales.ToString(CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
            }
            return Convert.ToString(valor, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// The original string's values: each element's own attributes (not the namespaces' ones), in
        /// document order, with their spaces collapsed.
        /// </summary>
        private static void ValoresCadena(XmlElement elemento, List<string> valores)
        {
            foreach (XmlAttribute atributo in elemento.Attributes)
            {
                if (atributo.NamespaceURI.Length == 0)
                {
                    valores.Add(Regex.Replace(atributo.Value, @"\s+", " ").Trim());
                }
            }
            foreach (XmlNode hijo in elemento.ChildNodes)
            {
                if (hijo is XmlElement hijoElemento)
                {
                    ValoresCadena(hijoElemento, valores);
                }
            }
        }
    }
}
