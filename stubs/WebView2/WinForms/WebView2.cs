// Stand-in for Microsoft.Web.WebView2.WinForms.WebView2, the Edge browser control (Windows only): a plain control
// that keeps the settings the form gives it and the address it is sent to; it renders and loads nothing, so no
// navigation event is raised.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.Web.WebView2.Core;

namespace Microsoft.Web.WebView2.WinForms
{
    public class WebView2 : Control, ISupportInitialize
    {
        public event EventHandler<CoreWebView2InitializationCompletedEventArgs> CoreWebView2InitializationCompleted;
        public event EventHandler<CoreWebView2NavigationStartingEventArgs> NavigationStarting;
        public event EventHandler<CoreWebView2NavigationCompletedEventArgs> NavigationCompleted;
        public event EventHandler<CoreWebView2ContentLoadingEventArgs> ContentLoading;

        public bool AllowExternalDrop { get; set; }
        public CoreWebView2CreationProperties CreationProperties { get; set; }
        public Color DefaultBackgroundColor { get; set; } = Color.White;
        public double ZoomFactor { get; set; } = 1;
        public CoreWebView2 CoreWebView2 { get; private set; }

        /// <summary>The address the browser was last sent to (null before the first navigation).</summary>
        public Uri Source
        {
            get { return CoreWebView2?.Source == null ? null : new Uri(CoreWebView2.Source); }
        }

        /// <summary>Creates the browser object; without the Edge runtime nothing is loaded into it.</summary>
        public Task EnsureCoreWebView2Async(CoreWebView2Environment environment = null)
        {
            if (CoreWebView2 == null)
            {
                CoreWebView2 = new CoreWebView2();
                CoreWebView2InitializationCompleted?.Invoke(this, new CoreWebView2InitializationCompletedEventArgs());
            }
            return Task.FromResult(0);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
