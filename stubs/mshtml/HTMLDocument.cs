// Stand-in for mshtml.HTMLDocument, Internet Explorer's HTML document object (Windows only), which the designer of
// Paper's mail template window (AuditaNET's xANP100020) creates beside its HTML editor; nothing is read from it.
namespace mshtml
{
    public class HTMLDocument
    {
    }
}
