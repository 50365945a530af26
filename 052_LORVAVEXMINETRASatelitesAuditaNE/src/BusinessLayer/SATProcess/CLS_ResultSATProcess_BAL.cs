using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// The results of the SAT-portal sessions (book of CLS_ResultSATProcess_DAL, the columns it reads), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ResultSATProcess_BAL
    {
        /// <summary>The found, downloaded and imported counts of the session, taken again from its CFDI.</summary>
        public static void UpdateAmounts(int SessionId)
        {
            CLS_ResultSATProcess_DAL.UpdateAmounts(SessionId);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, CLS_ResultSATProcess_DAL.BookName, "Resultados de los procesos del portal del SAT", "ProcessUser", "InitialDate:FECHA", "FinalDate:FECHA", "SaveInvoice:SINO", "SaveReceived:SINO", "Complement", "StartOn:FECHA", "EndOn:FECHA", "SearchFinished:SINO", "DownloadFinished:SINO", "ImportFinished:SINO", "AmountFind:NUMERO", "AmountDownload:NUMERO", "AmountImport:NUMERO", "Overwrite:SINO", "ImportClients:SINO", "ImportSuppliers:SINO", "ImportProducts:SINO", "ImportEmployes:SINO", "ImportSuplierProduct:SINO", "ImportEmployesProduct:SINO", "Cookie", "Comments", "ImportFinished2:SINO", "CancIssued:NUMERO", "CancReceived:NUMERO", "Duracion", "AproxD", "AproxH", "AproxM", "KeepFiles:SINO", "RetryImport:SINO", "RetryImportReceived:SINO", "SessionId", "CFDIStatus", "CancellationStatus");
        }

        /// <summary>The default subset over the whole book.</summary>
        public CLS_SubsetInfo GetOrCreateDefaultSubset()
        {
            return CLS_SATBookBuilder.GetOrCreateSubset("ResultSATProcess", CLS_ResultSATProcess_DAL.BookName, "Resultados de los procesos del SAT");
        }
    }
}
