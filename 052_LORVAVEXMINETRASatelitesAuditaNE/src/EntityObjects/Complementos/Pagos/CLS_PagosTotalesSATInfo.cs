/*
 * Subtypes CLS_PagosTotales with no added members of its own.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
    public class CLS_PagosTotalesSATInfo : CLS_PagosTotales
    { }
}
