using System;
using System.IO;
using System.Windows.Forms;
using AuditaNET.Properties;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;

namespace AuditaNET.Controls
{
    /// <summary>
    /// The settings page of the download service's setup wizard (xANC740010), written from it: the service's install
    /// folder, frequency and limits, kept in the monitor settings file beside the program (its projects and queues are
    /// left as they are). With no file yet, this is the first install.
    /// </summary>
    public class CTRL_ConfigMonitor : UserControl
    {
        private readonly string FileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Resources.ConfigMonitorSatFileName);
        private readonly TextBox RutaInstalacionTextBox = new TextBox { Dock = DockStyle.Fill };
        private readonly NumericUpDown FrecuenciaUpDown = new NumericUpDown { Dock = DockStyle.Fill, Minimum = 1, Maximum = 1440, Value = 5 };
        private readonly NumericUpDown DescargasUpDown = new NumericUpDown { Dock = DockStyle.Fill, Minimum = 1, Maximum = 100, Value = 1 };
        private readonly NumericUpDown ImportacionesUpDown = new NumericUpDown { Dock = DockStyle.Fill, Minimum = 1, Maximum = 100, Value = 1 };
        private readonly NumericUpDown PorEmpresaUpDown = new NumericUpDown { Dock = DockStyle.Fill, Minimum = 1, Maximum = 100, Value = 1 };
        private readonly NumericUpDown HorasUpDown = new NumericUpDown { Dock = DockStyle.Fill, Minimum = 1, Maximum = 8760, Value = 72 };

        public bool IsFirstInstall { get; private set; }

        public CTRL_ConfigMonitor()
        {
            var layout = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2 };
            AddRow(layout, "Carpeta de instalación", RutaInstalacionTextBox);
            AddRow(layout, "Frecuencia (minutos)", FrecuenciaUpDown);
            AddRow(layout, "Descargas simultáneas", DescargasUpDown);
            AddRow(layout, "Importaciones simultáneas", ImportacionesUpDown);
            AddRow(layout, "Importaciones por empresa", PorEmpresaUpDown);
            AddRow(layout, "Horas de vida", HorasUpDown);
            Controls.Add(layout);

            IsFirstInstall = !File.Exists(FileName);
            if (IsFirstInstall)
                return;
            MonitorSATConfiguracion configuracion = MonitorSAT.LoadFromFile(FileName).Configuracion;
            RutaInstalacionTextBox.Text = configuracion.RutaInstalacion;
            SetValue(FrecuenciaUpDown, configuracion.Frecuencia);
            SetValue(DescargasUpDown, configuracion.DescargasSimultaneas);
            SetValue(ImportacionesUpDown, configuracion.ImportacionesSimultaneas);
            SetValue(PorEmpresaUpDown, configuracion.ImportacionesPorEmpresa);
            SetValue(HorasUpDown, configuracion.HorasDeVida);
        }

        /// <summary>
        /// Writes the settings into the monitor file; false, with the reason shown, when the install folder is missing.
        /// ShowMessage also tells the user when they are saved.
        /// </summary>
        public bool Save(bool ShowMessage)
        {
            if (string.IsNullOrWhiteSpace(RutaInstalacionTextBox.Text))
            {
                MessageBox.Show("Indique la carpeta de instalación del servicio.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            MonitorSAT monitor = File.Exists(FileName) ? MonitorSAT.LoadFromFile(FileName) : new MonitorSAT();
            monitor.Configuracion.RutaInstalacion = RutaInstalacionTextBox.Text.Trim();
            monitor.Configuracion.Frecuencia = (int)FrecuenciaUpDown.Value;
            monitor.Configuracion.DescargasSimultaneas = (int)DescargasUpDown.Value;
            monitor.Configuracion.ImportacionesSimultaneas = (int)ImportacionesUpDown.Value;
            monitor.Configuracion.ImportacionesPorEmpresa = (int)PorEmpresaUpDown.Value;
            monitor.Configuracion.HorasDeVida = (int)HorasUpDown.Value;
            monitor.SaveToFile(FileName);
            if (ShowMessage)
                MessageBox.Show("Configuración guardada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            return true;
        }

        private static void AddRow(TableLayoutPanel layout, string caption, Control editor)
        {
            layout.Controls.Add(new Label { Text = caption, AutoSize = true, Anchor = AnchorStyles.Left });
            layout.Controls.Add(editor);
        }

        private static void SetValue(NumericUpDown editor, int value)
        {
            editor.Value = Math.Max(editor.Minimum, Math.Min(editor.Maximum, value));
        }
    }
}
