using System;
using System.Windows.Forms;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.WebBrowser
{
    /// <summary>
    /// Control para navegar en la web
    /// </summary>
    public abstract class CLS_WebBrowser
    {
        #region Atributos
        protected System.Windows.Forms.WebBrowser HideWebBrowser;
        private readonly bool OwnsWebBrowser;
        /// <summary>
        /// Evento que finaliza el flujo del proceso
        /// </summary>
        public event EventHandler OnFinished;
        /// <summary>
        /// Evento que se lanza cuando un error ocurre
        /// en el proceso
        /// </summary>
        public event EventHandler OnError;
        /// <summary>
        /// Delegado de evento para el estado de progreso de la descarga
        /// </summary>
        /// <param name="sender">componente web</param>
        /// <param name="e">argumentos de evento</param> 
        public delegate void ProgressEventHandler(object sender, ProgressEventArgs e);
        /// <summary>
        /// Evento que se lanza cuando el estado del progreso cambia
        /// </summary>
        public event ProgressEventHandler OnProgressChanged;
        #endregion
        #region Propiedades
        /// <summary>
        /// Indica si el proceso ha sido terminado
        /// </summary>
        public bool IsFinished { get; protected set; }
        #endregion

        #region Propiedades Internas
        /// <summary>
        /// Documento html actual
        /// </summary>
        protected HtmlDocument Document { get { return HideWebBrowser.Document; } }
        /// <summary>
        /// Cookies actuales
        /// </summary>
        public string Cookies { get { return CLS_WebUtils.GetCookie(Document.Url.ToString()); } }
        #endregion

        /// <summary>
        /// Espera a que el proceso termine
        /// </summary>
        public bool WaitForFinish { get; set; }
        /// <summary>
        /// Error actual
        /// </summary>
        public string ErrorMessage { get; protected set; }
        #region Constructores
        /// <summary>
        /// Inicializa una nueva instancia de la clase <see cref="CLS_WebBrowser"/>.
        /// </summary>
        public CLS_WebBrowser()
        {
            // The document-completed handler is attached in the constructor. Navigations started
            // before a subclass finishes constructing already reach the abstract handler.
            ErrorMessage = string.Empty;
            WaitForFinish = true;
            HideWebBrowser = new System.Windows.Forms.WebBrowser();
            OwnsWebBrowser = true;
            // Script errors from the portal pages are hidden so that no dialog blocks the browser.
            HideWebBrowser.ScriptErrorsSuppressed = true;
            HideWebBrowser.DocumentCompleted += SATWebBrowser_DocumentCompleted;
        }

        /// <summary>
        /// Inicializa una nueva instancia de la clase <see cref="CLS_WebBrowser"/>.
        /// </summary>
        /// <param name="webBrowser">componente web</param>
        public CLS_WebBrowser(System.Windows.Forms.WebBrowser webBrowser)
        {
            ErrorMessage = string.Empty;
            WaitForFinish = true;
            // With an external control the handler is added for each instance built on it and
            // removed by ProcessFinished, which does not dispose the caller's control.
            HideWebBrowser = webBrowser;
            HideWebBrowser.ScriptErrorsSuppressed = true;
            HideWebBrowser.DocumentCompleted += SATWebBrowser_DocumentCompleted;
        }
        #endregion

        #region Metodos
        #region Abstractos
        /// <summary>
        /// Evento que se lanza cuando el documento ha sido completado
        /// </summary>
        /// <param name="sender">explorador</param>
        /// <param name="e">evento del explorador</param>
        protected abstract void SATWebBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e);
        #endregion
        /// <summary>
        /// Termina el proceso
        /// </summary>
        protected virtual void ProcessFinished()
        {
            // IsFinished is set before subscribers run and before disposal, so WaitToComplete
            // loops end even if a handler throws.
            IsFinished = true;
            if(OnFinished != null)
                OnFinished(this, new EventArgs());
            // When the browser was created here, after this the browser, Document and Cookies are
            // unusable; calling ProcessFinished a second time disposes again.
            if (OwnsWebBrowser)
                HideWebBrowser.Dispose();
            else
                HideWebBrowser.DocumentCompleted -= SATWebBrowser_DocumentCompleted;
        }
        /// <summary>
        /// Termina el proceso con un error
        /// </summary>
        /// <param name="Error">descripción del error</param>
        protected virtual void ProcessError(string Error)
        {
            ErrorMessage = Error;
            if (OnError != null)
                OnError(Error, new EventArgs());
            ProcessFinished();
        }
        /// <summary>
        /// Notifica al subscriptor el progreso actual del proceso 
        /// </summary>
        /// <param name="caption">Título de la notificación</param>
        /// <param name="description">Descripción de la notificación</param>
        protected virtual void ProgressChanged(string caption, string description)
        {
            if (OnProgressChanged == null)
                return;
            ProgressEventArgs e = new ProgressEventArgs();
            e.Caption = caption;
            e.Description = description;
            OnProgressChanged(this, e);
        }
        /// <summary>
        /// Función de bloqueo que espera a que el procesamiento termine
        /// </summary>
        protected void WaitToComplete()
        {
            // Never returns if nothing sets IsFinished; it also spins the CPU, since DoEvents does
            // not sleep.
            while (!IsFinished)
            {
                System.Windows.Forms.Application.DoEvents();
            }
        }
        /// <summary>
        /// Función de bloqueo que espera a que el procesamiento termine
        /// o el tiempo de espera haya expirado
        /// </summary>
        /// <param name="timeOut">tiempo de espera en minutos</param>
        protected void WaitToComplete(int timeOut)
        {
            // The timeout is in minutes, while Wait and WaitForLoad use seconds.
            DateTime TimeOut = DateTime.Now.AddMinutes(timeOut);
            while (!IsFinished && (DateTime.Now < TimeOut))
            {
                System.Windows.Forms.Application.DoEvents();
            }
        }
        /// <summary>
        /// Función de bloqueo que espera el tiempo especificado
        /// </summary>
        /// <param name="seconds">tiempo de espera en segundos</param>
        protected void Wait(int seconds)
        {
            DateTime TimeOut = DateTime.Now.AddSeconds(seconds);
            while (DateTime.Now < TimeOut)
            {
                System.Windows.Forms.Application.DoEvents();
            }
        }
        protected void WaitForLoad(HtmlElement element, int secondsTimeOut)
        {
            DateTime TimeOut = DateTime.Now.AddSeconds(secondsTimeOut);
            // Waits only while the element has no children. A null element throws
            // NullReferenceException.
            while (element.Children.Count == 0 && DateTime.Now < TimeOut)
            {
                System.Windows.Forms.Application.DoEvents();
            }
        }
        /// <summary>
        /// Función de bloqueo que espera a que se haya cargado el
        /// elemento especificado
        /// </summary>
        /// <param name="elementId">elemento a verificar</param>
        /// <param name="secondsTimeOut">tiempo de espera en segundos</param>
        protected void WaitForLoad(string elementId, int secondsTimeOut)
        {
            DateTime TimeOut = DateTime.Now.AddSeconds(secondsTimeOut);
            // Returns silently on timeout; callers must check for the element themselves, as
            // EFirmaLogin does.
            while (HideWebBrowser?.Document?.GetElementById(elementId) == null 
                && DateTime.Now < TimeOut)
            {
                System.Windows.Forms.Application.DoEvents();
            }
        }
        /// <summary>
        /// Función de bloqueo que espera a que se haya cargado el
        /// elemento especificado
        /// </summary>
        /// <param name="elementId">elemento a verificar</param>
        /// <param name="secondsTimeOut">tiempo de espera en segundos</param>
        protected void WaitForLoadChildren(string elementId, int secondsTimeOut)
        {
            DateTime TimeOut = DateTime.Now.AddSeconds(secondsTimeOut);
            while ((HideWebBrowser?.Document?.GetElementById(elementId)?.Children?.Count ?? 0) == 0
                && DateTime.Now < TimeOut)
            {
                System.Windows.Forms.Application.DoEvents();
            }
        }
        /// <summary>
        /// Fuerza terminado el proceso
        /// </summary>
        public void ForceStop()
        {
            ProcessFinished();
        }
        #endregion

        #region API
        /// <summary>
        /// Realiza un click sobre el elemento identificado
        /// </summary>
        /// <param name="elementId">elemento html a realizar el click</param>
        internal void PerformClick(string elementId)
        {
            if (string.IsNullOrWhiteSpace(elementId))
                return;

            Document?.GetElementById(elementId)?.InvokeMember("Click");
        }
        /// <summary>
        /// Obtiene un elemento de acuerdo a su id
        /// </summary>
        /// <param name="id">Id del elemento</param>
        internal HtmlElement GetElementById(string id)
        {
            // Unlike PerformClick, this does not guard against a null Document.
            return HideWebBrowser.Document.GetElementById(id);  
        }
        /// <summary>
        /// Navega a la url especificada
        /// </summary>
        /// <param name="url">url a la que se navegará</param>
        internal void Navigate(string url)
        {
            HideWebBrowser.Navigate(url);
        }
        #endregion
    }

    /// <summary>
    /// Evento para el progreso de las acciones
    /// </summary>
    public class ProgressEventArgs : EventArgs
    {
        /// <summary>
        /// Titulo de la nota
        /// </summary>
        public string Caption { get; set; }
        /// <summary>
        /// Descripción de la nota
        /// </summary>
        public string Description { get; set; }
    }
}
