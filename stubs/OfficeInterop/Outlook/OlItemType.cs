// Stand-in for Microsoft.Office.Interop.Outlook.OlItemType (Outlook, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Outlook
{
    public enum OlItemType { olMailItem = 0 }
}
