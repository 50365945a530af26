/*
 * File, zip and web-service helpers for the CFD3 class. The file helpers read and write whole
 * files in one call. The two PuedeTimbrar overloads and the two RegistraCFDI overloads share one
 * service proxy, created lazily on first use and kept for later calls. The zip pair stores one
 * document as a UTF-8 entry and extracts the first entry into the current working directory. The
 * remaining helpers add a placeholder stamp fragment to a document's XML and turn text or bytes
 * into Base64.
 */
using System;
using System.IO;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Text;
using System.Xml;
using System.Xml.Schema;
using CFDLib.Entities;
using CFDLib.Entities.Retenciones;
using Ionic.Zip;

namespace CFDLib
{
    public partial class CFD3
    {
        /// <summary>
        /// Sizes the buffer from the stream length, then fills it with a single Read call before
        /// disposing the stream.
        /// </summary>
        public byte[] GetFileAsByteArray(String FileName)
        {
            byte[] numArray = null;
            FileStream fileStream = new FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
            byte[] buffer = new byte[fileStream.Length];
            numArray = buffer;
            fileStream.Read(numArray, 0, numArray.Length);
            fileStream.Dispose();
            return numArray;
        }

        /// <summary>
        /// FileMode.Create makes a new file or truncates an existing one, so earlier contents are
        /// replaced rather than appended to.
        /// </summary>
        public void WriteFile(String FileName, byte[] Data)
        {
            FileStream fileStream = new FileStream(FileName, FileMode.Create, FileAccess.Write);
            fileStream.Write(Data, 0, (int)Data.Length);
            fileStream.Close();
        }

        /// <summary>
        /// Reads the whole file into one string and disposes the reader before returning it.
        /// </summary>
        public String ReadTextFile(String FileName)
        {
            String str = (String)null;
            StreamReader streamReader = new StreamReader(FileName);
            str = streamReader.ReadToEnd();
            streamReader.Dispose();
            return str;
        }

        /// <summary>
        /// A non-empty reply from the service means stamping is refused, and the reply becomes the
        /// exception message. When SendToMinetra is false the service is not called and the method
        /// returns true. Any exception from building or calling the proxy is swallowed, which
        /// leaves the reply empty, so the result is also true.
        /// </summary>
        public Boolean PuedeTimbrar(ComprobanteEntity Comprobante, Boolean SendToMinetra)
        {
            Int64 num = new Int64();
            String empty = String.Empty;
            try
            {
                if (SendToMinetra)
                {
                    if (this.facturakService == null)
                    {
                        this.facturakService = new CFDLib.FacturakCFDIService.Service();
                    }
                    CFDLib.FacturakCFDIService.Service service1 = this.facturakService;
                    String rFC = Comprobante.Emisor.RFC;
                    String serie = Comprobante.Serie;
                    // The folio is an Int64 here and is sent to the service as its decimal string;
                    // for example 1234 goes out as "1234".
                    num = Comprobante.Folio;
                    empty = service1.PuedeTimbrar(rFC, serie, num.ToString());
                }
            }
            catch
            {
            }
            if (!String.IsNullOrEmpty(empty))
            {
                throw new Exception(String.Format(h.a(1650492605), (Object)empty));
            }
            return true;
        }

        /// <summary>
        /// Uses the same refusal rule as the comprobante overload, but takes the emitter RFC and
        /// series from the retention entity and passes FolioInt as it is.
        /// </summary>
        public Boolean PuedeTimbrar(RetencionesEntity Comprobante, Boolean SendToMinetra)
        {
            String empty = String.Empty;
            try
            {
                if (SendToMinetra)
                {
                    if (this.facturakService == null)
                    {
                        this.facturakService = new CFDLib.FacturakCFDIService.Service();
                    }
                    empty = this.facturakService.PuedeTimbrar(Comprobante.Emisor.RFCEmisor, Comprobante.Retenciones.Serie, Comprobante.Retenciones.FolioInt);
                }
            }
            catch
            {
            }
            if (!String.IsNullOrEmpty(empty))
            {
                throw new Exception(String.Format(h.a(1650492605), (Object)empty));
            }
            return true;
        }

