// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.CFD, written from this project's callers.
namespace Scisa.eFact.BusinessObjects
{
    /// <summary>A signed CFD: its XML, original string, seal and the folio and certificate it was made with.</summary>
    public class CFD
    {
        public string Version { get; set; }
        public string FolioSeries { get; set; }
        public int FolioNumber { get; set; }
        public int FolioApprovalNumber { get; set; }
        public int FolioApprovalYear { get; set; }
        public string CertificateSerialNumber { get; set; }
        public string OriginalString { get; set; }
        public string DigitalSeal { get; set; }
        public string CFDXML { get; set; }
    }
}
