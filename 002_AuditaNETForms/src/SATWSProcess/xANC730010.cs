// The single-request window of the SAT web-service requests (xANC710010's "details" when a user request has one
// SAT request or none), which stands nowhere in the repository: written from its caller, with the members it sets.
using System;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;

namespace AuditaNET.Forms.SATWSProcess
{
    /// <summary>
    /// The SAT requests of one user request (idSolicitud, its internal id), read on the project IdProject's database
    /// in multi-company mode (IdProject above 0), else on the active project's.
    /// </summary>
    public class xANC730010 : eBookGeneralRibbonForm
    {
        public string idSolicitud { get; set; }
        public int IdProject { get; set; }

        public xANC730010()
        {
            Text = "Solicitud SAT";
            var grid = DialogLayout.AddGrid(this);
            Load += (s, e) =>
            {
                try
                {
                    CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();
                    grid.DataSource = IdProject > 0 ? SolicitudBAL.getSolicitudMultiEmpresabyID(idSolicitud, IdProject) : SolicitudBAL.getSolicitudUsuario(idSolicitud);
                }
                catch (Exception ex)
                {
                    MessageBox.Show("xANC730010_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            };
        }
    }
}
