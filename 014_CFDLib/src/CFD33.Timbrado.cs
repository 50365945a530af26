/*
 * Sends a CFDI or retention XML to one of several stamping web services, in test or production
 * mode, and returns the same CfdEntity carrying the stamped XML and its parsed
 * TimbreFiscalDigital. Each Certify method follows one order: in production it first asks a remote
 * PuedeTimbrar check whether the serie and folio may be stamped, then rewrites the XML
 * declaration, calls the provider, replaces CFDXML with the response, parses the stamp, and
 * registers the result only when EnProduccion and Configuration.SendToMinetra are both true. The
 * pre-check and the registration share one service client kept in a field of the partial class and
 * created on first use. The file and zip helpers support a response path that stages returned
 * bytes on disk and reads them back as text.
 */
using Ionic.Zip;
using System;
using System.Windows.Forms;

#region References
using Cryptography.Bussines;
using CFDLib.Entities;
using System.Xml;
using System.IO;
using System.Net;
using System.Text;
using CFDLib.CFDI33Comercio_Digital;
using CFDLib.Entities.Cfd33;
using CFDLib.Entities.Utilities;
using CFDLib.Entities.Cfd33.Nomina12;
using CFDLib.Entities.Cfd33.Complements.Pagos10;
using CFDLib.Entities.Cfd33.LeyendasFiscales;
using CFDLib.com.facturehoy.wsprod3;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;
using CFDLib.Entities.Retenciones;

using CFDLib.FacturakCFDIService;
using CFDLib.CFDIFacturaInteligente;
using CFDLib.CFDIInvoiceOne;
//Comercio Digital
using cte_tim5;
using System.Net.Security;

#endregion


namespace CFDLib
{
    public partial class CFD33
    {
        /// <summary>
        /// Timbra el CFD con el proveedor de FacturaInteligente
        /// </summary>
        /// <param name="Comprobante">Comprobante con los datos a timbrar</param>
        /// <param name="cfd">Datos del timbre</param>
        /// <param name="Configuration">Configuracion</param>
        /// <param name="UserName">Usuario de Timbrado</param>
        /// <param name="Password">Clave de Timbrado</param>
        /// <param name="EnProduccion">true: En Produccion, false: timbrara en modo prueba</param>
        /// <param name="IdLicencia">Id de Licencia del Cliente</param>
        /// <param name="IdProyecto">Id del Proyecto de Facturacion del Cliente</param>
        /// <returns>Cfd: CFD de Entidad con la informacion del timbre y la cadena xml</returns>
        public CfdEntity CertifyInvoiceWithFacturaInteligente(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            // These start as empty five-slot arrays and are replaced by whatever array the service
            // returns; the checks below need index 0 to 2 empty and index 3 holding the stamped
            // XML, and use index 1 as the error text.
            string[] strArgsProduction = new String[5];
            string[] strArgsDemo = new String[5];
            CFDIFacturaInteligente.FI_TFD FI;
            CFDLib.Bussines.FacturaHandler Fac;
            try
            {
                Fac = new CFDLib.Bussines.FacturaHandler();


                // The folio pre-check runs only in production, so test stamping never consults the
                // remote service.
                if (EnProduccion == true)
                {
                    if (PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                        return null;
                }

                // Only the exact declaration with standalone="yes" is rewritten, e.g. <?xml
                // version="1.0" encoding="UTF-8" standalone="yes"?><cfdi:Comprobante .../> becomes
                // <?xml version="1.0" encoding="UTF-8"?><cfdi:Comprobante .../>; any other
                // declaration passes through, and surrounding whitespace is trimmed.
                cfd.CFDXML = cfd.CFDXML.Replace("<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>", "<?xml version=\"1.0\" encoding=\"UTF-8\"?>").Trim();

                if (EnProduccion == false)
                {
                    using (FI = new CFDIFacturaInteligente.FI_TFD())
                    {
                        // The test call uses fixed literal credentials and, unlike the production
                        // call, sends no serie-folio label.
                        strArgsDemo = FI.TimbrarCFDIPrueba("00000000-0000-0000-0000-000000000000", "PASSWORD_PRUEBAS", cfd.CFDXML);
                        // Success needs all of these, e.g. {"", "", "", "<cfdi:Comprobante ...>"}
                        // is accepted, while {"", "text", "", "<...>"} throws with "text" in the
                        // message.
                        if (strArgsDemo != null && strArgsDemo[0] == String.Empty && strArgsDemo[1] == String.Empty && strArgsDemo[2] == String.Empty && strArgsDemo[3] != null && strArgsDemo[3] != String.Empty)
                            cfd.CFDXML = strArgsDemo[3];
                        else
                            throw new Exception(String.Format("Error al Timbrar el Comprobante -> {0}", strArgsDemo[1]));
                    }
                }
                else if (EnProduccion == true)
                {
                    using (FI = new CFDIFacturaInteligente.FI_TFD())
                    {
                        // The label joins the trimmed Serie to the Folio with no separator, e.g.
                        // Serie " A " and Folio 15 give "A15".
                        strArgsProduction = FI.TimbrarCFD(Configuration.UsuarioPAC, Configuration.PasswordPAC, cfd.CFDXML, String.Format("{0}{1}", cfd.Serie.Trim(), cfd.Folio));
                        if (strArgsProduction != null && strArgsProduction[0] == String.Empty && strArgsProduction[1] == String.Empty && strArgsProduction[2] == String.Empty && strArgsProduction[3] != null && strArgsProduction[3] != String.Empty)
                            cfd.CFDXML = strArgsProduction[3];
                        else
                            throw new Exception(String.Format("Error al Timbrar el Comprobante -> {0}", strArgsProduction[1]));
                    }
                }

                // The stamp is read from the returned XML; an empty UUID counts as failure and the
                // whole returned XML becomes the exception message, so the caller sees exactly
                // what came back.
                cfd.TimbreFiscalDigital = Fac.GetTimbreFiscalDigital(cfd.CFDXML);

                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                // Registration's boolean result is not read here, and RegistraCFDI returns false
                // instead of throwing, so a failed registration does not fail the stamp.
                if (EnProduccion == true && Configuration.SendToMinetra == true)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "Factura Inteligente");
                }

            }
            catch (Exception ex)
            {
                // Every failure, including the folio-refused exception from PuedeTimbrar, reaches
                // the caller as an exception.
                throw ex;
            }
            return cfd;
        }


