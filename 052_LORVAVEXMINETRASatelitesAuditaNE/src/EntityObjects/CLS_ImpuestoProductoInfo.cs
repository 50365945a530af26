/*
 * Re-exposes Guardata's CLS_ImpuestoProducto_Info under this namespace without adding any members.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_ImpuestoProductoInfo : Guardata.Core.EntityObjects.CLS_ImpuestoProducto_Info
    {

    }
}
