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
        /// Cancels CFDIs at InvoiceOne (production) with the CSD in PFX form; acuseXml holds the
        /// acknowledgement when the service cancelled every UUID, else it is empty.
        /// </summary>
        public void InvoiceOneCancelaCFDI(string usuario, string password, string rfcEmisor, string[] uuids, byte[] pfx, string pfxPassword, ref string acuseXml)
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
            acuseXml = acuse != null && notCancelled.Count == 0 ? acuse.XmlAcuse : string.Empty;
        }

        /// <summary>
        /// The SAT status of a CFDI as InvoiceOne reports it.
        /// </summary>
        public CfdiStatusInfo InvoiceOneConsultaCFDI(bool enProduccion, string usuario, string password, string uuid, string rfcEmisor, string rfcReceptor, decimal total)
        {
            using (TimbreCFDI service = new TimbreCFDI())
            {
                IOEstatusCfdi estatus = service.consultaEstatusCFDI(usuario, password, enProduccion, new Guid(uuid.Trim()), rfcEmisor, rfcReceptor, total);
                return new CfdiStatusInfo { UUID = uuid, Fecha = DateTime.Now, PAC = "InvoiceOne", Estatus = estatus.Estado, EsCancelable = estatus.EsCancelable, EstatusCancelacion = estatus.EstatusCancelacion };
            }
        }

        /// <summary>The UUIDs whose cancellation the receiver (rfc) has still to accept or reject.</summary>
        public List<string> InvoiceOneCancelacionesPendientesPorResponder(bool enProduccion, string usuario, string password, string rfc)
        {
            List<string> uuids = new List<string>();
            using (TimbreCFDI service = new TimbreCFDI())
            {
                Guid[] pendientes = service.consultaPendientesPorResponder(usuario, password, enProduccion, rfc);
                if (pendientes != null)
                {
                    foreach (Guid uuid in pendientes)
                    {
                        uuids.Add(uuid.ToString().ToUpper());
                    }
                }
            }
            return uuids;
        }

        /// <summary>The receiver (rfc) accepts the cancellation of the CFDIs; one status a UUID.</summary>
        public List<CfdiStatusInfo> InvoiceOneAceptaCancelacion(bool enProduccion, string usuario, string password, string rfc, string[] uuids, byte[] pfx, string pfxPassword)
        {
            return InvoiceOneRespondeCancelacion(enProduccion, usuario, password, rfc, uuids, true, pfx, pfxPassword);
        }

        /// <summary>The receiver (rfc) rejects the cancellation of the CFDIs; one status a UUID.</summary>
        public List<CfdiStatusInfo> InvoiceOneRechazaCancelacion(bool enProduccion, string usuario, string password, string rfc, string[] uuids, byte[] pfx, string pfxPassword)
        {
            return InvoiceOneRespondeCancelacion(enProduccion, usuario, password, rfc, uuids, false, pfx, pfxPassword);
        }

        /// <summary>
        /// Cancels one CFDI at Edicom with the CSD in PFX form; EstatusCancelacion is Cancelado when
        /// the SAT's acknowledgement (AcuseXml) reports it cancelled, else the SAT's code.
        /// </summary>
        public CfdiStatusInfo EdicomCancelaCFDI(bool enProduccion, string usuario, string password, string rfcEmisor, string rfcReceptor, string uuid, decimal total, byte[] pfx, string pfxPassword)
        {
            string acuse = EdicomCancela(enProduccion, usuario, password, rfcEmisor, new string[] { uuid }, pfx, pfxPassword);
            return new CfdiStatusInfo { UUID = uuid, Fecha = DateTime.Now, PAC = "Edicom", AcuseXml = acuse, EstatusCancelacion = EstatusEnAcuse(acuse, uuid) };
        }

        /// <summary>
        /// Cancels CFDIs at Edicom (production) with the CSD in PFX form; acuse (and the result)
        /// holds the SAT's acknowledgement when every UUID was cancelled, else it is empty.
        /// </summary>
        public string EdicomCancelaCFDI(string usuario, string password, string rfcEmisor, string[] uuids, byte[] pfx, string pfxPassword, ref string acuse)
        {
            string xml = EdicomCancela(true, usuario, password, rfcEmisor, uuids, pfx, pfxPassword);
            acuse = string.Empty;
            foreach (string uuid in uuids)
            {
                if (EstatusEnAcuse(xml, uuid) != "Cancelado")
                {
                    return acuse;
                }
            }
            acuse = xml;
            return acuse;
        }

        /// <summary>The SAT status of a CFDI as Edicom reports it.</summary>
        public CfdiStatusInfo EdicomConsultaCFDI(bool enProduccion, string usuario, string password, string rfcEmisor, string rfcReceptor, string uuid, decimal total)
        {
            using (CFDLib.CFDIEdicom.CFDiService service = new CFDLib.CFDIEdicom.CFDiService())
            {
                CFDLib.CFDIEdicom.CfdiStatus estatus = service.getCfdiStatus(usuario, password, rfcEmisor, rfcReceptor, uuid, total, !enProduccion);
                return new CfdiStatusInfo { UUID = uuid, Fecha = DateTime.Now, PAC = "Edicom", Estatus = estatus.status, EsCancelable = estatus.isCancelable, EstatusCancelacion = estatus.cancelStatus };
            }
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

        /// <summary>
        /// Cancels one CFDI at Comercio Digital (production or test), signed by the issuer's RFC;
        /// acuse holds the service's answer.
        /// </summary>
        public void ComercioDigitalCancelaCFDI33(bool enProduccion, string version, string rfcEmisor, string uuid, string keyPassword, string keyBase64,
            string certificateBase64, string emailEmisor, string emailReceptor, ref string acuse)
        {
            acuse = ComercioDigitalCancelaCFDI33(enProduccion, rfcEmisor, string.Empty, version, rfcEmisor, uuid, keyPassword, keyBase64, certificateBase64,
                emailEmisor, emailReceptor, null, 0m, null).AcuseXml;
        }

        private static List<CfdiStatusInfo> InvoiceOneRespondeCancelacion(bool enProduccion, string usuario, string password, string rfc, string[] uuids, bool aceptar, byte[] pfx, string pfxPassword)
        {
            Guid[] list = new Guid[uuids.Length];
            for (int i = 0; i < uuids.Length; i++)
            {
                list[i] = new Guid(uuids[i].Trim());
            }
            List<CfdiStatusInfo> result = new List<CfdiStatusInfo>();
            using (TimbreCFDI service = new TimbreCFDI())
            {
                IOAcuseCancelacion acuse = service.respondeSolicitudCancelacion(usuario, password, enProduccion, rfc, list, aceptar, Convert.ToBase64String(pfx), pfxPassword);
                if (acuse == null || acuse.ComprobantesCancelado == null)
                {
                    return result;
                }
                foreach (ComprobanteCancelado comprobante in acuse.ComprobantesCancelado)
                {
                    result.Add(new CfdiStatusInfo { UUID = comprobante.UUID.ToString().ToUpper(), Fecha = DateTime.Now, PAC = "InvoiceOne", AcuseXml = acuse.XmlAcuse, EstatusCancelacion = comprobante.Cancelado.ToString() });
                }
            }
            return result;
        }

        private static string EdicomCancela(bool enProduccion, string usuario, string password, string rfcEmisor, string[] uuids, byte[] pfx, string pfxPassword)
        {
            using (CFDLib.CFDIEdicom.CFDiService service = new CFDLib.CFDIEdicom.CFDiService())
            {
                return service.cancelCfdi(usuario, password, rfcEmisor, uuids, pfx, pfxPassword, !enProduccion);
            }
        }

        /// <summary>
        /// "Cancelado" when the SAT's cancellation acknowledgement gives the UUID the code 201
        /// (cancelled) or 202 (cancelled before), else that code; empty when the UUID is absent.
        /// </summary>
        private static string EstatusEnAcuse(string acuse, string uuid)
        {
            if (string.IsNullOrEmpty(acuse))
            {
                return string.Empty;
            }
            XmlDocument document = new XmlDocument();
            document.LoadXml(acuse);
            foreach (XmlNode folio in document.SelectNodes("//*[local-name()='Folios']"))
            {
                XmlNode id = folio.SelectSingleNode("*[local-name()='UUID']");
                XmlNode estatus = folio.SelectSingleNode("*[local-name()='EstatusUUID']");
                if (id != null && estatus != null && string.Equals(id.InnerText.Trim(), uuid.Trim(), StringComparison.OrdinalIgnoreCase))
                {
                    string codigo = estatus.InnerText.Trim();
                    return codigo == "201" || codigo == "202" ? "Cancelado" : codigo;
                }
            }
            return string.Empty;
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
