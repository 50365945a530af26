/*
 * Subtypes CLS_ComercioExteriorInfo without adding members, so it carries exactly the base
 * members.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_ComercioExteriorSATInfo : CLS_ComercioExteriorInfo
    { }
}
