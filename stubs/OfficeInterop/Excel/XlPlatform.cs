// Stand-in for Microsoft.Office.Interop.Excel.XlPlatform (Excel, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Excel
{
    public enum XlPlatform
    {
        xlMacintosh = 1, xlWindows = 2, xlMSDOS = 3
    }
}
