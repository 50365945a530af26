// Stand-in for Microsoft.Office.Interop.Excel.XlSaveAsAccessMode (Excel, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Excel
{
    public enum XlSaveAsAccessMode
    {
        xlNoChange = 1, xlShared = 2, xlExclusive = 3
    }
}
