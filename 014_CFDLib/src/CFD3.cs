/*
 * Builds a signed invoice and then sends it to one of several external stamping services to get a
 * fiscal stamp. GeneraFacturaEx fills in the certificate and folio data, derives the issue place,
 * validates and cleans the invoice, builds the original string, and can sign it. It then produces
 * the XML held in the returned CfdEntity. Each CertifyInvoiceWith method takes that CfdEntity,
 * adds the cfdi prefix to the root element, and chooses a test or production endpoint by
 * EnProduccion. It then replaces CFDXML with the stamped XML and reads the stamp from it. In
 * production a PuedeTimbrar check can stop stamping, and RegistraCFDI records the result when the
 * configuration's registration flag is set.
 */
using Ionic.Zip;
using System;
using System.IO;
using System.Net;
using System.Net.Security;
using CFDLib.Bussines;
using CFDLib.Entities;
using PacUtils.Entities;
using Cryptography.Components;
using PacUtils.ComercioDigital.cfdi.rest;
using CALDETEC.Utils;
using PacUtils.ComercioDigital.cfdi.html;
namespace CFDLib
{
    public partial class CFD3 {

        private CFDLib.FacturakCFDIService.Service facturakService;


        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath)
        {

            // Uses a default-constructed ConfiguracionEntity, so the signing, decimals and
            // special-character handling follow whatever defaults that type sets.
            return GeneraFacturaEx(Certificado, Folios, Comprobante, PrivateKeyPath, XmlFilePath, new ConfiguracionEntity());
        }


