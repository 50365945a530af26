using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess
{
    /// <summary>
    /// The result of a SAT-portal session as its book keeps it (CLS_ResultSATProcess_DAL); Id is its NUM_DOC.
    /// </summary>
    public class CLS_ResultSATProcess_Info
    {
        public int Id { get; set; }
        public string ProcessUser { get; set; }
        public DateTime InitialDate { get; set; }
        public DateTime FinalDate { get; set; }
        public bool SaveInvoice { get; set; }
        public bool SaveReceived { get; set; }
        public string Complement { get; set; }
        public DateTime StartOn { get; set; }
        public DateTime EndOn { get; set; }
        public bool SearchFinished { get; set; }
        public bool DownloadFinished { get; set; }
        public bool ImportFinished { get; set; }
        public int AmountFind { get; set; }
        public int AmountDownload { get; set; }
        public int AmountImport { get; set; }
        public bool Overwrite { get; set; }
        public bool ImportClients { get; set; }
        public bool ImportSuppliers { get; set; }
        public bool ImportProducts { get; set; }
        public bool ImportEmployes { get; set; }
        public bool ImportSuplierProduct { get; set; }
        public bool ImportEmployesProduct { get; set; }
        public string Cookie { get; set; }
        public string Comments { get; set; }
        public bool ImportFinished2 { get; set; }
        public int CancIssued { get; set; }
        public int CancReceived { get; set; }
        public string Duracion { get; set; }
        public string AproxD { get; set; }
        public string AproxH { get; set; }
        public string AproxM { get; set; }
        public bool KeepFiles { get; set; }
        public int RetryImport { get; set; }
        public int RetryImportReceived { get; set; }
        public int SessionId { get; set; }
        public string CFDIStatus { get; set; }
        public string CancellationStatus { get; set; }
    }
}
