using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT
{
    /// <summary>
    /// The form the SAT viewer's Bridge/ConsultaIngresoEgreso query is posted with
    /// (application/x-www-form-urlencoded), written from its callers in CLS_VisoresSATEndpointBAL: StringPost
    /// for a regime rule, StringPostExtended with the payment method and PODEBI mark too.
    /// </summary>
    public class PostDataVisoresSAT
    {
        public string RFC { get; set; }

        public string Ejercicio { get; set; }

        public string RegimenIDC { get; set; }

        public string Regimen { get; set; }

        public string TipoFactura { get; set; }

        public string TipoJSON { get; set; }

        public string MetodoPago { get; set; }

        public string MarcaPODEBI { get; set; }

        public string StringPost => string.Format("rfc={0}&ejercicio={1}&regimenIDC={2}&regimen={3}&tipoFactura={4}&tipoJSON={5}",
            Encode(RFC), Encode(Ejercicio), Encode(RegimenIDC), Encode(Regimen), Encode(TipoFactura), Encode(TipoJSON));

        public string StringPostExtended => string.Format("{0}&metodoPago={1}&marcaPODEBI={2}", StringPost, Encode(MetodoPago), Encode(MarcaPODEBI));

        private static string Encode(string value) => Uri.EscapeDataString(value ?? "");
    }
}
