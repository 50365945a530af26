/*
 * Describes one property by its TipoInmueble plus ten address strings, from Calle and NoExterior
 * down to Pais and CodigoPostal. Every accessor stores and returns the value unchanged.
 * CodigoPostal, NoExterior and NoInterior are strings rather than numbers, so leading zeros and
 * letter suffixes survive. Any field may stay null, and callers must allow for that when reading.
 */
namespace CFDLib.Entities.NotariosPublicosEntity
{
    public class DescInmueble
    {
        string tipoInmueble;
        string calle;
        string noExterior;
        string noInterior;
        string colonia;
        string localidad;
        string referencia;
        string municipio;
        string estado;
        string pais;
        string codigoPostal;

        public string TipoInmueble { get => tipoInmueble; set => tipoInmueble = value; }
        public string Calle { get => calle; set => calle = value; }
        public string NoExterior { get => noExterior; set => noExterior = value; }
        public string NoInterior { get => noInterior; set => noInterior = value; }
        public string Colonia { get => colonia; set => colonia = value; }
        public string Localidad { get => localidad; set => localidad = value; }
        public string Referencia { get => referencia; set => referencia = value; }
        public string Municipio { get => municipio; set => municipio = value; }
        public string Estado { get => estado; set => estado = value; }
        public string Pais { get => pais; set => pais = value; }
        public string CodigoPostal { get => codigoPostal; set => codigoPostal = value; }
    }
}
