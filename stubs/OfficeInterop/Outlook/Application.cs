// Stand-in for Microsoft.Office.Interop.Outlook.Application (Outlook, COM), written from this project's callers.
// No Outlook runs here: mail items are written as .eml files into the outbox folder that the
// OUTLOOK_OUTBOX environment variable names (default: <temp>/Outlook/Outbox).
using System;
using System.IO;

namespace Microsoft.Office.Interop.Outlook
{
    public class Application
    {
        public string OutboxFolder { get; } =
            Environment.GetEnvironmentVariable("OUTLOOK_OUTBOX") ?? Path.Combine(Path.GetTempPath(), "Outlook", "Outbox");

        public object CreateItem(OlItemType ItemType)
        {
            if (ItemType != OlItemType.olMailItem) throw new ArgumentOutOfRangeException(nameof(ItemType));
            return new MailItem(OutboxFolder);
        }
    }
}
