using System;
using System.Windows.Forms;
using SATProcessCore.EntityObjects.Configuration.Service;

namespace SATProcessWinForm.Forms.Asistente
{
    /// <summary>
    /// Advanced settings of the service: how many downloads, extractions and importations run
    /// at once and after how many hours a request expires. Aceptar writes them into
    /// ConfigurationInfo.
    /// </summary>
    public class xSPC100010 : DevExpress.XtraEditors.XtraForm
    {
        public CLS_Configuration_Info ConfigurationInfo { get; set; }

        private readonly NumericUpDown ParallelDownloads = new NumericUpDown { Minimum = 1, Maximum = 50 };
        private readonly NumericUpDown ParallelExtractions = new NumericUpDown { Minimum = 1, Maximum = 50 };
        private readonly NumericUpDown ParallelImportations = new NumericUpDown { Minimum = 1, Maximum = 50 };
        private readonly NumericUpDown ExpirationHours = new NumericUpDown { Minimum = 1, Maximum = 720 };

        public xSPC100010()
        {
            Text = "Configuración avanzada";
            Width = 360;
            Height = 240;
            StartPosition = FormStartPosition.CenterParent;
            TableLayoutPanel panel = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2 };
            panel.Controls.Add(new Label { Text = "Descargas simultáneas", AutoSize = true });
            panel.Controls.Add(ParallelDownloads);
            panel.Controls.Add(new Label { Text = "Extracciones simultáneas", AutoSize = true });
            panel.Controls.Add(ParallelExtractions);
            panel.Controls.Add(new Label { Text = "Importaciones simultáneas", AutoSize = true });
            panel.Controls.Add(ParallelImportations);
            panel.Controls.Add(new Label { Text = "Horas de vencimiento", AutoSize = true });
            panel.Controls.Add(ExpirationHours);
            Button accept = new Button { Text = "Aceptar", Dock = DockStyle.Bottom };
            accept.Click += Accept_Click;
            Controls.Add(panel);
            Controls.Add(accept);
            Load += xSPC100010_Load;
        }

        private static decimal InRange(NumericUpDown control, int value)
        {
            return Math.Min(control.Maximum, Math.Max(control.Minimum, value));
        }

        private void xSPC100010_Load(object sender, EventArgs e)
        {
            if (ConfigurationInfo == null)
                return;
            ParallelDownloads.Value = InRange(ParallelDownloads, ConfigurationInfo.ParallelDownloads);
            ParallelExtractions.Value = InRange(ParallelExtractions, ConfigurationInfo.ParallelExtractions);
            ParallelImportations.Value = InRange(ParallelImportations, ConfigurationInfo.ParallelImportations);
            ExpirationHours.Value = InRange(ExpirationHours, ConfigurationInfo.ExpirationHours);
        }

        private void Accept_Click(object sender, EventArgs e)
        {
            if (ConfigurationInfo != null)
            {
                ConfigurationInfo.ParallelDownloads = (int)ParallelDownloads.Value;
                ConfigurationInfo.ParallelExtractions = (int)ParallelExtractions.Value;
                ConfigurationInfo.ParallelImportations = (int)ParallelImportations.Value;
                ConfigurationInfo.ExpirationHours = (int)ExpirationHours.Value;
            }
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
