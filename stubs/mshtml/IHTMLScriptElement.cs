// Stand-in for mshtml.IHTMLScriptElement, a <script> element of Internet Explorer's document (Windows only): the
// script's text and type, which the SAT portal's pages get before the script is appended to them.
namespace mshtml
{
    public interface IHTMLScriptElement
    {
        string text { get; set; }
        string type { get; set; }
    }
}
