/*
 * Drives an embedded browser through a certificate-based sign-in to the portal, with a wait splash
 * showing progress. On load, step 99 is set and the `sleep` timer fires once, which loads the
 * stored credentials, writes the .cer and .key files to disk and navigates to the portal. Each
 * completed page load maps its URL to a step number and restarts `sleep`, whose tick then acts on
 * that step: it clicks the certificate-login button, injects and runs a signing script, or hands
 * the browser to WebBrowserSAT and closes. StepNumber, PreviousStep, Login and SesionPage are
 * shared by the two handlers, and any failure sets ErrorMessage and closes the form. Closing
 * always deletes the key files, disposes the splash and stops the timers.
 */
using System;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using System.Security.Cryptography.X509Certificates;

namespace AuditaNET.Forms.SATProcess
{
    // Forma del Browser, donde se carga la página del SAT
    public partial class xANC100013 : Form
    {

        #region [ CONSTANTES ]

        // Enlace para ir al portal del SAT
        private string PortalSAT = "https://portalcfdi.facturaelectronica.sat.gob.mx";
        /// <summary>
        /// These addresses are matched against each completed navigation. The first two are matched
        /// with Contains and the session address by exact equality, so a URL with an extra path or
        /// query never counts as the session page.
        /// </summary>
        private string PortalSATcontrasena = "https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon";
        private string PortalSATeFirma = "https://cfdiau.sat.gob.mx/nidp/app/login?id=SATx509Custom";
        private string PortalSATsesion = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
        #endregion

        #region [ VARIABLES ]

        /// <summary>
        /// Current state read by sleep_Tick: 99 is the initial load, 1 the password-login page, 2
        /// the certificate-login page, 3 the session page and -1 failure, which falls to the
        /// default case and closes.
        /// </summary>
        private int StepNumber;
        /// <summary>
        /// Becomes true once eFirmaLogin returns. Together with SesionPage, it lets one
        /// unrecognized page load after sign-in pass without error.
        /// </summary>
        private bool Login;
        private bool SesionPage;
        // Almacena el .cer
        private string CertificatePath = string.Empty;
        // Almacena el .key
        private string KeyPath = string.Empty;
        // Contiene la contraseña de la clave privada
        private string Password = string.Empty;
        // Contiene el RFC
        private string RFC = string.Empty;
        /// <summary>
        /// Step held before the latest page load. DocumentCompleted treats a page that maps to the
        /// same step twice in a row as a failure.
        /// </summary>
        private int PreviousStep = -1;
        // Tiempo de respuesta para cada paso
        private Timer sleep = new Timer();
        // Tiempo máximo que tendrá el software para tratar de autentificar el usuario
        private Timer TimeForLogIn = new Timer();
        // Cuando no selecciona el archivo de certificado en el explorador de archivos 
        // la catcha de siguiente no se cierra.
        private Timer WaitTimer = new Timer();
        /// <summary>
        /// Created lazily by MessageToSplash and disposed and nulled by CloseSplash.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splash = null;
        /// <summary>
        /// Milliseconds accumulated by TimeForLogIn ticks.
        /// </summary>
        private int cont = 0;
        #endregion

        public xANC100013()
        {
            InitializeComponent();
        }


        // Carga de datos iniciales de la forma
        private void frmSATBrowser_Load(object sender, EventArgs e)
        {
            MessageToSplash("Iniciando sesión...", "");
            // A 100 ms first tick runs LoadData after the form starts showing. TimeForLogIn is
            // configured here but only started at step 2.
            StepNumber = 99;
            sleep.Tick += new EventHandler(sleep_Tick);
            sleep.Interval = 100;
            sleep.Start();
            TimeForLogIn.Tick += TimeForLogIn_Tick;
            TimeForLogIn.Interval = 1000;
        }

        #region [ NAVEGADOR ]
        /// <summary>
        /// Assigned only in step 3, so it stays null unless the session page was reached.
        /// </summary>
        public WebBrowser WebBrowserSAT
        {
            get;
            set;
        }

        /// <summary>
        /// Holds the failing method's name and the reason. Only the last assignment survives, so
        /// DeleteCerKey during closing can replace an earlier message.
        /// </summary>
        public string ErrorMessage
        {
            get;
            set;
        }

        public int AttemptLogin
        {
            get;
            set;
        }

        public bool PastingPath
        {
            get;
            set;
        }

