// Stand-in for Microsoft.Office.Interop.Excel.XlLineStyle (Excel, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Excel
{
    public enum XlLineStyle
    {
        xlContinuous = 1
    }
}
