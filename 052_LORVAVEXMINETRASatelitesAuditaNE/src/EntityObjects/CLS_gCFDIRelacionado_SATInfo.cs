namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Adds no members; marks a related CFDI as read from the tax authority (written from CLS_IoXML_BAL, which keeps
    /// the list of them, as the other SAT entities of this library derive from their eFacturasCore entity).
    /// </summary>
    public class CLS_gCFDIRelacionado_SATInfo : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gCFDIRelacionadoInfo
    { }
}