        /// <summary>
        /// Copies the stamped document and its header values into a service record and returns the
        /// service's answer. Any failure is caught and yields false. That includes a non-numeric
        /// folio, an empty Traslados list or a null Receptor.
        /// </summary>
        public Boolean RegistraCFDI(ComprobanteEntity Comprobante, CfdEntity CFD, Int32 IdLicencia, Int32 IdProyecto, String PAC)
        {
            CFDLib.FacturakCFDIService.CLS_CFDIInfo cLSCFDIInfo = null;
            Boolean flag = false;
            try
            {
                if (this.facturakService == null)
                {
                    this.facturakService = new CFDLib.FacturakCFDIService.Service();
                }
                cLSCFDIInfo = new CFDLib.FacturakCFDIService.CLS_CFDIInfo();
                cLSCFDIInfo.CFDXML = CFD.CFDXML;
                cLSCFDIInfo.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                cLSCFDIInfo.EmisorRfc = Comprobante.Emisor.RFC;
                cLSCFDIInfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                cLSCFDIInfo.Folio = Convert.ToInt32(CFD.Folio);
                cLSCFDIInfo.IdLicencia = IdLicencia;
                cLSCFDIInfo.IdProyecto = IdProyecto;
                // Only the first transferred tax's Importe is sent as the IVA amount, so any later
                // Traslados entries are ignored.
                cLSCFDIInfo.Iva = Convert.ToDecimal(Comprobante.Impuestos.Traslados[0].Importe);
                cLSCFDIInfo.PAC = PAC;
                cLSCFDIInfo.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                cLSCFDIInfo.ReceptorRfc = Comprobante.Receptor.RFC;
                cLSCFDIInfo.ReceptorEmail = Comprobante.Receptor.Email;
                cLSCFDIInfo.Serie = CFD.Serie;
                cLSCFDIInfo.Subtotal = Convert.ToDecimal(Comprobante.SubTotal);
                cLSCFDIInfo.TipoComprobante = Comprobante.TipoDeComprobante.ToString();
                cLSCFDIInfo.Total = Convert.ToDecimal(Comprobante.Total);
                cLSCFDIInfo.UUID = CFD.TimbreFiscalDigital.UUID;
                flag = this.facturakService.RegisterCFDI(cLSCFDIInfo);
            }
            catch (Exception)
            {
            }
            return flag;
        }

        /// <summary>
        /// Retention variant of the registration call. It sends no IVA, subtotal, receptor RFC or
        /// email, and takes the total from MontoTotOperacion. As in the comprobante overload,
        /// exceptions are swallowed and the method returns false.
        /// </summary>
        public Boolean RegistraCFDI(RetencionesEntity Comprobante, CfdEntity CFD, Int32 IdLicencia, Int32 IdProyecto, String PAC)
        {
            CFDLib.FacturakCFDIService.CLS_CFDIInfo cLSCFDIInfo = null;
            Boolean flag = false;
            try
            {
                if (this.facturakService == null)
                {
                    this.facturakService = new CFDLib.FacturakCFDIService.Service();
                }
                cLSCFDIInfo = new CFDLib.FacturakCFDIService.CLS_CFDIInfo();
                cLSCFDIInfo.CFDXML = CFD.CFDXML;
                cLSCFDIInfo.EmisorRazonSocial = Comprobante.Emisor.NomDenRazSocE;
                cLSCFDIInfo.EmisorRfc = Comprobante.Emisor.RFCEmisor;
                cLSCFDIInfo.FechaTimbrado = CFD.TimbreFiscalDigital.FechaTimbrado;
                cLSCFDIInfo.Folio = Convert.ToInt32(CFD.Folio);
                cLSCFDIInfo.IdLicencia = IdLicencia;
                cLSCFDIInfo.IdProyecto = IdProyecto;
                cLSCFDIInfo.PAC = PAC;
                cLSCFDIInfo.ReceptorRazonSocial = Comprobante.Receptor.Nacionalidad;
                cLSCFDIInfo.Serie = CFD.Serie;
                cLSCFDIInfo.Total = Comprobante.Totales.MontoTotOperacion;
                cLSCFDIInfo.UUID = CFD.TimbreFiscalDigital.UUID;
                flag = this.facturakService.RegisterCFDI(cLSCFDIInfo);
            }
            catch (Exception)
            {
            }
            return flag;
        }

