using mshtml;
using System;
using System.Windows.Forms;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.WebBrowser
{
    public class ProgressEventArgs : EventArgs
    {
        public string Caption { set; get; }
        public string Description { set; get; }
    }
    /// <summary>
    /// Owns a WebBrowser, either created hidden or supplied by the caller. A hidden one is disposed
    /// when the process finishes; the caller's one is left to the caller.
    /// </summary>
    public abstract class CLS_WebBrowser
    {
        #region Variables
        protected System.Windows.Forms.WebBrowser HideWebBrowser;       
        private readonly bool OwnsWebBrowser;
        #endregion

        #region Events

        public delegate void ProgressEventHandler(object sender, ProgressEventArgs e);
        public event EventHandler OnFinished;
        public event EventHandler OnError;
        public event CLS_WebBrowser.ProgressEventHandler OnProgressChanged;
        #endregion

        #region Properties
        /// <summary>
        /// Esta propiedad indica si el todo el proceso se completó
        /// </summary>
        public bool IsFinished { get; protected set; } = false;

        /// <summary>
        /// Null until a page has loaded. Cookies dereferences its Url, so reading Cookies before
        /// any navigation throws.
        /// </summary>
        protected HtmlDocument Document { get { return HideWebBrowser.Document; } }

        /// <summary>
        /// Cookies simplemente contiene las cookies que se obtuvieron del proceso de Login
        /// para poder efectuar cualquier otra petición vía HTML
        /// </summary>
        public string Cookies { get { return CLS_WebUtils.GetCookie(Document.Url.ToString()); } }
        public bool WaitForFinish { get; set; } = true;
        public string ErrorMessage { get; protected set; } = string.Empty;
        #endregion

        #region Constructor
        /// <summary>
        /// Script errors are suppressed so that portal script failures do not open dialogs on the
        /// hidden control.
        /// </summary>
        public CLS_WebBrowser()
        {
            HideWebBrowser = new System.Windows.Forms.WebBrowser
            {
                ScriptErrorsSuppressed = true,
            };
            OwnsWebBrowser = true;
            // The handler is attached in the base constructor, so the derived override runs before
            // the derived constructor body.
            HideWebBrowser.DocumentCompleted += SATWebBrowser_DocumentCompleted;
        }
        public CLS_WebBrowser(System.Windows.Forms.WebBrowser webBrowser)
        {
            this.HideWebBrowser = webBrowser;
            this.HideWebBrowser.ScriptErrorsSuppressed = true;
            this.HideWebBrowser.DocumentCompleted += SATWebBrowser_DocumentCompleted;
        }
        #endregion

        #region Methods
        protected abstract void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e);

        /// <summary>
        /// Marks the process finished, raises OnFinished and then disposes the browser created here.
        /// Anything that touches its document after this call fails.
        /// </summary>
        protected virtual void ProcessFinished()
        {
            IsFinished = true;
            OnFinished?.Invoke(this, new EventArgs());
            // A caller-supplied control is not disposed; only this instance's handler is removed.
            if (OwnsWebBrowser)
                this.HideWebBrowser.Dispose();
            else
                this.HideWebBrowser.DocumentCompleted -= SATWebBrowser_DocumentCompleted;
        }
        protected virtual void ProcessError(string Error)
        {
            ErrorMessage = Error;
            // The error text is passed as the sender. ProcessFinished then raises OnFinished as
            // well, so both events fire on an error.
            OnError?.Invoke(Error, new EventArgs());
            ProcessFinished();
        }
        protected virtual void ProgressChanged(string caption, string description)
        {
            OnProgressChanged?.Invoke(this, new ProgressEventArgs
            {
                Caption = caption,
                Description = description
            });
        }

        /// <summary>
        /// Este método espera a que todo el proceso se termine, para liberar el thread
        /// si se termina el proceso se libera
        /// </summary>
        protected void WaitToComplete()
        {
            // Busy loop that pumps messages so navigation and DocumentCompleted can proceed on
            // this thread. It never returns if nothing calls ProcessFinished.
            while (!IsFinished)
            {
                Application.DoEvents();
            }

        }

        protected void WaitToComplete(int timeOut)
        {
            // timeOut is in minutes here, while the other waits take seconds.
            DateTime start = DateTime.Now.AddMinutes(timeOut);

            while (!IsFinished && DateTime.Now < start)
            {
                Application.DoEvents();
            }

        }

        protected void Wait(int seconds)
        {
            DateTime start = DateTime.Now.AddSeconds(seconds);

            while (DateTime.Now < start)
            {
                Application.DoEvents();
            }

        }

        /// <summary>
        /// Waits until the element has children or the timeout passes. It returns silently either
        /// way.
        /// </summary>
        protected void WaitForLoad(HtmlElement element, int secondsTimeOut)
        {
            DateTime startFrom = DateTime.Now.AddSeconds(secondsTimeOut);

            while (element.Children.Count == 0 && DateTime.Now < startFrom)
            {
                Application.DoEvents();
            }

        }

        protected void WaitForLoad(string elementId, int secondsTimeOut)
        {
            DateTime startFrom = DateTime.Now.AddSeconds(secondsTimeOut);

            // The null-conditional chain keeps polling while no document exists yet, instead of
            // throwing.
            while (HideWebBrowser?.Document?.GetElementById(elementId) == null && DateTime.Now < startFrom)
            {
                Application.DoEvents();
            }

        }

        protected void WaitForLoadChildren(string elementId, int secondsTimeOut)
        {
            DateTime startFrom = DateTime.Now.AddSeconds(secondsTimeOut);

            // A missing element counts as zero children, so the loop keeps waiting for it to
            // appear.
            while ((HideWebBrowser?.Document?.GetElementById(elementId)?.Children?.Count ?? 0) == 0 && DateTime.Now < startFrom)
            {
                Application.DoEvents();
            }

        }

        public void ForceStop()
        {
            ProcessFinished();
        }

        #region Internal Methods 

        internal void PerformClick(string elementId)
        {
            if (string.IsNullOrWhiteSpace(elementId))
                return;

            // An empty id or an absent element does nothing, with no error raised.
            Document?.GetElementById(elementId)?.InvokeMember("Click");
        }
        internal HtmlElement GetElementById(string id)
        {
            return HideWebBrowser.Document.GetElementById(id);
        }
        internal void Navigate(string url)
        {
            HideWebBrowser.Navigate(url);
        }
        #endregion
        #endregion
    }
}
