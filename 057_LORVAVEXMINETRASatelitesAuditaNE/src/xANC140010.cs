/*
 * Hosts a WebView2 browser that opens a viewer home page and, when a navigation lands on the
 * sign-in host, drives that page to sign in with a stored certificate file, private key file and
 * key password read through the business layer. Load creates the splash and calls
 * InicializarNavegador, which waits for the browser core and then navigates. From then on
 * WebViewEdge_NavigationCompleted decides, by host and path, whether to switch to the e-signature
 * page, fill and submit the form, or hide the splash. Splash changes are sent as SHOWLOADING and
 * HIDELOADING steps through CallBack, and Callback_GralCallBack, subscribed to its GralCallBack
 * event, acts on them. Closing the form and the exit button both request the sign-out page.
 */
using DevExpress.Data;
using DevExpress.XtraBars;
using DevExpress.XtraPrinting;
using Microsoft.Web.WebView2.Core;
using LORVAVEX.MINETRA.Consul;
using LORVAVEX.MINETRA.CoreFoundation.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.EntityObject;
using LORVAVEX.MINETRA.Guardata.BusinessLayer;
using LORVAVEX.MINETRA.Guardata.EntityObject;
using LORVAVEX.MINETRA.ProcLORVAVEX.Exceptions;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Working;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Working;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Utilities;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Utilities.Security;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Forms.BPS_DepurarSAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.ReportsReference;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinProcLORVAVEX;
using LORVAVEX.EVRERA.BusinessLayer.Utilities;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.ExceptionManagement;
using LORVAVEX.EVRERA.ExceptionManagement.CustomExceptions;
using LORVAVEX.EVRERA.Utility;
using LORVAVEX.EVRERA.Utility.Constants;
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms.Forms.VisoresSAT
{
    public partial class xANC140010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Every splash show or hide in this form is sent through this object rather than by
        /// calling LoadingSplash directly.
        /// </summary>
        protected CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Created in Load, not in the constructor, so no SHOWLOADING or HIDELOADING step may be
        /// fired before Load has run.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;
        public xANC140010()
        {
            this.InitializeComponent();
            this.CallBack = new CLS_BackgroundCallBack();
            this.CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(this.Callback_GralCallBack);
            // The exit button runs the same sign-out steps as closing the form.
            this.ExitBarButtonItem.ItemClick += new ItemClickEventHandler(this.BarButtonItem_ItemClick);
        }

        /// <summary>
        /// The path of LoginCiecPage is what WebViewEdge_NavigationCompleted matches with its
        /// /nidp/wsfed test, and only the host of VisorRoot is used, to tell viewer pages apart.
        /// </summary>
        public struct Links
        {
            public const string LoginCiecPage = "https://loginda.siat.sat.gob.mx/nidp/wsfed/ep?id=ciec&sid=0&option=credential&sid=0";
            public const string LoginFielPage = "https://loginda.siat.sat.gob.mx/nidp/app/login?id=fiel";
            public const string VisorHome = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx/Home";
            public const string VisorRoot = "https://ptcvisorcfdiingegr.clouda.sat.gob.mx";
            public const string LogOut = "https://loginda.siat.sat.gob.mx/nidp/app/plogout";
            public const string Test = "https://www.google.com";
        }

        /// <summary>
        /// Backslashes are doubled first so that the backslashes added later for quotes and line
        /// breaks are not doubled again; for example a'b becomes a\'b. Null gives an empty string.
        /// Only single quotes are escaped, so the result is meant for single-quoted JavaScript
        /// literals.
        /// </summary>
        private static string EscapeJs(string value)
        {
            if (value == null)
                return string.Empty;
            return value.Replace("\\", "\\\\").Replace("'", "\\'").Replace("\r", "\\r").Replace("\n", "\\n");
        }

        /// <summary>
        /// Returns true once every script has been sent, not when sign-in succeeds, because no
        /// ExecuteScriptAsync result is awaited or read.
        /// </summary>
        private bool IsLoggin()
        {
            try
            {
                CLS_FielTemporal_BAL TemporalFielBAL = new CLS_FielTemporal_BAL();
                // The Id of this stored record, together with the book Id, keys both file
                // attachments read below.
                CLS_FielTemporalInfo TemporalFielInfo = TemporalFielBAL.GetFIELInfo();

                CLS_Book BookBAL = new CLS_Book();
                CLS_BookInfo BookInfo = new CLS_BookInfo();
                BookInfo = BookBAL.GetBook("Aud_FielTemporal");

                CLS_FileFieldAttachmentBAL FileFieldAttachmentBAL = new CLS_FileFieldAttachmentBAL();
                // The name and the bytes of each attachment come from separate calls with the same
                // book, record and field arguments.
                string FileNameCER = FileFieldAttachmentBAL.GetFileName(BookInfo.Id, "E", TemporalFielInfo.Id, "RutaCertificado");
                byte[] FileContentCER = FileFieldAttachmentBAL.GetFileData(BookInfo.Id, "E", TemporalFielInfo.Id, "RutaCertificado");

                string FileNameKEY = FileFieldAttachmentBAL.GetFileName(BookInfo.Id, "E", TemporalFielInfo.Id, "RutaKey");
                byte[] FileContentKEY = FileFieldAttachmentBAL.GetFileData(BookInfo.Id, "E", TemporalFielInfo.Id, "RutaKey");


                // The statements are joined with no line breaks, and the source must hold no
                // single quote, because it is placed inside a single-quoted literal when the
                // script element is built.
                string _fun = string.Empty;

                // A file input's files can only be set to a FileList, so the decoded bytes are
                // wrapped in a File added to a DataTransfer, whose files property gives one.
                _fun += "function B64toFile(PfxB64, filename) {";
                _fun += "let u8arr = Uint8Array.from(atob(PfxB64), c => c.charCodeAt(0));";
                _fun += "let dataTransferCert = new DataTransfer();";
                _fun += "dataTransferCert.items.add(new File([u8arr], filename, { lastModified: new Date() }));";
                _fun += "return dataTransferCert.files;";
                _fun += "}";

                // Raises input and change so page scripts react as if the user had picked the
                // file.
                _fun += "function triggerInput(element) {";
                _fun += "element.dispatchEvent(new window.Event(\"input\", { bubbles: true }));";
                _fun += " element.dispatchEvent(new Event(\"change\")); ";
                _fun += "}";

                _fun += "function setcer(b64cer,namecer){";
                _fun += "document.forms[0].elements.fileCertificate.files = B64toFile(b64cer,namecer);";
                _fun += "triggerInput(document.querySelector(\"#fileCertificate\")); ";
                _fun += "}";


                _fun += "function setkey(b64key,namekey){";
                _fun += "document.forms[0].elements.filePrivateKey.files = B64toFile(b64key,namekey);";
                _fun += "triggerInput(document.querySelector(\"#filePrivateKey\"));";
                _fun += "}";

                // Adding the helper source as a script element in the head makes its functions
                // globals, which the later setcer and setkey calls depend on.
                System.Text.StringBuilder var = new System.Text.StringBuilder();
                var.Append("var script = document.createElement('script'); ");
                var.Append("script.type ='text/javascript'; ");
                var.Append("script.text = '" + _fun + "'; ");
                var.Append("document.getElementsByTagName('head')[0].appendChild(script);");
                this.WebViewEdge.CoreWebView2.ExecuteScriptAsync(var.ToString());


                // Base64 output uses only letters, digits, plus, slash and equals, so only the
                // file name needs escaping.
                this.WebViewEdge.CoreWebView2.ExecuteScriptAsync("setcer('" + Convert.ToBase64String(FileContentCER) + "','" + EscapeJs(FileNameCER) + "')");
                System.Threading.Thread.Sleep(100);
                
                this.WebViewEdge.CoreWebView2.ExecuteScriptAsync("setkey('" + Convert.ToBase64String(FileContentKEY) + "','" + EscapeJs(FileNameKEY) + "')");
                System.Threading.Thread.Sleep(100);

                // The password is escaped since it is placed in a single-quoted literal.
                this.WebViewEdge.CoreWebView2.ExecuteScriptAsync("document.querySelector('#privateKeyPassword').value='" + EscapeJs(TemporalFielInfo.ClavePrivada) + "';");
                System.Threading.Thread.Sleep(700);
                
                // Submits by clicking the element named submit in the first form on the page.
                this.WebViewEdge.CoreWebView2.ExecuteScriptAsync("document.forms[0].elements.submit.click();");

                return true;
            }
            catch (Exception)
            {
                // Any exception while reading the stored data or sending the scripts gives false,
                // which the caller turns into a warning.
                return false;
            }
        }

        /// <summary>
        /// CoreWebView2 stays null until this completes, so nothing may use it earlier.
        /// </summary>
        async Task StartBrowser()
        {
            await WebViewEdge.EnsureCoreWebView2Async();            
        }

        /// <summary>
        /// Async void cannot pass exceptions to its caller, so they are caught and shown here. Load
        /// gets control back at the first await and sets the title before the navigation starts.
        /// </summary>
        async void InicializarNavegador()
        {
            try
            {
            await StartBrowser();
            this.CallBack.FireEvent(new CLS_BackgroundResponseInfo()
            {
                MssgDet = "Accediendo a los Visores",
                MssgGral = "Por favor espere...",
                StepCustom = "SHOWLOADING",
            });
            // Everything after this point is driven by WebViewEdge_NavigationCompleted.
            this.WebViewEdge.CoreWebView2.Navigate(Links.VisorHome);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("InicializarNavegador: " + ex.Message, "Ha ocurrido un error", System.Windows.Forms.MessageBoxButtons.OK);
            }
        }
        /// <summary>
        /// Step names other than these two are ignored; HIDELOADING reads no message fields.
        /// </summary>
        private void Callback_GralCallBack(object sender, LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2.CLS_BackgroundResponse e)
        {
            switch (e.Response.StepCustom)
            {
                case "SHOWLOADING":
                    this.LoadingSplash.SetCaption(e.Response.MssgGral);
                    this.LoadingSplash.SetDescription(e.Response.MssgDet);
                    this.LoadingSplash.Show();
                    break;
                case "HIDELOADING":
                    this.LoadingSplash.Hide();
                    break;
            }

        }
        /// <summary>
        /// The splash must exist before InicializarNavegador runs, because that method fires
        /// SHOWLOADING once the browser is ready.
        /// </summary>
        private void xANC140010_Load(object sender, EventArgs e)
        {
            this.LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.General);
            InicializarNavegador();
            this.Text = "VISORES";
           
            this.FormNameBarStaticItem.Caption = this.Name;            
        }


        /// <summary>
        /// The three tests are exclusive: the first two need different path prefixes on the sign-in
        /// host and the third a different host, so one navigation runs at most one branch.
        /// </summary>
        private void WebViewEdge_NavigationCompleted(object sender, CoreWebView2NavigationCompletedEventArgs e)
        {

            // The address is read from the control's Source rather than from the event arguments.
            Uri source = WebViewEdge.Source;
            bool onLoginHost = string.Equals(source.Host, "loginda.siat.sat.gob.mx", StringComparison.OrdinalIgnoreCase);
            if (onLoginHost && source.AbsolutePath.StartsWith("/nidp/wsfed", StringComparison.Ordinal))
            {
                System.Threading.Thread.Sleep(100);
                this.WebViewEdge.CoreWebView2.ExecuteScriptAsync("window.document.getElementById('buttonFiel').click()");
                System.Threading.Thread.Sleep(600);
            }
            // This matches any address under this prefix on the sign-in host except the sign-out
            // page, including the e-signature sign-in page reached by the click above. In that
            // case the splash is shown while the form is filled, then hidden.
            if (onLoginHost && source.Scheme == Uri.UriSchemeHttps
                && source.AbsolutePath.StartsWith("/nidp/app", StringComparison.Ordinal)
                && !source.AbsolutePath.StartsWith("/nidp/app/plogout", StringComparison.Ordinal))
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    MssgDet = "Iniciando sesión",
                    MssgGral = "Por favor espere...",
                    StepCustom = "SHOWLOADING",
                });
                // The splash shown just before this call stays up while the form is filled, and
                // HIDELOADING follows whether or not it succeeded.
                bool loggedIn = this.IsLoggin();
                System.Threading.Thread.Sleep(300);

                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDELOADING",
                });
                // A warning appears only when IsLoggin returned false.
                if (!loggedIn)
                {
                    MessageBox.Show("No se pudo cargar la e.firma almacenada. No se inició sesión.", this.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            // With a still valid session the viewer opens with no sign-in page, so the splash
            // shown at start is hidden once a viewer page is reached.
            if (string.Equals(source.Host, new Uri(Links.VisorRoot).Host, StringComparison.OrdinalIgnoreCase))
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDELOADING",
                });
            }
         }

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
        /// If the browser core never started, the ?. skips the sign-out request, but the
        /// five-second pause still holds the close.
        /// </summary>
        private void xANC140010_FormClosing(object sender, FormClosingEventArgs e)
        {
           
            this.CallBack.FireEvent(new CLS_BackgroundResponseInfo()
            {
                MssgDet = "Cerrando sesión",
                MssgGral = "Por favor espere...",
                StepCustom = "SHOWLOADING",
            });
            this.WebViewEdge.CoreWebView2?.Navigate(Links.LogOut);
            System.Threading.Thread.Sleep(5000);
        }

        /// <summary>
        /// Fires the same steps as xANC140010_FormClosing: it shows the splash, requests the
        /// sign-out page and blocks for five seconds.
        /// </summary>
        private void BarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            this.CallBack.FireEvent(new CLS_BackgroundResponseInfo()
            {
                MssgDet = "Cerrando sesión",
                MssgGral = "Por favor espere...",
                StepCustom = "SHOWLOADING",
            });
            this.WebViewEdge.CoreWebView2?.Navigate(Links.LogOut);
            System.Threading.Thread.Sleep(5000);
        }
    }
}
