using System;
using System.Collections.Generic;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.EntityObjects.Permissions;

namespace SATProcessWinForm.Forms.DownloadCenter
{
    /// <summary>
    /// Download monitor: the download requests not yet completed of the user's projects (central
    /// database), refreshed on demand.
    /// </summary>
    public class xSPP130010 : DevExpress.XtraEditors.XtraForm
    {
        public ProjectPermission ProjectPermission { get; set; }

        private readonly DataGridView RequestsGrid = new DataGridView { Dock = DockStyle.Fill, AutoGenerateColumns = false, ReadOnly = true, AllowUserToAddRows = false };
        private readonly Button RefreshButton = new Button { Text = "Actualizar", Dock = DockStyle.Bottom };

        public xSPP130010()
        {
            Text = "Monitor de descargas";
            Width = 900;
            Height = 480;
            StartPosition = FormStartPosition.CenterParent;
            RequestsGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(CLS_SolicitudUsuario_Info.NombreProyecto), HeaderText = "Proyecto", Width = 180 });
            RequestsGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(CLS_SolicitudUsuario_Info.TipoComprobante), HeaderText = "Tipo" });
            RequestsGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(CLS_SolicitudUsuario_Info.FechaInicial), HeaderText = "Fecha inicial" });
            RequestsGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(CLS_SolicitudUsuario_Info.FechaFinal), HeaderText = "Fecha final" });
            RequestsGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(CLS_SolicitudUsuario_Info.EstatusSolicitud), HeaderText = "Estatus" });
            RequestsGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(CLS_SolicitudUsuario_Info.PorcentajeDescarga), HeaderText = "% descarga" });
            RequestsGrid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(CLS_SolicitudUsuario_Info.Mensaje), HeaderText = "Mensaje", Width = 260 });
            Controls.Add(RequestsGrid);
            Controls.Add(RefreshButton);
            RefreshButton.Click += (s, e) => LoadRequests();
            Load += (s, e) => LoadRequests();
        }

        private void LoadRequests()
        {
            try
            {
                if (ProjectPermission == null)
                    ProjectPermission = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetByUserInitials(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, "");
                CLS_SolicitudUsuario_BAL requestsBAL = new CLS_SolicitudUsuario_BAL(ProjectPermission.ProjectConfig?.CentralConnectionString ?? string.Empty);
                List<CLS_SolicitudUsuario_Info> requests = new List<CLS_SolicitudUsuario_Info>();
                foreach (Project project in ProjectPermission.Projects)
                    requests.AddRange(requestsBAL.GetAllUserRequestWithoutCompleted(project.Id));
                RequestsGrid.DataSource = requests;
            }
            catch (Exception ex)
            {
                MessageBox.Show("Monitor de descargas: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
    }
}
