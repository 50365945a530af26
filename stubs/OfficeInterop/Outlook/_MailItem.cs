// Stand-in for Microsoft.Office.Interop.Outlook._MailItem (Outlook, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Outlook
{
    public interface _MailItem
    {
        string Subject { get; set; }
        string HTMLBody { get; set; }
        string To { get; set; }
        string CC { get; set; }
        Attachments Attachments { get; }
        void Send();
    }
}
