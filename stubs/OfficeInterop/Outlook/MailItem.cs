// Stand-in for Microsoft.Office.Interop.Outlook.MailItem (Outlook, COM), written from this project's callers.
// Send builds the message with System.Net.Mail and drops it as an .eml file into the outbox folder.
using System.IO;
using System.Net.Mail;

namespace Microsoft.Office.Interop.Outlook
{
    public class MailItem : _MailItem
    {
        private readonly string outbox;

        internal MailItem(string outboxFolder)
        {
            outbox = outboxFolder;
        }

        public string Subject { get; set; }
        public string HTMLBody { get; set; }
        public string To { get; set; }
        public string CC { get; set; }
        public Attachments Attachments { get; } = new Attachments();

        public void Send()
        {
            Directory.CreateDirectory(outbox);
            using (var message = new MailMessage())
            {
                message.From = new MailAddress("outlook@localhost");
                foreach (var address in (To ?? string.Empty).Split(';'))
                    if (!string.IsNullOrWhiteSpace(address)) message.To.Add(address.Trim());
                foreach (var address in (CC ?? string.Empty).Split(';'))
                    if (!string.IsNullOrWhiteSpace(address)) message.CC.Add(address.Trim());
                message.Subject = Subject ?? string.Empty;
                message.Body = HTMLBody ?? string.Empty;
                message.IsBodyHtml = true;
                foreach (var file in Attachments.Files)
                    message.Attachments.Add(new System.Net.Mail.Attachment(file));
                using (var client = new SmtpClient { DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, PickupDirectoryLocation = outbox })
                    client.Send(message);
            }
        }
    }
}
