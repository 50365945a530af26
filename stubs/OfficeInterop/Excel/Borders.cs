// Stand-in for Microsoft.Office.Interop.Excel.Borders (Excel, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Excel
{
    /// <summary>The borders of a range's cells; a line style set draws a thin border round each.</summary>
    public class Borders
    {
        private readonly Range range;

        internal Borders(Range range)
        {
            this.range = range;
        }

        public object LineStyle
        {
            set => range.SetFormat(format => format.Bordered = value != null);
        }
    }
}
