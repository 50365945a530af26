/*
 * Runs an embedded WebView2 browser that opens one of two online invoice viewers, signs in with a
 * certificate, private key and password from the application's own data, and fills in the viewer's
 * query form. The constructor checks for the runtime in the registry and subscribes to browser
 * events. On Shown, ConfigurarNavegador downloads installers if the runtime is absent, and
 * InicializarNavegador starts the core and navigates to the home page chosen by TipoVisor. Each
 * NavigationCompleted looks at the current address to choose a step (pick certificate login,
 * inject credentials, or fill the query form), and reports progress through CallBack, whose
 * handler drives LoadingSplash. Closing the form or using the exit button navigates to the logout
 * page.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using Microsoft.Web.WebView2.Core;
using Microsoft.Win32;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.Controls;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Forms.VisoresSAT
{
    public partial class xANC140010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Carries progress messages. Each FireEvent in this class reaches Callback_GralCallBack,
        /// which reads StepCustom to show or hide the splash. It is subscribed in the constructor,
        /// before any step fires it.
        /// </summary>
        protected CLS_BackgroundCallBack CallBack;

        /// <summary>
        /// Created once in the constructor. Only Callback_GralCallBack shows or hides it.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;

        /// <summary>
        /// Matched as text against the option labels of the first select on a viewer home page, so
        /// it must equal a label exactly.
        /// </summary>
        public int Ejercicio { get; set; }
        /// <summary>
        /// Chooses the start page in InicializarNavegador: IngresosEgresos goes to VisorHome and
        /// Otros goes to VisorGeneralRoot. Any other value starts no navigation.
        /// </summary>
        public CLS_VisoresSATDataInfo.TipoVisorEnum TipoVisor { get; set; }
        /// <summary>
        /// Its enum name is lowercased and cut to three characters to build the id of the
        /// issuer/receiver radio button. A name shorter than three characters makes Substring
        /// throw, and the navigation handler's catch reports that.
        /// </summary>
        public CLS_VisoresSATDataInfo.FacturaDireccionEnum FacturaDireccion { get; set; }
        /// <summary>
        /// Its enum name is cut to three characters, keeping its case, to build the id of the
        /// invoice-type radio button.
        /// </summary>
        public CLS_VisoresSATDataInfo.CFDITipoEnum CFDITipo { get; set; }
        /// <summary>
        /// Matched against the option text of #cmbRégimen2. It is escaped with EscapeJs because it
        /// is placed inside a single-quoted script literal.
        /// </summary>
        public string Regimen { get; set; }

        /// <summary>
        /// A substring checked against the DisplayName of each uninstall registry entry. The match
        /// is ordinal and case-sensitive, and any entry whose name contains it counts as an
        /// installed runtime.
        /// </summary>
        protected const string WebViewProgramName = "WebView";
        /// <summary>
        /// A relative path, so it is resolved against the process's current directory. The trailing
        /// separator lets file names be appended directly, and the same string is opened in the
        /// shell when installation is needed.
        /// </summary>
        private readonly string downloadPath = $@"Temp{Path.DirectorySeparatorChar}WebViewRuntime{Path.DirectorySeparatorChar}";
        /// <summary>
        /// Addresses used for navigation and for recognising pages in NavigationCompleted.
        /// </summary>
        public struct Links
        {
            public const string LoginCiecPage = "https://loginda.siat.sat.gob.mx/nidp/wsfed/ep?id=ciec&sid=0&option=credential&sid=0";
            /// <summary>
            /// Only the host of this address is used by IsLoginPage. Every login check compares
            /// against it.
            /// </summary>
            public const string LoginFielPage = "https://loginda.siat.sat.gob.mx/nidp/app/login?id=fiel";

            /// <summary>
            /// Start page for IngresosEgresos. A completed navigation whose AbsoluteUri equals it
            /// exactly triggers the form fill.
            /// </summary>
            public const string VisorHome = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Home";
            public const string VisorRoot = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx";

            public const string VisorGeneralVisorIngreso = "https://ptscvisorcfdi.clouda.sat.gob.mx/VisorIngresos";
            /// <summary>
            /// Compared exactly with AbsoluteUri to trigger the general viewer's form fill.
            /// Navigation for Otros targets VisorGeneralRoot, so the fill runs only when a
            /// completed navigation reports exactly this address.
            /// </summary>
            public const string VisorGeneralHome = "https://ptscvisorcfdi.clouda.sat.gob.mx/Home";
            public const string VisorGeneralRoot = "https://ptscvisorcfdi.clouda.sat.gob.mx";

            /// <summary>
            /// Opened on close and on exit. Its path is also excluded from the login check, so
            /// loading it does not start a new sign-in.
            /// </summary>
            public const string LogOut = "https://loginda.siat.sat.gob.mx/nidp/app/plogout";


            public const string Test = "https://www.google.com";

            // Descargar archivos necesarios para la versión de Windows
            public const string DownloadWebView2Runtime = "https://developer.microsoft.com/en-us/microsoft-edge/webview2/?form=MA13LH#download";

            // Descarga WebViewRuntimeInstaller
            public const string WebViewRuntimex86 = "https://www.downloads.example/Downloads/Complementos/MicrosoftEdgeWebView2RuntimeInstallerX86.exe";
            /// <summary>
            /// DownloadRuntimes saves this file and its x86 counterpart as WVR_x64.exe and
            /// WVR_x86.exe under downloadPath.
            /// </summary>
            public const string WebViewRuntimex64 = "https://www.downloads.example/Downloads/Complementos/MicrosoftEdgeWebView2RuntimeInstallerX64.exe";

        }

        /// <summary>
        /// Builds the form, wires the browser events, creates the splash and the callback, and
        /// hooks the exit button.
        /// </summary>
        public xANC140010()
        {
            try
            {
                // Inicialización de componentes
                InitializeComponent();

                // Detectar versión de la plataforma Navegador Web Microsoft Edge WebView2
                if (IsInstalledWebViewRuntime(WebViewProgramName))
                {
                    // These handlers are attached only if the runtime is detected at construction.
                    // A runtime installed later does not get them wired on this instance.
                    WebViewEdge.CoreWebView2InitializationCompleted += WebViewEdge_CoreWebView2InitializationCompleted;
                    WebViewEdge.NavigationStarting += WebViewEdge_NavigationStarting;
                    WebViewEdge.NavigationCompleted += WebViewEdge_NavigationCompleted;
                    WebViewEdge.ContentLoading += WebViewEdge_ContentLoading;
                }

                // Inicialización del spash de carga
                LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Specific, HorzAlignment.Default);

                // Crear Background
                CallBack = new CLS_BackgroundCallBack();
                // Must be subscribed before Shown runs, because both browser setup methods fire
                // SHOWLOADING through CallBack.
                CallBack.GralCallBack += Callback_GralCallBack;

                // Eventos
                ExitBarButtonItem.ItemClick += BarButtonItem_ItemClick;
            }
            catch (Exception ex)
            {
                // Any constructor failure is rethrown as a plain Exception whose message is
                // prefixed with the class name. The original exception is not attached as an inner
                // exception.
                throw new Exception($"xANC140010: {ex.Message}");
            }
        }

        #region Comprobar navegador Web Microsoft Edge WebView2
        /// <summary>
        /// Scans three uninstall locations in order: the machine key, the machine Wow6432Node key,
        /// then the current user's key. It returns true at the first subkey whose DisplayName
        /// contains programName, and a location that does not exist is skipped. The registry is
        /// read again on every call, and this class calls it from the constructor, both setup
        /// paths, closing and exit.
        /// </summary>
        private bool IsInstalledWebViewRuntime(string programName)
        {
            // Shared by all three scans and overwritten for each subkey.
            string displayName;


            /// Comprueba Windows x86 HKEY_LOCAL_MACHINE
            /// 
            /// SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall
            string registryKey = $@"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall";

            using (RegistryKey key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(registryKey))
            {
                if (key != null)
                {
                    foreach (string keyName in key.GetSubKeyNames())
                    using (RegistryKey subKey = key.OpenSubKey(keyName))
                    {
                        // The as cast yields null for a missing or non-string DisplayName, and
                        // such an entry is skipped by the null test below.
                        displayName = subKey.GetValue("DisplayName") as string;
                        if (displayName != null && displayName.Contains(programName))
                        {
                            return true;
                        }
                    }
                    key.Close();
                }
            }

            /// Comprueba Windows x64 HKEY_LOCAL_MACHINE
            /// 
            /// SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall
            registryKey = $@"SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall";

            using (RegistryKey key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(registryKey))
            {
                if (key != null)
                {
                    foreach (string keyName in key.GetSubKeyNames())
                    using (RegistryKey subKey = key.OpenSubKey(keyName))
                    {
                        displayName = subKey.GetValue("DisplayName") as string;
                        if (displayName != null && displayName.Contains(programName))
                        {
                            return true;
                        }
                    }
                    key.Close();
                }
            }

            /// Comprueba Windows x86 HKEY_CURRENT_USER
            /// 
            /// SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall
            registryKey = $@"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall";
            using (RegistryKey key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(registryKey))
            {
                if (key != null)
                {
                    foreach (string keyName in key.GetSubKeyNames())
                    using (RegistryKey subKey = key.OpenSubKey(keyName))
                    {
                        displayName = subKey.GetValue("DisplayName") as string;
                        if (displayName != null && displayName.Contains(programName))
                        {
                            return true;
                        }
                    }
                    key.Close();
                }
            }

            // Reached only when none of the three locations had a matching entry.
            return false;
        }
        #endregion

        #region WebView2 Login con Certificado e llave del SAT
        /// <summary>
        /// Loads the stored certificate record, finds the "Aud_FielTemporal" book, and reads the
        /// certificate and key file names and bytes stored against that record. It then injects
        /// helper functions into the login page and runs them to fill the certificate input, the
        /// key input and the password field, and finally clicks submit. ExecuteScriptAsync results
        /// are not awaited, so true only means the scripts were queued, not that sign-in worked.
        /// Errors are shown in a message box and return false.
        /// </summary>
        private bool IsLoggin()
        {
            try
            {
                // Obtiene el Archivo FIELTemporal que sera iniciado en el WebView2
                CLS_FielTemporalInfo oFielTempInfo = new CLS_FielTemporal_BAL().GetFIELInfo();

                // Obtener el libro
                CLS_Book oBook = new CLS_Book();
                CLS_BookInfo oBookInfo = new CLS_BookInfo();
                // The book's Id, together with the certificate record's Id and a field name,
                // locates each stored attachment below.
                oBookInfo = oBook.GetBook("Aud_FielTemporal");

                // Obtener los archivos
                CLS_FileFieldAttachmentBAL oFieldAtt = new CLS_FileFieldAttachmentBAL();
                // The stored file names are reused, so the injected File objects carry the same
                // names as the originals.
                string certName = oFieldAtt.GetFileName(oBookInfo.Id, "E", oFielTempInfo.Id, "RutaCertificado");
                byte[] certBytes = oFieldAtt.GetFileData(oBookInfo.Id, "E", oFielTempInfo.Id, "RutaCertificado");
                string keyName = oFieldAtt.GetFileName(oBookInfo.Id, "E", oFielTempInfo.Id, "RutaKey");
                byte[] keyBytes = oFieldAtt.GetFileData(oBookInfo.Id, "E", oFielTempInfo.Id, "RutaKey");


                // Crear la función, para convertir un B64 a un archivo
                string B64toFileHandler = string.Empty;
                // B64toFile turns base64 into bytes with atob and wraps them in a File inside a
                // DataTransfer, whose FileList can be assigned to an input's files. triggerInput
                // fires input and change so the page reacts as if a user picked the file. setcer
                // and setkey target fileCertificate and filePrivateKey on the first form. This
                // text must contain no single quote or line break, because it is later placed
                // inside a single-quoted literal.
                B64toFileHandler += "function B64toFile(PfxB64, filename) {";
                B64toFileHandler += "let u8arr = Uint8Array.from(atob(PfxB64), c => c.charCodeAt(0));";
                B64toFileHandler += "let dataTransferCert = new DataTransfer();";
                B64toFileHandler += "dataTransferCert.items.add(new File([u8arr], filename, { lastModified: new Date() }));";
                B64toFileHandler += "return dataTransferCert.files;";
                B64toFileHandler += "}";
                B64toFileHandler += "function triggerInput(element) {";
                B64toFileHandler += "element.dispatchEvent(new window.Event(\"input\", { bubbles: true }));";
                B64toFileHandler += "element.dispatchEvent(new Event(\"change\")); ";
                B64toFileHandler += "}";
                B64toFileHandler += "function setcer(b64cer,namecer){";
                B64toFileHandler += "document.forms[0].elements.fileCertificate.files = B64toFile(b64cer,namecer);";
                B64toFileHandler += "triggerInput(document.querySelector(\"#fileCertificate\")); ";
                B64toFileHandler += "}";
                B64toFileHandler += "function setkey(b64key,namekey){";
                B64toFileHandler += "document.forms[0].elements.filePrivateKey.files = B64toFile(b64key,namekey);";
                B64toFileHandler += "triggerInput(document.querySelector(\"#filePrivateKey\"));";
                B64toFileHandler += "}";

                // Embeber la función en un script del navegador
                StringBuilder script = new StringBuilder();
                // Adding the code as a script element in head makes setcer and setkey global, so
                // the later ExecuteScriptAsync calls can reach them. This script has to run before
                // those calls.
                script.Append("var script = document.createElement('script'); ");
                script.Append("script.type ='text/javascript'; ");
                script.Append("script.text = '" + B64toFileHandler + "'; ");
                script.Append("document.getElementsByTagName('head')[0].appendChild(script);");



                // Ejecutamos en WebView el script
                WebViewEdge.CoreWebView2.ExecuteScriptAsync(script.ToString());

                // Convertimos a archivo b64 y lo agregamos a su control correspondiente (#fileCertificate)
                WebViewEdge.CoreWebView2.ExecuteScriptAsync("setcer('" + Convert.ToBase64String(certBytes) + "','" + EscapeJs(certName) + "')");

                // Detenemos la ejecución, para evitar bloqueos 
                Thread.Sleep(100);

                // Convertimos a archivo b64 y lo agregamos a su control correspondiente (#filePrivateKey)
                WebViewEdge.CoreWebView2.ExecuteScriptAsync("setkey('" + Convert.ToBase64String(keyBytes) + "','" + EscapeJs(keyName) + "')");

                // Detenemos la ejecución, para evitar bloqueos 
                Thread.Sleep(100);

                // Agregamos la clave de nuestro FIELTemporal al control correspondiente de la página web (#privateKeyPassword)
                WebViewEdge.CoreWebView2.ExecuteScriptAsync("document.querySelector('#privateKeyPassword').value='" + EscapeJs(oFielTempInfo.ClavePrivada) + "';");

                // Detenemos la ejecución, para evitar bloqueos 
                Thread.Sleep(700);

                // Ejecutamos la autenticación con el Botón de Iniciar Sesión
                WebViewEdge.CoreWebView2.ExecuteScriptAsync("document.forms[0].elements.submit.click();");

                // The submit result arrives later as a new navigation, not here.
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show($"IsLoggin: {ex.Message}", "Ha ocurrido un error", MessageBoxButtons.OK);
                return false;
            }
        }
        #endregion

        #region Funciones del Navegador WebView2
        /// <summary>
        /// Passing null uses the default WebView2 environment. CoreWebView2 stays null until this
        /// await finishes, so every Navigate or ExecuteScriptAsync call depends on it.
        /// </summary>
        private async Task StartBrowser()
        {
            try
            {
                // Iniciar el Navegador si es que el runtime de WebView2 esta instalado
                if (IsInstalledWebViewRuntime(WebViewProgramName))
                {
                    await WebViewEdge.EnsureCoreWebView2Async(null);
                }
            }
            catch (Exception ex)
            {
                // Rethrown with a prefix so InicializarNavegador's message box shows where the
                // failure happened.
                throw new Exception($"StartBrowser: {ex.Message}");
            }
        }
        /// <summary>
        /// Does nothing when the runtime is present. Otherwise it shows the splash, creates the
        /// folder, and downloads both installers at the same time. Task.WhenAll faults if either
        /// download fails, and that error reaches ConfigurarNavegador's message box with a prefix.
        /// </summary>
        private async Task DownloadRuntimes()
        {
            try
            {
                if (!IsInstalledWebViewRuntime(WebViewProgramName))
                {
                    // Informar que se están descargando las plataformas necesarias
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Descargando WebViewRuntime para su sistema...",
                        MssgGral = "Por favor espere..."
                    });

                    // CreateDirectory also creates the intermediate Temp folder of the relative
                    // path.
                    if (!Directory.Exists(downloadPath))
                    {
                        Directory.CreateDirectory(downloadPath);
                    }

                    // Descargar las plataformas WebView 32 y 64 bits
                    await Task.WhenAll(new List<Task>
                    {
                        DownloadFileAsync(Links.WebViewRuntimex64, $"{downloadPath}WVR_x64.exe"),
                        DownloadFileAsync(Links.WebViewRuntimex86, $"{downloadPath}WVR_x86.exe")
                    });
                }

            }
            catch (Exception ex)
            {
                throw new Exception($"DownloadRuntimes: {ex.Message}");
            }
        }

        /// <summary>
        /// async void, so errors after its first await cannot reach the try block in Shown. They
        /// are caught and shown here instead.
        /// </summary>
        private async void InicializarNavegador()
        {
            try
            {
                // Iniciar el Navegador si es que el runtime de WebView2 esta instalado
                if (IsInstalledWebViewRuntime(WebViewProgramName))
                {
                    // Aqui le informamos al WebView2 que el navegador esta iniciando
                    await StartBrowser();

                    // Informar a el usuario  
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Accediendo a los Visores",
                        MssgGral = "Por favor espere..."
                    });

                    // Enviar al WebBrowser a la página de inicio del SAT, dependiendo del Tipo de Visor
                    if (TipoVisor == CLS_VisoresSATDataInfo.TipoVisorEnum.IngresosEgresos)
                    {
                        // Loading is asynchronous. The form filling happens in NavigationCompleted
                        // once this page finishes.
                        WebViewEdge.CoreWebView2.Navigate(Links.VisorHome);
                    }

                    if (TipoVisor == CLS_VisoresSATDataInfo.TipoVisorEnum.Otros)
                    {
                        WebViewEdge.CoreWebView2.Navigate(Links.VisorGeneralRoot);

                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show($"InicializarNavegador: {ex.Message}", "Ha ocurrido un error", MessageBoxButtons.OK);
            }
        }
        /// <summary>
        /// After DownloadRuntimes, if the runtime is still missing, opens the download folder in
        /// the shell and asks the user to install. Clicking OK closes the form. At that point
        /// FormClosing finds no runtime and skips logout.
        /// </summary>
        private async void ConfigurarNavegador()
        {
            try
            {
                // Descargar los Runtimes necesarios
                await DownloadRuntimes();

                // Si no esta instalado, abrir la carpeta de los instaladores descargados
                if (!IsInstalledWebViewRuntime(WebViewProgramName))
                {
                    // Indicarle la carpeta de los instaladores descargados
                    var processStartInfo = new ProcessStartInfo
                    {
                        FileName = downloadPath,
                        UseShellExecute = true,
                        Verb = "open"
                    };

                    // Inicarlo
                    Process.Start(processStartInfo);

                    // Alertar a el usuario que se esta iniciando la instalación
                    if (MessageBox.Show("Se ha finalizado la descarga, instale la versión de su sistema operativo...", "Proceso de Instalación") == DialogResult.OK)
                    {
                        // Closing here leads to FormClosing, where the runtime check fails again,
                        // so no logout navigation is attempted.
                        Close();
                    }
                }
            }
            catch (Exception ex)
            {
                // Download or shell errors end up here, and the form stays open without a browser.
                MessageBox.Show($"ConfigurarNavegador: {ex.Message}", "Ha ocurrido un error", MessageBoxButtons.OK);
            }
        }

        #endregion

        #region Funciones generales
        /// <summary>
        /// Downloads one file to pathFile and disposes the WebClient afterwards. The catch rethrows
        /// unchanged, keeping the original stack.
        /// </summary>
        private async Task DownloadFileAsync(string url, string pathFile)
        {
            try
            {
                using (WebClient webClient = new WebClient())
                {
                    await webClient.DownloadFileTaskAsync(url, pathFile);
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// True only for an https address on the same host as LoginFielPage (host compared
        /// case-insensitively) whose path starts with pathPrefix. For example, a source with path
        /// /nidp/app/login matches prefix "/nidp/app" but not "/nidp/wsfed". A null source gives
        /// false.
        /// </summary>
        private static bool IsLoginPage(Uri source, string pathPrefix)
        {
            Uri loginUri = new Uri(Links.LoginFielPage);
            return source != null
                && source.Scheme == Uri.UriSchemeHttps
                && string.Equals(source.Host, loginUri.Host, StringComparison.OrdinalIgnoreCase)
                && source.AbsolutePath.StartsWith(pathPrefix, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Makes text fit inside a single-quoted script literal. Backslashes are doubled first so
        /// the backslashes added later are not doubled again: a'b becomes a\'b. Line breaks become
        /// \r and \n. Null gives an empty string.
        /// </summary>
        private static string EscapeJs(string value)
        {
            if (value == null)
            {
                return string.Empty;
            }
            return value.Replace("\\", "\\\\").Replace("'", "\\'").Replace("\r", "\\r").Replace("\n", "\\n");
        }
        #endregion

        #region Eventos y Notificaciones

        /// <summary>
        /// HIDELOADING carries no messages. Any StepCustom other than the two handled is ignored.
        /// </summary>
        private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            switch (e.Response.StepCustom)
            {
                case "SHOWLOADING":

                    // Mostrar el control de Loading
                    LoadingSplash.SetCaption(e.Response.MssgGral);
                    LoadingSplash.SetDescription(e.Response.MssgDet);
                    LoadingSplash.Show();
                    break;
                case "HIDELOADING":

                    // Ocultar el control de Loading
                    LoadingSplash.Hide();
                    break;
            }
        }

        /// <summary>
        /// Nothing runs on Load. Setup happens in the constructor and in Shown.
        /// </summary>
        private void xANC140010_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Both calls are async void and return at their first await. Setup and navigation
        /// therefore start back to back without waiting for each other, and the title and caption
        /// are set right away.
        /// </summary>
        private void xANC140010_Shown(object sender, EventArgs e)
        {
            try
            {
                ConfigurarNavegador();

                InicializarNavegador();

                Text = "VISORES";
                FormNameBarStaticItem.Caption = Name;
            }
            catch (Exception ex)
            {
                MessageBox.Show($"xANC140010_Shown: {ex.Message}", "Ha ocurrido un error", MessageBoxButtons.OK);
            }

        }

        // Eventos WebView2
        private void WebViewEdge_NavigationCompleted(object sender, CoreWebView2NavigationCompletedEventArgs e)
        {
            // Runs after every completed navigation, without checking whether it succeeded. The
            // four checks are independent ifs on the current Source: two are login path prefixes
            // and two are exact viewer addresses.
            try
            {
                // Iniciar sesión por medio del FIEL
                if (IsLoginPage(WebViewEdge.Source, "/nidp/wsfed"))
                {
                    // This is the credential-choice page under /nidp/wsfed. Clicking buttonFiel
                    // switches to certificate login, and that page's own completion then reaches
                    // the next branch.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Iniciando sesión por FIEL",
                        MssgGral = "Por favor espere..."
                    });
                    Thread.Sleep(100);

                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(@"window.document.getElementById('buttonFiel').click()");

                    Thread.Sleep(600);
                }

                // Si estamos en la página del login por medio del Fiel
                if (IsLoginPage(WebViewEdge.Source, "/nidp/app") && !IsLoginPage(WebViewEdge.Source, "/nidp/app/plogout"))
                {
                    // Certificate login page under /nidp/app. The logout path is excluded so that
                    // the logout navigation on close does not inject credentials again.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Iniciando sesión",
                        MssgGral = "Por favor espere..."
                    });

                    // The return value is ignored. Failures have already been shown by IsLoggin.
                    IsLoggin();

                    Thread.Sleep(300);
                    // Hides the splash once the login scripts are queued. The page after sign-in
                    // comes as a later navigation.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "HIDELOADING",
                    });
                }

                // Funciones Javascript para seleccionar las opciones de la consulta
                string js = string.Empty;
                // Prepended to each form script. selectDropdownByValue picks the option whose
                // visible text equals the given text, not its value. If none matches, option is
                // undefined and the page script throws. selectRadioById only sets checked.
                js += "function selectDropdownByValue(elementId, text) { let select = document.querySelector(elementId); let options = Array.from(select.options); let option = options.find(item => item.text === text); option.selected = true; }";
                js += "function selectRadioById(elementId) { document.querySelector(elementId).checked = true; }";


                // Si estamos en la página del inicio del visor de consultas
                if (WebViewEdge.Source.AbsoluteUri == Links.VisorHome)
                {
                    // Modificamos la página para eliminar ciertos datos de navegación
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync("for (var i = 0; (li = document.querySelectorAll('.navbar-nav.ml-auto li')[i]); i++) { if (li.innerText == 'Inicio') li.parentNode.removeChild(li); console.log(li.innerText); }");

                    // Esperar a que se ejecute bien
                    Thread.Sleep(800);

                    // Seleccionar el Radio Button (Emisor/Receptor)
                    string direccionSelected = this.FacturaDireccion.ToString().ToLower().Substring(0, 3);
                    // A direction value named Receptor would give "rec" and the id #rbEmiRec_rec.
                    // The button is clicked so the page's handlers run, and then checked directly.
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(js + " document.querySelector('#rbEmiRec_" + direccionSelected + "').click(); selectRadioById('#rbEmiRec_" + direccionSelected + "');");
                    // Esperar a que se ejecute bien 
                    Thread.Sleep(800);

                    // Seleccionar el Radio Button (Recibidos/Expedidos)
                    string cfdiTipoSelected = this.CFDITipo.ToString().Substring(0, 3);
                    // A type value named Recibidos would give "Rec", keeping its case, and the id
                    // #rbTipoCFDI_Rec.
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(js + " document.querySelector('#rbTipoCFDI_" + cfdiTipoSelected + "').click(); selectRadioById('#rbTipoCFDI_" + cfdiTipoSelected + "');");
                    // Esperar a que se ejecute bien 
                    Thread.Sleep(800);

                    // Seleccionar el ejercicio, de acuerdo a el ejercicio en la Facturación
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(js + $" document.querySelector('select').addEventListener('change', selectDropdownByValue('select', '{Ejercicio}')); document.querySelector('select').dispatchEvent(new Event('change'));");
                    // Esperar a que se ejecute bien 
                    Thread.Sleep(800);

                    // Seleccionar regimen al que pertenece la página, de acuerdo a lo configurado en el "Datos del Contador"
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(js + " document.querySelector('#cmbRégimen2').addEventListener('change', selectDropdownByValue('#cmbRégimen2', '" + EscapeJs(Regimen) + "')); document.querySelector('#cmbRégimen2').dispatchEvent(new Event('change'));");
                    // Esperar a que se ejecute bien 
                    Thread.Sleep(800);

                    // Ejecutar la Acción (Boton de Consulta mediante JavaScript por el momento)
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync("window.document.querySelector('.btn.blueButton').click();");
                    // The year and regime scripts set their selects as soon as
                    // selectDropdownByValue is evaluated as an argument, before change is
                    // dispatched. The splash is then hidden after the consult click is queued.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "HIDELOADING",
                    });

                }

                // Si estamos en la página del consultor general o "diferente"
                if (WebViewEdge.Source.AbsoluteUri == Links.VisorGeneralHome)
                {
                    // Waits 3000 ms before filling the general viewer, longer than the 800 ms
                    // steps used on the other viewer.
                    Thread.Sleep(3000);

                    // Seleccionar el ejercicio, de acuerdo a el ejercicio en la Facturación
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(js + $" document.querySelector('select').addEventListener('change', selectDropdownByValue('select', '{Ejercicio}')); document.querySelector('select').dispatchEvent(new Event('change'));");
                    // Esperar a que se ejecute bien 
                    Thread.Sleep(800);

                    // Ejecutar la Acción (Boton de Consulta mediante JavaScript por el momento)
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync("window.document.querySelector('.btn.blueButton').click();");
                    // This viewer only gets the year and the consult click. Direction, type and
                    // regime are not used here.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "HIDELOADING",
                    });
                }
            }
            catch (Exception ex)
            {
                // Also catches a null CoreWebView2 or Source and a Substring failure from a short
                // enum name.
                MessageBox.Show($"WebViewEdge_NavigationCompleted: {ex.Message}", "Ha ocurrido un error", MessageBoxButtons.OK);
            }

        }

        /// <summary>
        /// The three empty handlers below are subscribed in the constructor, but only when the
        /// runtime is found.
        /// </summary>
        private void WebViewEdge_ContentLoading(object sender, CoreWebView2ContentLoadingEventArgs e)
        {
        }
        private void WebViewEdge_CoreWebView2InitializationCompleted(object sender, CoreWebView2InitializationCompletedEventArgs e)
        {
        }
        private void WebViewEdge_NavigationStarting(object sender, CoreWebView2NavigationStartingEventArgs e)
        {
        }


        /// <summary>
        /// Starts the logout navigation and then blocks for 4150 ms. Closing is not cancelled, so
        /// the form closes after the wait whether or not the logout page has loaded. If
        /// CoreWebView2 is still null, the Navigate call throws and is reported in the catch.
        /// </summary>
        private void xANC140010_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (IsInstalledWebViewRuntime(WebViewProgramName))
                {
                    // Informar a el usuario  
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Cerrando sesión",
                        MssgGral = "Por favor espere..."
                    });

                    // Navegar a la página de cierre de sesión
                    WebViewEdge.CoreWebView2.Navigate(Links.LogOut);
                    Thread.Sleep(4150);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show($"xANC140010_FormClosing: {ex.Message}", "Ha ocurrido un error", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Repeats the logout from FormClosing. This handler itself does not close the form.
        /// </summary>
        private void BarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (IsInstalledWebViewRuntime(WebViewProgramName))
                {
                    // Informar a el usuario  
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Cerrando sesión",
                        MssgGral = "Por favor espere..."
                    });

                    // Navegar a la página de cierre de sesión
                    WebViewEdge.CoreWebView2.Navigate(Links.LogOut);
                    Thread.Sleep(4150);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show($"BarButtonItem_ItemClick: {ex.Message}", "Ha ocurrido un error", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Nothing runs after the form has closed.
        /// </summary>
        private void xANC140010_FormClosed(object sender, FormClosedEventArgs e)
        {

        }


        #endregion
    }
}
