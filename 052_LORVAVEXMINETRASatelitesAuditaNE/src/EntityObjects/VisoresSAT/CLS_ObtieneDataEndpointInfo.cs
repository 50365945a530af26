using System.Collections.Generic;
using Newtonsoft.Json;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT
{
    /// <summary>
    /// The SAT viewer's rules for one RFC (the Bridge/ObtieneData reply), written from its caller
    /// CLS_VisoresSATEndpointBAL.GenerateMasterRulesFilters: the regime, payment-method and PODEBI-mark rules it
    /// crosses into the queries it sends.
    /// </summary>
    public class CLS_ObtieneDataEndpointInfo
    {
        [JsonProperty("regimenes")]
        public List<CLS_RuleRegimenes> Regimenes { get; set; } = new List<CLS_RuleRegimenes>();

        [JsonProperty("metodosPago")]
        public List<CLS_RuleMetodosPago> MetodosPago { get; set; } = new List<CLS_RuleMetodosPago>();

        [JsonProperty("marcasPODEBI")]
        public List<CLS_RuleMarcasPODEBI> MarcasPODEBI { get; set; } = new List<CLS_RuleMarcasPODEBI>();
    }
}
