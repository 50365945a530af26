/*
 * Subtypes CLS_ComplementosPagosInfo with no added members, carrying only base members.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
    public class CLS_ComplementosPagos_SATInfo : CLS_ComplementosPagosInfo
    { }
}
