/*
 * Drives a hidden-to-the-user, automatic e-signature login in an embedded web browser and hands
 * the logged-in browser back to the caller. Load fetches the stored signature data, writes its
 * certificate and key files to disk and opens the portal. Each completed page is mapped by its URL
 * to a step number, and a one-shot timer then runs that step: press the e-signature button, fill
 * and submit the login form, or publish the browser and close. A second 5-second timer closes the
 * form if the page does not advance in time, and closing always stops both timers and deletes the
 * written files. Callers read WebBrowserSAT, which is set only on success, and ErrorMessage, which
 * holds the last failure.
 */
using System;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using DevExpress.XtraSplashScreen;
using System.IO;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
namespace AuditaNET.Forms.SATProcess
{
    public partial class xANC100012 : Form
    {
        #region Propiedades
        /// <summary>
        /// Assigned only by step 3; stays null when the login fails or the form closes early.
        /// </summary>
        public WebBrowser WebBrowserSAT { get; set; }
        /// <summary>
        /// Each failure path prefixes its method name, and DeleteCerKey can overwrite an earlier
        /// message during closing.
        /// </summary>
        public string ErrorMessage { get; set; }
        public int AttemptLogin { get; set; }
        /// <summary>
        /// True while a file path is being pasted, so a WaitTimer tick during that time sends
        /// Escape before closing; set false once the form is submitted.
        /// </summary>
        public bool PastingPath { get; set; }
        #endregion
        #region Constructor
        public xANC100012()
        {
            InitializeComponent();
        }
        #endregion

        #region Variables Globales
        private string PortalSAT = "https://portalcfdi.facturaelectronica.sat.gob.mx";
        private string PortalSATcontrasena = "https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon";
        private string PortalSATeFirma = "https://cfdiau.sat.gob.mx/nidp/app/login?id=SATx509Custom";
        private string PortalSATsesion = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
        /// <summary>
        /// Filled by DownloadCerKey and the stored signature data; empty paths make DeleteCerKey
        /// skip the delete.
        /// </summary>
        private string CertificatePath = string.Empty, KeyPath = string.Empty, Password = string.Empty;
        /// <summary>
        /// Login holds the result of eFirmaLogin; SesionPage marks that one unrecognised page after
        /// login has already been tolerated.
        /// </summary>
        private bool Login = false, SesionPage = false;
        /// <summary>
        /// Step codes: -1 error, 0 unrecognised page after login, 1 password login page, 2
        /// e-signature page, 3 session page. PreviousStep starts at -1, so the first page can never
        /// match it.
        /// </summary>
        private int StepNumber, PreviousStep = -1;
        /// <summary>
        /// One-shot delay timer; sleep_Tick stops it first, so each Start runs exactly one step.
        /// </summary>
        private readonly System.Windows.Forms.Timer sleep = new System.Windows.Forms.Timer();
        /// <summary>
        /// Watchdog for the login form; any completed document stops it.
        /// </summary>
        private readonly System.Windows.Forms.Timer WaitTimer = new System.Windows.Forms.Timer();
        #endregion

