// Stand-in for Microsoft.Office.Interop.Excel.Workbooks (Excel, COM), written from this project's callers.
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    public class Workbooks
    {
        private readonly Application application;
        private readonly List<Workbook> items = new List<Workbook>();

        internal Workbooks(Application application)
        {
            this.application = application;
        }

        public int Count => items.Count;

        /// <summary>Adds a workbook with one sheet and makes it active.</summary>
        public Workbook Add(object Template = null)
        {
            var workbook = new Workbook(application);
            items.Add(workbook);
            application.ActiveWorkbook = workbook;
            application.ActiveSheet = workbook.Worksheets[1];
            return workbook;
        }
    }
}
