// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.ComprobanteEmisor, written from this project's callers.
namespace Scisa.eFact.BusinessObjects
{
    public class ComprobanteEmisor
    {
        public string rfc { get; set; }
        public string nombre { get; set; }
        public t_Ubicacion DomicilioFiscal { get; } = new t_Ubicacion();
        public t_Ubicacion ExpedidoEn { get; } = new t_Ubicacion();
    }
}