        #region Eventos
        private void frmSATBrowser_Load(object sender, EventArgs e)
        {
            try
            {
                // Configurar eventos
                sleep.Tick += new EventHandler(this.sleep_Tick);
                // Five seconds without a new completed document while this timer runs ends the
                // login with an error.
                WaitTimer.Interval = 5000;
                WaitTimer.Tick += new EventHandler(this.WaitTimer_Tick);
                // Obtener FIEL
                CLS_FielTemporalInfo StorageFiel = null;
                try
                {
                    StorageFiel = new CLS_FielTemporal_BAL().GetFIELInfo();
                }
                catch
                {
                    // Replaces whatever the lookup threw with a fixed message, which the outer
                    // catch prefixes.
                    throw new Exception("No fue posible obtener la FIEL");
                }

                //Descargar archivos de la FIEL
                if (StorageFiel != null)
                {
                    Password = StorageFiel.ClavePrivada;
                    // The private-key password is taken before the files are written, so it is set
                    // even when the download then fails.
                    if (!DownloadCerKey(StorageFiel))
                    {
                        throw new Exception("No fue posible obtener los archivos necesarios para el inicio de sesión (.cer, .key)");
                    }
                }
                else
                {
                    throw new Exception("No fue posible obtener la FIEL");
                }

                // Abrir el portal del SAT
                SATwebBrowser.ScriptErrorsSuppressed = true;
                SATwebBrowser.Navigate(PortalSAT);

            }
            catch (Exception ex)
            {
                // Failures here are not closed directly: StepNumber -1 with a 1 ms interval makes
                // the first sleep tick fall into its default case and close the form.
                ErrorMessage = string.Format("frmSATBrowser_Load: {0}", ex.Message);
                StepNumber = -1;
                sleep.Interval = 1;
                sleep.Start();
            }
        }
        private void SATwebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (SATwebBrowser.Document != null)
                {
                    WaitTimer.Stop();
                    // The login pages are matched by substring, so query strings after the known
                    // prefix still match; the session page below needs an exact match, including
                    // the trailing slash.
                    if (e.Url.ToString().Contains(PortalSATcontrasena))
                    {
                        StepNumber = 1;
                        sleep.Interval = 1000;
                        sleep.Start();
                    }
                    else if (e.Url.ToString().Contains(PortalSATeFirma))
                    {
                        StepNumber = 2;
                        sleep.Interval = 1000;
                        sleep.Start();
                    }
                    else if (e.Url.ToString().Equals(PortalSATsesion))
                    {
                        StepNumber = 3;
                        sleep.Interval = 1000;
                        sleep.Start();
                    }
                    else
                    {
                        // An unrecognised page is an error unless a login was already submitted
                        // and no such page has been seen yet. The throw skips the repeat check
                        // below, and the catch closes the form.
                        if (!Login || SesionPage)
                        {
                            StepNumber = -1;
                            sleep.Interval = 1000;
                            sleep.Start();
                            throw new Exception("No se ha podido iniciar sesión [!Login || SesionPage]");
                        }

                        // Accepts one intermediate page after submitting: StepNumber becomes 0 and
                        // no step is scheduled, so the form waits for the next document or for
                        // WaitTimer.
                        if (Login)
                        {
                            SesionPage = true;
                            StepNumber = 0;
                        }
                    }

                    // Catches pages that do not advance. Example: the e-signature page loads, step
                    // 2 runs, and the same page loads again. StepNumber is 2 both times, so the
                    // pending step is cancelled and the form closes with an error.
                    if (PreviousStep == StepNumber)
                    {
                        sleep.Stop();
                        StepNumber = -1;
                        throw new Exception("No se ha podido iniciar sesión [PreviousStep == StepNumber]");
                    }
                    PreviousStep = StepNumber;
                }
            }
            catch (Exception ex)
            {
                ErrorMessage = string.Format("SATwebBrowser_DocumentCompleted: {0}", ex.Message);
                this.Close();
            }
        }
        private void sleep_Tick(object sender, EventArgs e)
        {
            try
            {
                this.sleep.Stop();
                switch (StepNumber)
                {
                    case 1:
                        // Clicks the element that opens the e-signature login, which in turn
                        // triggers the step 2 page.
                        SATwebBrowser.Document.GetElementById("buttonFiel").InvokeMember("Click");
                        break;

                    case 2:
                        this.Focus();
                        // eFirmaLogin returns false when a field stays empty, and the form closes.
                        // If it throws, the catch below records "sleep_Tick: Login_eFirmaSAT: ..."
                        // and closes.
                        Login = eFirmaLogin(this.SATwebBrowser, this.CertificatePath, this.KeyPath, this.Password);
                        if (!Login)
                        {
                            this.Close();
                        }
                        break;

                    case 3:
                        this.WebBrowserSAT = this.SATwebBrowser;
                        this.Close();
                        break;

                    default:
                        this.Close();
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorMessage = string.Format("sleep_Tick: {0}", ex.Message);
                this.Close();
            }
        }
        /// <summary>
        /// Runs only if a paste or the form submission stalls for 5 seconds. It always ends the
        /// login; the two Escape presses are sent only while a path is being pasted.
        /// </summary>
        private void WaitTimer_Tick(object sender, EventArgs e)
        {
            if (PastingPath)
            {
                this.Focus();
                SendKeys.Send("{ESC}");
                this.Focus();
                SendKeys.Send("{ESC}");
            }

            ErrorMessage = "WaitTimer_Tick: Error al iniciar sesión";
            this.Close();
        }
        private void xANC100012_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The timers are stopped first so that no late tick acts on a closing form, and then
            // the written certificate and key files are removed.
            WaitTimer.Stop();
            sleep.Stop();
            DeleteCerKey();
        }
        #endregion

        #region Métodos
        /// <summary>
        /// Fills the login form in a fixed order: key file, certificate file, password, then
        /// submit. It returns false as soon as a field reads back empty. Checks and DOM errors are
        /// rethrown with a "Login_eFirmaSAT:" prefix.
        /// </summary>
        private bool eFirmaLogin(WebBrowser pSATWebBrowser, string pCertificatePath, string pKeyPath, string pPassword)
        {
            var splashManager = new SplashScreenManager(this, typeof(WaitForm1), false, false);
            try
            {
                // Validar existencia de archivos
                if (!File.Exists(pCertificatePath))
                {
                    throw new Exception(string.Format("No existe el cerificado en la ruta: {0}", pCertificatePath));
                }
                if (!File.Exists(pKeyPath))
                {
                    throw new Exception(string.Format("No existe la clave privada en la ruta: {0}", pKeyPath));
                }
                // A null password would throw on Trim here, and that exception is also rewrapped
                // by the catch below.
                if (string.IsNullOrEmpty(pPassword.Trim()))
                {
                    throw new Exception("No se ha especificado la contraseña de clave privada");
                }

                // The comparison is case-insensitive through ToUpper, so "a.cer" and "A.CER" both
                // pass. A file with no extension gives an empty string and is rejected.
                if (Path.GetExtension(pCertificatePath).ToString().ToUpper() != ".CER")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.cer");
                }
                if (Path.GetExtension(pKeyPath).ToString().ToUpper() != ".KEY")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.key");
                }

                //Pasar Key
                pSATWebBrowser.Focus();
                // Makes the file input visible and focuses it. Keystrokes then type a run of
                // spaces, wait one second, and paste the key path from the clipboard. WaitTimer
                // guards the blocking Enter press that follows.
                pSATWebBrowser.Document.GetElementById("filePrivateKey").Style = "display: visible";
                this.Focus();
                pSATWebBrowser.Document.GetElementById("filePrivateKey").Focus();
                SendKeys.Send("                                                  ");
                System.Threading.Thread.Sleep(1000);
                Clipboard.SetText(pKeyPath);
                SendKeys.Send("^V");
                PastingPath = true;
                WaitTimer.Start();
                SendKeys.SendWait("{ENTER}");
                WaitTimer.Stop();
                // The input's value attribute is read back to confirm the path was accepted; an
                // empty value aborts the login.
                if (string.IsNullOrEmpty(pSATWebBrowser.Document.GetElementById("filePrivateKey").GetAttribute("value").ToString().Trim()))
                {
                    return false;
                }

                //Pasar Certificado
                pSATWebBrowser.Document.GetElementById("fileCertificate").Style = "display: visible";
                this.Focus();
                pSATWebBrowser.Document.GetElementById("fileCertificate").Focus();
                SendKeys.Send("                                                  ");
                System.Threading.Thread.Sleep(1000);
                Clipboard.SetText(pCertificatePath);
                SendKeys.Send("^V");
                PastingPath = true;
                WaitTimer.Start();
                SendKeys.SendWait("{ENTER}");
                WaitTimer.Stop();

                if (string.IsNullOrEmpty(pSATWebBrowser.Document.GetElementById("fileCertificate").GetAttribute("value").ToString().Trim()))
                {
                    return false;
                }

                System.Threading.Thread.Sleep(1000);
                // The password is written straight into the value attribute rather than typed.
                pSATWebBrowser.Document.GetElementById("privateKeyPassword").SetAttribute("value", pPassword);

                if (string.IsNullOrEmpty(pSATWebBrowser.Document.GetElementById("privateKeyPassword").GetAttribute("value").ToString().Trim()))
                {
                    return false;
                }

                // Pending messages are processed and the method waits a second before the submit
                // click. WaitTimer is then restarted, so the next document must arrive within 5
                // seconds or the form closes.
                System.Windows.Forms.Application.DoEvents();
                System.Threading.Thread.Sleep(1000);
                pSATWebBrowser.Document.GetElementById("submit").InvokeMember("Click");
                PastingPath = false;
                WaitTimer.Start();
                return true;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Login_eFirmaSAT: {0}", ex.Message));
            }
            finally
            {
                if (splashManager.IsSplashFormVisible)
                {
                    splashManager.CloseWaitForm();
                }
            }
        }
        /// <summary>
        /// The Fiel argument is not read; the data comes from a fresh GetFiel call. Any exception,
        /// or a null result, becomes false, which Load turns into its own error.
        /// </summary>
        private bool DownloadCerKey(CLS_FielTemporalInfo Fiel)
        {
            try
            {
                // Obtener FIEL
                CLS_FIEL_Info StorageFiel = new CLS_FIEL_BAL("").GetFiel();
                if (StorageFiel == null)
                {
                    return false;
                }

                // Guardar archivos físicos
                StorageFiel.SaveToDisk();
                CertificatePath = StorageFiel.CerFilePath;
                KeyPath = StorageFiel.KeyFilePath;
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Safe to call when nothing was downloaded, because empty or missing paths are skipped. A
        /// delete error is stored in ErrorMessage and replaces any earlier message.
        /// </summary>
        private void DeleteCerKey()
        {
            try
            {
                if (!string.IsNullOrEmpty(CertificatePath) && File.Exists(CertificatePath))
                {
                    File.Delete(CertificatePath);
                }
                if (!string.IsNullOrEmpty(KeyPath) && File.Exists(KeyPath))
                {
                    File.Delete(KeyPath);
                }
            }
            catch (Exception ex)
            {
                ErrorMessage = string.Format("DeleteCerKey: {0}", ex.Message);
            }
        }
        #endregion
    }
}
