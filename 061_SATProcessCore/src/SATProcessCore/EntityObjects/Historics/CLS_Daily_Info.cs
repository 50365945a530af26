/*
 * Daily row for one RFC with issued and received counts in SAT and BD variants; the two difference
 * fields are not computed here and must be set by whoever fills the row.
 */
using System;

namespace SATProcessCore.EntityObjects.Historics
{
    public class CLS_Daily_Info
    {
        public DateTime Date { get; set; }
        public int AmountIssuedSAT { get; set; }
        public int AmountReceivedSAT { get; set; }
        public int AmountIssuedBD { get; set; }
        public int AmountReceivedBD { get; set; }
        public int DifferenceInIssued { get; set; }
        public int DifferenceInReceived { get; set; }
        public string RFC { get; set; }
    }
}
