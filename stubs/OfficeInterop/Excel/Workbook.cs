// Stand-in for Microsoft.Office.Interop.Excel.Workbook (Excel, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Excel
{
    public class Workbook
    {
        private readonly Application application;

        internal Workbook(Application application)
        {
            this.application = application;
            Worksheets = new Sheets(application);
        }

        public Sheets Worksheets { get; }

        /// <summary>The sheet the workbook opens on: its first.</summary>
        public object ActiveSheet => Worksheets[1];

        /// <summary>
        /// Writes the first sheet to an .xlsx file with ClosedXML: its values, and the bold, centred and bordered
        /// cells and fitted columns set on it.
        /// </summary>
        public void SaveAs(object Filename, object FileFormat = null, object Password = null, object WriteResPassword = null,
            object ReadOnlyRecommended = null, object CreateBackup = null, object AccessMode = null, object ConflictResolution = null,
            object AddToMru = null, object TextCodepage = null, object TextVisualLayout = null, object Local = null)
        {
            Worksheet sheet = Worksheets[1];
            using (var file = new ClosedXML.Excel.XLWorkbook())
            {
                var target = file.Worksheets.Add("Hoja1");
                foreach (var cell in sheet.Cells.CellValues())
                {
                    var written = target.Cell(cell.Key.Item1, cell.Key.Item2);
                    written.Value = ClosedXML.Excel.XLCellValue.FromObject(cell.Value);
                    if (sheet.Formats.TryGetValue(cell.Key, out CellFormat format))
                    {
                        written.Style.Font.Bold = format.Bold;
                        if (format.Centered)
                            written.Style.Alignment.Horizontal = ClosedXML.Excel.XLAlignmentHorizontalValues.Center;
                        if (format.Bordered)
                            written.Style.Border.OutsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thin;
                    }
                }
                if (sheet.FitColumns)
                    target.Columns().AdjustToContents();
                file.SaveAs(System.Convert.ToString(Filename));
            }
        }

        /// <summary>Closes the workbook, unsaved changes discarded.</summary>
        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            application.Workbooks.Remove(this);
        }
    }
}
