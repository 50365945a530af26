// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.Folios, written from this project's callers.
namespace Scisa.eFact.BusinessObjects
{
    /// <summary>A series of folios approved by the SAT, with the licence key of the series.</summary>
    public class Folios
    {
        public int ApprovalNumber { get; set; }
        public int ApprovalYear { get; set; }
        public int FirstFolio { get; set; }
        public int LastFolio { get; set; }
        public int NextFolio { get; set; }
        public string RFC { get; set; }
        public string SerialKey { get; set; }
        public string Series { get; set; }
    }
}
