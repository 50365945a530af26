/*
 * Hosts an embedded Edge WebView2 browser and drives the tax authority's CFDI viewer pages for the
 * user. On Load the browser is initialized and sent to one of two viewer addresses chosen by
 * TipoVisor. Every finished navigation goes through WebViewEdge_NavigationCompleted, which
 * recognizes the page by its URL and injects JavaScript. On the credential-choice page it picks
 * the e-signature option; on the e-signature form it loads the stored certificate, key and
 * password; on the viewer home pages it sets the filters from the IO properties and clicks search.
 * A loading splash is shown and hidden through CallBack events keyed by StepCustom strings.
 * Closing the form or pressing the exit button navigates to the logout page first.
 */
using DevExpress.Skins;
using DevExpress.XtraBars;
using Microsoft.Win32;
using Microsoft.Web.WebView2.Core;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Net.Cache;
using System.Text;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.EVRERA.Controls;
using DevExpress.XtraEditors;
using DevExpress.XtraLayout;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Forms.VisoresSAT
{
    /// <summary>
    /// The IO properties should be set before the form is shown, because InicializarNavegador reads
    /// TipoVisor once the browser is ready and the navigation handler reads the rest.
    /// </summary>
    public class xANC140010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Splash control flows through this object: FireEvent with StepCustom "SHOWLOADING" or
        /// "HIDELOADING" is handled in Callback_GralCallBack, which subscribes in the constructor.
        /// </summary>
        protected CLS_BackgroundCallBack CallBack;
        #region Constants Or Enumerations

        /// <summary>
        /// Assigned only in the Load handler; Callback_GralCallBack dereferences it, so loading
        /// events must not be fired before Load has run.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;

        /// <summary>
        /// NavigationCompleted compares the browser's address with VisorHome and VisorGeneralHome
        /// as exact strings, so these two must match the page addresses character for character,
        /// including case and the absence of a trailing slash.
        /// </summary>
        public struct Links
        {
            public const string LoginCiecPage = "https://loginda.siat.sat.gob.mx/nidp/wsfed/ep?id=ciec&sid=0&option=credential&sid=0";

            public const string LoginFielPage = "https://loginda.siat.sat.gob.mx/nidp/app/login?id=fiel";

            public const string VisorHome = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Home";

            public const string VisorRoot = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx";

            public const string VisorGeneralVisorIngreso = "https://ptscvisorcfdi.clouda.sat.gob.mx/VisorIngresos";

            public const string VisorGeneralHome = "https://ptscvisorcfdi.clouda.sat.gob.mx/Home";

            public const string VisorGeneralRoot = "https://ptscvisorcfdi.clouda.sat.gob.mx";

            public const string LogOut = "https://loginda.siat.sat.gob.mx/nidp/app/plogout";

            public const string Test = "https://www.google.com";

            public const string DownloadWebView2Runtime = "https://developer.microsoft.com/en-us/microsoft-edge/webview2/";
        }

        #endregion Constants Or Enumerations

        #region Variables

        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;

        private Microsoft.Web.WebView2.WinForms.WebView2 WebViewEdge;

        #endregion Variables

        #region IO

        /// <summary>
        /// Inserted into the year dropdown script as its decimal text; the option whose visible
        /// text equals that text is selected.
        /// </summary>
        public int Ejercicio { get; set; }

        public CLS_VisoresSATDataInfo.TipoVisorEnum TipoVisor { get; set; }

        /// <summary>
        /// The lowercased first three letters of the enum name form the radio id suffix, e.g. a
        /// member named "Recibidos" gives "#rbEmiRec_rec"; a name shorter than three letters makes
        /// Substring throw, which ends in the error message box.
        /// </summary>
        public CLS_VisoresSATDataInfo.FacturaDireccionEnum FacturaDireccion { get; set; }

        /// <summary>
        /// Same suffix rule as FacturaDireccion but without lowercasing, so the enum name's casing
        /// must match the page's radio ids.
        /// </summary>
        public CLS_VisoresSATDataInfo.CFDITipoEnum CFDITipo { get; set; }

        /// <summary>
        /// Escaped with EscaparJs and matched exactly against the visible option text of the regime
        /// dropdown; null is treated as an empty string.
        /// </summary>
        public string Regimen { get; set; }

        #endregion IO

        #region Functions

        /// <summary>
        /// InitializeComponent must run first because the rest uses the designer-created controls
        /// and ExitBarButtonItem. When neither registry check finds the runtime, the download page
        /// opens in the default browser and the constructor throws, so no form instance reaches the
        /// caller, which has to handle the exception.
        /// </summary>
        public xANC140010()
        {
            InitializeComponent();

            if (!IsInstalledWebViewCurrentUser() && !IsInstalledWebViewLocalMachine())
            {
                //Abre el browser en la pagina de descarga de WebView2 Runtime
                System.Diagnostics.Process.Start(Links.DownloadWebView2Runtime);

                throw new Exception("Microsoft Edge WebView2 Runtime no se encuentra instalado, acceda al siguiente link: " + Links.DownloadWebView2Runtime + " para descargar...");
            }

            CallBack = new CLS_BackgroundCallBack();
            CallBack.GralCallBack += Callback_GralCallBack;
            ExitBarButtonItem.ItemClick += BarButtonItem_ItemClick;
        }

        /// <summary>
        /// On a 64-bit OS the path under WOW6432Node is read, the 32-bit registry view where the
        /// per-machine registration is looked up.
        /// </summary>
        private bool IsInstalledWebViewLocalMachine()
        {
            string view2ClientsKey = Environment.Is64BitOperatingSystem
                                        ? @"SOFTWARE\WOW6432Node\Microsoft\EdgeUpdate\Clients"
                                        : @"SOFTWARE\Microsoft\EdgeUpdate\Clients";

            using (RegistryKey key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(view2ClientsKey + @"\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}"))
            {
                // Only the runtime's own client key with a version value counts as installed.
                if (key != null && !string.IsNullOrEmpty(key.GetValue("pv") as string))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// A looser per-user check: any subkey at all under Clients makes this return true, not
        /// only the runtime's own key.
        /// </summary>
        private bool IsInstalledWebViewCurrentUser()
        {
            string view2ClientsKey = @"Software\Microsoft\EdgeUpdate\Clients";

            using (RegistryKey key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(view2ClientsKey))
            {
                if (key != null && key.GetSubKeyNames().Any())
                {
                    return true;
                }
            }

            return false;
        }

        // Escapa un valor para insertarlo dentro de una cadena JavaScript delimitada por comillas simples.
        private static string EscaparJs(string valor)
        {
            // Backslashes are doubled first, so the backslashes added for quotes and line breaks
            // are not doubled again; e.g. O'Neil\x becomes O\'Neil\\x.
            return (valor ?? string.Empty)
                .Replace("\\", "\\\\")
                .Replace("'", "\\'")
                .Replace("\r", "\\r")
                .Replace("\n", "\\n");
        }

        /// <summary>
        /// Fills the e-signature login form from the stored record: it reads the record, finds the
        /// book by code, fetches the certificate and key attachments, injects helper functions into
        /// the page and then calls them. It returns true once every script call has been issued
        /// without an exception; it neither waits for nor checks the login result. Any exception is
        /// shown in a message box and gives false.
        /// </summary>
        private bool IsLoggin()
        {
            try
            {
                // Obtenemos la información de la fiel.
                CLS_FielTemporalInfo Data = new CLS_FielTemporal_BAL().GetFIELInfo();

                // Declaramos, instanciamos y accedemos al código del libro Aud_FielTemporal
                CLS_Book oBook = new CLS_Book();
                CLS_BookInfo book = new CLS_BookInfo();
                // The book Id together with Data.Id identifies the attachment rows read below.
                book = oBook.GetBook("Aud_FielTemporal");

                // Llenamos records.
                CLS_FileFieldAttachmentBAL oFile = new CLS_FileFieldAttachmentBAL();
                // Each file is fetched twice, name and bytes, under the field names
                // "RutaCertificado" and "RutaKey".
                string strFileNamecert = oFile.GetFileName(book.Id, "E", Data.Id, "RutaCertificado");
                byte[] BytesArrayDataCert = oFile.GetFileData(book.Id, "E", Data.Id, "RutaCertificado");
                string strFileNamekey = oFile.GetFileName(book.Id, "E", Data.Id, "RutaKey");
                byte[] BytesArrayDataKey = oFile.GetFileData(book.Id, "E", Data.Id, "RutaKey");

                // Definimos script para convertir archivos en base64 a archivos locales, inyectar rutas e iniciar sesión.
                string script = string.Empty;
                // B64toFile decodes the base64 text into bytes and wraps them in a File inside a
                // DataTransfer, whose files list can be assigned to a file input. triggerInput
                // then fires input and change so the page's own scripts notice the new files.
                script += "function B64toFile(PfxB64, filename) {";
                script += "let u8arr = Uint8Array.from(atob(PfxB64), c => c.charCodeAt(0));";
                script += "let dataTransferCert = new DataTransfer();";
                script += "dataTransferCert.items.add(new File([u8arr], filename, { lastModified: new Date() }));";
                script += "return dataTransferCert.files;";
                script += "}";
                script += "function triggerInput(element) {";
                script += "element.dispatchEvent(new window.Event(\"input\", { bubbles: true }));";
                script += "element.dispatchEvent(new Event(\"change\")); ";
                script += "}";
                script += "function setcer(b64cer,namecer){";
                script += "document.forms[0].elements.fileCertificate.files = B64toFile(b64cer,namecer);";
                script += "triggerInput(document.querySelector(\"#fileCertificate\")); ";
                script += "}";
                script += "function setkey(b64key,namekey){";
                script += "document.forms[0].elements.filePrivateKey.files = B64toFile(b64key,namekey);";
                script += "triggerInput(document.querySelector(\"#filePrivateKey\"));";
                script += "}";

                // The helper code is embedded below inside single quotes, so it must contain no
                // single quotes or line breaks; that is why it uses only double quotes and is
                // built on one line.
                StringBuilder sb = new StringBuilder();
                sb.Append("var script = document.createElement('script'); ");
                sb.Append("script.type ='text/javascript'; ");
                sb.Append("script.text = '" + script + "'; ");
                sb.Append("document.getElementsByTagName('head')[0].appendChild(script);");

                // Ejectaumos y demás cositas.
                WebViewEdge.CoreWebView2.ExecuteScriptAsync(sb.ToString());

                // Inyectamos datos.
                WebViewEdge.CoreWebView2.ExecuteScriptAsync("setcer('" + Convert.ToBase64String(BytesArrayDataCert) + "','" + EscaparJs(strFileNamecert) + "')");
                // ExecuteScriptAsync calls are not awaited; these fixed pauses are the only
                // spacing between the injected steps.
                System.Threading.Thread.Sleep(100);

                // Inyectamos datos 2.
                WebViewEdge.CoreWebView2.ExecuteScriptAsync("setkey('" + Convert.ToBase64String(BytesArrayDataKey) + "','" + EscaparJs(strFileNamekey) + "')");
                System.Threading.Thread.Sleep(100);

                // Inyectamos las demás cosas.
                WebViewEdge.CoreWebView2.ExecuteScriptAsync("document.querySelector('#privateKeyPassword').value='" + EscaparJs(Data.ClavePrivada) + "';");
                // A longer pause separates filling in the password from the submit click.
                System.Threading.Thread.Sleep(700);
                WebViewEdge.CoreWebView2.ExecuteScriptAsync("document.forms[0].elements.submit.click();");

                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show("IsLoggin: " + ex.Message, "Ha ocurrido un error", MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Any initialization error is rethrown as a plain Exception whose message starts with
        /// "StartBrowser: ", so only the message survives.
        /// </summary>
        private async System.Threading.Tasks.Task StartBrowser()
        {
            try
            {
                await WebViewEdge.EnsureCoreWebView2Async();
            }
            catch (Exception ex)
            {
                throw new Exception("StartBrowser: " + ex.Message);
            }
        }

        /// <summary>
        /// This is async void, so the Load handler's try/catch only covers the part before the
        /// first await. An error after the await is therefore shown here.
        /// </summary>
        private async void InicializarNavegador()
        {
            try
            {
                await StartBrowser();

                // Reached only after CoreWebView2 exists; the splash stays up until a
                // NavigationCompleted branch hides it.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING",
                    MssgDet = "Accediendo a los Visores",
                    MssgGral = "Por favor espere..."
                });

                // ***Webview envía valores de WebView al visor para rellenar y hacer click automático a los campos.***
                if (TipoVisor == CLS_VisoresSATDataInfo.TipoVisorEnum.Ingresos)
                    WebViewEdge.CoreWebView2.Navigate(Links.VisorHome);

                // When TipoVisor is neither Ingresos nor General, no navigation happens and the
                // splash is left shown.
                if (TipoVisor == CLS_VisoresSATDataInfo.TipoVisorEnum.General)
                    WebViewEdge.CoreWebView2.Navigate(Links.VisorGeneralRoot);
            }
            catch (Exception ex)
            {
                MessageBox.Show("InicializarNavegador: " + ex.Message, "Ha ocurrido un error", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Any StepCustom value other than these two is ignored.
        /// </summary>
        private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            switch (e.Response.StepCustom)
            {
                case "SHOWLOADING":
                    LoadingSplash.SetCaption(e.Response.MssgGral);
                    LoadingSplash.SetDescription(e.Response.MssgDet);
                    LoadingSplash.Show();
                    break;

                case "HIDELOADING":
                    LoadingSplash.Hide();
                    break;
            }
        }

        #endregion Functions

        #region Events

        /// <summary>
        /// The splash must be created before InicializarNavegador, whose first event needs it. That
        /// call returns at its first await, so the title and caption below are set before any
        /// navigation.
        /// </summary>
        private void xANC140010_Load(object sender, EventArgs e)
        {
            try
            {
                LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Default, DevExpress.Utils.HorzAlignment.Default);
                InicializarNavegador();

                Text = "VISORES";
                FormNameBarStaticItem.Caption = Name;
            }
            catch (Exception ex)
            {
                MessageBox.Show("xANC140010_Load: " + ex.Message, "Ha ocurrido un error", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Runs after every navigation, redirects included, and branches on the current address.
        /// The two login checks look at different paths and the viewer checks need exact addresses,
        /// so at most one branch acts per navigation.
        /// </summary>
        private void WebViewEdge_NavigationCompleted(object sender, CoreWebView2NavigationCompletedEventArgs e)
        {
            try
            {
                // On the credential-choice page the e-signature button is clicked; the /nidp/app
                // page that follows is handled by the next branch.
                if (WebViewEdge.Source.AbsoluteUri.Contains("loginda.siat.sat.gob.mx/nidp/wsfed"))
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Iniciando sesión por FIEL",
                        MssgGral = "Por favor espere..."
                    });

                    //Iniciar la sesión por FIEL automáticamente.
                    System.Threading.Thread.Sleep(100);
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync("window.document.getElementById('buttonFiel').click()");//FIEL
                    System.Threading.Thread.Sleep(600);//Necesitamos la pausa
                }

                // Scheme, host and path are checked as separate parts. The logout path is excluded
                // so that logging out on close does not trigger another login fill.
                if (WebViewEdge.Source.Scheme == Uri.UriSchemeHttps && WebViewEdge.Source.Host == "loginda.siat.sat.gob.mx" && WebViewEdge.Source.AbsolutePath.StartsWith("/nidp/app", StringComparison.Ordinal)
                    && !WebViewEdge.Source.AbsolutePath.StartsWith("/nidp/app/plogout", StringComparison.Ordinal))
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWLOADING",
                        MssgDet = "Iniciando sesión",
                        MssgGral = "Por favor espere..."
                    });

                    // Llenar form FormSendCertificate
                    IsLoggin();
                    System.Threading.Thread.Sleep(300);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "HIDELOADING"
                    });
                }

                // Definimos script para rellenar y hacer click a los campos selects, envia valores de AuditaNET y hace click al botón principal.
                string script = string.Empty;
                // selectDropdownByValue picks the option by its visible text; if no option
                // matches, option is undefined and the injected script fails in the page.
                script += "function selectDropdownByValue(elementId, text) { let select = document.querySelector(elementId); let options = Array.from(select.options); let option = options.find(item => item.text === text); option.selected = true; }";
                script += "function selectRadioById(elementId) { document.querySelector(elementId).checked = true; }";

                //Visor Ingresos.
                if (WebViewEdge.Source.AbsoluteUri == Links.VisorHome)
                {
                    // Quita los items del navbar (opcional)
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync("for (var i = 0; (li = document.querySelectorAll('.navbar-nav.ml-auto li')[i]); i++) { if (li.innerText == 'Inicio') li.parentNode.removeChild(li); console.log(li.innerText); }");
                    System.Threading.Thread.Sleep(800);

                    // Selección de emitidos y recibidos.
                    string strEmiRec_XXX = FacturaDireccion.ToString().ToLower().Substring(0, 3);
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(script + " document.querySelector('#rbEmiRec_" + strEmiRec_XXX + "').click(); selectRadioById('#rbEmiRec_" + strEmiRec_XXX + "');");
                    System.Threading.Thread.Sleep(800);

                    // Selección del tipo de CFDI.
                    string strTipoCFDI_XXX = CFDITipo.ToString().Substring(0, 3);
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(script + " document.querySelector('#rbTipoCFDI_" + strTipoCFDI_XXX + "').click(); selectRadioById('#rbTipoCFDI_" + strTipoCFDI_XXX + "');");
                    System.Threading.Thread.Sleep(800);

                    // Ingresar año
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(script + " document.querySelector('select').addEventListener('change', selectDropdownByValue('select', '" + Ejercicio + "')); document.querySelector('select').dispatchEvent(new Event('change'));");
                    System.Threading.Thread.Sleep(800);

                    // Ingresar regimen
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(script + " document.querySelector('#cmbRégimen2').addEventListener('change', selectDropdownByValue('#cmbRégimen2', '" + EscaparJs(Regimen) + "')); document.querySelector('#cmbRégimen2').dispatchEvent(new Event('change'));");
                    System.Threading.Thread.Sleep(800);

                    // Clicks the main search button and hides the splash; nothing waits for the
                    // results.
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync("window.document.querySelector('.btn.blueButton').click();");
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "HIDELOADING"
                    });
                }

                //Visor General
                if (WebViewEdge.Source.AbsoluteUri == Links.VisorGeneralHome)
                {
                    // Ingresar año
                    System.Threading.Thread.Sleep(3000);
                    // Only the year is set on the general viewer; FacturaDireccion, CFDITipo and
                    // Regimen are not used there.
                    WebViewEdge.CoreWebView2.ExecuteScriptAsync(script + " document.querySelector('select').addEventListener('change', selectDropdownByValue('select', '" + Ejercicio + "')); document.querySelector('select').dispatchEvent(new Event('change'));");
                    System.Threading.Thread.Sleep(800);

                    WebViewEdge.CoreWebView2.ExecuteScriptAsync("window.document.querySelector('.btn.blueButton').click();");
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "HIDELOADING"
                    });
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("WebViewEdge_NavigationCompleted: " + ex.Message, "Ha ocurrido un error", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Wired to the browser in InitializeComponent; removing this handler means removing that
        /// subscription too.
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
        /// Navigates to the logout page and blocks for 4150 ms before the close goes on; the close
        /// is not cancelled. If the browser never initialized, CoreWebView2 is null, the error is
        /// shown and the form still closes.
        /// </summary>
        private void xANC140010_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING",
                    MssgDet = "Cerrando sesión",
                    MssgGral = "Por favor espere..."
                });

                WebViewEdge.CoreWebView2.Navigate(Links.LogOut);
                System.Threading.Thread.Sleep(4150);
            }
            catch (Exception ex)
            {
                MessageBox.Show("xANC140010_FormClosing: " + ex.Message, "Ha ocurrido un error", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Runs the same logout sequence as FormClosing; this handler does not close the form
        /// itself.
        /// </summary>
        private void BarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING",
                    MssgDet = "Cerrando sesión",
                    MssgGral = "Por favor espere..."
                });

                WebViewEdge.CoreWebView2.Navigate(Links.LogOut);
                System.Threading.Thread.Sleep(4150);
            }
            catch (Exception ex)
            {
                MessageBox.Show("BarButtonItem_ItemClick: " + ex.Message, "Ha ocurrido un error", MessageBoxButtons.OK);
            }
        }

        private void xANC140010_FormClosed(object sender, FormClosedEventArgs e)
        {
        }

        #endregion Events

        #region Designer

        /// <summary>
        /// components is never assigned in InitializeComponent, so child controls such as
        /// WebViewEdge are released through base.Dispose.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-generated layout. The browser sits inside a FlowLayoutPanel at a fixed size
        /// rather than docked, so it keeps that size when the form changes, and the form's Load,
        /// FormClosing and FormClosed events and the browser's events are subscribed here.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC140010));
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.WebViewEdge = new Microsoft.Web.WebView2.WinForms.WebView2();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            this.flowLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.WebViewEdge)).BeginInit();
            this.SuspendLayout();
            //
            // RibbonControl
            //
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(1216, 49);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            //
            // ClientPanel
            //
            this.ClientPanel.Controls.Add(this.flowLayoutPanel1);
            this.ClientPanel.Size = new System.Drawing.Size(1216, 673);
            //
            // GeneralSmallImageCollection
            //
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            //
            // flowLayoutPanel1
            //
            this.flowLayoutPanel1.Controls.Add(this.WebViewEdge);
            this.flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(1216, 673);
            this.flowLayoutPanel1.TabIndex = 0;
            //
            // WebViewEdge
            //
            this.WebViewEdge.AllowExternalDrop = true;
            this.WebViewEdge.CreationProperties = null;
            this.WebViewEdge.DefaultBackgroundColor = System.Drawing.Color.White;
            this.WebViewEdge.Location = new System.Drawing.Point(3, 3);
            this.WebViewEdge.Name = "WebViewEdge";
            this.WebViewEdge.Size = new System.Drawing.Size(1210, 664);
            this.WebViewEdge.TabIndex = 0;
            this.WebViewEdge.ZoomFactor = 1D;
            this.WebViewEdge.CoreWebView2InitializationCompleted += new System.EventHandler<Microsoft.Web.WebView2.Core.CoreWebView2InitializationCompletedEventArgs>(this.WebViewEdge_CoreWebView2InitializationCompleted);
            this.WebViewEdge.NavigationStarting += new System.EventHandler<Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs>(this.WebViewEdge_NavigationStarting);
            this.WebViewEdge.NavigationCompleted += new System.EventHandler<Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs>(this.WebViewEdge_NavigationCompleted);
            this.WebViewEdge.ContentLoading += new System.EventHandler<Microsoft.Web.WebView2.Core.CoreWebView2ContentLoadingEventArgs>(this.WebViewEdge_ContentLoading);
            //
            // xANC140010
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1216, 753);
            this.DescripcionFormulario = "Simple WebView2 del Visor(es) del SAT";
            this.FechaCreacionFormulario = new System.DateTime(2023, 7, 25, 0, 0, 0, 0);
            this.FechaModificacionFormulario = new System.DateTime(2023, 8, 18, 0, 0, 0, 0);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC140010.IconOptions.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "xANC140010";
            this.ProgramadorAutor = "Carlos Medina";
            this.ProgramadorUltimaModificación = "Carlos Medina";
            this.Text = "xANC140010";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC140010_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.xANC140010_FormClosed);
            this.Load += new System.EventHandler(this.xANC140010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            this.flowLayoutPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.WebViewEdge)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion Designer
    }
}
