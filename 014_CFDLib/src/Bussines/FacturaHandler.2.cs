using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using CFDLib.CFDIInvoiceOne;
using CFDLib.Entities.Complementos.RecepcionPagos;

namespace CFDLib.Bussines
{
    /// <summary>
    /// What Facturak asks of a CFDI beside building it: reading attributes of an imported
    /// document, checking its certificate and seal, and cancelling it at the PAC.
    /// </summary>
    public partial class FacturaHandler
    {
        /// <summary>RFC of the generic receiver ("público en general").</summary>
        public const string PublicoEnGeneralRfcCFD3 = "XAXX010101000";

        /// <summary>RFC of the generic receiver ("público en general") of CFDI 4.0.</summary>
        public const string PublicoEnGeneralRfcCFD4 = "XAXX010101000";

        /// <summary>Cancellation states as Comercio Digital names them.</summary>
        public enum ComercioDigitalEstatusCancelacion
        {
            Cancelado,
            RechazoCancelacion
        }

        /// <summary>The state of a CFDI, or the result of cancelling it, as a PAC reports it.</summary>
        public class CfdiStatusInfo
        {
            public string UUID { get; set; }
            public DateTime Fecha { get; set; }
            public string Estatus { get; set; }
            public string EsCancelable { get; set; }
            public string EstatusCancelacion { get; set; }
            public string AcuseXml { get; set; }
            public string PAC { get; set; }
            public object ExtraValue { get; set; }
        }

        /// <summary>An attribute of the document's root element; empty when absent.</summary>
        public string GetDocumentAttribute(XmlDocument document, string attribute)
        {
            return document.DocumentElement == null ? string.Empty : document.DocumentElement.GetAttribute(attribute);
        }

        /// <summary>
        /// An attribute of the first element with the given name (prefixed or local name); empty
        /// when the element or the attribute is absent.
        /// </summary>
        public string GetAttributeFromNode(XmlDocument document, string node, string attribute)
        {
            XmlNodeList nodes = document.GetElementsByTagName(node);
            if (nodes.Count == 0)
            {
                foreach (XmlNode candidate in document.SelectNodes("//*"))
                {
                    if (candidate.LocalName == node)
                    {
                        return ((XmlElement)candidate).GetAttribute(attribute);
                    }
                }
                return string.Empty;
            }
            return ((XmlElement)nodes[0]).GetAttribute(attribute);
        }

        /// <summary>
        /// Whether the file holds a certificate, as Base64 text (lines before it are skipped).
        /// </summary>
        public bool ValidateCertificate(string certificateFilePath)
        {
            return LoadCertificate(certificateFilePath) != null;
        }

        /// <summary>
        /// Checks the seal (Base64) of the original string with the public key of the certificate
        /// in the file. Returns the name of the digest that verifies it (SHA256, SHA1 or MD5), or
        /// an empty string when none does.
        /// </summary>
        public string ValidateData(string certificateFilePath, object originalString, string sello)
        {
            X509Certificate2 certificate = LoadCertificate(certificateFilePath);
            if (certificate == null || originalString == null || string.IsNullOrEmpty(sello))
            {
                return string.Empty;
            }
            byte[] signature;
            try
            {
                signature = Convert.FromBase64String(sello.Trim());
            }
            catch (FormatException)
            {
                return string.Empty;
            }
            byte[] data = Encoding.UTF8.GetBytes(Convert.ToString(originalString));
            RSACryptoServiceProvider publicKey = (RSACryptoServiceProvider)certificate.PublicKey.Key;
            if (publicKey.VerifyData(data, new SHA256CryptoServiceProvider(), signature)) return "SHA256";
            if (publicKey.VerifyData(data, new SHA1CryptoServiceProvider(), signature)) return "SHA1";
            if (publicKey.VerifyData(data, new MD5CryptoServiceProvider(), signature)) return "MD5";
            return string.Empty;
        }

        /// <summary>The first payment (pago10:Pago) of a CFDI of type P; null when it has none.</summary>
        public CLS_Pago GetPago(string xml)
        {
            XmlDocument document = new XmlDocument();
            document.LoadXml(xml.TrimStart('\uFEFF'));
            XmlNodeList nodes = document.GetElementsByTagName("Pago", "http://www.sat.gob.mx/Pagos");
            if (nodes.Count == 0)
            {
                return null;
            }
            XmlElement node = (XmlElement)nodes[0];
            return new CLS_Pago
            {
                FechaPago = node.GetAttribute("FechaPago"),
                FormaDePagoP = node.GetAttribute("FormaDePagoP"),
                MonedaP = node.GetAttribute("MonedaP"),
                TipoCambioP = node.GetAttribute("TipoCambioP"),
                Monto = node.GetAttribute("Monto"),
                NumOperacion = node.GetAttribute("NumOperacion"),
                RfcEmisorCtaOrd = node.GetAttribute("RfcEmisorCtaOrd"),
                NomBancoOrdExt = node.GetAttribute("NomBancoOrdExt"),
                CtaOrdenante = node.GetAttribute("CtaOrdenante"),
                RfcEmisorCtaBen = node.GetAttribute("RfcEmisorCtaBen")
            };
        }

