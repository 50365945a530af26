using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.Global;

namespace SATProcessWinForm.Forms.Permisos
{
    /// <summary>
    /// Chooses projects of this installation (Projects.sys) to add to the monitored ones: those in
    /// ProjectsGrid are not offered again. On Aceptar, SelectedProjects holds the checked ones and
    /// fiel/ciec/path tell whether all of them have a valid e.firma, the CIEC and the folders.
    /// </summary>
    public class xSPC800010 : DevExpress.XtraEditors.XtraForm
    {
        public List<Project> ProjectsGrid { get; set; } = new List<Project>();
        public List<CLS_ProjectInfo> SelectedProjects { get; private set; } = new List<CLS_ProjectInfo>();
        public bool fiel { get; private set; }
        public bool ciec { get; private set; }
        public bool path { get; private set; }

        private readonly CheckedListBox ProjectsCheckedListBox = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
        private readonly Button AcceptButton_ = new Button { Text = "Aceptar", Dock = DockStyle.Bottom };

        public xSPC800010()
        {
            Text = "Agregar proyectos";
            Width = 420;
            Height = 360;
            StartPosition = FormStartPosition.CenterParent;
            Controls.Add(ProjectsCheckedListBox);
            Controls.Add(AcceptButton_);
            AcceptButton_.Click += AcceptButton_Click;
            Load += xSPC800010_Load;
        }

        private void xSPC800010_Load(object sender, EventArgs e)
        {
            try
            {
                ProjectsCheckedListBox.DisplayMember = nameof(CLS_ProjectInfo.ConfigurationName);
                foreach (CLS_ProjectInfo project in new CLS_Project().DeserializeProjects() ?? new List<CLS_ProjectInfo>())
                {
                    if (ProjectsGrid == null || ProjectsGrid.Find(x => x.Id == project.Id) == null)
                        ProjectsCheckedListBox.Items.Add(project);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("xSPC800010_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void AcceptButton_Click(object sender, EventArgs e)
        {
            SelectedProjects = ProjectsCheckedListBox.CheckedItems.Cast<CLS_ProjectInfo>().ToList();
            fiel = ciec = path = SelectedProjects.Any();
            foreach (CLS_ProjectInfo info in SelectedProjects)
            {
                Project project = new Project
                {
                    Id = info.Id,
                    EbookConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(info.EbookServer, info.EbookUser, info.EbookPassword, info.EbookDatabase)
                };
                Funciones.VerifyResources(project);
                fiel &= project.fiel;
                ciec &= project.ciec;
                path &= project.path;
            }
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
