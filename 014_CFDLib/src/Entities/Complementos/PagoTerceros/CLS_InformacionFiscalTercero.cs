/*
 * Holds a third party's postal address as plain text fields; CLS_PorCuentadeTerceros keeps one
 * instance in its InformacionFiscalTercero property. Each property reads and writes its own
 * backing field with no checks, so null, empty or unformatted values are stored exactly as given.
 */
namespace CFDLib.Entities.Complementos.PagoTerceros
{
    public class CLS_InformacionFiscalTercero
    {

        private string _Calle;
        public string Calle { get => _Calle; set => _Calle = value; }


        private string _NoExterior;
        public string NoExterior { get => _NoExterior; set => _NoExterior = value; }

        private string _NoInterior;
        public string NoInterior { get => _NoInterior; set => _NoInterior = value; }

        private string _Colonia;
        public string Colonia { get => _Colonia; set => _Colonia = value; }

        private string _Localidad;
        public string Localidad { get => _Localidad; set => _Localidad = value; }

        private string _Referencia;
        public string Referencia { get => _Referencia; set => _Referencia = value; }

        private string _Municipio;
        public string Municipio { get => _Municipio; set => _Municipio = value; }

        private string _Estado;
        public string Estado { get => _Estado; set => _Estado = value; }

        private string _Pais;
        public string Pais { get => _Pais; set => _Pais = value; }

        /// <summary>
        /// Kept as text, so a postal code such as 01000 keeps its leading zero, which a numeric
        /// type would drop.
        /// </summary>
        private string _CodigoPostal;
        public string CodigoPostal { get => _CodigoPostal; set => _CodigoPostal = value; }


    }
}
