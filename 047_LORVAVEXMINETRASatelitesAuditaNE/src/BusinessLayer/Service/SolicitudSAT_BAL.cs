/*
 * Extends CLS_Solicitud_BAL with its own CLS_Solicitud_DAL, which the constructor can point at a
 * given connection string. Loads a request by Id and tags the result with a project id.
 */
using System.Security.Cryptography.X509Certificates;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public class SolicitudSAT_BAL : BusinessLayer.SATWSProcess.CLS_Solicitud_BAL
    {
        CLS_Solicitud_DAL Solicitud_DAL = null;

        public int ProjectId { get; set; }

        public SolicitudSAT_BAL() : base()
        {
            Solicitud_DAL = new CLS_Solicitud_DAL();
        }

        public SolicitudSAT_BAL(string ConnectionString) : base()
        {
            // The parameterless constructor leaves ConnectionString unset.
            Solicitud_DAL = new CLS_Solicitud_DAL() { ConnectionString = ConnectionString };
        }

        public CLS_SolicitudInfo GetSolicitudById(long Id, int ProjectId)
        {
            CLS_SolicitudInfo solicitudInfo = Solicitud_DAL.GetEntityObject(Id);
            // The ProjectId parameter is written, not the property. The result is used without a
            // null check.
            solicitudInfo.ProjectId = ProjectId;
            return solicitudInfo;
        }
    }
}
