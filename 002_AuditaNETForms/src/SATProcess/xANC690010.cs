using System;
using System.Windows.Forms;
using AuditaNET.Classes;

namespace AuditaNET.Forms.SATProcess
{
    /// <summary>
    /// The SAT portal's sign-in window of the electronic accounting download (xANC700010), written from it: the portal's
    /// sign-in page (the e-signature one when eFirma) in a browser; once the portal's main page loads, the sign-in is
    /// complete and the window closes, handing its signed-in browser on (HideSATWebBrowser). Closed before that by the
    /// user, it says so (isClosedByUser).
    /// </summary>
    public class xANC690010 : Form
    {
        private readonly WebBrowser SATWebBrowser = new WebBrowser { Dock = DockStyle.Fill, ScriptErrorsSuppressed = true };

        public bool eFirma { get; set; }

        public bool LoginComplete { get; private set; }

        public bool isClosedByUser { get; private set; }

        public xANC690010()
        {
            Text = "Inicio de sesión SAT";
            Size = new System.Drawing.Size(900, 700);
            StartPosition = FormStartPosition.CenterScreen;
            Controls.Add(SATWebBrowser);
            SATWebBrowser.DocumentCompleted += SATWebBrowser_DocumentCompleted;
            Load += (sender, e) => SATWebBrowser.Navigate(eFirma ? CLS_SATContabilidadElectronica.SATLinks.PortalSATeFirma : CLS_SATContabilidadElectronica.SATLinks.MainPage);
            FormClosing += (sender, e) => isClosedByUser = !LoginComplete && e.CloseReason == CloseReason.UserClosing;
        }

        /// <summary>The signed-in browser, taken out of the window so that it outlives it.</summary>
        public WebBrowser HideSATWebBrowser
        {
            get
            {
                Controls.Remove(SATWebBrowser);
                return SATWebBrowser;
            }
        }

        private void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            if (e.Url.ToString().StartsWith(CLS_SATContabilidadElectronica.SATLinks.MainPage, StringComparison.OrdinalIgnoreCase))
            {
                LoginComplete = true;
                Close();
            }
        }
    }
}
