// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.PrintOptions, written from this project's callers.
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class PrintOptions
    {
        public string PrinterName { get; set; } = string.Empty;

        public PaperOrientation PaperOrientation { get; set; }

        public PrinterDuplex PrinterDuplex { get; set; }
    }
}
