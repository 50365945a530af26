using System;
using System.Drawing;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;

/// <summary>
/// The general settings of the list downloads: the folders the SAT's CSV lists and the invoices'
/// XML files are downloaded to (ConfiguracionLN book).
/// </summary>
public sealed class ConfigurationForm : DevExpress.XtraEditors.XtraForm
{
    private readonly CLS_ConfiguracionLNBAL configurationBal = new CLS_ConfiguracionLNBAL();
    private CLS_ConfiguracionLNInfo configuration;
    internal readonly TextBox csvFolderTextBox = new TextBox { Location = new Point(150, 12), Width = 320 };
    internal readonly TextBox xmlFolderTextBox = new TextBox { Location = new Point(150, 42), Width = 320 };
    private readonly Button saveButton = new Button { Text = "Guardar", Location = new Point(314, 76), Width = 75 };
    private readonly Button cancelButton = new Button { Text = "Cancelar", Location = new Point(395, 76), Width = 75, DialogResult = DialogResult.Cancel };

    public ConfigurationForm()
    {
        Text = "Configuración de listas negras";
        ClientSize = new Size(484, 112);
        Controls.AddRange(new Control[] {
            new Label { Text = "Carpeta de listas (CSV)", Location = new Point(12, 15), AutoSize = true }, csvFolderTextBox,
            new Label { Text = "Carpeta de XML", Location = new Point(12, 45), AutoSize = true }, xmlFolderTextBox,
            saveButton, cancelButton });
        CancelButton = cancelButton;
        Load += (sender, e) =>
        {
            configuration = configurationBal.GetGeneralConfigInfo() ?? new CLS_ConfiguracionLNInfo();
            csvFolderTextBox.Text = configuration.DirDescargaCSV;
            xmlFolderTextBox.Text = configuration.DirDescargaXML;
        };
        saveButton.Click += (sender, e) => SaveConfiguration();
    }

    /// <summary>Both folders are required; the settings are saved and the dialog closes with OK.</summary>
    internal void SaveConfiguration()
    {
        if (string.IsNullOrWhiteSpace(csvFolderTextBox.Text) || string.IsNullOrWhiteSpace(xmlFolderTextBox.Text))
        {
            MessageBox.Show("Indique las dos carpetas de descarga.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return;
        }
        configuration.DirDescargaCSV = csvFolderTextBox.Text.Trim();
        configuration.DirDescargaXML = xmlFolderTextBox.Text.Trim();
        configurationBal.Save(configuration);
        DialogResult = DialogResult.OK;
    }
}
