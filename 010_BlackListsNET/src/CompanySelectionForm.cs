using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;

/// <summary>
/// Asks for the period of the summaries by company: the loaded project's company and the dates,
/// as the table (Division, IdConfig, ConfigRFC, FechaInicio, FechaFin) that CLS_VerificationLNBL reads.
/// </summary>
public sealed class CompanySelectionForm : DevExpress.XtraEditors.XtraForm
{
    internal readonly DateTimePicker fromPicker = new DateTimePicker { Location = new Point(90, 12), Format = DateTimePickerFormat.Short, Value = DateTime.Today.AddMonths(-1) };
    internal readonly DateTimePicker toPicker = new DateTimePicker { Location = new Point(90, 42), Format = DateTimePickerFormat.Short, Value = DateTime.Today };
    private readonly Button okButton = new Button { Text = "Aceptar", Location = new Point(110, 76), Width = 75 };
    private readonly Button cancelButton = new Button { Text = "Cancelar", Location = new Point(191, 76), Width = 75, DialogResult = DialogResult.Cancel };

    /// <summary>The selected companies and period; empty until the selection is confirmed.</summary>
    public DataTable SelectionTable { get; } = new DataTable();

    public bool SelectionConfirmed { get; private set; }

    public CompanySelectionForm()
    {
        Text = "Selección de empresas";
        ClientSize = new Size(280, 112);
        Controls.AddRange(new Control[] {
            new Label { Text = "Del", Location = new Point(12, 15), AutoSize = true }, fromPicker,
            new Label { Text = "Al", Location = new Point(12, 45), AutoSize = true }, toPicker,
            okButton, cancelButton });
        CancelButton = cancelButton;
        foreach (string column in new[] { "Division", "IdConfig", "ConfigRFC", "FechaInicio", "FechaFin" })
            SelectionTable.Columns.Add(column);
        okButton.Click += (sender, e) => { Confirm(); DialogResult = DialogResult.OK; };
    }

    /// <summary>One row for the project the program has loaded, with the company's RFC and the period.</summary>
    internal void Confirm()
    {
        CLS_CompaniaInfo company = new CLS_CompaniaBAL().GetCompaniaInfo();
        SelectionTable.Rows.Add(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode,
                                company == null ? string.Empty : company.Rfc,
                                fromPicker.Value.ToString("yyyy-MM-dd"), toPicker.Value.ToString("yyyy-MM-dd"));
        SelectionConfirmed = true;
    }
}
