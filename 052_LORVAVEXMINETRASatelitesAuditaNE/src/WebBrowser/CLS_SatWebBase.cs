/*
 * Base for automations that drive SAT web pages in a hidden WebBrowser and sign in with an
 * e.firma, which is a certificate plus a private key. Start() loads the stored FIEL record into
 * FielConfig and hands that same object to the subclass's Start(FielConfig). DownloadCerKey can
 * then write the .cer and .key attachments to a Temp folder and store their paths back on
 * FielConfig. Both EFirmaLogin overloads validate those files and build the token|RFC|serial
 * string from the loaded login page. They sign it, inject a script that fills and submits the
 * certificate form, and check the response page for a revocation message.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using mshtml;
using System.IO;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using System.Security.Cryptography.X509Certificates;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.WebBrowser
{
    /// <summary>
    /// Web base para aplicaciones del SAT
    /// </summary>
    public abstract class CLS_SatWebBase : CLS_WebBrowser
    {
        #region Atributos
        /// <summary>
        /// Shared FIEL data for the current run: assigned by Start(), given certificate and key
        /// paths by DownloadCerKey, and read by both EFirmaLogin overloads for paths, password and
        /// RFC, so it must be set before either of those is called.
        /// </summary>
        protected CLS_FielTemporalInfo FielConfig;
        #endregion

        #region Propiedades
        /// <summary>
        /// Defaults to the system connection string from global configuration; DownloadCerKey
        /// passes it to the book and attachment business objects, so it has to be changed before
        /// that call to read elsewhere.
        /// </summary>
        public string ConnectionString { get; set; } = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
        #endregion

        #region Constructores
        /// <summary>
        /// Uses the base constructor that creates its own hidden browser, which ProcessFinished
        /// later disposes.
        /// </summary>
        public CLS_SatWebBase()
            : base()
        {
        }
        /// <summary>
        /// Wraps a browser supplied by the caller; ProcessFinished only detaches the
        /// DocumentCompleted handler from it instead of disposing it.
        /// </summary>
        public CLS_SatWebBase(System.Windows.Forms.WebBrowser webBrowser)
            : base(webBrowser)
        {
        }
        #endregion

        #region Propiedades
        /// <summary>
        /// Obtiene o establece si solo se realizará la búsqueda
        /// </summary>
        public bool OnlySearch { get; set; }
        /// <summary>
        /// Obtiene o establece el tiempo de espera que tendra esta actividad
        /// (en caso que el proceso sea muy largo, los procesos que se ven
        /// realentizados por el SAT)
        /// </summary>
        public int TimeOut { get; set; }
        #endregion

        #region Metodos

        #region Abstractos
        /// <summary>
        /// Evento que se lanza cuando el documento ha sido completado
        /// </summary>
        /// <param name="sender">explorador</param>
        /// <param name="e">evento del explorador</param>
        protected abstract override void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e);
        /// <summary>
        /// Inicia el proceso con Fiel Configurada
        /// </summary>
        public abstract void Start(CLS_FielTemporalInfo FielConfig);
        #endregion

        /// <summary>
        /// Inicia el proceso
        /// </summary>
        public void Start()
        {
            // Reads the stored FIEL configuration, keeps it in FielConfig and passes that same
            // object to the subclass overload; when none is configured it throws before the
            // subclass starts anything.
            CLS_FielTemporal_BAL FielBAL = new CLS_FielTemporal_BAL();
            FielConfig = FielBAL.GetFIELInfo();
            if (FielConfig != null)
                Start(FielConfig);
            else
                throw new Exception("No se tiene configurado la fiel");
        }

        /// <summary>
        /// Fuerza terminado el proceso
        /// </summary>
        protected void ProcessFinished()
        {
            // Forwards to the base implementation, which sets IsFinished, raises OnFinished and
            // then disposes an owned browser or unhooks a caller's one; this method hides the
            // virtual base method instead of overriding it, so calls made through a CLS_WebBrowser
            // reference go straight to the base.
            base.ProcessFinished();
        }
        /// <summary>
        /// Descarga los archivos .KEY y .CER del Binario hacia las rutas temporales
        /// </summary>
        /// <param name="Fiel">Informacion de la fiel</param>
        /// <returns>True = Correcto, False = Error</returns>
        protected bool DownloadCerKey(CLS_FielTemporalInfo Fiel)
        {
            // Any exception in the lookups or the file writes is swallowed and reported only as
            // false. The paths are written to the FielConfig field, not to the Fiel argument, so
            // the field must already be set, as Start does, while Fiel supplies only the record
            // Id.
            try
            {
                // The Temp folder sits under the process's current working directory rather than
                // the executable's folder, and it is created on first use.
                string TempPath = Path.Combine(Environment.CurrentDirectory, "Temp");
                if (!Directory.Exists(TempPath))
                {
                    Directory.CreateDirectory(TempPath);
                }
                CoreFoundation.eBook.BusinessLayer.CLS_Book BookBAL = new CoreFoundation.eBook.BusinessLayer.CLS_Book();
                BookBAL.ConnectionString = ConnectionString;
                CLS_BookInfo book = new CLS_BookInfo();
                // Both attachment lookups below are keyed by this book's Id, so this name must
                // match the book that stores the FIEL records.
                book = BookBAL.GetBook("Aud_FielTemporal");

                CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL AttachmentArchiveBAL = new CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL();
                AttachmentArchiveBAL.ConnectionString = ConnectionString;

                // Name and bytes of the certificate attachment are fetched separately with the
                // same key (book Id, "E", record Id, field name); the file keeps its stored name,
                // so that name must end in .cer for EFirmaLogin to accept it.
                string FileName = AttachmentArchiveBAL.GetFileName(book.Id, "E", Fiel.Id, "RutaCertificado");
                byte[] FilesData = AttachmentArchiveBAL.GetFileData(book.Id, "E", Fiel.Id, "RutaCertificado");

                FielConfig.RutaCertificado = Path.Combine(TempPath, FileName);
                CLS_FileAccess.WriteFile(FielConfig.RutaCertificado, FilesData);


                // Same lookup for the private key attachment, whose stored name must end in .key.
                string FileName2 = AttachmentArchiveBAL.GetFileName(book.Id, "E", Fiel.Id, "RutaKey");
                byte[] FilesData2 = AttachmentArchiveBAL.GetFileData(book.Id, "E", Fiel.Id, "RutaKey");

                FielConfig.RutaKey = Path.Combine(TempPath, FileName2);
                CLS_FileAccess.WriteFile(FielConfig.RutaKey, FilesData2);
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Lee el archivo archivo y lo almacena en un arreglo de bytes
        /// </summary>
        /// <param name="fileName">ruta del archivo</param>
        /// <returns></returns>
        public static byte[] ReadFile(string fileName)
        {
            // Opens the file read-only and reads it with a single Read call into an array sized to
            // the file length; a missing file throws from the FileStream constructor.
            FileStream fs = new FileStream(fileName,
              FileMode.Open, FileAccess.Read);
            int size = (int)fs.Length;
            byte[] data = new byte[size];
            size = fs.Read(data, 0, size);
            fs.Close();

            return data;
        }

        /// <summary>
        /// Pumps messages until the page loaded after the form submit replaces the given document,
        /// or 10 seconds pass.
        /// </summary>
        private void WaitForSubmittedPage(System.Windows.Forms.HtmlDocument previousDocument)
        {
            // The post-submit page gets ten seconds; on timeout the method returns quietly, and
            // the caller inspects whatever document is loaded at that point.
            DateTime limit = DateTime.Now.AddSeconds(10);
            // Keeps waiting while there is no document, the document is still the one captured
            // before the submit, or the new one is not fully loaded; the comparison with the old
            // document stops the wait from ending at once on the login page, which was already
            // complete.
            while (DateTime.Now < limit
                && (this.HideWebBrowser.Document == null
                    || this.HideWebBrowser.Document == previousDocument
                    || this.HideWebBrowser.ReadyState != WebBrowserReadyState.Complete))
            {
                // DoEvents lets the browser on this thread process the navigation, and the 50 ms
                // sleep spaces out the checks.
                System.Windows.Forms.Application.DoEvents();
                System.Threading.Thread.Sleep(50);
            }
        }

        /// <summary>
        /// Signs in on an e.firma login page that is already loaded in the hidden browser, using
        /// FielConfig; any failure is rethrown as a new exception that keeps only the original
        /// message, prefixed with Login_eFirmaSAT.
        /// </summary>
        protected void EFirmaLogin()
        {
            try
            {
                // These checks run before the page is touched: both files must exist, the password
                // and RFC must be non-blank, and the extensions must be .cer and .key in any
                // letter case; a null password or RFC throws from Trim and is wrapped by the catch
                // below.
                if (!File.Exists(FielConfig.RutaCertificado))
                {
                    throw new Exception(string.Format("No existe el certificado en la ruta: {0}", FielConfig.RutaCertificado));
                }
                if (!File.Exists(FielConfig.RutaKey))
                {
                    throw new Exception(string.Format("No existe la clave privada en la ruta: {0}", FielConfig.RutaKey));
                }
                if (string.IsNullOrEmpty(FielConfig.ClavePrivada.Trim()))
                {
                    throw new Exception("No se ha especificado la contraseña de clave privada");
                }
                if (string.IsNullOrEmpty(FielConfig.RFC.Trim()))
                {
                    throw new Exception("No se ha especificado el RFC");
                }
                if (Path.GetExtension(FielConfig.RutaCertificado).ToString().ToUpper() != ".CER")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.cer");
                }
                if (Path.GetExtension(FielConfig.RutaKey).ToString().ToUpper() != ".KEY")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.key");
                }


                System.Security.Cryptography.X509Certificates.X509Certificate2 CertificateSAT = new System.Security.Cryptography.X509Certificates.X509Certificate2();
                byte[] file = CLS_SatWebBase.ReadFile(FielConfig.RutaCertificado);
                CertificateSAT.Import(file);
                string serialNumber = CertificateSAT.SerialNumber;

                // GetSerialNumber returns the serial bytes least significant first, so they are
                // decoded as ASCII and the characters reversed to restore the stored order. For
                // example, stored bytes 0x31 0x32 come back as 0x32 0x31, decode to "21" and
                // reverse to "12".
                string serialText = System.Text.Encoding.ASCII.GetString(CertificateSAT.GetSerialNumber());
                string reverseSerialNumber = string.Empty;
                string numSerieCad2 = serialText.ToString();
                foreach (char c in numSerieCad2)
                {
                    reverseSerialNumber = string.Format("{0}{1}", c, reverseSerialNumber);
                }

                // Waits up to 10 seconds for the tokenuuid field; the wait ends silently on
                // timeout, so the null check below is what detects a page that never loaded.
                this.WaitForLoad("tokenuuid", 10);

                if (this.GetElementById("tokenuuid") == null)
                {
                    throw new Exception("No se logro cargar la pagina del login por efirma.");
                }


                string tokenValue = this.HideWebBrowser.Document.GetElementById("tokenuuid").GetAttribute("value");
                // The original string is token|RFC|serial, for example token T, RFC R and serial
                // 12 give T|R|12; it is then signed with the key file and its password.
                string cadena = string.Format("{0}|{1}|{2}", tokenValue, this.FielConfig.RFC, reverseSerialNumber);
                Classes.CLS_Opensslkey RsaKeyV = new Classes.CLS_Opensslkey();
                string cadena2firmada = RsaKeyV.SignString(this.FielConfig.RutaKey, this.FielConfig.ClavePrivada, cadena);
                // The script relies on a Base64 object defined by the login page itself. It sets
                // token to Base64(Base64(original string) + "#" + Base64(signature)), writes it
                // into the token field and submits certform.
                string functionGenerica = string.Empty;
                functionGenerica += "function FirmaGenerica() {";
                functionGenerica += string.Format("    var co = \"{0}\";", cadena);
                functionGenerica += string.Format("    var laFirma = Base64.encode(\"{0}\");", cadena2firmada);
                functionGenerica += string.Format("    var token = Base64.encode(Base64.encode(co) + \"#\" + laFirma);");
                functionGenerica += string.Format("    document.getElementById(\"token\").value = token;");
                functionGenerica += string.Format("    document.getElementById(\"certform\").submit();");
                functionGenerica += "}";
                // The script is appended to the first head element so that InvokeScript can later
                // find FirmaGenerica by name; a page without a head element makes the [0] index
                // throw.
                HtmlElement head = this.HideWebBrowser.Document.GetElementsByTagName("head")[0];
                HtmlElement scriptElement = this.HideWebBrowser.Document.CreateElement("script");
                IHTMLScriptElement element = (IHTMLScriptElement)scriptElement.DomElement;
                element.type = "text/javascript";
                element.text = functionGenerica;
                head.AppendChild(scriptElement);
                // The expiry string is parsed in local time, written with the universal "U" format
                // and parsed again, which turns it into the UTC clock time. yyMMddHHmmss plus Z
                // then gives twelve digits and a Z, so an expiry at 18:30:05 UTC ends in 183005Z.
                DateTime d = Convert.ToDateTime(CertificateSAT.GetExpirationDateString());
                DateTime time = Convert.ToDateTime(d.ToString("U"));
                string verfecha = string.Format("{0}Z", time.ToString("yyMMddHHmmss"));
                // An expired certificate throws here, after the script is injected but before fert
                // is set or anything is submitted.
                if (time < DateTime.Now)
                {
                    throw new Exception("No se puede iniciar sesión: E.FIRMA Vencida");
                }
                else
                {
                    this.HideWebBrowser.Document.GetElementById("fert").SetAttribute("value", verfecha);
                    // The document is captured before the script submits the form so
                    // WaitForSubmittedPage can tell when a different page has replaced it.
                    System.Windows.Forms.HtmlDocument previousDocument = this.HideWebBrowser.Document;
                    this.HideWebBrowser.Document.InvokeScript("FirmaGenerica");
                    // Checked once the response page of the submit has loaded.
                    WaitForSubmittedPage(previousDocument);
                    // Only a divError containing the revocation text is treated as a failure; any
                    // other content in that element lets the login continue.
                    System.Windows.Forms.HtmlElement divError = this.HideWebBrowser.Document.GetElementById("divError");
                    if (divError != null)
                    {
                        if (divError.OuterHtml.Contains("E.FIRMA está revocada"))
                        {
                            throw new Exception("No se puede acceder al aplicativo porque su E.FIRMA está revocada.");
                        }
                    }
                    // A fixed five-second pause followed by one DoEvents gives the signed-in page
                    // time before control returns to the caller.
                    System.Threading.Thread.Sleep(5000);
                    System.Windows.Forms.Application.DoEvents();

                    Console.WriteLine("Sesión iniciada correctamente");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Login_eFirmaSAT: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Runs the same sign-in steps as the overload above, but first fires a SHOWLOADING event
        /// with a progress message on the callback before each step; a null callback is allowed and
        /// only skips the reports.
        /// </summary>
        protected void EFirmaLogin(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundCallBack callback)
        {
            try
            {
                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "validando firma...",
                        MssgGral = "Por favor espere..."
                    });
                if (!File.Exists(FielConfig.RutaCertificado))
                {
                    throw new Exception(string.Format("No existe el certificado en la ruta: {0}", FielConfig.RutaCertificado));
                }
                if (!File.Exists(FielConfig.RutaKey))
                {
                    throw new Exception(string.Format("No existe la clave privada en la ruta: {0}", FielConfig.RutaKey));
                }
                if (string.IsNullOrEmpty(FielConfig.ClavePrivada.Trim()))
                {
                    throw new Exception("No se ha especificado la contraseña de clave privada");
                }
                if (string.IsNullOrEmpty(FielConfig.RFC.Trim()))
                {
                    throw new Exception("No se ha especificado el RFC");
                }
                if (Path.GetExtension(FielConfig.RutaCertificado).ToString().ToUpper() != ".CER")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.cer");
                }
                if (Path.GetExtension(FielConfig.RutaKey).ToString().ToUpper() != ".KEY")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.key");
                }

                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Obtener el numero de serie del certificado...",
                        MssgGral = "Por favor espere..."
                    });

                System.Security.Cryptography.X509Certificates.X509Certificate2 CertificateSAT = new System.Security.Cryptography.X509Certificates.X509Certificate2();
                byte[] file = CLS_SatWebBase.ReadFile(FielConfig.RutaCertificado);
                CertificateSAT.Import(file);
                string serialNumber = CertificateSAT.SerialNumber;

                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Obtener la cadena del numero de serie del certificado...",
                        MssgGral = "Por favor espere..."
                    });

                string serialText = System.Text.Encoding.ASCII.GetString(CertificateSAT.GetSerialNumber());
                string reverseSerialNumber = string.Empty;
                string numSerieCad2 = serialText.ToString();
                foreach (char c in numSerieCad2)
                {
                    reverseSerialNumber = string.Format("{0}{1}", c, reverseSerialNumber);
                }

                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Formar la cadena original con RFC, token uuid, y NumSerie...",
                        MssgGral = "Por favor espere..."
                    });

                // As in the other overload, a timeout here surfaces as the load error thrown just
                // below.
                this.WaitForLoad("tokenuuid", 10);

                if (this.GetElementById("tokenuuid") == null)
                {
                    throw new Exception("No se logro cargar la pagina del login por efirma.");
                }
                string tokenValue = this.HideWebBrowser.Document.GetElementById("tokenuuid").GetAttribute("value");
                string cadena = string.Format("{0}|{1}|{2}", tokenValue, this.FielConfig.RFC, reverseSerialNumber);

                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Obtener la firma de la cadena original formada...",
                        MssgGral = "Por favor espere..."
                    });

                Classes.CLS_Opensslkey RsaKeyV = new Classes.CLS_Opensslkey();
                string cadena2firmada = RsaKeyV.SignString(this.FielConfig.RutaKey, this.FielConfig.ClavePrivada, cadena);

                string functionGenerica = string.Empty;
                functionGenerica += "function FirmaGenerica() {";
                functionGenerica += string.Format("    var co = \"{0}\";", cadena);
                functionGenerica += string.Format("    var laFirma = Base64.encode(\"{0}\");", cadena2firmada);
                functionGenerica += string.Format("    var token = Base64.encode(Base64.encode(co) + \"#\" + laFirma);");
                functionGenerica += string.Format("    document.getElementById(\"token\").value = token;");
                functionGenerica += string.Format("    document.getElementById(\"certform\").submit();");
                functionGenerica += "}";

                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Incrustar la función al documento web...",
                        MssgGral = "Por favor espere..."
                    });
                HtmlElement head = this.HideWebBrowser.Document.GetElementsByTagName("head")[0];
                HtmlElement scriptElement = this.HideWebBrowser.Document.CreateElement("script");
                IHTMLScriptElement element = (IHTMLScriptElement)scriptElement.DomElement;
                element.type = "text/javascript";
                element.text = functionGenerica;
                head.AppendChild(scriptElement);

                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Tomar la hora en el formato que especifica SAT(Z al final, sin zona horaria)...",
                        MssgGral = "Por favor espere..."
                    });

                // Same UTC conversion and twelve-digit Z format as in the other overload.
                DateTime d = Convert.ToDateTime(CertificateSAT.GetExpirationDateString());
                DateTime time = Convert.ToDateTime(d.ToString("U"));
                string verfecha = string.Format("{0}Z", time.ToString("yyMMddHHmmss"));

                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Verificamos si la fiel esta vencida...",
                        MssgGral = "Por favor espere..."
                    });

                // Throwing here skips writing fert and submitting, so an expired certificate never
                // posts the form.
                if (time < DateTime.Now)
                {
                    throw new Exception("No se puede iniciar sesión: E.FIRMA Vencida");
                }

                this.HideWebBrowser.Document.GetElementById("fert").SetAttribute("value", verfecha);

                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Lanzar la función genérica creada...",
                        MssgGral = "Por favor espere..."
                    });

                // WaitForSubmittedPage compares against this document, captured just before the
                // script submits.
                System.Windows.Forms.HtmlDocument previousDocument = this.HideWebBrowser.Document;
                this.HideWebBrowser.Document.InvokeScript("FirmaGenerica");
                WaitForSubmittedPage(previousDocument);

                if (callback != null)
                    callback.FireEvent(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Verificamos si marca error con la FIEL Revocada después de intentar iniciar sesión con e.Firma...",
                        MssgGral = "Por favor espere..."
                    });

                // As above, only the revocation message inside divError becomes an exception.
                System.Windows.Forms.HtmlElement divError = this.HideWebBrowser.Document.GetElementById("divError");
                if (divError != null)
                {
                    if (divError.OuterHtml.Contains("E.FIRMA está revocada"))
                    {
                        throw new Exception("No se puede acceder al aplicativo porque su E.FIRMA está revocada.");
                    }
                }
                System.Threading.Thread.Sleep(5000);
                System.Windows.Forms.Application.DoEvents();

                Console.WriteLine("Sesión iniciada correctamente");

            }
            catch (Exception ex)
            {
                // Validation, browser and signing errors all come out as Login_eFirmaSAT: followed
                // by the original message.
                throw new Exception(string.Format("Login_eFirmaSAT: {0}", ex.Message));
            }
        }

        #endregion
    }
}
