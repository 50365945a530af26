// Stand-in for Microsoft.Office.Interop.Excel.Workbook (Excel, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Excel
{
    public class Workbook
    {
        internal Workbook(Application application)
        {
            Worksheets = new Sheets(application);
        }

        public Sheets Worksheets { get; }
    }
}
