/*
 * Declares an internal class in the SATWSProcess business layer namespace that has no members yet.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.JSON;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.SAT.Acuse;
using LORVAVEX.MINETRA.Core.Procesos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    class CLS_VerificacionCfdi_BAL
    {
    }
}
