/*
 * Subtypes the Facturak CLS_Receptor, named with its full namespace so it resolves to that type,
 * with no added members.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_ReceptorSATInfo : LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Receptor
    { }
}