        /// <summary>
        /// The certify methods read cfd.CFDXML, which this method fills only when XmlFilePath is
        /// non-empty. With no path, CFDXML is left unset and the later Replace call on it cannot
        /// work.
        /// </summary>
        public CfdEntity GeneraFacturaEx(CertificadoEntity Certificado, FoliosEntity Folios, ComprobanteEntity Comprobante, string PrivateKeyPath, string XmlFilePath, ConfiguracionEntity Configuration)
        {
            CfdEntity cfd = new CfdEntity();

            FacturaHandler FacturaHandler = new FacturaHandler();

            // The key size comes from the certificate, so the same handler both reads the key's
            // expiry date and signs with that key further down.
            FirebirdCryptography SLEHandler = new FirebirdCryptography() { PrivateKeySize = Certificado.PrivateKeyLength };

            DateTime TimeMarker;

            DateTime ExpiryDate = SLEHandler.GetDateOfExpiry(PrivateKeyPath);

            // The check uses the invoice date before the five-minute shift below. An invoice dated
            // exactly at the expiry instant is already rejected because the comparison is >=.
            if (Comprobante.Fecha >= ExpiryDate)
                throw new Exception(ErrorMessages.CertificateExpired);

            // Certificate and folio data are copied onto the invoice before validation and before
            // the original string is built, so both see these values.
            Comprobante.NoCertificado = Certificado.SerialNumber;
            Comprobante.Certificado = Certificado.Data;
            Comprobante.Serie = Folios.Serie;
            Comprobante.Folio = Folios.NextFolio;
            Comprobante.NoAprobacion = Folios.ApprovalNumber;
            Comprobante.AnoAprobacion = Folios.ApprovalYear;

            // The issue place is filled by the first rule that matches, and an existing value is
            // kept. The first choice is the ExpedidoEn postal code, then the DomicilioFiscal
            // postal code. The last resort is "Municipio, Estado" from ExpedidoEn; for example
            // "Centro" and "Tabasco" give "Centro, Tabasco".
            if (string.IsNullOrEmpty(Comprobante.LugarExpedicion) && Comprobante.Emisor != null && Comprobante.Emisor.ExpedidoEn != null && 
                !string.IsNullOrEmpty(Comprobante.Emisor.ExpedidoEn.CodigoPostal))
                Comprobante.LugarExpedicion = Comprobante.Emisor.ExpedidoEn.CodigoPostal;
            if (string.IsNullOrEmpty(Comprobante.LugarExpedicion) && Comprobante.Emisor != null && Comprobante.Emisor.DomicilioFiscal != null &&
                !string.IsNullOrEmpty(Comprobante.Emisor.DomicilioFiscal.CodigoPostal))
                Comprobante.LugarExpedicion = Comprobante.Emisor.DomicilioFiscal.CodigoPostal;
            // This last rule tests IsNullOrWhiteSpace rather than IsNullOrEmpty, so a
            // whitespace-only value that passed the two checks above is replaced here. An
            // ExpedidoEn with empty Municipio and Estado still yields ", ".
            if (string.IsNullOrWhiteSpace(Comprobante.LugarExpedicion) && Comprobante.Emisor != null && Comprobante.Emisor.ExpedidoEn != null)
                Comprobante.LugarExpedicion = string.Format("{0}, {1}", Comprobante.Emisor.ExpedidoEn.Municipio, 
                    Comprobante.Emisor.ExpedidoEn.Estado);

                TimeMarker = Comprobante.Fecha;

                // Moves the invoice date back five minutes, so 10:05:00 becomes 10:00:00. Every
                // later step, including the original string and the seal, uses the shifted date.
                Comprobante.Fecha = TimeMarker.AddMinutes(-5);



            cfd.Version = Comprobante.Version;
            cfd.NoCertificado = Comprobante.NoCertificado;
            cfd.Serie = Comprobante.Serie;
            // The folio is read from Folios.NextFolio directly, the same value already copied to
            // Comprobante.Folio.
            cfd.Folio = Folios.NextFolio;
            cfd.ApprovalNumber = Comprobante.NoAprobacion;
            cfd.ApprovalYear = Comprobante.AnoAprobacion;


            // The order matters. Mandatory fields are checked first, then special characters are
            // cleaned (the method returns the invoice it cleaned), and only then is the original
            // string built. This way the string and seal match the cleaned data that ends up in
            // the XML.
            FacturaHandler.VerificarCamposMandatorios(Comprobante, Configuration);
            Comprobante = FacturaHandler.VerificaCaracteresEspeciales(Comprobante, Configuration);
            Comprobante.CadenaOriginal = FacturaHandler.GeneraCadena(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);

            cfd.CadenaOriginal = Comprobante.CadenaOriginal;

            if (Configuration.SellarComprobante)
            {
                // The seal is a SHA1-based signature of the original string made with the private
                // key file. When SellarComprobante is false, Sello stays unset on both objects.
                Comprobante.Sello = SLEHandler.EncryptDataSHA1(Comprobante.CadenaOriginal, PrivateKeyPath);
                cfd.Sello = Comprobante.Sello;
            }

            // The XML is generated after sealing, so it carries the seal when one was made.
            cfd.Xml = GeneraArchivoXml(Comprobante, Configuration.CantidadDecimalesEnCFD, Configuration);

            if (!string.IsNullOrEmpty(XmlFilePath))
            {
                FacturaHandler.GrabarArchivoXml(XmlFilePath, cfd.Xml);

                // Cuts everything before the first occurrence of "Comprobante", keeping the text
                // from that word to the end. When the word is at index 0 or is not found, the text
                // is left as returned.
                cfd.CFDXML = FacturaHandler.GetArchivoXmlEx(cfd.Xml);
                int indA = cfd.CFDXML.IndexOf("Comprobante");
                if (indA > 0)
                    cfd.CFDXML = cfd.CFDXML.Substring(indA, cfd.CFDXML.Length - indA);
            }

            return cfd;
        }





        #region "Certifying"



