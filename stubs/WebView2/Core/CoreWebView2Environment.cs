// Stand-in for Microsoft.Web.WebView2.Core.CoreWebView2Environment, the Edge runtime the browser runs on (Windows only).
namespace Microsoft.Web.WebView2.Core
{
    public class CoreWebView2Environment
    {
    }
}