        /// <summary>
        /// Timbra el CFD con el proveedor de Factura Hoy
        /// </summary>
        /// <param name="Comprobante">Comprobante con los datos a timbrar</param>
        /// <param name="cfd">Datos del timbre</param>
        /// <param name="Configuration">Configuracion</param>
        /// <param name="UserName">Usuario de Timbrado</param>
        /// <param name="Password">Clave de Timbrado</param>
        /// <param name="EnProduccion">true: En Produccion, false: timbrara en modo prueba</param>
        /// <param name="IdLicencia">Id de Licencia del Cliente</param>
        /// <param name="IdProyecto">Id del Proyecto de Facturacion del Cliente</param>
        /// <returns>Cfd: CFD de Entidad con la informacion del timbre y la cadena xml</returns>
        public CfdEntity CertifyInvoiceWithFactureHoy(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            String filepath = String.Empty;
            CFDLib.Bussines.FacturaHandler Fac;

            try
            {
                Fac = new CFDLib.Bussines.FacturaHandler();


                if (EnProduccion == true)
                {
                    if (PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                        return null;
                }


                cfd.CFDXML = cfd.CFDXML.Replace("<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>", "<?xml version=\"1.0\" encoding=\"UTF-8\"?>").Trim();

                // The staging path is relative to the current working directory, e.g. Rfc
                // "AAA010101AAA", Serie "F", Folio 7 give AAA010101AAA\F-7.zip; the folder named
                // after the RFC must already exist or the write throws DirectoryNotFoundException.
                filepath = String.Format(@"{0}\{1}-{2}.zip", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
                String tempDir = String.Format(@"{0}", filepath);

                if (EnProduccion == false)
                {
                    // Fixed service id sent with every test request; the production branch sends
                    // its own fixed id.
                    int idServicio = 5906390;
                    CFDI33FactureHoyPruebas.WsEmisionTimbrado33 SO;

                    using (SO = new CFDI33FactureHoyPruebas.WsEmisionTimbrado33())
                    {
                        // The test request sends the byte array already held in cfd.Xml.
                        CFDI33FactureHoyPruebas.wsResponseBO result = SO.EmitirTimbrar("USUARIO_PRUEBAS", "PASSWORD_PRUEBAS", idServicio, cfd.Xml);

                        if (result.isError)
                        {
                            throw new Exception(String.Format("Error al Timbrar el Comprobante -> {0}", result.message));
                        }
                        // The response bytes are written to the staging file and read back, so
                        // CFDXML becomes the text ReadTextFile decodes from them.
                        WriteFile(tempDir, result.XML);
                        cfd.CFDXML = ReadTextFile(tempDir);
                    }
                }
                else if (EnProduccion == true)
                {
                    int idServicio = 90767303;
                    com.facturehoy.wsprod3.WsEmisionTimbrado33 SO;
                    using (SO = new CFDLib.com.facturehoy.wsprod3.WsEmisionTimbrado33())
                    {
                        // Production rebuilds cfd.Xml from the normalized CFDXML as UTF-8, so the
                        // bytes sent carry the rewritten declaration.
                        cfd.Xml = System.Text.Encoding.UTF8.GetBytes(cfd.CFDXML);
                        wsResponseBO result = SO.EmitirTimbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, idServicio, cfd.Xml);
                        

                        if (!result.isError)
                        {
                            byte[] xml = result.XML;
                            WriteFile(tempDir, xml);
                            cfd.CFDXML = ReadTextFile(tempDir);
                        }
                        else
                        {
                            throw new Exception(String.Format("Error al Timbrar el Comprobante -> {0}", result.message));
                        }
                    }
                }

                cfd.TimbreFiscalDigital = Fac.GetTimbreFiscalDigital(cfd.CFDXML);

                if (String.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }
                // The staging file is removed after a successful UUID check; a delete failure is
                // only printed to the console and the stamped result is still returned.
                try
                {
                    if (File.Exists(tempDir))
                    {
                        File.Delete(tempDir);
                    }
                }
                catch (Exception ex) { Console.WriteLine(ex.Message); }

                if (EnProduccion == true && Configuration.SendToMinetra == true)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "FacturaHoy");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }


        /// <summary>
        /// Timbra el CFD con el proveedor de Invoice One
        /// </summary>
        /// <param name="Comprobante">Comprobante con los datos a timbrar</param>
        /// <param name="cfd">Datos del timbre</param>
        /// <param name="Configuration">Configuracion</param>
        /// <param name="UserName">Usuario de Timbrado</param>
        /// <param name="Password">Clave de Timbrado</param>
        /// <param name="EnProduccion">true: En Produccion, false: timbrara en modo prueba</param>
        /// <param name="IdLicencia">Id de Licencia del Cliente</param>
        /// <param name="IdProyecto">Id del Proyecto de Facturacion del Cliente</param>
        /// <returns>Cfd: CFD de Entidad con la informacion del timbre y la cadena xml</returns>
        public CfdEntity CertifyInvoiceWithInvoiceOne(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            CFDLib.Bussines.FacturaHandler Fac;
            String UsuarioPruebas = "USUARIO_PRUEBAS";
            String UsuarioPassPruebas = "PASSWORD_PRUEBAS";

            try
            {
                Fac = new CFDLib.Bussines.FacturaHandler();
                if (EnProduccion == true)
                {
                    // A cancelled comprobante skips the folio pre-check in production and goes
                    // straight to the provider call.
                    if (Comprobante.IsCancelled == false)
                    {
                        if (PuedeTimbrar(Comprobante, Configuration.SendToMinetra) == false)
                            return null;
                    }
                }

                cfd.CFDXML = cfd.CFDXML.Replace("<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>", "<?xml version=\"1.0\" encoding=\"UTF-8\"?>").Trim();

                using (CFDIInvoiceOne.TimbreCFDI SO = new CFDIInvoiceOne.TimbreCFDI())
                {

                    // ServicePointManager holds one callback for the whole process, so this
                    // assignment also governs every later HTTPS request made elsewhere; it accepts
                    // a server certificate only when there are no SslPolicyErrors.
                    System.Net.ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(MyRemoteCertificateValidationCallback);
                    CFDIInvoiceOne.IOAcuseTimbradoCfdi CFDReturned = null;

                    if (EnProduccion == true)
                    {
                        // With IsProxy set, requests go through the configured proxy with the
                        // configured user and password; ProxyPort must convert to an int or
                        // Convert.ToInt32 throws.
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential loginCred = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy SuProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt32(Configuration.ProxyPort));
                            SuProxy.Credentials = loginCred;
                            SO.Proxy = SuProxy;
                        }
                        CFDReturned = SO.ObtenerCFDI(UsuarioPruebas, UsuarioPassPruebas, cfd.CFDXML);
                    }
                    else
                    {
                        // The test branch applies the same proxy setup before calling the test
                        // endpoint.
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential loginCred = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy SuProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt32(Configuration.ProxyPort));
                            SuProxy.Credentials = loginCred;
                            SO.Proxy = SuProxy;
                        }
                        CFDReturned = SO.ObtenerCFDIPrueba(UsuarioPruebas, UsuarioPassPruebas, cfd.CFDXML);
                    }