        /// <summary>
        /// Each recognized page records the prior step and schedules `sleep`. The password page
        /// waits 5 s before its button is clicked; the others wait 1 s.
        /// </summary>
        private void SATwebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (SATwebBrowser.Document != null)
                {
                    if (e.Url.ToString().Contains(PortalSATcontrasena))
                    {
                        PreviousStep = StepNumber;
                        StepNumber = 1;
                        sleep.Interval = 5000;
                        sleep.Start();
                    }
                    else if (e.Url.ToString().Contains(PortalSATeFirma))
                    {
                        PreviousStep = StepNumber;
                        StepNumber = 2;
                        sleep.Interval = 1000;
                        sleep.Start();
                    }
                    else if (e.Url.ToString().Equals(PortalSATsesion))
                    {
                        PreviousStep = StepNumber;
                        StepNumber = 3;
                        sleep.Interval = 1000;
                        sleep.Start();
                    }
                    else if (Login && !SesionPage)
                    {
                        SesionPage = true;
                    }
                    else
                    {
                        // The failure branch sets -1 and throws, so the catch below closes the
                        // form.
                        StepNumber = -1;
                        sleep.Interval = 1000;
                        sleep.Start();
                        throw new Exception("No se ha podido iniciar sesión [!Login || SesionPage]");
                    }
                    // Example: the certificate page completes twice. The first load sets Previous
                    // 1 and Step 2; the second sets Previous 2 and Step 2. Because they are equal,
                    // the step is set to -1, and the already-started tick then hits the default
                    // case.
                    if (PreviousStep == StepNumber)
                    {
                        StepNumber = -1;
                        throw new Exception("No se ha podido iniciar sesión [PreviousStep == StepNumber]");
                    }
                }
            }
            catch (Exception ex)
            {
                // Every failure in this handler ends here: the message is recorded, the splash
                // shows the failure and the form closes.
                ErrorMessage = string.Format("SATwebBrowser_DocumentCompleted: {0}", ex.Message);
                MessageToSplash("Iniciando sesión...", "No se pudo iniciar sesión");
                Close();
            }
        }
        #endregion

        #region [ TIMERS ]
        private void TimeForLogIn_Tick(object sender, EventArgs e)
        {
            // Each tick adds 1000, so the equality is reached on the 90th tick, about 90 seconds
            // after step 2 started the timer.
            cont += 1000;
            //Cierre de la ventana suponiendo que no se realizó logueo en 90 segundos
            if (cont == 90000)
            {
                Close();
            }
        }
        private void sleep_Tick(object sender, EventArgs e)
        {
            try
            {
                // Stopping first makes each scheduled step run once. DocumentCompleted restarts
                // the timer when the next page loads.
                sleep.Stop();
                switch (StepNumber)
                {
                    case 1:
                        MessageToSplash("Iniciando sesión...", "Buscando sesión por e.Firma");
                        // Clicking the buttonFiel element moves the browser to the certificate
                        // page, whose load then sets step 2.
                        SATwebBrowser.Document.GetElementById("buttonFiel").InvokeMember("Click");
                        break;
                    case 2:
                        // Starts the 90-second watchdog that closes the form if sign-in does not
                        // finish.
                        TimeForLogIn.Start();
                        MessageToSplash("Iniciando sesión...", "Autentificando");
                        // Realiza prelogueo de la e.firma
                        Login = eFirmaLogin(SATwebBrowser, CertificatePath, KeyPath, Password, RFC);
                        if (!Login)
                        {
                            Close();
                        }
                        break;
                    case 3:
                        MessageToSplash("Iniciando sesión...", "Sesión iniciada correctamente");
                        // Hands the signed-in browser to callers through WebBrowserSAT before
                        // closing.
                        WebBrowserSAT = SATwebBrowser;
                        Close();
                        break;
                    case 99:
                        MessageToSplash("Iniciando sesión...", "Obteniendo datos de la FIEL");
                        // LoadData ends by navigating to the portal, and the resulting page load
                        // drives the next step.
                        LoadData();
                        break;
                    default:
                        MessageToSplash("Iniciando sesión...", "No se pudo iniciar sesión");
                        Close();
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorMessage = string.Format("sleep_Tick: {0}", ex.Message);
                MessageToSplash("Iniciando sesión...", "No se pudo iniciar sesión");
                Close();
            }
        }

        /// <summary>
        /// When PastingPath is set, focuses the form and sends Escape twice to dismiss an open
        /// dialog, then records an error and closes.
        /// </summary>
        private void WaitTimer_Tick(object sender, EventArgs e)
        {
            if (PastingPath)
            {
                Focus();
                SendKeys.Send("{ESC}");
                Focus();
                SendKeys.Send("{ESC}");
            }
            ErrorMessage = "WaitTimer_Tick: Error al iniciar sesión";
            Close();
        }

        #endregion

        #region [ LOGIN ]

        private void xANC100012_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Runs on every Close path, so the written .cer and .key files are removed before the
            // splash is disposed and the timers are stopped.
            DeleteCerKey();
            CloseSplash();
            TimeForLogIn.Stop();
            sleep.Stop();
        }

        #region [ eFirmaLogin ]
        /// <summary>
        /// Fills Password and RFC from the temporary FIEL record, writes the key files, then starts
        /// navigation. Any failure is rethrown with a "LoadData:" prefix for sleep_Tick to catch.
        /// </summary>
        private void LoadData()
        {
            try
            {
                CLS_FielTemporalInfo obj_FIELTemporal = null;
                try
                {
                    // Any error from the retrieval is replaced with one fixed message.
                    obj_FIELTemporal = new CLS_FielTemporal_BAL().GetFIELInfo();
                }
                catch
                {
                    throw new Exception("No fue posible obtener la FIEL");
                }
                if (obj_FIELTemporal != null)
                {
                    Password = obj_FIELTemporal.ClavePrivada;
                    RFC = obj_FIELTemporal.RFC;
                    // On success, DownloadCerKey sets CertificatePath and KeyPath, which
                    // eFirmaLogin and DeleteCerKey rely on.
                    if (!DownloadCerKey(obj_FIELTemporal))
                    {
                        throw new Exception("No fue posible obtener los archivos necesarios para el inicio de sesión (.cer, .key)");
                    }
                }
                else
                {
                    throw new Exception("No fue posible obtener la FIEL");
                }
                // Stops script errors on the portal pages from raising dialogs that would block
                // the automated steps.
                SATwebBrowser.ScriptErrorsSuppressed = true;
                SATwebBrowser.Navigate(PortalSAT);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("LoadData: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Validates the inputs, signs a uuid|RFC|serial string taken partly from the page, injects
        /// a script that encodes and submits it, then checks for a revocation message. Returns true
        /// or throws with a "Login_eFirmaSAT:" prefix.
        /// </summary>
        private bool eFirmaLogin(WebBrowser pSATWebBrowser, string pCertificatePath, string pKeyPath, string pPassword, string pRFC)
        {
            try
            {
                // Validaciones
                if (!System.IO.File.Exists(pCertificatePath))
                {
                    throw new Exception(string.Format("No existe el cerificado en la ruta: {0}", pCertificatePath));
                }

                if (!System.IO.File.Exists(pKeyPath))
                {
                    throw new Exception(string.Format("No existe la clave privada en la ruta: {0}", pKeyPath));
                }

                if (string.IsNullOrEmpty(pPassword.Trim()))
                {
                    throw new Exception("No se ha especificado la contraseña de clave privada");
                }

                if (string.IsNullOrEmpty(pRFC.Trim()))
                {
                    throw new Exception("No se ha especificado el RFC");
                }

                // Carga del certificado
                System.Security.Cryptography.X509Certificates.X509Certificate2 Certificate = new System.Security.Cryptography.X509Certificates.X509Certificate2();
                byte[] pbCertificate = ReadFile(pCertificatePath);
                Certificate.Import(pbCertificate);

                byte[] SerialNumber = Certificate.GetSerialNumber();
                // The serial bytes are read as ASCII characters. The loop below reverses their
                // order by prepending each one, so "321" becomes "123".
                string strSerialNumber = System.Text.Encoding.ASCII.GetString(SerialNumber);

                // El numero de serie esta en little endian, se debe convertir a big endian
                // para poder recibir el parametro correctamente
                string count = strSerialNumber.ToString();
                string finalString = string.Empty;
                foreach (char number in count)
                {
                    finalString = string.Format("{0}{1}", number, finalString);
                }

                // Carga del random unique identifier (uuid) desde el WebBrowser
                string valor_uuid = pSATWebBrowser.Document.GetElementById("tokenuuid").GetAttribute("value");
                // The string to sign joins the page's tokenuuid value, the RFC field and the
                // reversed serial, separated by pipes.
                string cadenaOriginal = string.Format("{0}|{1}|{2}", valor_uuid, RFC, finalString);

                // Signs the string with the private key file and its password. The result is
                // embedded as a literal in the script below.
                string sello = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Opensslkey().SignString(pKeyPath, pPassword, cadenaOriginal);

                // The injected FirmaGenerica relies on the page's own Base64 object and on the
                // token and certform elements. It sets token to Base64(Base64(co) + "#" +
                // Base64(sello)) and submits the form.
                string loginFunction = string.Empty;
                loginFunction += "function FirmaGenerica() {";
                loginFunction += string.Format("    var co = \"{0}\";", cadenaOriginal);
                loginFunction += string.Format("    var laFirma = Base64.encode(\"{0}\");", sello);
                loginFunction += string.Format("    var token = Base64.encode(Base64.encode(co) + \"#\" + laFirma);");
                loginFunction += string.Format("    document.getElementById(\"token\").value = token;");
                loginFunction += string.Format("    document.getElementById(\"certform\").submit();");
                loginFunction += "}";

                // The script is appended to the first head element through mshtml, so InvokeScript
                // can later call it by name.
                HtmlElement head = pSATWebBrowser.Document.GetElementsByTagName("head")[0];
                HtmlElement scriptEl = pSATWebBrowser.Document.CreateElement("script");
                mshtml.IHTMLScriptElement element = (mshtml.IHTMLScriptElement)scriptEl.DomElement;
                element.type = "text/javascript";
                element.text = loginFunction;
                head.AppendChild(scriptEl);

                // The expiration date is reformatted with "U" (universal full date/time) and
                // parsed again. It is then rendered as twelve yyMMddHHmmss digits followed by Z.
                DateTime expirationDate = Convert.ToDateTime(Certificate.GetExpirationDateString());
                DateTime expirationDateUTC = Convert.ToDateTime(expirationDate.ToString("U"));
                string vigencia = string.Format("{0}Z", expirationDateUTC.ToString("yyMMddHHmmss"));

                // The UTC expiration is compared with local Now, and an expired certificate stops
                // the sign-in before anything is submitted.
                if (expirationDateUTC < DateTime.Now)
                {
                    throw new Exception("No se puede iniciar sesión: E.FIRMA Vencida");
                }

                // The fert field must hold the expiration before FirmaGenerica submits the form.
                pSATWebBrowser.Document.GetElementById("fert").SetAttribute("value", vigencia);
                pSATWebBrowser.Document.InvokeScript("FirmaGenerica");

                // Trap if fiel is revoked
                HtmlElement errorDiv = pSATWebBrowser.Document.GetElementById("divError");
                if ((errorDiv != null) && (errorDiv.OuterHtml.Contains("E.FIRMA está revocada")))
                {
                    throw new Exception("No se puede acceder al aplicativo porque su E.FIRMA está revocada.");
                }

                return (true);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Login_eFirmaSAT: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Reads the whole file with a single Read of its full length, cast to int.
        /// </summary>
        internal static byte[] ReadFile(string fileName)
        {
            System.IO.FileStream f = new System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read);
            int size = (int)f.Length;
            byte[] data = new byte[size];
            size = f.Read(data, 0, size);
            f.Close();
            return data;
        }

        // Guarda en disco los certificados
        private bool DownloadCerKey(CLS_FielTemporalInfo Fiel)
        {
            try
            {
                // Obtains the FIEL, writes it to disk and takes the resulting file paths. A null
                // result or any exception returns false, which LoadData turns into an error.
                var obj_FielInfo = new ConnectorSATCore.CLS_FIEL_BAL("").GetFiel();

                if (obj_FielInfo == null)
                {
                    return (false);
                }
                obj_FielInfo.SaveToDisk();

                CertificatePath = obj_FielInfo.CerFilePath;
                KeyPath = obj_FielInfo.KeyFilePath;

                return true;
            }
            catch
            {
                return (false);
            }
        }

        // Borra del disco los certificados
        private void DeleteCerKey()
        {
            // Trata de eliminar los archivos en la carpeta temporal de mi PC
            try
            {
                // Each path is checked for empty and for existence, because closing can happen
                // before any file was written. Errors are stored, not thrown, since this runs
                // inside FormClosing.
                if (!string.IsNullOrEmpty(CertificatePath) && System.IO.File.Exists(CertificatePath))
                { 
                    System.IO.File.Delete(CertificatePath);
                }

                if (!string.IsNullOrEmpty(KeyPath) && System.IO.File.Exists(KeyPath))
                {
                    System.IO.File.Delete(KeyPath);
                }
            }
            catch (Exception ex)
            {
                ErrorMessage = string.Format("DeleteCerKey: {0}", ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Creates the splash once, shows it if hidden, then updates the caption and description on
        /// every call.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            // _Instancia si es null
            if (splash == null)
            {
                splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), false, false);
            }

            // _Muestro si no esta visible el splash
            if (!splash.IsSplashFormVisible)
                splash.ShowWaitForm();

            // _Seteo mensaje y descripcion
            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        private void CloseSplash()
        {
            // _Dispose SplashScreen
            if (splash != null)
            {
                if (splash.IsSplashFormVisible)
                    splash.CloseWaitForm();

                splash.Dispose();
                // Nulling the field lets a later MessageToSplash create a fresh splash instead of
                // using the disposed one.
                splash = null;
            }
        }
        #endregion 
    }
}
