using System;
using System.Windows.Forms;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// The progress of a search on the SAT portal that CLS_SATProcess reports to, written from its callers: the range
    /// being searched with the kind of CFDI (0 issued, 1 received) and the cancelled CFDIs found. The portal windows of
    /// AuditaNET.exe hand in the control that shows it (ctrlProgress).
    /// </summary>
    public abstract class CLS_SATProgress : UserControl
    {
        public int FoundCancelled { get; set; }

        public abstract void Refresh(DateTime InitialDate, DateTime FinalDate, int CFDIType);
    }
}
