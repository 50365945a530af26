// Stand-in for Microsoft.Web.WebView2.Core.CoreWebView2, the browser behind the WebView2 control (Windows only): it
// keeps the address it is sent to and runs no script (the result is JavaScript's null).
using System.Threading.Tasks;

namespace Microsoft.Web.WebView2.Core
{
    public class CoreWebView2
    {
        public string Source { get; private set; }

        public void Navigate(string uri)
        {
            Source = uri;
        }

        public Task<string> ExecuteScriptAsync(string javaScript)
        {
            return Task.FromResult("null");
        }
    }
}
