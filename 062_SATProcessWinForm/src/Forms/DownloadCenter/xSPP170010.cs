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
    /// Schedule of one document type in the configuration wizard: the execution time of each of
    /// its default schedules (saved in DefaultDocumentTypeSchedules) and the companies the
    /// document is downloaded for (SchedulingDocumentInfo.Companies). Aceptar closes with OK.
    /// </summary>
    public class xSPP170010 : DevExpress.XtraEditors.XtraForm
    {
        public List<Project> Projects { get; set; } = new List<Project>();
        public CLS_DocumentType_Info DocumentTypeInfo { get; set; }
        public CLS_SchedulingDocument_Info SchedulingDocumentInfo { get; set; }

        private readonly DataGridView SchedulesGrid = new DataGridView { Dock = DockStyle.Top, Height = 160, AutoGenerateColumns = false, AllowUserToAddRows = false };
        private readonly CheckedListBox CompaniesCheckedListBox = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true, DisplayMember = nameof(Project.Name) };

        public xSPP170010()
        {
            Width = 560;
            Height = 420;
            StartPosition = FormStartPosition.CenterParent;
            SchedulesGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(CLS_DefaultDocumentTypeSchedules_Info.Name), HeaderText = "Programación", ReadOnly = true, Width = 220 });
            SchedulesGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(CLS_DefaultDocumentTypeSchedules_Info.DefaultExecutionTime), HeaderText = "Hora de ejecución", DefaultCellStyle = { Format = "HH:mm" } });
            Button accept = new Button { Text = "Aceptar", Dock = DockStyle.Bottom };
            accept.Click += Accept_Click;
            Controls.Add(CompaniesCheckedListBox);
            Controls.Add(SchedulesGrid);
            Controls.Add(accept);
            Load += xSPP170010_Load;
        }

        private void xSPP170010_Load(object sender, EventArgs e)
        {
            Text = DocumentTypeInfo?.Name;
            SchedulesGrid.DataSource = DocumentTypeInfo?.DefaultValues ?? new List<CLS_DefaultDocumentTypeSchedules_Info>();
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
                SchedulesGrid.EndEdit();
                CLS_DefaultDocumentTypeSchedules_BAL schedulesBAL = new CLS_DefaultDocumentTypeSchedules_BAL();
                foreach (CLS_DefaultDocumentTypeSchedules_Info schedule in DocumentTypeInfo?.DefaultValues ?? new List<CLS_DefaultDocumentTypeSchedules_Info>())
                    schedule.Id = schedulesBAL.Save(schedule);

                List<CLS_SchedulingCompanies_Info> companies = new List<CLS_SchedulingCompanies_Info>();
                foreach (Project project in CompaniesCheckedListBox.CheckedItems.Cast<Project>())
                {
                    companies.Add(SchedulingDocumentInfo.Companies?.Find(x => x.CompanyId == project.Id)
                        ?? new CLS_SchedulingCompanies_Info { CompanyId = project.Id, Company = project.Name, Status = eStatus.TOSTART });
                }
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
