// Stand-in for Microsoft.Office.Interop.Excel.Font (Excel, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Excel
{
    /// <summary>The font of a range's cells.</summary>
    public class Font
    {
        private readonly Range range;

        internal Font(Range range)
        {
            this.range = range;
        }

        /// <summary>True, or 1 as the windows pass it.</summary>
        public object Bold
        {
            set => range.SetFormat(format => format.Bold = System.Convert.ToBoolean(value));
        }
    }
}
