/*
 * Stamps invoices and retention documents by sending their XML to an external stamping web
 * service, with one public method per service and document kind. Each method runs the same
 * sequence. In production it may first ask PuedeTimbrar for permission and return null when
 * refused. It then strips the ComercioExterior11 pair from xsi:schemaLocation and calls either the
 * test or the production endpoint. The returned XML goes into cfd.CFDXML, and FacturaHandler reads
 * the stamp from it into cfd.TimbreFiscalDigital. Some services exchange data through temporary
 * files that are written, read back and deleted. In production with SendToMinetra set, the result
 * is passed to RegistraCFDI with a provider label, and the same cfd object, changed in place, is
 * returned.
 */
using CFDLib.Bussines;
using CFDLib.CFDIComercioDigitalPruebas;
using CFDLib.CFDIEdicom;
using CFDLib.CFDIFacturaInteligente;
using CFDLib.CFDIFactureHoy;
using CFDLib.CFDIInvoiceOne;
using CFDLib.CFDISolucionFactible;
using CFDLib.CFDISolucionFactibleTest;
using CFDLib.Entities;
using CFDLib.Entities.Retenciones;
using CFDLib.FactureHoyRetencionesPrueba;
using CFDLib.FactureHoyRetencionesProduccion;
using System;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Windows.Forms;
using System.Xml;

namespace CFDLib
{
    public partial class CFD3
    {
        /// <summary>
        /// Stamps an invoice through FI_TFD. The service's string array decides success: indexes 0
        /// to 2 must all be empty, and index 3 must carry the stamped XML. UserName and Password
        /// are not read; production takes its credentials from Configuration. A null return means
        /// PuedeTimbrar refused, and an exception means the service or the stamp check failed. The
        /// method mutates cfd.CFDXML and cfd.TimbreFiscalDigital before returning the same object.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFacturaInteligente(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // The handler is created once and used after stamping to parse the
                // TimbreFiscalDigital node out of the returned XML.
                var facturaHandler = new FacturaHandler();
                // The permission check runs only in production, so test stamping never consults
                // PuedeTimbrar. When it refuses, nothing is sent and the caller receives null
                // instead of cfd.
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }

                // Replace needs an exact match of the whole attribute text, including both URI
                // pairs and single spaces. Any other spacing or order leaves the XML unchanged. On
                // a match, only the cfd/3 namespace and its cfdv32.xsd location remain, and Trim
                // then removes surrounding whitespace.
                cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd\"", "xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd\"").Trim();

                if (!EnProduccion) //Ambiente de pruebas
                {
                    // The using block disposes the service proxy whether the call succeeds or
                    // throws.
                    using (FI_TFD Certifier = new FI_TFD())
                    {
                        string[] result = new string[5];
                        // The test endpoint is called with fixed literal credentials rather than
                        // Configuration.UsuarioPAC and PasswordPAC, and it gets no file name
                        // argument.
                        result = Certifier.TimbrarCFDIPrueba("TEST_USER_PLACEHOLDER", "TEST_PASSWORD_PLACEHOLDER", cfd.CFDXML);
                        // Success is read positionally: the first three entries empty means no
                        // error was reported. In that case index 3 is expected to hold the stamped
                        // CFDI, and index 1 carries the error text on failure.
                        if (result != null && result[0] == string.Empty && result[1] == string.Empty && result[2] == string.Empty)
                        {
                            string[] cfdi = result;
                            // An empty index 3 after a clean status still counts as a failure, so
                            // CFDXML is only ever replaced by a non-empty stamped document.
                            if (cfdi[3] != null && cfdi[3] != string.Empty)
                                cfd.CFDXML = cfdi[3];
                            else
                                throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", cfdi[1]));
                        }
                        else
                        {
                            throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", result[1]));
                        }
                    }
                }
                //Ambiente Productivo
                if (EnProduccion == true)
                {
                    // Production and test use the same FI_TFD type and differ only in the method
                    // called and the credentials passed.
                    using (FI_TFD Certifier = new FI_TFD())
                    {
                        string[] result = new string[5];
                        // The file name argument joins the trimmed Serie with the Folio and adds
                        // ".xml". For example, Serie " A " and Folio 15 give "A15.xml".
                        result = Certifier.TimbrarCFD(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfd.CFDXML, string.Format("{0}{1}.xml", cfd.Serie.Trim(), cfd.Folio));
                        if (result != null && result[0] == string.Empty && result[1] == string.Empty && result[2] == string.Empty)
                        {
                            string[] cfdi = result;
                            if (cfdi[3] != null && cfdi[3] != string.Empty)
                                cfd.CFDXML = cfdi[3];
                            else
                                throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", cfdi[1]));
                        }
                        else
                        {
                            throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", result[1]));
                        }
                    }
                }
                // The stamp is parsed from whatever CFDXML now holds, which is the stamped
                // document returned by either branch.
                cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                // A missing UUID means no valid stamp was found. The exception message is the
                // whole XML, so the caller sees exactly what the service returned.
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                    throw new Exception(cfd.CFDXML);

                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                    {
                        // The document is recorded only in production, only when SendToMinetra is
                        // set, and only after a UUID was obtained.
                        RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FacturaInteligente");
                    }
                }
            }
            catch (Exception ex)
            {
                // Every failure above, including those from the services and from the UUID check,
                // reaches the caller as an exception after passing through this catch.
                throw ex;
            }
            // Reached only on success. The returned object is the same cfd instance the caller
            // passed in.
            return cfd;
        }

        /// <summary>
        /// Stamps an invoice through this provider. Test and production both store the returned
        /// XML.
        /// </summary>
        public CfdEntity CertifyInvoiceWithFactureHoy(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // Used after stamping to pull the TimbreFiscalDigital out of the XML read back
                // from disk.
                var facturaHandler = new FacturaHandler();
                if (EnProduccion)
                {
                    // Checked in production only. A refusal returns null before any file is
                    // written or any service is called.
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }

                // Same exact-text schemaLocation reduction as the other methods; a differently
                // formatted attribute passes through unchanged.
                cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd\"", "xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd\"").Trim();

                // The name is built from the issuer RFC, the series and the folio joined by
                // hyphens, for example "RFC1-A-7.xml". Two documents with the same three values
                // share one file.
                var fileName = String.Format("{0}-{1}-{2}.xml", Comprobante.Emisor.RFC, cfd.Serie, cfd.Folio);
                // The path has no directory part, so it resolves against the process's current
                // working directory.
                var Path = string.Format(@"{0}", fileName);
                int idCliente = 0; //Cliente
                if (!EnProduccion) //Ambiente de pruebas
                {
                    // The test endpoint receives this fixed client id; production sets a different
                    // one below.
                    idCliente = 41692353;

                    using (WsEmisionTimbradoService CertificationService = new WsEmisionTimbradoService())
                    {
                        // In test mode the response XML is stored the same way as in production,
                        // so the UUID check below runs on the returned document.
                        CFDIFactureHoy.wsResponseBO result = CertificationService.EmitirTimbrarTest("TEST_USER_PLACEHOLDER", "TEST_PASSWORD_PLACEHOLDER", idCliente, cfd.Xml);

                        if (result.isError)
                            throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", result.message));
                        // The returned XML bytes go through a file and are read back as text, so
                        // CFDXML holds the file's text form of the service response.
                        WriteFile(Path, result.XML);
                        cfd.CFDXML = ReadTextFile(Path);
                    } 
                }
                //Ambiente Productivo
                if (EnProduccion == true)
                {
                    // Production has its own fixed client id, passed to EmitirTimbrar together
                    // with the configured PAC credentials.
                    idCliente = 90767303;
                    using (WsEmisionTimbradoService CertificationService = new WsEmisionTimbradoService())
                    {
                        // Xml is rebuilt as UTF-8 bytes from the schema-trimmed CFDXML, so the
                        // production call sends the text prepared above.
                        cfd.Xml = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                        CFDIFactureHoy.wsResponseBO result = CertificationService.EmitirTimbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, idCliente, cfd.Xml);

                        // On success the bytes are written to Path and read back, just as in the
                        // test branch. On an error flag the service message becomes the exception
                        // text.
                        if (!result.isError)
                        {
                            byte[] cfdi = result.XML;
                            WriteFile(Path, cfdi);
                            cfd.CFDXML = ReadTextFile(Path);
                        }
                        else
                            throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", result.message));
                    }
                }
                // Both branches have stored the read-back XML in CFDXML by this point, so this
                // parses the service's returned document.
                cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                    throw new Exception(cfd.CFDXML);

                //Eliminando archivos
                try
                {
                    // Deletion runs only after a UUID was found. An exception earlier jumps to the
                    // outer catch and leaves the file on disk.
                    if (System.IO.File.Exists(Path))
                        System.IO.File.Delete(Path);
                }
                catch (Exception ex)
                {
                    // A failed delete is only written to the console, so a locked or missing file
                    // never stops a stamped document from being returned.
                    Console.WriteLine(ex.Message);
                }

                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                    {
                        // The label passed here is the same one used by the retention method for
                        // this provider.
                        RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FactureHoy");
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Stamps an invoice through this provider, with an optional proxy. In test mode it returns
        /// cfd even when no stamped XML came back.
        /// </summary>
        public CfdEntity CertifyInvoiceWithInvoiceOne(ComprobanteEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // The date on Comprobante is moved five minutes earlier before PuedeTimbrar and
                // RegistraCFDI see it; for example 10:00 becomes 09:55. cfd.CFDXML is not rebuilt
                // here, and each call shifts the date again.
                Comprobante.Fecha = Comprobante.Fecha.AddMinutes(-5);
                var facturaHandler = new FacturaHandler();
                // Unlike most methods here, a cancelled document skips the permission check and
                // goes straight to the service.
                if (EnProduccion && !Comprobante.IsCancelled)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd\"", "xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd\"").Trim();

                // Both endpoints use these fixed literal credentials. Configuration and the
                // UserName and Password parameters are not used for them.
                string usuario = "PAC_USER_PLACEHOLDER";
                string contraseña = "PAC_PASSWORD_PLACEHOLDER";

                // This provider never raises an error. In production a null result or empty Xml
                // raises one here; in test mode CFDXML stays the unstamped text. There is no UUID
                // check afterwards, so TimbreFiscalDigital is read from whatever CFDXML holds.
                using (TimbreCFDI CertificationService = new TimbreCFDI())
                {
                    if (EnProduccion)
                    {
                        // ProxyPort is read with Convert.ToInt32, so the whole port range is
                        // accepted.
                        if (Configuration.IsProxy)
                        {
                            // The proxy uses the configured server and port, with credentials
                            // taken from the configured proxy user and password.
                            NetworkCredential credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt32(Configuration.ProxyPort));
                            proxy.Credentials = credentials;
                            CertificationService.Proxy = proxy;
                        }
                        // Production sends the schema-trimmed XML text directly, with no byte
                        // conversion and no temporary file.
                        IOAcuseTimbradoCfdi result = CertificationService.ObtenerCFDI(usuario, contraseña, cfd.CFDXML);
                        // A null acknowledgement or an empty Xml field in production is reported
                        // as "no stamped CFDI received".
                        if (result != null && !String.IsNullOrEmpty(result.Xml))
                        {
                            cfd.CFDXML = result.Xml;
                        }
                        else
                            throw new Exception("Ocurrio un error al intentar certificar el CFD:\n\nNo se recibio el CFDI timbrado");
                    }
                    else
                    {
                        // The test branch builds the same proxy as production, so proxy settings
                        // apply to both endpoints.
                        if (Configuration.IsProxy)
                        {
                            NetworkCredential credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt32(Configuration.ProxyPort));
                            proxy.Credentials = credentials;
                            CertificationService.Proxy = proxy;
                        }
                        IOAcuseTimbradoCfdi result = CertificationService.ObtenerCFDIPrueba(usuario, contraseña, cfd.CFDXML);
                        // With no usable result, the test branch neither throws nor changes
                        // CFDXML.
                        if (result != null && !String.IsNullOrEmpty(result.Xml))
                        {
                            cfd.CFDXML = result.Xml;
                        }
                    }
                }
                // Unlike the other methods, no UUID check follows. The stamp is parsed from CFDXML
                // as it stands, stamped or not.
                cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);

                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                    {
                        // Registration in production with SendToMinetra runs without a UUID check,
                        // unlike the other methods.
                        RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Invoice One");
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Stamps a retention document through CFDiService by compressing the XML, sending the
        /// compressed bytes, writing the response, decompressing it and reading the result back.
        /// UserName and Password are passed to both endpoints. Four working-directory files are
        /// involved, and the finally block below deletes all of them.
        /// </summary>
        public CfdEntity CertifyRetencionWithEdicom(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var facturaHandler = new FacturaHandler();
                if (EnProduccion)
                {
                    // A cancelled retention skips the permission check, and an active one in
                    // production must pass PuedeTimbrar or the method returns null.
                    if (!Comprobante.Retenciones.IsCancelled)
                        if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                            return null;
                }

                // With RFC "R", Serie "A" and Folio 7, this gives "R-A-7.zip", and the XML name
                // below gives "R-A-7.xml".
                var zipFileName = String.Format("{0}-{1}-{2}.zip", Comprobante.Emisor.RFCEmisor, cfd.Serie, cfd.Folio);

                var xmlFileName = String.Format("{0}-{1}-{2}.xml", Comprobante.Emisor.RFCEmisor, cfd.Serie, cfd.Folio);

                // This path, "zipped-R-A-7.zip" in the example, is the one whose bytes are read
                // and sent to the service.
                var cfdiXml = String.Format("zipped-{0}", zipFileName);

                // The zip path is passed to CompressCFDI as its first argument and is deleted
                // afterwards.
                var zippedXmlPath = String.Format(@"{0}", zipFileName);

                // The service response is written to this path, "zipped-R-A-7.xml" in the example,
                // before it is decompressed.
                var cfdiZipped = String.Format("zipped-{0}", xmlFileName);

                // Starts as "R-A-7.xml", but the path returned by DecompressCFDI replaces it, and
                // that is the file both read and deleted.
                var cfdiUnzipped = String.Format(@"{0}", xmlFileName);

                cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd\"", "xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd\"").Trim();

                // The finally block that follows cleans up the temporary files even when
                // compression, the service call or decompression throws.
                try
                {
                // If CompressCFDI returns false, no service is called. CFDXML keeps the unstamped
                // text, and the stamp is still parsed from it below.
                if (CompressCFDI(zippedXmlPath, cfd.CFDXML.Trim(), cfdiXml))
                {
                    // The compressed file's bytes form the payload sent to either endpoint.
                    byte[] zipped = GetFileAsByteArray(cfdiXml);
                    using (CFDiService ediService = new CFDiService())
                    {
                        if (EnProduccion)
                        {
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt32(Configuration.ProxyPort));
                                proxy.Credentials = credentials;
                                ediService.Proxy = proxy;
                            }
                            // The response bytes are expected to be compressed, since they are
                            // written to a file and then passed to DecompressCFDI.
                            byte[] response = ediService.getCfdiRetenciones(UserName, Password, zipped);
                            WriteFile(cfdiZipped, response);
                            cfdiUnzipped = DecompressCFDI(cfdiZipped);
                            cfd.CFDXML = ReadTextFile(cfdiUnzipped);
                        }
                        else
                        {
                            if (Configuration.IsProxy)
                            {
                                NetworkCredential credentials = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                                WebProxy proxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt32(Configuration.ProxyPort));
                                proxy.Credentials = credentials;
                                ediService.Proxy = proxy;
                            }
                            // The test branch matches the production one except for the endpoint
                            // method, and it uses the same parameter credentials.
                            byte[] response = ediService.getCfdiRetencionesTest(UserName, Password, zipped);
                            WriteFile(cfdiZipped, response);
                            cfdiUnzipped = DecompressCFDI(cfdiZipped);
                            cfd.CFDXML = ReadTextFile(cfdiUnzipped);
                        }
                    }
                }
                // There is no UUID check in this method, so whatever stamp data FacturaHandler
                // finds is kept.
                cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                }
                finally
                {
                // Cleanup runs whether or not the steps above succeeded.
                try
                {
                    // Each file is checked and deleted separately, but an exception from one
                    // delete skips the deletes after it.
                    if (System.IO.File.Exists(cfdiXml))
                        System.IO.File.Delete(cfdiXml);

                    if (System.IO.File.Exists(zippedXmlPath))
                        System.IO.File.Delete(zippedXmlPath);

                    if (System.IO.File.Exists(cfdiZipped))
                        System.IO.File.Delete(cfdiZipped);

                    if (System.IO.File.Exists(cfdiUnzipped))
                        System.IO.File.Delete(cfdiUnzipped);
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }
                }

                // Registration runs after cleanup, so a registration failure never leaves the
                // temporary files behind.
                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                    {
                        RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Edicom Retenciones");
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Stamps a retention document through the Timbrado service. The XML is sent as UTF-8
        /// bytes, and the stamped document is taken from the first result entry. UserName and
        /// Password are not used: test uses fixed literals and production uses the configured PAC
        /// credentials.
        /// </summary>
        public CfdEntity CertifyRetencionWithSolucionFactible(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var facturaHandler = new FacturaHandler();
                if (EnProduccion)
                {
                    // Production only; when PuedeTimbrar refuses, null is returned and no request
                    // is made.
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd\"", "xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd\"").Trim();

                if (!EnProduccion) //Ambiente de pruebas
                {
                    // The schema-trimmed text is encoded as UTF-8 for the request, and the reply
                    // is decoded the same way.
                    byte[] XmlData = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDISolucionFactibleTest.Timbrado CertificationService = new CFDISolucionFactibleTest.Timbrado())
                    {
                        // The two boolean arguments are passed unchanged to the service's timbrar
                        // method.
                        CFDISolucionFactibleTest.CFDICertificacion CertificationResult = CertificationService.timbrar("TEST_USER_PLACEHOLDER", "TEST_PASSWORD_PLACEHOLDER", XmlData, false, true);

                        // Only the first entry of resultados is used. An empty array produces the
                        // formatted message.
                        if (CertificationResult.resultados != null && CertificationResult.resultados.Length > 0 && CertificationResult.resultados[0] != null)
                        {
                            CFDISolucionFactibleTest.CFDIResultadoCertificacion[] resultados = CertificationResult.resultados;
                            if (resultados[0].cfdiTimbrado != null)
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(resultados[0].cfdiTimbrado);
                            else
                                throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", resultados[0].mensaje));
                        }
                        else
                            throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", CertificationResult.mensaje));
                    }
                }

                //Ambiente Productivo
                if (EnProduccion == true)
                {
                    byte[] XmlData = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                    using (CFDISolucionFactible.Timbrado CertificationService = new CFDISolucionFactible.Timbrado())
                    {
                        // Production has the same shape as test, but with separate generated
                        // service types and the configured PAC user and password.
                        CFDISolucionFactible.CFDICertificacion CertificationResult = CertificationService.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, XmlData, false, true);

                        if (CertificationResult.resultados != null && CertificationResult.resultados.Length > 0 && CertificationResult.resultados[0] != null)
                        {
                            CFDISolucionFactible.CFDIResultadoCertificacion[] resultados = CertificationResult.resultados;
                            // A first result without stamped bytes counts as a failure, and its
                            // own mensaje is reported instead of the top-level one.
                            if (resultados[0].cfdiTimbrado != null)
                                cfd.CFDXML = System.Text.Encoding.UTF8.GetString(resultados[0].cfdiTimbrado);
                            else
                                throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", resultados[0].mensaje));
                        }
                        else
                            throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", CertificationResult.mensaje));
                    }
                }

                // A missing UUID throws with the full XML as the message, so an unstamped reply is
                // never registered.
                cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                    throw new Exception(cfd.CFDXML);

                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                    {
                        RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Solucion Factible Retenciones");
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;

        }

        /// <summary>
        /// Stamps a retention document. As with the invoice method for this provider, both test and
        /// production store the returned XML.
        /// </summary>
        public CfdEntity CertifyRetencionWithFactureHoy(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                // Used after stamping to read the TimbreFiscalDigital from the XML read back from
                // disk.
                var facturaHandler = new FacturaHandler();

                if (EnProduccion)
                {
                    // Only production consults PuedeTimbrar, and a refusal returns null before any
                    // file or service is touched.
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd\"", "xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd\"").Trim();

                // The name joins RFCEmisor, the series and the folio with hyphens and has no
                // directory part, so the file lands in the current working directory.
                var fileName = String.Format("{0}-{1}-{2}.xml", Comprobante.Emisor.RFCEmisor, cfd.Serie, cfd.Folio);
                var Path = string.Format(@"{0}", fileName);
                int idCliente = 0; //Cliente
                if (!EnProduccion) //Ambiente de pruebas
                {
                    // A fixed client id for the test environment, assigned to idCliente.
                    idCliente = 41692353;

                    using (FactureHoyRetencionesPrueba.WsTimbradoRetenciones CertificationService = new FactureHoyRetencionesPrueba.WsTimbradoRetenciones())
                    {
                        // The test call passes a literal client id argument and sends cfd.Xml, not
                        // the CFDXML text trimmed above.
                        FactureHoyRetencionesPrueba.wsResponseBO result = CertificationService.EmitirTimbrarRetenciones("TEST_USER_PLACEHOLDER", "TEST_PASSWORD_PLACEHOLDER", 5906390, cfd.Xml);

                        if (result.isError)
                            throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", result.message));
                        WriteFile(Path, result.XML);
                        cfd.CFDXML = ReadTextFile(Path);
                    }
                }
                //Ambiente Productivo
                if (EnProduccion == true)
                {
                    idCliente = 90767303;
                    // The production service is a separate generated type from the test one, named
                    // with its full namespace.
                    using (CFDLib.FactureHoyRetencionesProduccion.WsTimbradoRetenciones CertificationService = new CFDLib.FactureHoyRetencionesProduccion.WsTimbradoRetenciones())
                    {
                        // Production passes idCliente and the configured PAC credentials, and it
                        // sends cfd.Xml as it stands.
                        FactureHoyRetencionesProduccion.wsResponseBO result = CertificationService.EmitirTimbrarRetenciones(Configuration.UsuarioPAC, Configuration.PasswordPAC, idCliente, cfd.Xml);

                        if (!result.isError)
                        {
                            byte[] cfdi = result.XML;
                            WriteFile(Path, cfdi);
                            cfd.CFDXML = ReadTextFile(Path);
                        }
                        else
                            throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", result.message));
                    }
                }
                // Both branches have replaced CFDXML with the text read back from Path, and a
                // missing UUID stops the method before cleanup.
                cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                    throw new Exception(cfd.CFDXML);

                //Eliminando archivos
                try
                {
                    // Reached only after a UUID was found; a delete failure is only logged to the
                    // console.
                    if (System.IO.File.Exists(Path))
                        System.IO.File.Delete(Path);
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }

                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                    {
                        // The provider label is the same one used by the invoice method for this
                        // service.
                        RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FactureHoy");
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }

        /// <summary>
        /// Stamps a retention document through TimbrarV3, with separate types for test and
        /// production. Before stamping, the XML is parsed and a copy is saved under an XMLS folder
        /// beside the application executable. In production a copy of the certified result is saved
        /// there as well. The service reports success through an out message that must equal
        /// "ACCEPTED", ignoring case.
        /// </summary>
        public CfdEntity CertifyRetencionWithComercioDigital(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            try
            {
                var facturaHandler = new FacturaHandler();
                if (EnProduccion)
                {
                    if (!PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
                        return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd\"", "xsi:schemaLocation=\"http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd\"").Trim();
                //Generando documento XML
                XmlDocument doc = new XmlDocument();
                // LoadXml throws on text that is not well-formed, so malformed input stops here
                // before any service is called.
                doc.LoadXml(cfd.CFDXML);
                // The folder sits under the WinForms startup path, not the working directory, and
                // is created on first use.
                var directorioTemporal = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "XMLS");
                if (!System.IO.Directory.Exists(directorioTemporal))
                    System.IO.Directory.CreateDirectory(directorioTemporal);
                // CFD_T.xml is overwritten on every call and is never deleted by this method.
                doc.Save(System.IO.Path.Combine(directorioTemporal, "CFD_T.xml"));
                string mensaje;
                string preamble;

                //Timbrando
                if (!EnProduccion) //Ambiente de pruebas
                {
                    string mensajeAcuse = string.Empty;
                    // Constructed without a using block, so this proxy is not disposed here,
                    // unlike the services in the other methods.
                    TimbrarV3 CertificationService = new TimbrarV3();
                    byte[] XmlRespuesta;
                    // Both the acknowledgement text and the stamped bytes come back through out
                    // parameters; the payload sent is cfd.Xml.
                    CertificationService.RetencionXml("TEST_USER_PLACEHOLDER", "TEST_PASSWORD_PLACEHOLDER", cfd.Xml, out mensajeAcuse, out XmlRespuesta);
                    // ToUpper makes the comparison case-insensitive, so "accepted" also passes;
                    // any other text becomes the error message.
                    if (mensajeAcuse.ToUpper() != "ACCEPTED")
                        throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", mensajeAcuse));

                    // The bytes are decoded as UTF-8, and the next lines remove a leading preamble
                    // string from the text if one is present.
                    cfd.CFDXML = System.Text.Encoding.UTF8.GetString(XmlRespuesta);
                    // The UTF-8 preamble bytes are decoded to a string. When CFDXML starts with
                    // it, that many characters are removed from the front.
                    string strPreamble = System.Text.Encoding.UTF8.GetString(System.Text.Encoding.UTF8.GetPreamble());
                    if (cfd.CFDXML.StartsWith(strPreamble))
                        cfd.CFDXML = cfd.CFDXML.Remove(0, strPreamble.Length);
                }
                else if (EnProduccion)//Ambiente Productivo
                {
                    mensaje = string.Empty;
                    // The production type lives in a separate generated namespace and uses its own
                    // fixed literal credentials.
                    CFDLib.CDFIComercioDigitalProduccion.TimbrarV3 CertificationService = new CFDLib.CDFIComercioDigitalProduccion.TimbrarV3();
                    byte[] data;
                    CertificationService.RetencionXml("PAC_USER_PLACEHOLDER", "PAC_PASSWORD_PLACEHOLDER", cfd.Xml, out mensaje, out data);

                    if (mensaje.ToUpper() != "ACCEPTED")
                        throw new Exception(string.Format("Ocurrio un error al intentar certificar el CFD:\n\n{0}", mensaje));

                    // Same UTF-8 decoding and preamble removal as the test branch, applied to the
                    // production reply.
                    cfd.CFDXML = System.Text.Encoding.UTF8.GetString(data);
                    preamble = System.Text.Encoding.UTF8.GetString(System.Text.Encoding.UTF8.GetPreamble());
                    if (cfd.CFDXML.StartsWith(preamble))
                        cfd.CFDXML = cfd.CFDXML.Remove(0, preamble.Length);

                    // Parsing the reply again rejects a malformed certified document before it is
                    // saved as CFD_Certificado.xml and before the stamp is read.
                    XmlDocument docFormated = new XmlDocument();
                    docFormated.LoadXml(cfd.CFDXML);
                    docFormated.Save(System.IO.Path.Combine(directorioTemporal, "CFD_Certificado.xml"));
                }

                // Both branches leave the decoded reply in CFDXML, and a missing UUID throws with
                // that text as the message.
                cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                    throw new Exception(cfd.CFDXML);

                if (EnProduccion)
                {
                    if (Configuration.SendToMinetra)
                    {
                        // Registration happens only in production with SendToMinetra, after the
                        // UUID check has passed.
                        RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "COMERCIO DIGITAL");
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }
    }
}