        /// <summary>
        /// Zips the XML under file names built from the issuer RFC, series and folio, and sends the
        /// zip to the service. It then unzips the reply, reads the stamped XML and deletes the
        /// temporary files. For example, RFC "XAXX010101000", series "A" and folio 15 give
        /// "XAXX010101000_A15.zip".
        /// </summary>
        public CfdEntity CertifyInvoiceWithEdicom(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();

                // Outside production there is no PuedeTimbrar check. In production, cancelled
                // invoices also skip it; otherwise a false result returns null and nothing is
                // sent.
                if (!EnProduccion)
                {
                }
                else if (EnProduccion && !Comprobante.IsCancelled && !PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                {
                    return null;
                }

                // These names are relative paths, so the files go to the process's current
                // directory. Two calls with the same RFC, series and folio would use the same
                // files.
                String requestName = String.Format("{0}_{1}{2}", Comprobante.Emisor.RFC, cfd.Serie, cfd.Folio);
                String responseName = String.Format("{0}_{1}{2}_response", Comprobante.Emisor.RFC, cfd.Serie, cfd.Folio);
                String zipFilePath = String.Format("{0}.zip", requestName);
                String xmlFilePath = String.Format("{0}.xml", requestName);
                String zipResponse = String.Format("{0}.zip", responseName);
                String outXmlFilePath = String.Format("{0}.xml", responseName);
                cfd.CFDXML = cfd.CFDXML.Replace("<Comprobante", "<cfdi:Comprobante").Trim();
                try
                {
                // If compression fails, nothing is sent and CFDXML keeps the unstamped XML, from
                // which the stamp is still read below.
                if (CompressCFDI(xmlFilePath, cfd.CFDXML.Trim(), zipFilePath))
                {
                    byte[] data = GetFileAsByteArray(zipFilePath);

                    CFDLib.CFDIEdicom.CFDiService service = new CFDLib.CFDIEdicom.CFDiService();

                    try
                    {
                        // This sets a process-wide callback, so from here on every HTTPS request
                        // in the process accepts a server certificate only when there are no SSL
                        // policy errors.
                        System.Net.ServicePointManager.ServerCertificateValidationCallback = (sender, certificate, chain, sslPolicyErrors) => sslPolicyErrors == SslPolicyErrors.None;

                        byte[] returnedValue;
                        if (EnProduccion)
                        {
                            // Both branches set the same proxy from the configuration. They differ
                            // only in calling getCfdi or getCfdiTest. ProxyPort must hold a string
                            // that Convert.ToInt32 accepts.
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential cred = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt32(Configuration.ProxyPort));
                                proxy.Credentials = cred;
                                service.Proxy = proxy;
                            }

                            returnedValue = service.getCfdi(UserName, Password, data);
                        }
                        else
                        {
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential cred = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt32(Configuration.ProxyPort));
                                proxy.Credentials = cred;
                                service.Proxy = proxy;
                            }

                            returnedValue = service.getCfdiTest(UserName, Password, data);
                        }

                        //Unzip
                        WriteFile(zipResponse, returnedValue);
                        // The path returned by the unzip step replaces the planned name, so the
                        // cleanup below deletes the file that was actually extracted.
                        outXmlFilePath = DecompressCFDI(zipResponse);

                        //Read XML
                        cfd.CFDXML = ReadTextFile(outXmlFilePath);
                    }
                    finally
                    {
                        // The service is disposed even when the call or the unzip throws.
                        service.Dispose();
                    }
                }

                // The stamp is read from the returned XML.
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                }
                finally
                {
                //Delete the temporal files, also when a step above failed...
                try
                {
                    // Each file is deleted only if it exists, because a failure can stop the flow
                    // before some of them are written. Errors during deletion are printed to the
                    // console and swallowed, so cleanup never hides the result or the original
                    // exception.
                    if (System.IO.File.Exists(zipFilePath))
                        System.IO.File.Delete(zipFilePath);
                    if (System.IO.File.Exists(xmlFilePath))
                        System.IO.File.Delete(xmlFilePath);
                    if (System.IO.File.Exists(zipResponse))
                        System.IO.File.Delete(zipResponse);
                    if (System.IO.File.Exists(outXmlFilePath))
                        System.IO.File.Delete(outXmlFilePath);
                }
                catch (Exception ex)
                { Console.WriteLine(ex.Message); }
                }

                // Central registration runs only in production with SendToMinetra set, and after
                // the stamp has been read.
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "edicom");
            }                
            catch (Exception ex)
            {                
                // Any failure, including a false PuedeTimbrar result in another path, reaches the
                // caller as an exception. The only exception is the null return above.
                throw ex;
            }
            return cfd;
        }



        /// <summary>
        /// Sends the XML string with the configuration's token, user, password and account, and
        /// takes the returned string as the stamped XML.
        /// </summary>
        public CfdEntity CertifyInvoiceWithKonesh(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, 
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();

                // Unlike the method above, this check in production applies to cancelled invoices
                // as well.
                if (!EnProduccion)
                {
                }
                else if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("<Comprobante", "<cfdi:Comprobante").Trim();

                if (!EnProduccion)
                {
                    // The test client is created only when EnProduccion is false, and the
                    // production client only when it is true, so exactly one request is made.
                    using (CFDLib.CFDIKonesh.TimbradorIntegradores H = new CFDLib.CFDIKonesh.TimbradorIntegradores())
                    {
                        if (!EnProduccion)
                            cfd.CFDXML = H.get(cfd.CFDXML,
                                     Configuration.Konesh_token,
                                     Configuration.Konesh_usuario,
                                     Configuration.Konesh_password,
                                     Configuration.Konesh_cuenta);
                    }
                }

                if (EnProduccion)
                {
                    using (CFDLib.CFDIKoneshProductivo.TimbradorIntegradores H = new CFDLib.CFDIKoneshProductivo.TimbradorIntegradores())
                    {
                        if (EnProduccion)
                            cfd.CFDXML = H.get(cfd.CFDXML,
                                     Configuration.Konesh_token,
                                     Configuration.Konesh_usuario,
                                     Configuration.Konesh_password,
                                     Configuration.Konesh_cuenta);
                    }
                }

                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

                // When the service returns text without a stamp UUID, the whole returned text
                // becomes the exception message, so the caller sees the service's reply.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "konesh");

            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }


        /// <summary>
        /// The same random number is passed both to CreateToken and to CreateTimbre, so the token
        /// and the stamping request refer to one transaction ID.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodex(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, 
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // Random().Next() gives a non-negative int that is widened to long.
                long _UID = new Random().Next();
                string token = CFD33.CreateToken(Comprobante.Emisor.RFC, _UID, Configuration.IdIntegrator, string.Empty, EnProduccion);
                FacturaHandler FacturaHandler = new FacturaHandler();

                if (!EnProduccion)
                {
                }
                else if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("<Comprobante", "<cfdi:Comprobante").Trim();

                // CFD33.CreateTimbre gets EnProduccion and returns the XML that replaces CFDXML.
                // This path does not check the stamp UUID afterwards.
                cfd.CFDXML = CFD33.CreateTimbre(Comprobante.Emisor.RFC, cfd.CFDXML, _UID, Configuration.IdIntegrator, token, EnProduccion);

                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "ecodex");
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Calls the service's SOAP client directly. The transaction number and the XML wrapper are
        /// passed by ref, so both may come back changed.
        /// </summary>
        public CfdEntity CertifyInvoiceWithEcodexEx(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                long UUID = new Random().Next();

                FacturaHandler FacturaHandler = new FacturaHandler();

                if (!EnProduccion)
                {
                }
                else if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("<Comprobante", "<cfdi:Comprobante").Trim();

                string logFormat = "Fol:{0}; Date:{1}; Time:{2}; Tip:{3}";
                // Writes an event-log entry before the request and another after it. If stamping
                // throws, only the first entry exists for that folio.
                LORVAVEX.EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(string.Format(logFormat, Comprobante.Folio.ToString(), DateTime.Now.ToString("yyy-MM-dd"), DateTime.Now.ToString("HH:mm:ss.ffffff"), "Inv"),
                                "IncomeProCFDLib", System.Diagnostics.EventLogEntryType.Information, "IncomeProCFDLib");

                string credentials;
                if (EnProduccion)
                {
                  // Production Environment (real)
                    credentials = EncodeTo64("AAA010101AAA");
                    Ecodex.Real.Timbrado.TimbradoClient service = new Ecodex.Real.Timbrado.TimbradoClient("BasicHttpBinding_ITimbrado");
                    try
                    {
                        Ecodex.Real.Timbrado.ComprobanteXML xml = new Ecodex.Real.Timbrado.ComprobanteXML { DatosXML = cfd.CFDXML };
                        service.TimbraXML(credentials, ref xml, Comprobante.Emisor.RFC, ref UUID);
                        // The service returns the stamped XML in the same wrapper object passed by
                        // ref.
                        cfd.CFDXML = xml.DatosXML;
                    }
                    finally
                    {
                        // Make service up to user to properly close network resources.
                        (service as IDisposable).Dispose();
                    }
                }
                else
                {

                    // Testing Environment (falso)
                    credentials = EncodeTo64(Comprobante.Emisor.RFC);
                    Ecodex.Test.Timbrado.TimbradoClient service = new Ecodex.Test.Timbrado.TimbradoClient("BasicHttpBinding_ITimbrado1");
                    try
                    {
                        Ecodex.Test.Timbrado.ComprobanteXML xml = new Ecodex.Test.Timbrado.ComprobanteXML { DatosXML = cfd.CFDXML };
                        service.TimbraXML(credentials, ref xml, Comprobante.Emisor.RFC, ref UUID);
                        cfd.CFDXML = xml.DatosXML;
                    }
                    finally
                    {
                        // Make service up to user to properly close network resources.
                        (service as IDisposable).Dispose();
                    }
                }


                LORVAVEX.EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(
                    string.Format("Stamped. Fol:{0}; Date:{1}; Time:{2}; Tip:{3}", Comprobante.Folio.ToString(), DateTime.Now.ToString("yyy-MM-dd"), DateTime.Now.ToString("HH:mm:ss.ffffff"), "Inv"),
                    "IncomeProCFDLib", System.Diagnostics.EventLogEntryType.Information, "IncomeProCFDLib");

                // Get The StampDigital
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "ecodex");
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }


        /// <summary>
        /// Sends the XML as UTF-8 bytes. Test mode uses fixed credentials, while production uses
        /// UsuarioPAC and PasswordPAC from the configuration.
        /// </summary>
        public CfdEntity CertifyInvoiceWithSolucionFactible(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();

                if (!EnProduccion)
                {
                }
                else if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("<Comprobante", "<cfdi:Comprobante").Trim();

                if (!EnProduccion)
                {
                    byte[] xmlcomprobante;
                    xmlcomprobante = System.Text.UTF8Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDLib.CFDISolucionFactibleTest.Timbrado ws_cert = new CFDLib.CFDISolucionFactibleTest.Timbrado())
                    {
                        CFDLib.CFDISolucionFactibleTest.CFDICertificacion certificacion = ws_cert.timbrar("<SOLUCION_FACTIBLE_DEMO_USER>", "<SOLUCION_FACTIBLE_DEMO_TOKEN>", xmlcomprobante, false, true);

                        // Only the first result is read. An empty results array takes the error
                        // branch.
                        if (null != certificacion.resultados && certificacion.resultados.Length > 0 && null != certificacion.resultados[0])
                        {
                            // A result without stamped bytes throws with that result's message. A
                            // missing or empty result array throws with the top-level message
                            // instead.
                            if (certificacion.resultados[0].cfdiTimbrado != null)
                            {
                                cfd.CFDXML = System.Text.UTF8Encoding.UTF8.GetString(certificacion.resultados[0].cfdiTimbrado);
                            }
                            else
                                throw new Exception(string.Format("Error message: {0}",
                                        certificacion.resultados[0].mensaje));
                        }
                        else throw new Exception(string.Format("Error message: {0}", certificacion.mensaje));
                    }
                }

                if (EnProduccion)
                {
                    byte[] xmlcomprobante;
                    xmlcomprobante = System.Text.UTF8Encoding.UTF8.GetBytes(cfd.CFDXML);

                    using (CFDLib.CFDISolucionFactible.Timbrado ws_cert = new CFDLib.CFDISolucionFactible.Timbrado())
                    {
                        CFDLib.CFDISolucionFactible.CFDICertificacion certificacion = ws_cert.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, xmlcomprobante, false, true);

                        // Same handling as the test branch, read through a local copy of the
                        // results array.
                        if (null != certificacion.resultados && certificacion.resultados.Length > 0 && null != certificacion.resultados[0])
                        {
                            CFDLib.CFDISolucionFactible.CFDIResultadoCertificacion[] results = certificacion.resultados;
                            if (results[0].cfdiTimbrado != null)
                            {
                                cfd.CFDXML = System.Text.UTF8Encoding.UTF8.GetString(results[0].cfdiTimbrado);
                            }
                            else
                                throw new Exception(string.Format("Error message: {0}",
                                        results[0].mensaje));
                        }
                        else throw new Exception(string.Format("Error message: {0}", certificacion.mensaje));
                    }
                }

                // Get The StampDigital 
                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

                // The UUID check catches a reply that decoded but carries no stamp, and reports
                // the stamped text as the error.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "solfactible");

            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Se comunica con RESTFUL CFDI/3.3 Comercio Digital Generales
        /// </summary>
        public CfdEntity CertifyInvoiceWithComercioDigitalHTML(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration,
            string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // The REST helper keeps its host and configuration in static fields, so they are set
            // here just before each call.
            try
            {
                FacturaHandler FacturaHandler = new FacturaHandler();

                if (!EnProduccion)
                {
                }
                else if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                {
                    return null;
                }
                cfd.CFDXML = cfd.CFDXML.Replace("<Comprobante", "<cfdi:Comprobante").Trim();

                // The configuration is handed to the helper only when a proxy is used. Otherwise
                // the helper keeps whatever configuration it already held.
                if (Configuration.IsProxy)
                    lib_rest2.H.config = Configuration;

                if (!EnProduccion)
                {
                    string ret2; string xml; string msg;
                    int err;

                    // The host must be set before ws_rest, because the call reads it from the
                    // shared static field.
                    lib_rest2.H.host = lib_rest2.H.hostTest;

                    ret2 = lib_rest2.H.ws_rest("tester@mail.example", "<COMERCIO_DIGITAL_TEST_PASSWORD>",
                        cfd.CFDXML, out xml, out msg, out err);

                    // An empty return string means success. The returned stamp XML is then merged
                    // into the document by add_timbre. Any other return value becomes the error
                    // message, and msg and err are not read.
                    if (ret2 == "")
                    {
                        cfd.CFDXML = lib_rest2.H.add_timbre(
                            cfd.CFDXML, xml);
                    }
                    else
                    {
                        throw new Exception(String.Format("Certification RESTFull Error: '{0}'",
                                ret2));
                    }
                }
                else if (EnProduccion)
                {
                    string ret2; string xml; string msg;
                    int err;

                    // Production switches the shared host to hostProd before the call, and the
                    // test branch switches it back when it runs.
                    lib_rest2.H.host = lib_rest2.H.hostProd;

                    ret2 = lib_rest2.H.ws_rest("preproduccion@comercio-digital.mx", "<COMERCIO_DIGITAL_PASSWORD>",
                        cfd.CFDXML, out xml, out msg, out err);

                    if (ret2 == "")
                    {
                        cfd.CFDXML = lib_rest2.H.add_timbre(
                            cfd.CFDXML, xml);
                    }
                    else
                    {
                        throw new Exception(String.Format("Certification RESTFull Error: '{0}'",
                                ret2));
                    }
                }

                cfd.TimbreFiscalDigital = FacturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

                // This method also rejects a merged document that has no stamp UUID, with the
                // document text as the exception message.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                // Registration runs only after the stamp has been read and checked. A missing UUID
                // therefore means nothing is registered.
                if (EnProduccion && Configuration.SendToMinetra)
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigitalHtml");

            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }       

        #endregion

    }
}
