using System.Windows.Forms;

namespace AuditaNET.Controls
{
    /// <summary>
    /// The progress of a download from the SAT portal that the download window (xANC210013) shows while it runs, written
    /// from its callers: the process and its general message, the day and time range searched, the downloads and the
    /// imports each with a message and a bar, and the count of CFDI gone through.
    /// </summary>
    public class SATDownloadXtraUserControl : UserControl
    {
        private readonly Label ProcesoLabel = new Label { Dock = DockStyle.Top, Height = 24 };
        private readonly Label GeneralLabel = new Label { Dock = DockStyle.Top, Height = 24 };
        private readonly Label DiaLabel = new Label { Dock = DockStyle.Top, Height = 24 };
        private readonly Label RangoLabel = new Label { Dock = DockStyle.Top, Height = 24 };
        private readonly Label DescargaLabel = new Label { Dock = DockStyle.Top, Height = 24 };
        private readonly ProgressBar DescargaProgressBar = new ProgressBar { Dock = DockStyle.Top };
        private readonly Label ImportacionLabel = new Label { Dock = DockStyle.Top, Height = 24 };
        private readonly ProgressBar ImportacionProgressBar = new ProgressBar { Dock = DockStyle.Top };
        private readonly Label ContadorLabel = new Label { Dock = DockStyle.Top, Height = 24 };
        private int Contador;

        public SATDownloadXtraUserControl()
        {
            // docked to the top in reverse order, so the first added shows last
            Controls.AddRange(new Control[] { ContadorLabel, ImportacionProgressBar, ImportacionLabel, DescargaProgressBar, DescargaLabel, RangoLabel, DiaLabel, GeneralLabel, ProcesoLabel });
        }

        /// <summary>Starts a process: its title shown, the messages, bars and count cleared.</summary>
        public void IniciarProceso(string Proceso)
        {
            ProcesoLabel.Text = Proceso;
            GeneralLabel.Text = DiaLabel.Text = RangoLabel.Text = DescargaLabel.Text = ImportacionLabel.Text = string.Empty;
            InicializarProgressDescarga();
            InicializarProgressImportacion();
            Contador = 0;
            ContadorLabel.Text = string.Empty;
        }

        public void FinProceso()
        {
            GeneralLabel.Text = "Proceso terminado.";
            DescargaProgressBar.Value = DescargaProgressBar.Maximum;
            ImportacionProgressBar.Value = ImportacionProgressBar.Maximum;
        }

        public void SetGeneralMessage(string Message) { GeneralLabel.Text = Message; Application.DoEvents(); }

        public void SetDia(string Message) { DiaLabel.Text = Message; }

        public void SetRango(string Message) { RangoLabel.Text = Message; }

        public void SetDescargaMessage(string Message) { DescargaLabel.Text = Message; }

        public void SetImportacionMessage(string Message) { ImportacionLabel.Text = Message; }

        public void InicializarProgressDescarga() { DescargaProgressBar.Value = 0; }

        public void SetMaximoDescarga(int Maximo) { DescargaProgressBar.Maximum = Maximo; }

        /// <summary>One more download done; the bar stops at its maximum.</summary>
        public void DescargaStep() { if (DescargaProgressBar.Value < DescargaProgressBar.Maximum) DescargaProgressBar.Value++; }

        public void InicializarProgressImportacion() { ImportacionProgressBar.Value = 0; }

        public void SetMaximoImportacion(int Maximo) { ImportacionProgressBar.Maximum = Maximo; }

        public void ImportacionStep() { if (ImportacionProgressBar.Value < ImportacionProgressBar.Maximum) ImportacionProgressBar.Value++; }

        /// <summary>One more CFDI gone through.</summary>
        public void IncrementaContador()
        {
            Contador++;
            ContadorLabel.Text = string.Format("Comprobantes: {0}", Contador);
        }
    }
}
