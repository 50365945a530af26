using System;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;

namespace AuditaNET.Controls
{
    /// <summary>
    /// The progress of a search on the SAT portal that the portal windows show above their browser, written from
    /// its callers: the range or the RFC/UUID being searched and the kind of CFDI, and the cancelled ones found. It is the
    /// progress Core's CLS_SATProcess reports to.
    /// </summary>
    public class ctrlProgress : CLS_SATProgress
    {
        private readonly Label StatusLabel = new Label { Dock = DockStyle.Fill };
        private readonly Label WaitLabel = new Label { Dock = DockStyle.Right, Width = 120, Text = "Espere..." };
        private readonly int Id;

        public bool SearchCancelled { get; set; }
        public bool SearchBothCFDIType { get; set; }
        public bool SearchCancelledInProcess { get; set; }
        /// <summary>How many RFCs (or UUIDs) the search goes through.</summary>
        public int SearchByRFC { get; set; }

        public ctrlProgress(int Id, DateTime InitialDate, DateTime FinalDate)
        {
            this.Id = Id;
            Height = 24;
            Controls.Add(StatusLabel);
            Controls.Add(WaitLabel);
            Refresh(InitialDate, FinalDate, 0);
        }

        public void HideWaitPanel()
        {
            WaitLabel.Visible = false;
        }

        /// <summary>The range being searched; CFDIType 0 issued, 1 received.</summary>
        public override void Refresh(DateTime InitialDate, DateTime FinalDate, int CFDIType)
        {
            StatusLabel.Text = string.Format("[{0}] {1} {2:g} - {3:g}{4}", Id, CFDIType == 0 ? "Emitidos" : "Recibidos", InitialDate, FinalDate,
                SearchCancelled ? string.Format(" · Cancelados: {0}", FoundCancelled) : string.Empty);
        }

        /// <summary>The RFC or UUID being searched; CFDIType 0 issued, 1 received.</summary>
        public void Refresh(string Key, int CFDIType)
        {
            StatusLabel.Text = string.Format("[{0}] {1} {2} ({3})", Id, CFDIType == 0 ? "Emitidos" : "Recibidos", Key, SearchByRFC);
        }
    }
}
