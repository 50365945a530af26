// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.t_Ubicacion, written from this project's callers.
namespace Scisa.eFact.BusinessObjects
{
    /// <summary>An address: the issuer's fiscal one, where the CFD is issued, or the receiver's.</summary>
    public class t_Ubicacion
    {
        public string calle { get; set; }
        public string noExterior { get; set; }
        public string noInterior { get; set; }
        public string colonia { get; set; }
        public string localidad { get; set; }
        public string municipio { get; set; }
        public string estado { get; set; }
        public string pais { get; set; }
        public string codigoPostal { get; set; }
        public string referencia { get; set; }
    }
}
