// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.Certificate, written from this project's callers.
using System;

namespace Scisa.eFact.BusinessObjects
{
    /// <summary>The issuer's certificate (CSD) that signs the CFD.</summary>
    public class Certificate
    {
        public bool Active { get; set; }
        public string Data { get; set; }
        public string SerialNumber { get; set; }
        public DateTime ValidFrom { get; set; }
        public DateTime ValidTo { get; set; }
    }
}
