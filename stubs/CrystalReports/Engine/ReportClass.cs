// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.ReportClass, written from this project's callers.
namespace CrystalDecisions.CrystalReports.Engine
{
    /// <summary>Base of the typed report classes, which name their report resource.</summary>
    public class ReportClass : ReportDocument
    {
        public virtual string ResourceName { get; set; } = string.Empty;

        public virtual bool NewGenerator { get; set; }

        public virtual string FullResourceName { get; set; } = string.Empty;
    }
}
