namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT
{
    /// <summary>
    /// One query the SAT viewer is sent for (CLS_VisoresSATEndpointBAL's RulesGlobal), written from its caller: a regime
    /// rule of the viewer's data for one of the company's regimes (RegimenIDC), with the payment method and PODEBI mark
    /// it was matched on.
    /// </summary>
    public class CLS_RuleGlobal : CLS_ObtieneRegimenesEndpointInfo
    {
        public string MetodoPago { get; set; }

        public string MarcaPODEBI { get; set; }
    }
}
