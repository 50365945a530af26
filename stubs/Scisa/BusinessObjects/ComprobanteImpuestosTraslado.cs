// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.ComprobanteImpuestosTraslado, written from this project's callers.
namespace Scisa.eFact.BusinessObjects
{
    /// <summary>A transferred tax (IVA): its rate and amount.</summary>
    public class ComprobanteImpuestosTraslado
    {
        public decimal tasa { get; set; }
        public decimal importe { get; set; }
    }
}
