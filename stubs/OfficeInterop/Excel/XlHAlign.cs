// Stand-in for Microsoft.Office.Interop.Excel.XlHAlign (Excel, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Excel
{
    public enum XlHAlign
    {
        xlHAlignCenter = -4108
    }
}
