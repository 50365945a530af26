// Stand-in for Microsoft.Web.WebView2.WinForms.CoreWebView2CreationProperties: the browser's creation settings, which
// the form leaves unset.
namespace Microsoft.Web.WebView2.WinForms
{
    public class CoreWebView2CreationProperties
    {
    }
}
