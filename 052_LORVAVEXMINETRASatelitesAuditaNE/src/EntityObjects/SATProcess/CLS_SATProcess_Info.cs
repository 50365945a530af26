using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess
{
    /// <summary>
    /// A session of the SAT-portal process (table SATProcess, CLS_SATProcess_DAL); Id is its ProcessId.
    /// </summary>
    public class CLS_SATProcess_Info
    {
        public int Id { get; set; }
        public string ProcessUser { get; set; }
        public DateTime InitialDate { get; set; }
        public DateTime FinalDate { get; set; }
        public DateTime StartOn { get; set; }
        public DateTime EndOn { get; set; }
        public bool SaveInvoice { get; set; }
        public bool SaveReceived { get; set; }
        public string Complement { get; set; }
        public bool SearchFinished { get; set; }
        public bool DownloadFinished { get; set; }
        public bool ImportFinished { get; set; }
        public bool ImportFinished2 { get; set; }
        public int AmountFind { get; set; }
        public int AmountDownload { get; set; }
        public int AmountImport { get; set; }
        public bool Overwrite { get; set; }
        public bool ImportClients { get; set; }
        public bool ImportSuppliers { get; set; }
        public bool ImportEmployes { get; set; }
        public bool ImportProducts { get; set; }
        public bool ImportSuplierProduct { get; set; }
        public bool ImportEmployesProduct { get; set; }
        public string Cookie { get; set; }
        public bool KeepFiles { get; set; }
        public int RetryImport { get; set; }
        public int RetryImportReceived { get; set; }
        public string CFDIStatus { get; set; }
        public string CancellationStatus { get; set; }
        /// <summary>The process's comment (the SATProcess table's Comments column): its error, or why it stopped.</summary>
        public string Comments { get; set; }
    }
}
