// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.ComprobanteImpuestos, written from this project's callers.
using System.Collections.Generic;

namespace Scisa.eFact.BusinessObjects
{
    public class ComprobanteImpuestos
    {
        public List<ComprobanteImpuestosTraslado> Traslados { get; } = new List<ComprobanteImpuestosTraslado>();
    }
}
