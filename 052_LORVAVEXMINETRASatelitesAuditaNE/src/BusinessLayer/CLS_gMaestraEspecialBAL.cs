namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The master business class the payments window (AuditaNET's xANC260012) uses for both satellites, written from it:
    /// Guardata.Core's, whose calculated credit notes by UUID the window reads with the satellite's own field names.
    /// </summary>
    public class CLS_gMaestraEspecialBAL : Guardata.Core.BusinessLayer.CLS_gMaestraBAL
    {
    }
}
