// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.ComprobanteReceptor, written from this project's callers.
namespace Scisa.eFact.BusinessObjects
{
    public class ComprobanteReceptor
    {
        public string rfc { get; set; }
        public string nombre { get; set; }
        public t_Ubicacion Domicilio { get; } = new t_Ubicacion();
    }
}
