// Stand-in for Microsoft.Web.WebView2.Core.CoreWebView2InitializationCompletedEventArgs, the arguments of the browser's event (Windows
// only); the form reads none of them.
using System;

namespace Microsoft.Web.WebView2.Core
{
    public class CoreWebView2InitializationCompletedEventArgs : EventArgs
    {
    }
}
