/*
 * Drives a hidden WebBrowser through the SAT electronic-accounting portal. It signs in with the
 * taxpayer's e.FIRMA certificate, searches submitted accounting files by folio or by period
 * criteria, and gathers the result grid into a DataTable. It then downloads each listed zip and
 * imports the Balanza and Catálogo XML inside through the business layer. Sign-in is event driven:
 * IniteFirmaLogin loads the certificate, key and password into static fields, sets CurrentStep and
 * navigates, and DocumentCompleted events advance CurrentStep until a signing script is injected
 * and run. Search, DownloadFiles and Import read shared static state, and the last two report
 * progress through CLS_BackgroundCallBack events.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Net;
using System.Windows.Forms;
using mshtml;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using ClosedXML.Excel;
using System.IO;

namespace AuditaNET.Classes
{
   /// <summary>
   /// Holds the portal automation. Most members are static, so every instance shares one browser,
   /// one set of credentials and one set of search parameters. Creating an instance replaces the
   /// shared browser.
   /// </summary>
   public class CLS_SATContabilidadElectronica
    {

        /// <summary>
        /// Controles del sitio del SAT
        /// </summary>
        public class Controls
        {
            /// <summary>
            /// Id del control de No Folio
            /// </summary>
            public const string NoFolioId = "txtNoFolio";
            /// <summary>
            /// Name del control de No Folio
            /// </summary>
            public const string NoFolioName = "txtNoFolio";
            /// <summary>
            /// Id del RadioButton de No Folio
            /// </summary>
            public const string CHKNoFolioId = "rdoNoFolio";
            /// <summary>
            /// Name del RadioButton de No Folio
            /// </summary>
            public const string CHKNoFolioName = "radio";
            /// <summary>
            /// Id del RadioButton de Criterios
            /// </summary>
            public const string CHKCriteriosId = "rdoCriterios";
            /// <summary>
            /// Id del control Año
            /// </summary>
            public const string AnioId = "ddlAnio";
            /// <summary>
            /// Name del control Año
            /// </summary>
            public const string AnioName = "Anio";
            /// <summary>
            /// Id del control Mes Inicio
            /// </summary>
            public const string MesInicioId = "ddlMesInicio";
            /// <summary>
            /// Name del control Mes Inicio
            /// </summary>
            public const string MesInicioName = "MesInicio";
            /// <summary>
            /// Id del control Mes Fin
            /// </summary>
            public const string MesFinId = "ddlMesFin";
            /// <summary>
            /// Name del control Mes Fin
            /// </summary>
            public const string MesFinName = "MesFin";
            /// <summary>
            /// Id del control Motivo
            /// </summary>
            public const string MotivoId = "ddlMotivo";
            /// <summary>
            /// Name del control Motivo
            /// </summary>
            public const string MotivoName = "TipoPoliza";
            /// <summary>
            /// Id del control Tipo Archivo
            /// </summary>
            public const string TipoArchivoId = "ddlTipoArchivo";
            /// <summary>
            /// Name del control Tipo Archivo
            /// </summary>
            public const string TipoArchivoName = "TipoArchivo";
            /// <summary>
            /// Id del control Estatus
            /// </summary>
            public const string EstatusId = "ddlEstatus";
            /// <summary>
            /// Name del control Estatus
            /// </summary>
            public const string EstatusName = "Estatus";
            /// <summary>
            /// Id del control Tipo Envío
            /// </summary>
            public const string TipoEnvioId = "ddlTipoEnvio";
            /// <summary>
            /// Name del control Tipo Envío
            /// </summary>
            public const string TipoEnvioName = "TipoEnvio";
            /// <summary>
            /// Id del control Boton de Buscar
            /// </summary>
            public const string BotonBuscarId = "btnBuscar";
            /// <summary>
            /// Name del control Botón de Buscar
            /// </summary>
            public const string BotonBuscarName = "Buscar";

            /// <summary>
            /// Id del control Botón de Firma
            /// </summary>
            public const string BotonEFirma = "buttonFiel";
        }

        /// <summary>
        /// Vínculos del SAT
        /// </summary>
        public class SATLinks
        {
            /// <summary>
            /// Página Principal
            /// </summary>
            public const string MainPage = "https://ceportalconsultaextprod.clouda.sat.gob.mx/";
            /// <summary>
            /// Vínculo del Portal del SAT
            /// </summary>
            public const string PortalSATeFirma = "https://login.siat.sat.gob.mx/nidp/wsfed/ep?id=anualesfielcontribmorales&sid=0";
            /// <summary>
            /// Vínculo de cierre de sesión
            /// </summary>
            public const string LogoutLink = "https://ceportalenvioprod.clouda.sat.gob.mx/Logout.aspx?wa=wsignoutcleanup1.0&wreply=https://login.siat.sat.gob.mx/nidp/wsfed/loreply";
            /// <summary>
            /// Vínculo al Portal al que se redirige cuando se cierra sesión
            /// </summary>
            public const string LogoutPageRedirect = "https://www.sat.gob.mx/home";
            /// <summary>
            /// Página de expira la sesión
            /// </summary>
            public const string ExpirePage = "";
            /// <summary>
            /// Descarga XML
            /// </summary>
            public const string DownloadXML = "https://ceportalconsultaextprod.clouda.sat.gob.mx/ConsultaAcuses/VerXML?folio=<FOLIO>";
            /// <summary>
            /// Descarga PDF Acuse de Recepción
            /// </summary>
            public const string DownloadPDFAcuseRecepcion = "https://ceportalconsultaextprod.clouda.sat.gob.mx/ConsultaAcuses/VerAcuseRecepcion?folio=<FOLIO>&desdeSL=true";
            /// <summary>
            /// Descarga PDF Acuse de Procesamiento
            /// </summary>
            public const string DownloadPDFAcuseProcesamiento = "https://ceportalconsultaextprod.clouda.sat.gob.mx/ConsultaAcuses/VerAcuseProcesamiento?folio=<FOLIO>&idEstatus=2&desdeSL=true";
            /// <summary>
            /// Descarga Sello Digital
            /// </summary>
            public const string DownloadSelloDigital = "https://ceportalconsultaextprod.clouda.sat.gob.mx/ConsultaAcuses/VerSelloDigital?folio=<FOLIO>";
        }

        /// <summary>
        /// Tipo de Búsqueda
        /// </summary>
        public enum SATType
        {
            /// <summary>
            /// Compared with TipoBusqueda in Search. 0 clicks the folio radio button and fills only
            /// the folio box; any other value takes the criteria branch.
            /// </summary>
            NoFolio = 0,
            Criterio = 1
        }

        /// <summary>
        /// Paso del Proceso
        /// </summary>
        public enum SATStep
        {
            /// <summary>
            /// Steps read by SATWebBrowser_DocumentCompleted. Only Login and eFirma trigger work
            /// there; for any other value a finished page is simply left loaded.
            /// </summary>
            Login = 0,
            eFirma = 1,
            /// <summary>
            /// TryLogin is set just before Login runs. Page loads caused by submitting the signed
            /// form then fall through the handler's switch instead of starting the signature again.
            /// </summary>
            TryLogin = 2,
            /// <summary>
            /// Set by Login after a successful signature, just before the browser goes back to the
            /// main page.
            /// </summary>
            Main = 3,
            SearchFinished = 4,
            SearchFailed = 5,
            OnlyRefresh = 6,
            None = 7,
            Logout = 8
        }

        /// <summary>
        /// Paso del Proceso
        /// </summary>
        public enum ProcessStep
        {
            /// <summary>
            /// Stored in Process_tep. DownloadFiles sets Download on entry, and Import sets Import
            /// for each row it handles.
            /// </summary>
            Search = 0,
            Download = 1,
            Import = 2,
        }

        /// <summary>
        /// Paths of the .cer and .key files written to disk by DownloadCerKey. Both eFirmaLogin
        /// overloads require the files to exist and to carry these extensions.
        /// </summary>
        private static string CertificatePath;
        private static string KeyPath;
        /// <summary>
        /// Private-key password and RFC copied from the FIEL record in LoadData. eFirmaLogin
        /// rejects blank values; a null value fails at Trim, and that failure is wrapped as a login
        /// error.
        /// </summary>
        private static string Password;
        private static string RFC;

        public static string CurrentLink { get; set; }
        /// <summary>
        /// State of the DocumentCompleted handler. It must be set before each Navigate call,
        /// because the handler reads it only when the page finishes loading.
        /// </summary>
        public static SATStep CurrentStep { get; set; }
        public static ProcessStep Process_tep { get; set; }
        /// <summary>
        /// Percentage written by getResultsDataTable while it walks the result rows.
        /// </summary>
        public static int progress { get; set; }
        /// <summary>
        /// Shared browser that is never shown; every portal page loads in it. Both the constructor
        /// and IniteFirmaLogin replace it.
        /// </summary>
        public static WebBrowser HideSATWebBrowser { get; set; }
        /// <summary>
        /// Set to true by both eFirmaLogin overloads once the signed form is submitted without a
        /// revocation message. isLoginComplete is the per-instance flag, and only the instance
        /// overload and Login change it.
        /// </summary>
        public static bool LoginComplete { get; set; }
        public bool isLoginComplete { get; set; }
        /// <summary>
        /// Set by Search when the portal's session window is showing. Search then rethrows the
        /// message without its "Search:" prefix.
        /// </summary>
        public static bool isSessionExpired { get; set; }
        /// <summary>
        /// Wait form manager and its small host form. MessageToSplash creates both on first use.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splash;
        private Form frm;
        /// <summary>
        /// When true, the Login step moves on to the e.FIRMA page; when false, it only pre-fills
        /// the RFC and password boxes. IniteFirmaLogin always sets it to true.
        /// </summary>
        public static bool IsAuto { get; set; }
        /// <summary>
        /// Last error text caught by the DocumentCompleted handler or by Login.
        /// </summary>
        public static string Message { get; set; }
        /// <summary>
        /// Indexes into TipoArchivo for the current search, built from TipoArchivos by
        /// getTypeFiles. A null list lets no result row into the table.
        /// </summary>
        public static List<int> currentFilesDownload { get; set; }
        public static string TipoArchivos { get; set; }
        /// <summary>
        /// Search inputs that the caller sets before calling Search. NoFolio is used only when
        /// TipoBusqueda is 0; Anio through TipoEnvio only in the criteria branch.
        /// </summary>
        public static string NoFolio { get; set; }
        public static int Anio { get; set; }
        public static int MesInicial { get; set; }
        public static int MesFinal { get; set; }
        public static int Motivo { get; set; }
        public static int Estatus { get; set; }
        public static int TipoEnvio { get; set; }
        public static int TipoBusqueda { get; set; }


        public static string[] TipoArchivo = new string[]
            {
            "Todos",
            "CT -Catálogos de Cuentas",/*CT*/
            "B - Balanzas de Comprobación",/*B*/
            "PL -Pólizas del Periodo",/*PL*/
            "XF - Auxiliares de Folios",/*XF*/
            "XC - Auxiliares de Cuentas"/*XC*/
            };

        /// <summary>
        /// Constructor del Objeto
        /// </summary>
        public CLS_SATContabilidadElectronica()
        {
            // The handler is attached before any Navigate, so the first page's completion already
            // reaches the step switch.
            HideSATWebBrowser = new WebBrowser();
            HideSATWebBrowser.DocumentCompleted += SATWebBrowser_DocumentCompleted;
            // Keeps script error dialogs from appearing for a browser the user cannot see.
            HideSATWebBrowser.ScriptErrorsSuppressed = true;
        }
        /// <summary>
        /// Advances sign-in by one step per finished top-level page, based on CurrentStep.
        /// Exceptions are rethrown from inside the event, so they surface from the message loop
        /// that raised it.
        /// </summary>
        private void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                // Writes each completed URL to the console for tracing.
                Console.WriteLine(HideSATWebBrowser.Url.ToString());
                // Ignores the event until a document exists and ReadyState is Complete.
                if (HideSATWebBrowser.Document == null)
                {
                    return;
                }
                if (HideSATWebBrowser.ReadyState != WebBrowserReadyState.Complete)
                {
                    return;
                }
                // Frames raise their own DocumentCompleted with their own URL. Comparing the path
                // with the browser's Url keeps only the top-level page, so one page load advances
                // the step once.
                if (e.Url.AbsolutePath != (sender as WebBrowser).Url.AbsolutePath)
                {
                    return;
                }
                // Waits one second and processes pending window messages before touching page
                // elements.
                System.Threading.Thread.Sleep(1000);
                Application.DoEvents();
                switch (CurrentStep)
                {
                    case SATStep.Login:
                        if (IsAuto)
                        {
                            // The step changes before Navigate, so the e.FIRMA page's completion
                            // lands in the eFirma case.
                            CurrentStep = SATStep.eFirma;
                            HideSATWebBrowser.Navigate(SATLinks.PortalSATeFirma);
                        }
                        else
                        {
                            // Manual mode fills the portal's "rfc" and "password" inputs with the
                            // company RFC and the configured SAT password. It does not submit, and
                            // CurrentStep stays at Login.
                            var compania_BAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                            var CompaniaInfo = compania_BAL.GetCompaniaInfo();
                            CLS_GeneralConfig_BAL GeneralConfig_BAL = new CLS_GeneralConfig_BAL();
                            CLS_GeneralConfig_Info GeneralConfig_Entity = GeneralConfig_BAL.GetGeneralConfigInfo();
                            HideSATWebBrowser.Document.GetElementById("rfc").SetAttribute("value", CompaniaInfo.Rfc);
                            HideSATWebBrowser.Document.GetElementById("password").SetAttribute("value", GeneralConfig_Entity.ContrasenaSAT);
                        }
                        break;
                    case SATStep.eFirma:
                        // Once the step changes here, later completions, including the one caused
                        // by the form submission, no longer match this case.
                        CurrentStep = SATStep.TryLogin;
                        Login();
                        break;
                }
            }
            catch (Exception ex)
            {
                // The wait form is closed first so a failure does not leave it on screen. The text
                // is kept in Message, and the rethrown exception carries a handler-name prefix.
                CloseSplash();
                Message = ex.Message;
                throw new Exception(string.Format("SATWebBrowser_DocumentCompleted: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Single timer shared by every wait. StartWait creates it lazily and attaches one Tick
        /// handler.
        /// </summary>
        static System.Windows.Forms.Timer WaitTimer { get; set; }
        public static bool TimeOutExpired { get; set; }

        /// <summary>
        /// Stops the timer and raises TimeOutExpired. Being a Windows Forms timer, it fires only
        /// while messages are processed, which Search does with Application.DoEvents inside its
        /// polling loop.
        /// </summary>
        static void WaitTimer_Tick(object sender, EventArgs e)
        {
            EndWait();
            TimeOutExpired = true;
        }

        /// <summary>
        /// Starts or restarts a 60000 ms (60-second) timeout and clears TimeOutExpired. Reusing one
        /// timer avoids adding a second Tick handler. Clearing the flag after Start is enough,
        /// because the tick can only run later through this thread's message loop.
        /// </summary>
        public static void StartWait()
        {
            if (WaitTimer == null)
            {
                WaitTimer = new System.Windows.Forms.Timer();
                WaitTimer.Tick += new EventHandler(WaitTimer_Tick);
            }
            WaitTimer.Interval = 60000;
            WaitTimer.Start();
            TimeOutExpired = false;
        }

        /// <summary>
        /// Requires StartWait to have run at least once, since WaitTimer is created there.
        /// </summary>
        public static void EndWait()
        {
            WaitTimer.Stop();
        }

        /// <summary>
        /// Recupera los datos de la FIEL
        /// </summary>
        public static void LoadData()
        {
            // Any failure, whether a missing FIEL record or key files that could not be written,
            // leaves as a single exception prefixed with "LoadData:".
            try
            {
                CLS_FielTemporalInfo _entity = null;
                try
                {
                    // An error from the business layer is replaced by a generic message, so its
                    // original text is not kept.
                    _entity = new CLS_FielTemporal_BAL().GetFIELInfo();
                }
                catch { throw new Exception("No fue posible obtener la FIEL"); }
                if (_entity != null)
                {
                    // Password and RFC are stored before the files are fetched, so they stay set
                    // even when DownloadCerKey fails.
                    Password = _entity.ClavePrivada;
                    RFC = _entity.RFC;
                    if (!DownloadCerKey(_entity))
                    {
                        throw new Exception("No fue posible obtener los archivos necesarios para el inicio de sesión (.cer, .key)");
                    }
                }
                else { throw new Exception("No fue posible obtener la FIEL"); }

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("LoadData: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Fetches the stored FIEL through CLS_FIEL_BAL, has SaveToDisk write the .cer and .key
        /// files, and records their paths in the static fields. A null record or any exception
        /// returns false instead of throwing.
        /// </summary>
        private static bool DownloadCerKey(CLS_FielTemporalInfo Fiel)
        {
            try
            {
                var taskTracking = new CLS_FIEL_BAL("");
                CLS_FIEL_Info _entity = taskTracking.GetFiel();
                if (_entity == null)
                {
                    return false;
                }
                _entity.SaveToDisk();
                CertificatePath = _entity.CerFilePath;
                KeyPath = _entity.KeyFilePath;
                return true;
            }
            catch
            {
                return false;
            }
        }
        private static bool IsInsideFolder(string folder, string path)
        {
            // The root gets exactly one trailing separator, so a sibling with a longer name does
            // not pass. For example, with folder "D:\x\Contabilidad", "D:\x\Contabilidad\a.zip" is
            // inside, while "D:\x\Contabilidad2\a.zip" and "D:\x\Contabilidad\..\a.zip" are not,
            // because GetFullPath resolves the "..". The comparison ignores case.
            string root = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            return Path.GetFullPath(path).StartsWith(root, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Reads the whole file into an array sized from Length with one Read call, then closes the
        /// stream before returning.
        /// </summary>
        internal static byte[] ReadFile(string fileName)
        {
            FileStream f = new FileStream(fileName, FileMode.Open, FileAccess.Read);
            int size = (int)f.Length;
            byte[] data = new byte[size];
            size = f.Read(data, 0, size);
            f.Close();
            return data;
        }

        /// <summary>
        /// Deletes the .cer and .key files whose paths DownloadCerKey recorded. Empty paths and
        /// files that are already gone are skipped; other errors are rethrown with a
        /// "DeleteCerKey:" prefix.
        /// </summary>
        private void DeleteCerKey()
        {
            try
            {
                if (!string.IsNullOrEmpty(CertificatePath))
                    if (System.IO.File.Exists(CertificatePath))
                    {
                        System.IO.File.Delete(CertificatePath);
                    }
                if (!string.IsNullOrEmpty(KeyPath))
                    if (System.IO.File.Exists(KeyPath))
                    {
                        System.IO.File.Delete(KeyPath);
                    }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteCerKey: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Iniciar Proceso de Login a FIR
        /// </summary>
        public void IniteFirmaLogin()
        {
            // Starts automatic sign-in on a fresh browser. The rest of the sequence runs in
            // SATWebBrowser_DocumentCompleted: the main page loads, then the e.FIRMA page, then
            // Login signs.
            try
            {
                IsAuto = true;
                if (HideSATWebBrowser != null)
                {
                    // Unhooks the handler before disposing, so the old browser can no longer call
                    // into this instance.
                    HideSATWebBrowser.DocumentCompleted -= SATWebBrowser_DocumentCompleted;
                    HideSATWebBrowser.Dispose();
                }
                HideSATWebBrowser = new WebBrowser();
                HideSATWebBrowser.DocumentCompleted += SATWebBrowser_DocumentCompleted;
                HideSATWebBrowser.ScriptErrorsSuppressed = true;
                // Always true here, because IsAuto was just set. The FIEL data and key files must
                // be loaded before navigation, since eFirmaLogin reads them when the e.FIRMA page
                // completes.
                if (IsAuto)
                {
                    MessageToSplash("Por favor espere un momento...", "Obteniendo FIEL");
                    LoadData();
                    MessageToSplash("Por favor espere un momento...", "Accediendo al portal del SAT");
                }
                // The step is set before Navigate, so the main page's completion is handled as
                // Login.
                CurrentStep = SATStep.Login;
                HideSATWebBrowser.Navigate(SATLinks.MainPage);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("IniteFirmaLogin: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Inicar Sesión
        /// </summary>
        public void Login()
        {
            // Runs the signature on the shared browser. On success it waits, marks the Main step
            // and returns to the main page. Errors are stored in Message and rethrown.
            try
            {
                if (!eFirmaLogin())
                {
                    LoginComplete = false;
                    isLoginComplete = false;
                }
                else
                {
                    MessageToSplash("Por favor espere un momento...", "Sesión Inciada correctamente");
                    // Blocks the thread for five seconds and then pumps messages, giving the
                    // submitted form time to be processed before the browser navigates away.
                    System.Threading.Thread.Sleep(5000);
                    Application.DoEvents();
                    Console.WriteLine("Sesión iniciada correctamente");
                    CurrentStep = SATStep.Main;
                    HideSATWebBrowser.Navigate(SATLinks.MainPage);
                    // Application.ExitThread ends the message loop of the calling thread.
                    Application.ExitThread();
                }
            }
            catch (Exception ex)
            {
                Message = ex.Message;
                throw new Exception(string.Format("IniteFirmaLogin: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Iniciar Sesión con FIEL
        /// </summary>
        /// <param name="pSATWebBrowser"></param>
        /// <returns></returns>
        public static bool eFirmaLogin(WebBrowser pSATWebBrowser)
        {
            // Same signing sequence as the instance overload, but on the browser passed in, and it
            // leaves isLoginComplete alone. It either returns true or throws with a
            // "Login_eFirmaSAT:" prefix; it never returns false.
            try
            {
                //Validaciones
                if (!System.IO.File.Exists(CertificatePath))
                {
                    throw new Exception(string.Format("No existe el cerificado en la ruta: {0}", CertificatePath));
                }
                if (!System.IO.File.Exists(KeyPath))
                {
                    throw new Exception(string.Format("No existe la clave privada en la ruta: {0}", KeyPath));
                }
                // A null Password or RFC makes Trim throw; the outer catch wraps that the same way
                // as a blank value.
                if (string.IsNullOrEmpty(Password.Trim()))
                {
                    throw new Exception("No se ha especificado la contraseña de clave privada");
                }
                if (string.IsNullOrEmpty(RFC.Trim()))
                {
                    throw new Exception("No se ha especificado el RFC");
                }
                // ToUpper makes the extension checks ignore case, so "f.cer" and "f.CER" both
                // pass.
                if (System.IO.Path.GetExtension(CertificatePath).ToString().ToUpper() != ".CER")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.cer");
                }
                if (System.IO.Path.GetExtension(KeyPath).ToString().ToUpper() != ".KEY")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.key");
                }


                //Se extrae Certificado
                var _CertificateFile = new System.Security.Cryptography.X509Certificates.X509Certificate2();
                var data = ReadFile(CertificatePath);
                _CertificateFile.Import(data);
                var _SerialNumber = _CertificateFile.SerialNumber;
                // GetSerialNumber returns the serial bytes least significant first. Decoding them
                // as ASCII and prepending each character builds the string in reverse; for example
                // the bytes "321" become "123", which puts the serial in most-significant-first
                // order.
                string _Hex = System.Text.Encoding.ASCII.GetString(_CertificateFile.GetSerialNumber());
                string _finalHex = string.Empty;
                foreach (var item in _Hex.ToString())
                {
                    _finalHex = string.Format("{0}{1}", item, _finalHex);
                }

                //Se prepara cadena a firmar
                string _tokenValue = pSATWebBrowser.Document.GetElementById("tokenuuid").GetAttribute("value");
                // The string to sign is the page's tokenuuid value, the RFC and the serial, joined
                // by pipes. For example, token "T1", RFC "R1" and serial "S1" give "T1|R1|S1".
                var _cadenaOriginal = string.Format("{0}|{1}|{2}", _tokenValue, RFC, _finalHex);
                string _signature = new CLS_Opensslkey().SignString(KeyPath, Password, _cadenaOriginal);

                // Builds a page-side function, FirmaGenerica, that creates the token. It
                // Base64-encodes the chain, appends "#" and the Base64 of the signature,
                // Base64-encodes the whole again, writes it into the "token" input and submits
                // "certform". It relies on the page's own Base64 object, and the C# values are
                // placed between double quotes as they are.
                string _firmScript = string.Empty;
                _firmScript += string.Format("function FirmaGenerica() {{");
                _firmScript += string.Format("    var co = \"{0}\";", _cadenaOriginal);
                _firmScript += string.Format("    var laFirma = Base64.encode(\"{0}\");", _signature);
                _firmScript += String.Format("    var token = Base64.encode(Base64.encode(co) + \"#\" + laFirma);");

                _firmScript += String.Format("    document.getElementById(\"token\").value = token;");
                _firmScript += string.Format("    document.getElementById(\"certform\").submit();");
                _firmScript += string.Format("}}");

                // Appending the script to head makes FirmaGenerica a global function that
                // InvokeScript can call by name.
                HtmlElement head = pSATWebBrowser.Document.GetElementsByTagName("head")[0];
                HtmlElement scriptFirma = pSATWebBrowser.Document.CreateElement("script");
                IHTMLScriptElement scriptFirmaElement = (IHTMLScriptElement)scriptFirma.DomElement;
                scriptFirmaElement.type = "text/javascript";
                scriptFirmaElement.text = _firmScript;
                head.AppendChild(scriptFirma);

                // The expiration string is in local time. Formatting it with "U" gives universal
                // time, which is parsed back. The result is written as two-digit year, month, day,
                // hour, minute and second followed by "Z".
                DateTime _expirationDate = Convert.ToDateTime(_CertificateFile.GetExpirationDateString());
                DateTime _tempConvert = Convert.ToDateTime(_expirationDate.ToString("U"));
                var _cedToen = string.Format("{0}Z", _tempConvert.ToString("yyMMddHHmmss"));

                // An expired certificate stops here. The script is already in the page, but it has
                // not run, and neither fert nor the token is set.
                if (_tempConvert < DateTime.Now)
                {
                    throw new Exception("No se puede iniciar sesión: E.FIRMA Vencida");
                }

                // The page's "fert" input receives the expiration timestamp before the script
                // submits the form.
                pSATWebBrowser.Document.GetElementById("fert").SetAttribute("value", _cedToen);
                //Firmar
                pSATWebBrowser.Document.InvokeScript("FirmaGenerica");



                //Obtener Resultado Firma

                HtmlElement divError = pSATWebBrowser.Document.GetElementById("divError");
                // Only the revocation text in divError, as present right after the script call,
                // counts as failure. Any other result is treated as signed in.
                if (divError != null && divError.OuterHtml.Contains("E.FIRMA está revocada"))
                {
                    throw new Exception("No se puede acceder al aplicativo porque su E.FIRMA está revocada.");
                }
                LoginComplete = true;
                return true;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Login_eFirmaSAT: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Iniciar Sesión con FIEL
        /// </summary>
        /// <returns></returns>
        public bool eFirmaLogin()
        {
            // Instance overload used by Login. It signs on HideSATWebBrowser and also sets
            // isLoginComplete. Like the static overload, it returns true or throws.
            try
            {
                //Validaciones
                if (!System.IO.File.Exists(CertificatePath))
                {
                    throw new Exception(string.Format("No existe el cerificado en la ruta: {0}", CertificatePath));
                }
                if (!System.IO.File.Exists(KeyPath))
                {
                    throw new Exception(string.Format("No existe la clave privada en la ruta: {0}", KeyPath));
                }
                if (string.IsNullOrEmpty(Password.Trim()))
                {
                    throw new Exception("No se ha especificado la contraseña de clave privada");
                }
                if (string.IsNullOrEmpty(RFC.Trim()))
                {
                    throw new Exception("No se ha especificado el RFC");
                }
                if (System.IO.Path.GetExtension(CertificatePath).ToString().ToUpper() != ".CER")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.cer");
                }
                if (System.IO.Path.GetExtension(KeyPath).ToString().ToUpper() != ".KEY")
                {
                    throw new Exception("El certificado no es válido, se requiere un archivo *.key");
                }


                //Se extrae Certificado
                var _CertificateFile = new System.Security.Cryptography.X509Certificates.X509Certificate2();
                var data = ReadFile(CertificatePath);
                _CertificateFile.Import(data);
                var _SerialNumber = _CertificateFile.SerialNumber;
                string _Hex = System.Text.Encoding.ASCII.GetString(_CertificateFile.GetSerialNumber());
                // The characters are prepended one at a time, so the serial's byte order is
                // reversed, as in the static overload.
                string _finalHex = string.Empty;

                foreach (var item in _Hex.ToString())
                {
                    _finalHex = string.Format("{0}{1}", item, _finalHex);
                }

                //Se prepara cadena a firmar
                string _tokenValue = HideSATWebBrowser.Document.GetElementById("tokenuuid").GetAttribute("value");
                var _cadenaOriginal = string.Format("{0}|{1}|{2}", _tokenValue, RFC, _finalHex);
                string _signature = new CLS_Opensslkey().SignString(KeyPath, Password, _cadenaOriginal);

                string _firmScript = string.Empty;
                _firmScript += string.Format("function FirmaGenerica() {{");
                _firmScript += string.Format("    var co = \"{0}\";", _cadenaOriginal);
                _firmScript += string.Format("    var laFirma = Base64.encode(\"{0}\");", _signature);
                _firmScript += String.Format("    var token = Base64.encode(Base64.encode(co) + \"#\" + laFirma);");

                _firmScript += String.Format("    document.getElementById(\"token\").value = token;");
                _firmScript += string.Format("    document.getElementById(\"certform\").submit();");
                _firmScript += string.Format("}}");

                // Adds the script to head so InvokeScript can find FirmaGenerica by name.
                HtmlElement head = HideSATWebBrowser.Document.GetElementsByTagName("head")[0];
                HtmlElement scriptFirma = HideSATWebBrowser.Document.CreateElement("script");
                IHTMLScriptElement scriptFirmaElement = (IHTMLScriptElement)scriptFirma.DomElement;
                scriptFirmaElement.type = "text/javascript";
                scriptFirmaElement.text = _firmScript;
                head.AppendChild(scriptFirma);

                DateTime _expirationDate = Convert.ToDateTime(_CertificateFile.GetExpirationDateString());
                DateTime _tempConvert = Convert.ToDateTime(_expirationDate.ToString("U"));
                var _cedToen = string.Format("{0}Z", _tempConvert.ToString("yyMMddHHmmss"));

                // If the certificate has expired, the method throws before the fert field is
                // filled or the script is run.
                if (_tempConvert < DateTime.Now)
                {
                    throw new Exception("No se puede iniciar sesión: E.FIRMA Vencida");
                }

                HideSATWebBrowser.Document.GetElementById("fert").SetAttribute("value", _cedToen);
                //Firmar
                HideSATWebBrowser.Document.InvokeScript("FirmaGenerica");



                //Obtener Resultado Firma

                HtmlElement divError = HideSATWebBrowser.Document.GetElementById("divError");
                if (divError != null && divError.OuterHtml.Contains("E.FIRMA está revocada"))
                {
                    throw new Exception("No se puede acceder al aplicativo porque su E.FIRMA está revocada.");
                }
                // Both the static flag and the instance flag are raised, so static readers and
                // instance readers see the same result.
                LoginComplete = true;
                isLoginComplete = true;
                return true;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Login_eFirmaSAT: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Generar Formato de la tabla de Resultados
        /// </summary>
        /// <returns></returns>
        public static DataTable FormatTable()
        {
            // Thirteen string columns in the order that getResultsDataTable fills by index. Cell 3
            // holds the file type used for filtering, cell 6 the folio, and columns 9 to 12
            // receive links built from that folio.
            var result = new DataTable();
            foreach (var item in new string[]
                {
                    "No",
                    "Periodo",
                    "Motivo",
                    "TipoArchivo",
                    "TipoEnvio",
                    "NombreArchivo",
                    "Folio",
                    "Fecha",
                    "Estatus",
                    "Ver",
                    "\u00ADResultados",
                    "\u00ADXML",
                    "\u00ADSelloDigital"
                })
            {
                result.Columns.Add(item, typeof(string));
            }
            return result;
        }
        /// <summary>
        /// Buscar en el Sitio del SAT
        /// </summary>
        /// <param name="SATWebBrowser"></param>
        /// <param name="dtResult"></param>
        public static void Search(WebBrowser SATWebBrowser, DataTable dtResult)
        {
            // Fills the portal's search form from the static search properties, clicks Buscar and
            // polls until results, an expired session or the 60-second timeout. Rows are appended
            // to the dtResult the caller passed in. A timeout ends quietly with no rows added.
            try
            {
                // The chosen file types are resolved before the page is touched, because
                // getResultsDataTable filters against this list.
                currentFilesDownload = getTypeFiles(TipoArchivos);

                if (Convert.ToInt32(TipoBusqueda) == (int)SATType.NoFolio)
                {
                    SATWebBrowser.Document.GetElementById(Controls.CHKNoFolioId).InvokeMember("Click");
                    SATWebBrowser.Document.GetElementById(Controls.NoFolioId).SetAttribute("value", Convert.ToString(NoFolio));
                }
                else
                {
                    SATWebBrowser.Document.GetElementById(Controls.CHKCriteriosId).InvokeMember("Click");
                    SATWebBrowser.Document.GetElementById(Controls.AnioId).SetAttribute("value", Convert.ToString(Anio));
                    SATWebBrowser.Document.GetElementById(Controls.MesInicioId).SetAttribute("value", Convert.ToString(MesInicial));
                    SATWebBrowser.Document.GetElementById(Controls.MesFinName).SetAttribute("value", Convert.ToString(MesFinal));
                    SATWebBrowser.Document.GetElementById(Controls.MotivoId).SetAttribute("value", Convert.ToString(Motivo));
                    // The file-type dropdown is always set to "0". Types are filtered afterwards
                    // from currentFilesDownload rather than by the portal.
                    SATWebBrowser.Document.GetElementById(Controls.TipoArchivoId).SetAttribute("value", "0");
                    SATWebBrowser.Document.GetElementById(Controls.EstatusId).SetAttribute("value", Convert.ToString(Estatus));
                    // TipoEnvio is written only when it equals 2; otherwise the page's default
                    // stays selected.
                    if (Convert.ToString(TipoEnvio) == "2")/*Sólo si es necesario*/ { SATWebBrowser.Document.GetElementById(Controls.TipoEnvioId).SetAttribute("value", Convert.ToString(TipoEnvio)); }
                }

                // Clicks Buscar, pauses one second, then starts the timeout that bounds the
                // polling loop below.
                SATWebBrowser.Document.GetElementById(Controls.BotonBuscarId).InvokeMember("Click");
                System.Threading.Thread.Sleep(1000);
                StartWait();
                // Each pass pumps messages so the page can update and the timer can tick. It
                // leaves on timeout or once both result containers exist; an expired session
                // throws.
                while (true)
                {
                    Application.DoEvents();
                    
                    HtmlElement dAcuses = SATWebBrowser.Document.GetElementById("dAcuses");

                    HtmlElement VentanaSession = SATWebBrowser.Document.GetElementById("VentanaSession");
                    Console.WriteLine(VentanaSession.Style);
                    // A missing or empty style, or a style containing "display: block;", is read
                    // as the session-expired window being visible.
                    if (VentanaSession.Style == null || string.IsNullOrEmpty(VentanaSession.Style) || VentanaSession.Style.Contains("display: block;"))
                    {
                        isSessionExpired = true;
                        throw new Exception(string.Format("Ocurrio un error al relizar la búsqueda: {0}La sesión ha expirado, vuelva a inciar el formulario", Environment.NewLine));
                    }

                    Application.DoEvents();
                    if (TimeOutExpired)
                    {
                        break;
                    }
                    // Results are not there until both dAcuses and dAcusesEncabezado exist, so the
                    // loop keeps polling.
                    if (dAcuses == null || SATWebBrowser.Document.GetElementById("dAcusesEncabezado") == null)
                    {
                        continue;
                    }
                    else
                    {

                        // DataTable is a reference type, so rows added here land in the caller's
                        // table. The reassignment only changes the local parameter.
                        dtResult = getResultsDataTable(SATWebBrowser, dtResult);
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                // A session expiry keeps the original message without the "Search:" prefix, so the
                // caller sees it as written.
                if (isSessionExpired)
                {
                    throw new Exception(ex.Message);
                }
                throw new Exception(string.Format("Search: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Obtener tabla de Resultados
        /// </summary>
        /// <param name="m_Browser"></param>
        /// <param name="dt"></param>
        /// <returns></returns>
        public static DataTable getResultsDataTable(WebBrowser m_Browser, DataTable dt)
        {
            // Walks each child of dAcusesEncabezado, skips each child's first tr, and turns rows
            // with exactly 13 cells into table rows. A row is kept only when its file type passes
            // the currentFilesDownload filter. progress is updated as rows are processed.
            try
            {
                HtmlElementCollection allRows = m_Browser.Document.GetElementById("dAcusesEncabezado").Children;
                foreach (HtmlElement row in allRows)
                {
                    HtmlElementCollection cols = row.GetElementsByTagName("tr");
                    int number = 0;
                    foreach (HtmlElement col in cols)
                    {
                        // The first tr of each child is skipped without being read, and number
                        // starts counting from there.
                        if (number == 0)//Omitimos primera Fila
                        {
                            number++;
                            continue;
                        }
                        // A ConstraintException from the table drops only that row; the loop moves
                        // on to the next one.
                        try
                        {
                            HtmlElementCollection items = col.GetElementsByTagName("td");
                            // Rows with any other cell count are skipped without advancing
                            // progress.
                            if (items == null || items.Count != 13)
                            {
                                continue;
                            }
                            System.Data.DataRow NewRow = dt.NewRow();
                            // Cell index and column index line up. Columns 9 to 12 get the
                            // receipt, processing, XML and digital-seal links, each with <FOLIO>
                            // replaced by the folio text in cell 6. The others copy the cell text.
                            for (int i = 0; i < dt.Columns.Count; i++)
                            {
                                switch (i)
                                {
                                    case 9://Acuse de Recepción
                                        NewRow[i] = SATLinks.DownloadPDFAcuseRecepcion.Replace("<FOLIO>", items[6].InnerText);
                                        break;
                                    case 10://Acuse de Peocesamiento
                                        NewRow[i] = SATLinks.DownloadPDFAcuseProcesamiento.Replace("<FOLIO>", items[6].InnerText);
                                        break;
                                    case 11://XML
                                        NewRow[i] = SATLinks.DownloadXML.Replace("<FOLIO>", items[6].InnerText);
                                        break;
                                    case 12://Sello Digital
                                        NewRow[i] = SATLinks.DownloadSelloDigital.Replace("<FOLIO>", items[6].InnerText);
                                        break;
                                    default:
                                        NewRow[i] = items[i].InnerText;
                                        break;
                                }
                            }

                            // The row is added once, on the first matching index. An empty or null
                            // list adds nothing.
                            foreach (var item in currentFilesDownload ?? new List<int>())
                            {
                                if (TipoArchivo[item] == "Todos" || (TipoArchivo[item].Contains(Convert.ToString(NewRow[3]))))
                                {
                                    dt.Rows.Add(NewRow);
                                    break;
                                }
                            }
                            // Counts the skipped first row. For example, with 5 tr elements, the
                            // four data rows set progress to 40, 60, 80 and 100.
                            progress = (++number * 100) / cols.Count;
                        }
                        catch (ConstraintException) { }
                    }
                }
                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("getResultsDataTable: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Convertir fila en lista 
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static List<int> getTypeFiles(string value)
        {
            try
            {
                // An empty or null selection returns null rather than an empty list, and that
                // later keeps every result row out.
                if (string.IsNullOrEmpty(value))
                {
                    return null;
                }
                List<int> result = new List<int>();
                for (int i = 0; i < TipoArchivo.Length; i++)
                {
                    if (value.Contains(TipoArchivo[i]))
                    {
                        result.Add(i);
                    }
                }
                return result;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("getTypeFile: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Descargar XMLs
        /// </summary>
        /// <param name="dtResult"></param>
        public static void DownloadFiles(LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack, DataTable dtResult, string _Cookie)
        {
            // Downloads each result row's XML-column link into a Contabilidad folder under
            // DownloadZipPath, naming the file from NombreArchivo, and then calls Import. A
            // failure on one row is written to the console and the loop continues. Failures
            // outside the loop are reported as an ERROR event.
            int _delayTime = 100;
            try
            {
                Process_tep = ProcessStep.Download;
                // An empty table ends at once, without any event and without calling Import.
                if (dtResult != null && dtResult.Rows.Count <= 0)
                {
                    return;
                }
                var _GeneralConfig_BAL = new CLS_GeneralConfig_BAL();
                var _GeneralConfig_Entity = _GeneralConfig_BAL.GetGeneralConfigInfo();
                for (int i = 0; i < dtResult.Rows.Count; i++)
                {
                    try
                    {
                        WebClient wc = new WebClient();
                        // Each request sends the caller's cookie header, so it uses the signed-in
                        // portal session.
                        wc.Headers.Add(HttpRequestHeader.Cookie, _Cookie);
                        Console.WriteLine((i + 1) * 100 / dtResult.Rows.Count);
                        Console.WriteLine(string.Format("Descargado {0} de {1} archivos", (i + 1), (dtResult.Rows.Count)));
                        // IntValue uses integer division. For example, row 3 of 8 gives 300 / 8 =
                        // 37. DoubleValue carries the 1-based row number.
                        CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "PROGRESS",
                            IntValue = (i + 1) * 100 / dtResult.Rows.Count,
                            MssgGral = string.Format("Descargado {0} de {1} archivos", (i + 1), (dtResult.Rows.Count)),
                            DoubleValue = i + 1
                        });
                        System.Threading.Thread.Sleep(_delayTime);
                        string Folder = System.IO.Path.Combine(_GeneralConfig_Entity.DownloadZipPath, "Contabilidad");
                        if (!System.IO.Directory.Exists(Folder))
                        {
                            System.IO.Directory.CreateDirectory(Folder);
                        }
                        var _destinyPath = System.IO.Path.Combine(Folder, Convert.ToString(dtResult.Rows[i]["NombreArchivo"]));
                        // A NombreArchivo that resolves outside the folder, for example one
                        // containing "..", throws, and the loop skips that row.
                        if (!IsInsideFolder(Folder, _destinyPath))
                        {
                            throw new Exception(string.Format("Nombre de archivo no válido: {0}", Convert.ToString(dtResult.Rows[i]["NombreArchivo"])));
                        }
                        // The file is saved under the row's NombreArchivo. Import looks for the
                        // zip by that same name.
                        wc.DownloadFile(dtResult.Rows[i]["XML"].ToString(), _destinyPath);
                    }
                    catch (Exception ex)
                    {
                        Console.WriteLine(ex.Message);
                    }
                }
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                { StepCustom = "MESSAGE", MssgGral = "Importando archivos..." });
                // Import runs even when some downloads failed; rows whose zip is missing are
                // skipped there.
                Import(CallBack, dtResult);
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                { StepCustom = "ERROR", MssgError = string.Format("Import: {0}", ex.Message) });
            }

        }
        /// <summary>
        /// Descargar un archivo
        /// </summary>
        /// <param name="URL"></param>
        /// <param name="PathFileName"></param>
        /// <param name="_cookies"></param>
        public static void DownLoadFile(string URL, string PathFileName, string _cookies)
        {
            try
            {
                Cookie _cookie = new Cookie();
                WebClient wc = new WebClient();
                wc.Headers.Add(HttpRequestHeader.Cookie, _cookies);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DownLoadFile: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Importar Archivos XML Descargados
        /// </summary>
        /// <param name="dtFiles"></param>
        public static void Import(LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack, DataTable dtFiles)
        {
            // For each row, extracts the downloaded zip into a folder of the same name and
            // deserializes every XML inside as a Balanza or a Catálogo, based on the row's
            // TipoArchivo text. Each period is replaced through the business layer, then the
            // extracted files and the zip are deleted. One exception ends the whole loop with an
            // ERROR event; otherwise FINISHED is sent.
            try
            {
                // A null or empty table returns without sending any event, FINISHED included.
                if (dtFiles == null)
                {
                    return;
                }
                if (dtFiles.Rows.Count <= 0)
                {
                    return;
                }
                var _GeneralConfig_BAL = new CLS_GeneralConfig_BAL();
                var _GeneralConfig_Entity = _GeneralConfig_BAL.GetGeneralConfigInfo();
                // The counter is the 1-based row position. Skipped rows still advance it, so the
                // progress numbering matches the row order.
                int _counter = 1;
                foreach (DataRow item in dtFiles.Rows)
                {
                    Process_tep = ProcessStep.Import;
                    var Zipdirectory = System.IO.Path.Combine(_GeneralConfig_Entity.DownloadZipPath, "Contabilidad");
                    var zippath = System.IO.Path.Combine(Zipdirectory, item["NombreArchivo"].ToString());
                    // A zip outside the folder, or one that was never downloaded, is skipped
                    // rather than treated as an error.
                    if (!IsInsideFolder(Zipdirectory, zippath) || !System.IO.File.Exists(zippath))
                    {
                        _counter++;
                        continue;
                    }
                    // Every ".zip" or ".ZIP" is removed from the path. For example, "C1.zip"
                    // extracts into a folder "C1" next to it.
                    var Destinationpath = System.IO.Path.Combine(Zipdirectory, item["NombreArchivo"].ToString()).Replace(".zip", "").Replace(".ZIP", "");
                    System.IO.Directory.CreateDirectory(Destinationpath);
                    using (Ionic.Zip.ZipFile zip = Ionic.Zip.ZipFile.Read(zippath))
                    {
                        // Existing files in the target folder are overwritten without prompting.
                        zip.ExtractAll(Destinationpath, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently);
                        zip.Dispose();
                    }
                    Console.WriteLine(string.Format("Importando {0} de {1} archivos", (_counter), (dtFiles.Rows.Count)));
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "PROGRESS",
                        IntValue = (_counter) * 100 / dtFiles.Rows.Count,
                        MssgGral = string.Format("Importando {0} de {1} archivos", (_counter), (dtFiles.Rows.Count)),
                        DoubleValue = _counter
                    });
                    System.Threading.Thread.Sleep(100);
                    // All XML files are read, including those in subfolders of the extracted
                    // folder.
                    foreach (var item2 in System.IO.Directory.GetFiles(Destinationpath, "*.xml", System.IO.SearchOption.AllDirectories))
                    {
                        var _TipoArchivo = Convert.ToString(item["TipoArchivo"]);
                        // Exact match on the row's TipoArchivo cell. Other types are not imported,
                        // but their XML files are still deleted below.
                        switch (_TipoArchivo)
                        {
                            case "Balanzas de Comprobación":
                                var serializerBalanza = new System.Xml.Serialization.XmlSerializer(typeof(CLS_BalanzaComprobacion_v1_3.Balanza));
                                CLS_BalanzaComprobacion_v1_3.Balanza result;
                                using (System.IO.TextReader reader = new System.IO.StringReader(System.IO.File.ReadAllText(item2)))
                                {
                                    result = (CLS_BalanzaComprobacion_v1_3.Balanza)serializerBalanza.Deserialize(reader);
                                }
                                if (result != null)
                                {
                                    var balanzaBal = new CLS_BalanzaComprobacion_BAL();
                                    // Existing data for the same year and month is deleted first,
                                    // so a repeated import replaces that period rather than
                                    // doubling it.
                                    balanzaBal.Delete(Convert.ToInt32(result.Anio), result.Mes);
                                    // Saves a fresh Balanza with the header fields and one new
                                    // Ctas per account copied from the parsed file. Missing or
                                    // empty Ctas save an empty list.
                                    var balanza = new CLS_BalanzaComprobacion_v1_3.Balanza();
                                    balanza.Anio = result.Anio;
                                    balanza.Mes = result.Mes;
                                    balanza.RFC = result.RFC;
                                    balanza.TipoEnvio = result.TipoEnvio;
                                    balanza.NoCertificado = result.NoCertificado;
                                    balanza.Certificado = result.Certificado;
                                    balanza.Version = result.Version;
                                    balanza.Sello = result.Sello;
                                    var ctas = new List<CLS_BalanzaComprobacion_v1_3.Ctas>();
                                    if (result.Ctas != null)
                                    {
                                        if (result.Ctas.Count > 0)
                                        {
                                            foreach (var sab in result.Ctas)
                                            {
                                                var cta = new CLS_BalanzaComprobacion_v1_3.Ctas();
                                                cta.Debe = sab.Debe;
                                                cta.Haber = sab.Haber;
                                                cta.NumCta = sab.NumCta;
                                                cta.SaldoIni = sab.SaldoIni;
                                                cta.SaldoFin = sab.SaldoFin;
                                                ctas.Add(cta);
                                            }
                                        }
                                    }
                                    balanza.Ctas = ctas;
                                    balanzaBal.Save(balanza);
                                }
                                break;
                            case "Catálogos de Cuentas":
                                var serializerCatalogo = new System.Xml.Serialization.XmlSerializer(typeof(CLS_CatalogoCuentas_v1_3_Info.Catalogo));
                                CLS_CatalogoCuentas_v1_3_Info.Catalogo catalogo;
                                using (System.IO.TextReader reader = new System.IO.StringReader(System.IO.File.ReadAllText(item2)))
                                {
                                    catalogo = (CLS_CatalogoCuentas_v1_3_Info.Catalogo)serializerCatalogo.Deserialize(reader);
                                }
                                if (catalogo != null)
                                {
                                    var CatalogoBAL = new CLS_CatalogoCuenta_BAL();
                                    // Replaces the catalog for the file's year and month before
                                    // saving the copy.
                                    CatalogoBAL.Delete(Convert.ToInt32(catalogo.Anio), catalogo.Mes);
                                    var balanza = new CLS_CatalogoCuentas_v1_3_Info.Catalogo();
                                    balanza.Anio = catalogo.Anio;
                                    balanza.Mes = catalogo.Mes;
                                    balanza.RFC = catalogo.RFC;
                                    balanza.NoCertificado = catalogo.NoCertificado;
                                    balanza.Certificado = catalogo.Certificado;
                                    balanza.Version = catalogo.Version;
                                    balanza.Sello = catalogo.Sello;
                                    var ctas = new List<CLS_CatalogoCuentas_v1_3_Info.Ctas>();
                                    if (catalogo.Ctas != null)
                                    {
                                        if (catalogo.Ctas.Count > 0)
                                        {
                                            foreach (var sab in catalogo.Ctas)
                                            {
                                                var cta = new CLS_CatalogoCuentas_v1_3_Info.Ctas();
                                                cta.CodAgrup = sab.CodAgrup;
                                                cta.Desc = sab.Desc;
                                                cta.Natur = sab.Natur;
                                                cta.Nivel = sab.Nivel;
                                                cta.NumCta = sab.NumCta;
                                                // SubCtaDe goes through Convert.ToString, which
                                                // turns a null into an empty string.
                                                cta.SubCtaDe = Convert.ToString(sab.SubCtaDe);
                                                ctas.Add(cta);
                                            }
                                        }
                                    }
                                    balanza.Ctas = ctas;
                                    CatalogoBAL.Save(balanza);
                                }
                                break;
                            default:
                                break;

                        }
                        try
                        {
                            // Each XML is removed after it is processed. Deletion errors are
                            // ignored.
                            System.IO.File.Delete(item2);
                        }
                        catch { }
                    }
                    try
                    {
                        // A non-recursive delete succeeds only when the folder is empty. Leftover
                        // non-XML files or subfolders leave it in place silently.
                        System.IO.Directory.Delete(Destinationpath);
                    }
                    catch { }
                    try
                    {////Si existe archivo..
                        // The downloaded zip is deleted once its contents have been processed.
                        System.IO.File.Delete(zippath);
                    }
                    catch { }
                    _counter++;
                }
                // FINISHED is sent only after every row has been handled without an uncaught
                // exception.
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                { StepCustom = "FINISHED", MssgGral = "Proceso finalizado correctamente" });
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                { StepCustom = "ERROR", MssgError = string.Format("Import: {0}", ex.Message) });
            }
        }
        /// <summary>
        /// Shows or updates the DevExpress wait form. On first use it creates a 50×50 host form and
        /// a SplashScreenManager on it; after that it reuses both, opening the wait form only when
        /// it is not already visible.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (frm == null)
            {
                frm = new Form();
            }
            // The host form is shown on every call, because the wait form is attached to it.
            frm.Size = new System.Drawing.Size(50, 50);
            frm.Show();
            if (splash == null)
            {
                splash = new DevExpress.XtraSplashScreen.SplashScreenManager(frm, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), false, false);
            }
            if (!splash.IsSplashFormVisible)
            {
                splash.ShowWaitForm();
            }
            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        /// <summary>
        /// Closes the wait form if it is visible and disposes the manager. The splash field keeps
        /// its reference to the disposed manager.
        /// </summary>
        private void CloseSplash()
        {
            if (splash != null)
            {
                if (splash.IsSplashFormVisible)
                {
                    splash.CloseWaitForm();
                }
                splash.Dispose();
            }
        }
    }
}
