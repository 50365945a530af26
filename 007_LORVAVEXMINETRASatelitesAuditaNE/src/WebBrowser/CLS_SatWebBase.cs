/*
 * Loads a FIEL record, copies its certificate and key attachments to local files, and logs into a
 * web page by signing a string with that key and having an injected script submit it. The shared
 * state is the FielConfig field. Start fills it. DownloadCerKey sets its two file paths.
 * EFirmaLogin reads the paths, password and RFC from it. So it must be set before either helper
 * runs. All waiting happens on the calling thread by pumping messages with Application.DoEvents,
 * which the browser needs in order to load pages.
 */
using Ionic.Zip;
using mshtml;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.GLOBAL;
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.WebBrowser
{
    /// <summary>
    /// Subclasses supply the DocumentCompleted handler and the Start overload that takes a config;
    /// this base class adds the FIEL loading, the file copy and the signed login.
    /// </summary>
    public abstract class CLS_SatWebBase : CLS_WebBrowser
    {
        #region Variables
        /// <summary>
        /// Defaults to the system connection string; DownloadCerKey passes it to both of its
        /// data-access objects, so it must be set before that call to read from another database.
        /// </summary>
        public string ConnectionString { get; set; } = CONFIG.SystemConnectionString;

        /// <summary>
        /// Null until Start or a subclass assigns it; DownloadCerKey and both EFirmaLogin overloads
        /// dereference it without a null check.
        /// </summary>
        protected CLS_FielTemporalInfo FielConfig;
        #endregion

        #region Constructor
        public CLS_SatWebBase() : base() { }
        public CLS_SatWebBase(System.Windows.Forms.WebBrowser webBrowser) : base(webBrowser) { }
        #endregion

        #region Propertirs
        public bool OnlySearch { get; set; } = false;
        public int TimeOut { get; set; } = 0;
        #endregion

        #region Methods
        protected abstract override void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e);

        /// <summary>
        /// Esta sobre carga especifica que no contiene parametros y se pudiera conectar a una clase de tipo DAL
        /// </summary>
        public void Start()
        {
            // The result is stored in the field before the overload runs, so the overload and the
            // later helpers work on the same object.
            FielConfig = new CLS_FielTemporal_BAL().GetFIELInfo();
            if (FielConfig != null)
                Start(this.FielConfig);
            else
                throw new Exception("No se tiene configurado la fiel");
        }
        public abstract void Start(CLS_FielTemporalInfo FielConfig);
        /// <summary>
        /// Declared without override, so it hides the base virtual method; it only forwards to the
        /// base, which sets IsFinished, raises OnFinished and disposes or detaches the browser.
        /// </summary>
        protected void ProcessFinished()
        {
            base.ProcessFinished();
        }
        #endregion

        /// <summary>
        /// Writes the record's certificate and private key attachments to files under the Temp
        /// folder and stores those paths on the FielConfig field, not on the parameter, whose Id
        /// only selects the record. Any exception, such as a missing book or attachment, gives
        /// false, so callers must check the result before EFirmaLogin, which requires both files to
        /// exist.
        /// </summary>
        protected bool DownloadCerKey(CLS_FielTemporalInfo Fiel)
        {
            try
            {
                // The folder is relative to the process's current directory, so changing the
                // directory elsewhere moves where the files land.
                string sTempPath = System.IO.Path.Combine(System.Environment.CurrentDirectory, "Temp");
                if (!System.IO.Directory.Exists(sTempPath)) { System.IO.Directory.CreateDirectory(sTempPath); }

                CLS_Book _Book = new CLS_Book() { ConnectionString = this.ConnectionString };
                CLS_BookInfo BookInfo = new CLS_BookInfo();
                // The attachment lookups need this book's Id; if GetBook returns null, the next
                // line throws and the method returns false.
                BookInfo = _Book.GetBook("Aud_FielTemporal");
                CLS_FileFieldAttachmentBAL _FileFieldAttachmentBAL = new CLS_FileFieldAttachmentBAL() { ConnectionString = this.ConnectionString };
                //Archivo Certificado .cer
                string sCertificado = _FileFieldAttachmentBAL.GetFileName(BookInfo.Id, "E", Fiel.Id, "RutaCertificado");
                // The name and the bytes come from two separate calls keyed by the same book,
                // record and field name.
                Byte[] _Certificado = _FileFieldAttachmentBAL.GetFileData(BookInfo.Id, "E", Fiel.Id, "RutaCertificado");
                // The stored file name is kept as is, so its extension decides whether EFirmaLogin
                // later accepts it as a .cer file.
                FielConfig.RutaCertificado = System.IO.Path.Combine(sTempPath, sCertificado);
                CLS_FileAccess.WriteFile(FielConfig.RutaCertificado, _Certificado);
                // Llave Privada  .key
                string sClavePrivada= _FileFieldAttachmentBAL.GetFileName(BookInfo.Id, "E", Fiel.Id, "RutaKey");
                Byte[] _ClavePrivada = _FileFieldAttachmentBAL.GetFileData(BookInfo.Id, "E", Fiel.Id, "RutaKey");
                // As with the certificate, the stored name's extension must be .key for
                // EFirmaLogin to accept it.
                FielConfig.RutaKey = System.IO.Path.Combine(sTempPath, sClavePrivada);
                CLS_FileAccess.WriteFile(FielConfig.RutaKey, _ClavePrivada);

                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Reads the whole file with one Read into an array sized from the stream length; the cast
        /// of Length to int means the file must fit in an int-sized array.
        /// </summary>
        public static Byte[] ReadFile(String fileName)
        {
            System.IO.FileStream f = new System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read);

            int size = (int)f.Length;
            Byte[] data = new Byte[size];

            size = f.Read(data, 0, size);
            
            f.Close();

            return data; 
        }

        /// <summary>
        /// Pumps messages until the page loaded after the form submit replaces the given document,
        /// or 10 seconds pass.
        /// </summary>
        private void WaitForSubmittedPage(HtmlDocument previousDocument)
        {
            DateTime limit = DateTime.Now.AddSeconds(10);
            // Keeps waiting while there is no document, the old document is still shown, or the
            // new one is not Complete. Checks repeat every 50 ms. On timeout it returns without
            // error, so the caller reads whatever document is current.
            while (DateTime.Now < limit
                && (HideWebBrowser.Document == null
                    || HideWebBrowser.Document == previousDocument
                    || HideWebBrowser.ReadyState != WebBrowserReadyState.Complete))
            {
                // The browser loads the submitted page on this same thread, so without DoEvents
                // the document would never change.
                Application.DoEvents();
                Thread.Sleep(50);
            }
        }

        #region e.FIRMA
        /// <summary>
        /// Iniciar sesión con EFirma
        /// </summary>
        protected void EFirmaLogin()
        {
            // Validation runs before any page access: both files must exist, the password and RFC
            // must be non-blank, and the extensions must be .cer and .key, compared
            // case-insensitively through ToUpper. A null password or RFC makes Trim throw a
            // NullReferenceException, which the catch below wraps like the other errors.
            try
            {
                if (!System.IO.File.Exists(FielConfig.RutaCertificado))
                {
                    throw new Exception(string.Format("No existe el certificado en la ruta: {0}", FielConfig.RutaCertificado));
                }

                if (!System.IO.File.Exists(FielConfig.RutaKey))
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

                if (System.IO.Path.GetExtension(FielConfig.RutaCertificado).ToString().ToUpper() != ".CER")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.cer");
                }

                if (System.IO.Path.GetExtension(FielConfig.RutaKey).ToString().ToUpper() != ".KEY")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.key");
                }

                // The certificate is loaded from the file bytes; only its serial number and expiry
                // date are used.
                X509Certificate2 certificado = new X509Certificate2();
                Byte[] _Certificado = ReadFile(FielConfig.RutaCertificado);
                certificado.Import(_Certificado);

                var SerialNumber = certificado.SerialNumber;
                // GetSerialNumber returns the serial bytes in little-endian order. Each byte is
                // read as an ASCII character (bytes above 0x7F become '?') and the string is
                // reversed. For example, bytes 0x33 0x32 0x31 read as "321" and give "123".
                string asciiString = Encoding.ASCII.GetString(certificado.GetSerialNumber());
                string no = "";
                foreach (var c in asciiString.ToString()) no = c + no;

                // Pumps messages for up to 10 seconds for tokenuuid and returns silently on
                // timeout, hence the null check that follows.
                WaitForLoad("tokenuuid", 10);

                if (GetElementById("tokenuuid") == null)
                {
                    throw new Exception("No se logro cargar la pagina del login por efirma.");
                }



                string TokenUUID = HideWebBrowser.Document.GetElementById("tokenuuid").GetAttribute("value");

                // The original string joins token, RFC and serial with pipes; for example, token
                // t1, RFC R1 and serial 123 give "t1|R1|123".
                string co = string.Format("{0}|{1}|{2}", TokenUUID, FielConfig.RFC, no);

                var OPSSLKEY = new CLS_Opensslkey();
                // Signs co with the key file and its password; the result is embedded in the
                // script below.
                string laFirma = OPSSLKEY.SignString(FielConfig.RutaKey, FielConfig.ClavePrivada, co);

                // The script sets the token field to Base64(Base64(co) + "#" + Base64(laFirma))
                // and submits certform. Base64 is not defined here, so the page must already
                // provide it. co and laFirma are placed unescaped inside double-quoted literals,
                // so they must not contain a double quote or backslash.
                string javaCode = "";
                javaCode += "function FirmaGenerica() {";
                javaCode += string.Format("    var co = \"{0}\";", co);
                javaCode += string.Format("    var laFirma = Base64.encode(\"{0}\");", laFirma);
                javaCode += string.Format("    var token = Base64.encode(Base64.encode(co) + \"#\" + laFirma);");
                javaCode += string.Format("    document.getElementById(\"token\").value = token;");
                javaCode += string.Format("    document.getElementById(\"certform\").submit();");
                javaCode += "}";

                // Appending the script to the page's first head element turns FirmaGenerica into a
                // global function that InvokeScript can call later, so the page must have a head
                // element.
                var head = HideWebBrowser.Document.GetElementsByTagName("head")[0];
                var scriptEl = HideWebBrowser.Document.CreateElement("script");
                // The script's type and text are set through the mshtml IHTMLScriptElement
                // interface of the new element.
                var element = (IHTMLScriptElement)scriptEl.DomElement;
                element.type = "text/javascript";
                element.text = javaCode;
                head.AppendChild(scriptEl);

                // The expiry string is in local time. Formatting with "U" converts it to universal
                // time, and Convert.ToDateTime parses that back with the current culture, so fecha
                // holds the UTC expiry.
                DateTime expirationDate = Convert.ToDateTime(certificado.GetExpirationDateString());
                string datef = expirationDate.ToString("U");

                DateTime fecha = Convert.ToDateTime(datef);
                // Two-digit year, month, day, hour, minute and second, twelve digits in all, then
                // Z; this goes into the fert field.
                string fSAT = string.Format("{0}Z",
                    fecha.ToString("yyMMddHHmmss")
                );

                // The UTC expiry is compared with local DateTime.Now, after the script is injected
                // but before anything is submitted.
                if (fecha < DateTime.Now)
                {
                    throw new Exception("No se puede iniciar sesión: E.FIRMA Vencida");
                }

                HideWebBrowser.Document.GetElementById("fert").SetAttribute("value", fSAT);
                // This call submits certform and navigation starts. The error div is read once the
                // response page has loaded.
                HtmlDocument previousDocument = HideWebBrowser.Document;
                HideWebBrowser.Document.InvokeScript("FirmaGenerica");
                WaitForSubmittedPage(previousDocument);

                // Only a divError whose HTML contains the revoked text fails the login; other
                // error text or a missing div falls through as success.
                var divError = HideWebBrowser.Document.GetElementById("divError");

                if (divError != null)
                {
                    if (divError.OuterHtml.Contains("E.FIRMA está revocada"))
                    {
                        throw new Exception("No se puede acceder al aplicativo porque su E.FIRMA está revocada.");
                    }
                }




                // The submitted page has already been waited for above; this still blocks the
                // thread for a fixed 5 seconds and then pumps messages once.
                System.Threading.Thread.Sleep(5000);
                Application.DoEvents();

                System.Console.WriteLine("Sesión iniciada correctamente");
            }
            catch (Exception ex)
            {
                // Every failure, the validation throws included, resurfaces as a new Exception
                // whose message is prefixed with Login_eFirmaSAT.
                throw new Exception(string.Format("Login_eFirmaSAT: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Iniciar sesión con EFirma
        /// </summary>
        protected void EFirmaLogin(CLS_BackgroundCallBack callback)
        {
            // Runs the same steps and checks as the overload without a callback, and fires a
            // SHOWLOADING progress event before each stage; with a null callback the events are
            // just skipped.
            try
            {
                if (callback != null) callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "validando firma...", MssgGral = "Por favor espere..." });


                if (!System.IO.File.Exists(FielConfig.RutaCertificado))
                {
                    throw new Exception(string.Format("No existe el certificado en la ruta: {0}", FielConfig.RutaCertificado));
                }

                if (!System.IO.File.Exists(FielConfig.RutaKey))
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

                if (System.IO.Path.GetExtension(FielConfig.RutaCertificado).ToString().ToUpper() != ".CER")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.cer");
                }

                if (System.IO.Path.GetExtension(FielConfig.RutaKey).ToString().ToUpper() != ".KEY")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.key");
                }

                if (callback != null) callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Obtener el numero de serie del certificado...", MssgGral = "Por favor espere..." });
                X509Certificate2 certificado = new X509Certificate2();
                Byte[] _Certificado = ReadFile(FielConfig.RutaCertificado);
                certificado.Import(_Certificado);

                var SerialNumber = certificado.SerialNumber;

                if (callback != null) callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Obtener la cadena del numero de serie del certificado...", MssgGral = "Por favor espere..." });
                // The same conversion as in the other overload: little-endian serial bytes are
                // read as ASCII and reversed into the serial string.
                string asciiString = Encoding.ASCII.GetString(certificado.GetSerialNumber());
                string no = "";
                foreach (var c in asciiString.ToString()) no = c + no;


                if (callback != null) callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Formar la cadena original con RFC, token uuid, y NumSerie...", MssgGral = "Por favor espere..." });

                WaitForLoad("tokenuuid", 10);
   

                if (GetElementById("tokenuuid") == null)
                {
                    throw new Exception("No se logro cargar la pagina del login por efirma.");
                }

                string TokenUUID = HideWebBrowser.Document.GetElementById("tokenuuid").GetAttribute("value");

                string co = string.Format("{0}|{1}|{2}", TokenUUID, FielConfig.RFC, no);

                if (callback != null) callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Obtener la firma de la cadena original formada...", MssgGral = "Por favor espere..." });
                var OPSSLKEY = new CLS_Opensslkey();
                string laFirma = OPSSLKEY.SignString(FielConfig.RutaKey, FielConfig.ClavePrivada, co);

                string javaCode = "";
                javaCode += "function FirmaGenerica() {";
                javaCode += string.Format("    var co = \"{0}\";", co);
                javaCode += string.Format("    var laFirma = Base64.encode(\"{0}\");", laFirma);
                javaCode += string.Format("    var token = Base64.encode(Base64.encode(co) + \"#\" + laFirma);");
                javaCode += string.Format("    document.getElementById(\"token\").value = token;");
                javaCode += string.Format("    document.getElementById(\"certform\").submit();");
                javaCode += "}";

                if (callback != null) callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Incrustar la función al documento web...", MssgGral = "Por favor espere..." });
                var head = HideWebBrowser.Document.GetElementsByTagName("head")[0];
                var scriptEl = HideWebBrowser.Document.CreateElement("script");
                var element = (IHTMLScriptElement)scriptEl.DomElement;
                element.type = "text/javascript";
                element.text = javaCode;
                head.AppendChild(scriptEl);

                if (callback != null) callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Tomar la hora en el formato que especifica SAT(Z al final, sin zona horaria)...", MssgGral = "Por favor espere..." });
                // The same round trip through universal time as above, so fecha is the UTC expiry
                // used for both fert and the expiry check.
                DateTime expirationDate = Convert.ToDateTime(certificado.GetExpirationDateString());
                string datef = expirationDate.ToString("U");

                DateTime fecha = Convert.ToDateTime(datef);
                string fSAT = string.Format("{0}Z",
                    fecha.ToString("yyMMddHHmmss")
                );

                if (callback != null) callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Verificamos si la fiel esta vencida...", MssgGral = "Por favor espere..." });
                if (fecha < DateTime.Now)
                {
                    throw new Exception("No se puede iniciar sesión: E.FIRMA Vencida");
                }

                HideWebBrowser.Document.GetElementById("fert").SetAttribute("value", fSAT);
                if (callback != null) callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Lanzar la función genérica creada...", MssgGral = "Por favor espere..." });
                HtmlDocument previousDocument = HideWebBrowser.Document;
                HideWebBrowser.Document.InvokeScript("FirmaGenerica");
                // Waits up to 10 seconds for the response page to replace the document captured
                // just before the script ran.
                WaitForSubmittedPage(previousDocument);

                if (callback != null) callback.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING", MssgDet = "Verificamos si marca error con la FIEL Revocada después de intentar iniciar sesión con e.Firma...", MssgGral = "Por favor espere..." });
                var divError = HideWebBrowser.Document.GetElementById("divError");

                if (divError != null)
                {
                    if (divError.OuterHtml.Contains("E.FIRMA está revocada"))
                    {
                        throw new Exception("No se puede acceder al aplicativo porque su E.FIRMA está revocada.");
                    }
                }

                // After the page wait, the thread still blocks for a fixed 5 seconds and then
                // pumps messages once.
                System.Threading.Thread.Sleep(5000);
                Application.DoEvents();

                System.Console.WriteLine("Sesión iniciada correctamente");
            }
            catch (Exception ex)
            {
                // The message gets the same Login_eFirmaSAT prefix as in the other overload, so
                // callers can handle both alike.
                throw new Exception(string.Format("Login_eFirmaSAT: {0}", ex.Message));
            }
        }
        #endregion
    }
}
