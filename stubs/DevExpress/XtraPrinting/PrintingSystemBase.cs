// Stand-in for DevExpress DevExpress.XtraPrinting.PrintingSystemBase, written from this project's callers: the grids'
// print handlers set its page settings and ask for a page break before a row.
using System.Collections.Generic;

namespace DevExpress.XtraPrinting
{
    public class PrintingSystemBase
    {
        public XtraPageSettingsBase PageSettings { get; } = new XtraPageSettingsBase();

        /// <summary>The positions at which a new page was asked for, in the order asked.</summary>
        public List<float> PageBreaks { get; } = new List<float>();

        public void InsertPageBreak(float Position)
        {
            PageBreaks.Add(Position);
        }
    }
}
