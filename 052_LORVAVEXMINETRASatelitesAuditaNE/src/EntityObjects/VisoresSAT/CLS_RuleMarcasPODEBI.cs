namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT
{
    /// <summary>
    /// One PODEBI-mark rule of the SAT viewer's rules (CLS_ObtieneDataEndpointInfo), written from its caller
    /// CLS_VisoresSATEndpointBAL: the fields of a viewer rule (id, value, active, year, direction and type, payment
    /// method, PODEBI mark), which the caller matches and copies into CLS_RuleGlobal.
    /// </summary>
    public class CLS_RuleMarcasPODEBI : CLS_RuleGlobal
    {
    }
}
