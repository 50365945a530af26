using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Permissions;
using eStatus = SATProcessCore.EntityObjects.Enums.DownloadCenter.eStatus;

namespace SATProcessWinForm.Forms.DownloadCenter
{
    /// <summary>
    /// One default schedule of a document type in the configuration wizard: its execution time
    /// (saved in DefaultDocumentTypeSchedules) and the companies the document is downloaded for
    /// (SchedulingDocumentInfo.Companies). Aceptar closes with OK.
    /// </summary>
    public class xSPP170010 : DevExpress.XtraEditors.XtraForm
    {
        public List<Project> Projects { get; set; } = new List<Project>();
        public CLS_DefaultDocumentTypeSchedules_Info DocumentTypeInfo { get; set; }
        public CLS_SchedulingDocument_Info SchedulingDocumentInfo { get; set; }

        private readonly DateTimePicker ExecutionTimePicker = new DateTimePicker { Dock = DockStyle.Top, Format = DateTimePickerFormat.Time, ShowUpDown = true };
        private readonly CheckedListBox CompaniesCheckedListBox = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true, DisplayMember = nameof(Project.Name) };

        public xSPP170010()
        {
            Width = 480;
            Height = 400;
            StartPosition = FormStartPosition.CenterParent;
            Button accept = new Button { Text = "Aceptar", Dock = DockStyle.Bottom };
            accept.Click += Accept_Click;
            Controls.Add(CompaniesCheckedListBox);
            Controls.Add(ExecutionTimePicker);
            Controls.Add(new Label { Text = "Hora de ejecución", Dock = DockStyle.Top });
            Controls.Add(accept);
            Load += xSPP170010_Load;
        }

        private void xSPP170010_Load(object sender, EventArgs e)
        {
            Text = DocumentTypeInfo?.Name;
            if (DocumentTypeInfo != null && DocumentTypeInfo.DefaultExecutionTime > ExecutionTimePicker.MinDate)
                ExecutionTimePicker.Value = DocumentTypeInfo.DefaultExecutionTime;
            foreach (Project project in Projects ?? new List<Project>())
            {
                bool scheduled = SchedulingDocumentInfo?.Companies?.Any(x => x.CompanyId == project.Id) ?? false;
                CompaniesCheckedListBox.Items.Add(project, scheduled);
            }
        }

        private void Accept_Click(object sender, EventArgs e)
        {
            try
            {
                if (DocumentTypeInfo != null)
                {
                    DocumentTypeInfo.DefaultExecutionTime = ExecutionTimePicker.Value;
                    DocumentTypeInfo.Id = new CLS_DefaultDocumentTypeSchedules_BAL().Save(DocumentTypeInfo);
                }

                List<CLS_SchedulingCompanies_Info> companies = new List<CLS_SchedulingCompanies_Info>();
                foreach (Project project in CompaniesCheckedListBox.CheckedItems.Cast<Project>())
                {
                    companies.Add(SchedulingDocumentInfo?.Companies?.Find(x => x.CompanyId == project.Id)
                        ?? new CLS_SchedulingCompanies_Info { CompanyId = project.Id, Company = project.Name, Status = eStatus.TOSTART });
                }
                if (SchedulingDocumentInfo != null)
                    SchedulingDocumentInfo.Companies = companies;
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Guardar: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
    }
}