        /// <summary>Cancels one CFDI at InvoiceOne with the CSD in PFX form.</summary>
        public CfdiStatusInfo InvoiceOneCancelaCFDI(bool enProduccion, string usuario, string password, string rfcEmisor, string rfcReceptor,
            decimal total, string uuid, byte[] pfx, string pfxPassword)
        {
            IOAcuseCancelacion acuse = InvoiceOneCancela(enProduccion, usuario, password, rfcEmisor, new string[] { uuid }, pfx, pfxPassword);
            CfdiStatusInfo status = new CfdiStatusInfo { UUID = uuid, Fecha = DateTime.Now, PAC = "InvoiceOne", AcuseXml = acuse == null ? null : acuse.XmlAcuse };
            if (acuse != null && acuse.ComprobantesCancelado != null)
            {
                foreach (ComprobanteCancelado comprobante in acuse.ComprobantesCancelado)
                {
                    if (string.Equals(comprobante.UUID.ToString(), uuid, StringComparison.OrdinalIgnoreCase))
                    {
                        status.EstatusCancelacion = comprobante.Cancelado.ToString();
                    }
                }
            }
            return status;
        }

        /// <summary>
        /// Cancels CFDIs at InvoiceOne (production) with the CSD in PFX form; errors lists the
        /// UUIDs the service didn't cancel.
        /// </summary>
        public void InvoiceOneCancelaCFDI(string usuario, string password, string rfcEmisor, string[] uuids, byte[] pfx, string pfxPassword, ref string errors)
        {
            IOAcuseCancelacion acuse = InvoiceOneCancela(true, usuario, password, rfcEmisor, uuids, pfx, pfxPassword);
            List<string> notCancelled = new List<string>();
            if (acuse != null && acuse.ComprobantesCancelado != null)
            {
                foreach (ComprobanteCancelado comprobante in acuse.ComprobantesCancelado)
                {
                    if (comprobante.Cancelado != EnumCancelado.Cancelado)
                    {
                        notCancelled.Add(comprobante.UUID.ToString());
                    }
                }
            }
            errors = string.Join(Environment.NewLine, notCancelled.ToArray());
        }

        /// <summary>
        /// Cancels one CFDI 3.3/4.0 at Comercio Digital (its cancellation API, through
        /// lib_rest2.H) with the CSD key and certificate given in Base64. AcuseXml holds the
        /// service's answer.
        /// </summary>
        public CfdiStatusInfo ComercioDigitalCancelaCFDI33(bool enProduccion, string usuario, string password, string version, string rfcEmisor,
            string uuid, string keyPassword, string keyBase64, string certificateBase64, string emailEmisor, string emailReceptor,
            string rfcReceptor, decimal total, string tipoComprobante)
        {
            string answer = lib_rest2.H.cancela_uuid(usuario, password, rfcEmisor, uuid, Convert.FromBase64String(certificateBase64),
                Convert.FromBase64String(keyBase64), keyPassword, !enProduccion, true);
            return new CfdiStatusInfo { UUID = uuid, Fecha = DateTime.Now, PAC = "ComercioDigital", AcuseXml = answer };
        }

        /// <summary>
        /// Cancels at Comercio Digital (production) the CFDI of this XML, whose issuer's RFC and UUID
        /// are read from it, as Guardata's cancel button asks. The caller holds no account or CSD
        /// for the service, so none is sent and the service answers; its answer is returned.
        /// </summary>
        public string ComercioDigitalCancelaCFDI(string xml)
        {
            XmlDocument document = new XmlDocument();
            document.LoadXml(xml);
            string rfc = GetAttributeFromNode(document, "Emisor", "Rfc");
            if (rfc.Length == 0) rfc = GetAttributeFromNode(document, "Emisor", "rfc");
            return lib_rest2.H.cancela_uuid(string.Empty, string.Empty, rfc, GetAttributeFromNode(document, "TimbreFiscalDigital", "UUID"),
                new byte[0], new byte[0], string.Empty, false, true);
        }

        private static IOAcuseCancelacion InvoiceOneCancela(bool enProduccion, string usuario, string password, string rfcEmisor, string[] uuids, byte[] pfx, string pfxPassword)
        {
            Guid[] list = new Guid[uuids.Length];
            for (int i = 0; i < uuids.Length; i++)
            {
                list[i] = new Guid(uuids[i].Trim());
            }
            using (TimbreCFDI service = new TimbreCFDI())
            {
                string pfxBase64 = Convert.ToBase64String(pfx);
                return enProduccion
                    ? service.cancelaCFDI(usuario, password, rfcEmisor, list, pfxBase64, pfxPassword)
                    : service.cancelaCFDIPruebas(usuario, password, rfcEmisor, list, pfxBase64, pfxPassword);
            }
        }

        private static X509Certificate2 LoadCertificate(string path)
        {
            if (!File.Exists(path))
            {
                return null;
            }
            StringBuilder base64 = new StringBuilder();
            foreach (string line in File.ReadAllLines(path))
            {
                base64.Append(line.Trim());
            }
            try
            {
                return new X509Certificate2(Convert.FromBase64String(base64.ToString()));
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
