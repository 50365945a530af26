/*
 * Subtypes CLS_Propietario with no added members, inheriting everything unchanged.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_PropietarioSATInfo : CLS_Propietario
    { }
}