        /// <summary>
        /// Parses the trimmed XML and looks at the root's direct children, checking each name for a
        /// fixed fragment. The loop does not stop early, so the last matching child wins.
        /// </summary>
        public String GetXMLWithFakeTimbre(String CFDXML)
        {
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(CFDXML.Trim());
            XmlNode documentElement = xmlDocument.DocumentElement;
            XmlNode xmlNode = (XmlNode)null;
            foreach (XmlNode childNode in documentElement.ChildNodes)
            {
                if (!childNode.Name.Contains(h.a(1650512435)))
                {
                    continue;
                }
                xmlNode = childNode;
            }
            // A matching child that has its own children receives the first fragment. If no child
            // matches, or the match is empty, the second fragment is appended to the root instead.
            if (xmlNode != null && xmlNode.HasChildNodes)
            {
                XmlDocumentFragment xmlDocumentFragment = xmlDocument.CreateDocumentFragment();
                xmlDocumentFragment.InnerXml = h.a(1650492572);
                xmlNode.AppendChild(xmlDocumentFragment);
            }
            else
            {
                XmlDocumentFragment xmlDocumentFragment1 = xmlDocument.CreateDocumentFragment();
                xmlDocumentFragment1.InnerXml = h.a(1650493215);
                documentElement.AppendChild(xmlDocumentFragment1);
            }
            // The whole document, including the appended fragment, is serialized through an
            // XmlTextWriter into the returned string.
            StringWriter stringWriter = new StringWriter();
            using (XmlTextWriter xmlTextWriter = new XmlTextWriter(stringWriter))
            {
                xmlDocument.WriteTo(xmlTextWriter);
                return stringWriter.ToString();
            }
        }

        /// <summary>
        /// Stores Content as one UTF-8 text entry named SourceFileName inside TargetZipFile. The
        /// finally block disposes the archive even when Save throws. Failures reach the caller as
        /// exceptions, so a returned value is always true.
        /// </summary>
        public Boolean CompressCFDI(String SourceFileName, String Content, String TargetZipFile)
        {
            ZipFile zipFile = new ZipFile();
            try
            {
                ZipEntry zipEntry = zipFile.AddEntry(SourceFileName, Content, Encoding.UTF8);
                zipFile.Save(TargetZipFile);
            }
            finally
            {
                zipFile.Dispose();
            }
            return true;
        }

        /// <summary>
        /// Returns the name of the extracted entry, or an empty string when the archive has no
        /// entries.
        /// </summary>
        public String DecompressCFDI(String SourceZIPFile)
        {
            ZipFile zipFile = ZipFile.Read(SourceZIPFile);
            String fileName = String.Empty;
            try
            {
                if (zipFile.Entries.Count > 0)
                {
                    // The unconditional break means only the first entry is checked and extracted.
                    foreach (ZipEntry entry in zipFile.Entries)
                    {
                        fileName = entry.FileName;
                        // The entry path is checked against the current working directory before
                        // extraction. An entry such as "../x.xml" is rejected with an IOException
                        // instead of being written.
                        if (!CFD3.IsWithinFolder(Directory.GetCurrentDirectory(), fileName))
                        {
                            throw new IOException(String.Format("The zip entry '{0}' resolves outside the extraction folder.", fileName));
                        }
                        entry.Extract(ExtractExistingFileAction.OverwriteSilently);
                        break;
                    }
                }
            }
            finally
            {
                zipFile.Dispose();
            }
            return fileName;
        }

        /// <summary>
        /// Resolves both paths to absolute form and accepts the entry only if its resolved path
        /// still starts with the base folder. For example, base "/data" becomes "/data/", and
        /// "a/../../x" resolves to "/x", so the result is false.
        /// </summary>
        private static Boolean IsWithinFolder(String baseFolder, String entryName)
        {
            String basePath = Path.GetFullPath(baseFolder);
            // The trailing separator stops a sibling such as "/data2/f" from matching the prefix
            // "/data".
            if (!basePath.EndsWith(Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal))
            {
                basePath += Path.DirectorySeparatorChar;
            }
            // If entryName is already absolute, Path.Combine returns it unchanged, and the prefix
            // test then checks that absolute path directly.
            String targetPath = Path.GetFullPath(Path.Combine(basePath, entryName));
            return targetPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Matches the RemoteCertificateValidationCallback signature and accepts a server
        /// certificate only when the SSL policy check reported no errors.
        /// </summary>
        private static Boolean ValidateServerCertificate(Object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        /// <summary>
        /// ASCII turns any character outside 0–127 into '?' before encoding. For example, "Ab"
        /// gives bytes 65 and 98 and then "QWI=".
        /// </summary>
        public static String EncodeTo64(String toEncode)
        {
            Encoding aSCII = Encoding.ASCII;
            return CFD3.EncodeTo64(aSCII.GetBytes(toEncode));
        }

        /// <summary>
        /// Standard Base64 with '=' padding and no line breaks.
        /// </summary>
        public static String EncodeTo64(Byte[] toEncodeAsBytes)
        {
            return Convert.ToBase64String(toEncodeAsBytes);
        }
    }
}
