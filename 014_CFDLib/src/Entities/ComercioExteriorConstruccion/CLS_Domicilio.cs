/*
 * CLS_Domicilio is a mutable address record of ten string properties, used as the Domicilio of
 * both CLS_Emisor and CLS_Destinatario. It is a reference type, so one instance set on two parties
 * is shared, and an edit made through either shows in both.
 */
namespace CFDLib.Entities.ComercioExteriorConstruccion
{
    public class CLS_Domicilio
    {
        private string strCalle;
        private string strNumeroExterior;
        private string strNumeroInterior;
        private string strColonia;
        private string strLocalidad;
        private string strReferencia;
        private string strMunicipio;
        private string strEstado;
        private string strPais;
        /// <summary>
        /// CodigoPostal is a string, so leading zeros survive; no length or format is checked.
        /// </summary>
        private string strCodigoPostal;

        public string Calle { get => strCalle; set => strCalle = value; }
        public string NumeroExterior { get => strNumeroExterior; set => strNumeroExterior = value; }
        public string NumeroInterior { get => strNumeroInterior; set => strNumeroInterior = value; }
        public string Colonia { get => strColonia; set => strColonia = value; }
        public string Localidad { get => strLocalidad; set => strLocalidad = value; }
        public string Referencia { get => strReferencia; set => strReferencia = value; }
        public string Municipio { get => strMunicipio; set => strMunicipio = value; }
        public string Estado { get => strEstado; set => strEstado = value; }
        public string Pais { get => strPais; set => strPais = value; }
        public string CodigoPostal { get => strCodigoPostal; set => strCodigoPostal = value; }
    }
}