                    // Only production treats a missing or empty reply as an error; in test mode
                    // CFDXML keeps the submitted XML and the stamp below is parsed from that
                    // document.
                    if (CFDReturned != null && !String.IsNullOrEmpty(CFDReturned.Xml))
                        cfd.CFDXML = CFDReturned.Xml;
                    else if (EnProduccion == true)
                        throw new Exception("Error al Timbrar el Comprobante -> No se recibio el CFDI timbrado");
                }

                cfd.TimbreFiscalDigital = Fac.GetTimbreFiscalDigital(cfd.CFDXML);

                if (EnProduccion == true && Configuration.SendToMinetra == true)
                {
                    RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }


        /// <summary>
        /// Comprueba que los datos sean enviados para no duplicar folios
        /// </summary>
        /// <param name="comprobante"></param>
        /// <param name="SendToMinetra"></param>
        /// <returns></returns>
        public bool PuedeTimbrar(Comprobante comprobante, Boolean SendToMinetra)
        {
            // An empty message means the folio may be stamped.
            string strMsg = string.Empty;
            try
            {
                // With the flag off no remote call is made and the method returns true.
                if (SendToMinetra)
                {
                    if (ap == null)
                        ap = new FacturakCFDIService.Service();

                    // Any exception from creating or calling the service is caught below and
                    // leaves strMsg empty, so stamping proceeds when the service cannot be
                    // reached.
                    strMsg = ap.PuedeTimbrar(comprobante.Emisor.Rfc, comprobante.Serie, comprobante.Folio.ToString());
                }
            }
            catch
            {

            }

            // Any non-empty reply is treated as a refusal and its text is put in the message; the
            // method therefore either returns true or throws.
            if (!String.IsNullOrEmpty(strMsg))
                throw new Exception(String.Format("Folio registrado No se puede timbrar -> {0}", strMsg));

            return true;
        }


        public bool RegistraCFDI(Comprobante Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            // Stays false when any step below throws, since the catch discards the exception.
            bool result = false;

            try
            {
                if (ap == null)
                    ap = new FacturakCFDIService.Service();

                // Iva takes only the first Traslado's Importe and is 0 when Impuestos is null;
                // Convert.ToInt32 on the folio throws for a non-numeric value such as "A12", which
                // lands in the catch and yields false.
                CLS_CFDIInfo CFDIInfo = new CLS_CFDIInfo()
                {
                    CFDXML = CFD.CFDXML,
                    EmisorRazonSocial = Comprobante.Emisor.Nombre,
                    EmisorRfc = Comprobante.Emisor.Rfc,
                    FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado,
                    Folio = Convert.ToInt32(CFD.Folio),
                    IdLicencia = IdLicencia,
                    IdProyecto = IdProyecto,
                    Iva = Comprobante.Impuestos == null ? 0 : Comprobante.Impuestos.Traslados.Traslado[0].Importe,
                    PAC = PAC,
                    ReceptorRazonSocial = Comprobante.Receptor.Nombre,
                    ReceptorRfc = Comprobante.Receptor.Rfc,
                    Serie = CFD.Serie,
                    Subtotal = Comprobante.SubTotal,
                    TipoComprobante = Comprobante.TipoDeComprobante.ToString(),
                    Total = Comprobante.Total,
                    UUID = CFD.TimbreFiscalDigital.UUID
                };

                // The service's answer becomes the method's result; callers in this file do not
                // read it.
                result = ap.RegisterCFDI(CFDIInfo);
            }
            catch (Exception)
            {
                
            }
            return result;
        }


        /// <summary>
        /// FileMode.Create replaces an existing file of the same name, so a staging path from an
        /// earlier call is overwritten rather than appended to.
        /// </summary>
        public void WriteFile(String FileName, byte[] Data)
        {
            // Create a file 
            FileStream file = new FileStream(FileName, FileMode.Create, FileAccess.Write);

            // Write data to the file entirely 
            file.Write(Data, 0, Data.Length);

            file.Close();
        }


        /// <summary>
        /// StreamReader decodes as UTF-8 unless a byte order mark names another encoding.
        /// </summary>
        public String ReadTextFile(String FileName)
        {
            String result;
            StreamReader rd = new StreamReader(FileName);
            result = rd.ReadToEnd();
            rd.Dispose();
            return result;
        }


        /// <summary>
        /// Builds an archive with one entry named SourceFileName holding Content encoded as UTF-8
        /// and saves it to TargetZipFile; the result is true whenever no exception is thrown.
        /// </summary>
        public Boolean CompressCFDI(String SourceFileName, String Content, String TargetZipFile)
        {
            using (ZipFile zip = new ZipFile())
            {
                ZipEntry e = zip.AddEntry(SourceFileName, Content, System.Text.Encoding.UTF8);
                zip.Save(TargetZipFile);
            }

            return true;
        }


        /// <summary>
        /// The buffer is sized to the file length, and FileShare.Read lets other readers open the
        /// file while it is held.
        /// </summary>
        public byte[] GetFileAsByteArray(String FileName)
        {
            byte[] bytearrayData = null;
            FileStream file = new FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
            bytearrayData = new Byte[file.Length];
            file.Read(bytearrayData, 0, bytearrayData.Length);
            file.Dispose();
            return bytearrayData;
        }

        /// <summary>
        /// Returns true only for SslPolicyErrors.None; a name mismatch, an unavailable certificate
        /// or a chain error rejects the connection.
        /// </summary>
        private static bool MyRemoteCertificateValidationCallback(System.Object sender, X509Certificate certificate, X509Chain chain, System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
        }


        /// <summary>
        /// Only the first entry is extracted, relative to the current working directory, silently
        /// overwriting an existing file; its name is returned, or an empty string when the archive
        /// has no entries.
        /// </summary>
        public String DecompressCFDI(String SourceZIPFile)
        {
            string strXmlNameFile = string.Empty;

            using (ZipFile zip = ZipFile.Read(SourceZIPFile))
            {
                if (zip.Entries.Count > 0)
                {
                    foreach (ZipEntry entry in zip.Entries)
                    {
                        strXmlNameFile = entry.FileName;
                        entry.Extract(ExtractExistingFileAction.OverwriteSilently);
                        break;
                    }
                }
            }
            return strXmlNameFile;
        }


        public static String CreateToken(String RFC, long transactionId, String IdIntegrator, String token, Boolean EnProduccion)
        {
            try
            {
                return string.Empty;
            }
            catch (System.Exception)
            {
                throw;
            }
        }


        public static String CreateTimbre(String RFC, String CFDXML, long transactionId, String IdIntegrator, String token, Boolean EnProduccion)
        {
            return String.Empty;
        }

        /// <summary>
        /// Encoding.ASCII turns any character above 127 into '?', so "ñ" is encoded as the byte for
        /// '?' before conversion.
        /// </summary>
        public static String EncodeTo64(String toEncode)
        {
            return EncodeTo64(System.Text.Encoding.ASCII.GetBytes(toEncode));
        }

        /// <summary>
        /// Standard Base64, e.g. the bytes of "Hi" (72, 105) give "SGk=".
        /// </summary>
        public static String EncodeTo64(Byte[] toEncodeAsBytes)
        {
            return System.Convert.ToBase64String(toEncodeAsBytes);
        }

        #region Retenciones

        /// <summary>
        /// Timbra el timbre de retenciones por medio de CD
        /// </summary>
        /// <param name="Comprobante">Objeto con los datos de la retencion</param>
        /// <param name="cfd">Objeto de cfd</param>
        /// <param name="Configuration">Configuracion del archivo config</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Contraseña del PAC</param>
        /// <param name="EnProduccion">Verdadero para producion</param>
        /// <param name="IdLicencia">Id de licencia para timbrar en produccion</param>
        /// <param name="IdProyecto">Id de proyecto para identificar al cliente</param>
        /// <returns></returns>
        public CfdEntity CertifyRetencionWithComercioDigital(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            T5 TimbramosV5;
            string Folder;
            CFDLib.Bussines.FacturaHandler Fac;
            
            try
            {
                Fac = new CFDLib.Bussines.FacturaHandler();
                // The retention pre-check keys on the retention's emisor RFC, serie and integer
                // folio.
                if(EnProduccion == true)
                {
                    if (PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra) == false)
                        return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>", "<?xml version=\"1.0\" encoding=\"UTF-8\"?>").Trim();
                

                //Save XML Local
                XmlDocument xml = new XmlDocument();
                // Loading first means malformed XML throws XmlException before any folder, file or
                // service work.
                xml.LoadXml(cfd.CFDXML);
                //Check Path
                Folder = Path.Combine(Application.StartupPath, "CFD");
                // The folder sits under the Windows Forms application's startup directory and is
                // created when missing.
                if (Directory.Exists(Folder) == false)
                    Directory.CreateDirectory(Folder);

                // Every call writes the same file name, so each retention replaces the previous
                // local copy.
                xml.Save(Path.Combine(Folder, "temporal.xml"));

                TimbramosV5 = new T5(EnProduccion);
                // Only Mensaje from this call is read: empty leads to the second call, any text
                // throws with that text.
                TimbramosV5.timbrarV5(TimbramosV5.Thost, TimbramosV5.Tusr, TimbramosV5.Tpass, "user", cfd.CFDXML, "tok", out Int32 Resultado, out String Mensaje, out String XmlFileCD, out String Cbb, out Int32 CbbFileType, out String CfdFileName, out DateTime Procesado, out String strCadena, out String strNoCertificadoSAT, out String strSello);

                if (Mensaje == String.Empty)
                {
                    Int32 res;
                    // The second call sends the bytes in cfd.Xml, and its XmlFileCD output becomes
                    // the new CFDXML.
                    T5.timbrarV5Xml(TimbramosV5.Thost, TimbramosV5.Tusr, TimbramosV5.Tpass, "user", cfd.Xml, "tok", String.Empty, out res, out Mensaje, out XmlFileCD, out CfdFileName, out Int32 CbbFileType2, out String QrCode);
                    cfd.CFDXML = XmlFileCD;
                }
                else
                {
                    throw new Exception(String.Format("Error al Timbrar el Comprobante -> {0}", Mensaje));
                }

                // Same rule as the invoice path: an empty UUID throws with the returned XML as the
                // message.
                cfd.TimbreFiscalDigital = Fac.GetTimbreFiscalDigital(cfd.CFDXML);

                if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
                {
                    throw new Exception(cfd.CFDXML);
                }

                if (EnProduccion == true && Configuration.SendToMinetra == true)
                {
                    // The retention registration reads its values from the retention entity rather
                    // than a Comprobante.
                    RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "ComercioDigital");
                }
                

            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }


        /// <summary>
        /// Timbra el timbre de retenciones por medio de IO
        /// </summary>
        /// <param name="Comprobante">Objeto con los datos de la retencion</param>
        /// <param name="cfd">Objeto de cfd</param>
        /// <param name="Configuration">Configuracion del archivo config</param>
        /// <param name="UserName">Usuario del PAC</param>
        /// <param name="Password">Contraseña del PAC</param>
        /// <param name="EnProduccion">Verdadero para producion</param>
        /// <param name="IdLicencia">Id de licencia para timbrar en produccion</param>
        /// <param name="IdProyecto">Id de proyecto para identificar al cliente</param>
        /// <returns></returns>
        public CfdEntity CertifyRetencionWithInvoiceOne(RetencionesEntity Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
        {
            CFDLib.Bussines.FacturaHandler Fac;
            String UsuarioPruebas = "USUARIO_PRUEBAS";
            String UsuarioPassPruebas = "PASSWORD_PRUEBAS";

            try
            {
                Fac = new CFDLib.Bussines.FacturaHandler();
                if (EnProduccion == true)
                {
                    // Same pre-check as the ComercioDigital retention path, run only in
                    // production.
                    if (PuedeTimbrarRetencion(Comprobante, Configuration.SendToMinetra) == false)
                        return null;
                }

                cfd.CFDXML = cfd.CFDXML.Replace("<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>", "<?xml version=\"1.0\" encoding=\"UTF-8\"?>").Trim();

                using (TimbreCFDI SO = new TimbreCFDI())
                {

                    // The same process-wide certificate callback is assigned here as for invoices.
                    System.Net.ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(MyRemoteCertificateValidationCallback);
                    IOAcuseTimbradoCfdi CFDReturned = null;

                    if (EnProduccion == true)
                    {
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential loginCred = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy SuProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt32(Configuration.ProxyPort));
                            SuProxy.Credentials = loginCred;
                            SO.Proxy = SuProxy;
                        }
                        CFDReturned = SO.ObtenerCFDI(UsuarioPruebas, UsuarioPassPruebas, cfd.CFDXML);
                    }
                    else
                    {
                        if (Configuration.IsProxy)
                        {
                            System.Net.NetworkCredential loginCred = new System.Net.NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
                            WebProxy SuProxy = new WebProxy(Configuration.ProxyServer, Convert.ToInt32(Configuration.ProxyPort));
                            SuProxy.Credentials = loginCred;
                            SO.Proxy = SuProxy;
                        }
                        CFDReturned = SO.ObtenerCFDIPrueba(UsuarioPruebas, UsuarioPassPruebas, cfd.CFDXML);
                    }

                    // As with invoices, only production throws on an empty reply; in test mode the
                    // submitted XML is kept.
                    if (CFDReturned != null && !String.IsNullOrEmpty(CFDReturned.Xml))
                        cfd.CFDXML = CFDReturned.Xml;
                    else if (EnProduccion == true)
                        throw new Exception("Error al Timbrar el Comprobante -> No se recibio el CFDI timbrado");
                }

                cfd.TimbreFiscalDigital = Fac.GetTimbreFiscalDigital(cfd.CFDXML);

                if (EnProduccion == true && Configuration.SendToMinetra == true)
                {
                    // The registration label passed here matches the invoice path's label for the
                    // same provider call.
                    RegistraCFDIRetencion(Comprobante, cfd, IdLicencia, IdProyecto, "InvoiceOne");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return cfd;
        }


        /// <summary>
        /// Mirrors PuedeTimbrar, but the folio goes to the service as FolioInt rather than a
        /// converted string; it returns true or throws on a non-empty reply, and service failures
        /// are swallowed.
        /// </summary>
        public bool PuedeTimbrarRetencion(RetencionesEntity Comprobante, Boolean SendToMinetra)
        {
            string strMsg = string.Empty;
            try
            {
                if (SendToMinetra)
                {
                    if (ap == null)
                        ap = new FacturakCFDIService.Service();

                    strMsg = ap.PuedeTimbrar(Comprobante.Emisor.RFCEmisor, Comprobante.Retenciones.Serie, Comprobante.Retenciones.FolioInt);
                }
            }
            catch
            {

            }

            if (!String.IsNullOrEmpty(strMsg))
                throw new Exception(String.Format("Folio registrado No se puede timbrar -> {0}", strMsg));

            return true;
        }


        /// <summary>
        /// Iva, Subtotal, ReceptorRfc and TipoComprobante are not assigned for retentions,
        /// ReceptorRazonSocial receives the receptor's Nacionalidad, and Total comes from
        /// MontoTotOperacion; a non-numeric folio or any other exception yields false.
        /// </summary>
        public bool RegistraCFDIRetencion(RetencionesEntity Comprobante, CfdEntity CFD, int IdLicencia, int IdProyecto, string PAC)
        {
            bool result = false;

            try
            {
                if (ap == null)
                    ap = new FacturakCFDIService.Service();

                CLS_CFDIInfo CFDIInfo = new CLS_CFDIInfo()
                {
                    CFDXML = CFD.CFDXML,
                    EmisorRazonSocial = Comprobante.Emisor.NomDenRazSocE,
                    EmisorRfc = Comprobante.Emisor.RFCEmisor,
                    FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado,
                    Folio = Convert.ToInt32(CFD.Folio),
                    IdLicencia = IdLicencia,
                    IdProyecto = IdProyecto,
                    PAC = PAC,
                    ReceptorRazonSocial = Comprobante.Receptor.Nacionalidad,
                    Serie = CFD.Serie,
                    Total = Comprobante.Totales.MontoTotOperacion,
                    UUID = CFD.TimbreFiscalDigital.UUID
                };

                result = ap.RegisterCFDI(CFDIInfo);
            }
            catch (Exception)
            {
                
            }
            return result;
        }
        #endregion
    }
}
