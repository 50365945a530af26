// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.ComprobanteConcepto, written from this project's callers.
namespace Scisa.eFact.BusinessObjects
{
    public class ComprobanteConcepto
    {
        public decimal cantidad { get; set; }
        public string unidad { get; set; }
        public string noIdentificacion { get; set; }
        public string descripcion { get; set; }
        public decimal valorUnitario { get; set; }
        public decimal importe { get; set; }
    }
}
