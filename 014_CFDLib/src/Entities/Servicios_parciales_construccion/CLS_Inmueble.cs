/*
 * Stores the address parts of one property as nine independent strings, read and written through
 * plain properties with no checks or formatting. CLS_ServiciosParcialesEntity holds one of these
 * through its Inmueble property. Every field starts null, so a caller that builds output from it
 * must handle absent parts.
 */
namespace CFDLib.Entities.Servicios_parciales_construccion
{
    public class CLS_Inmueble
    {
        /// <summary>
        /// Each field backs exactly one property, and no property touches another field, so setting
        /// one part never changes the rest.
        /// </summary>
        private string calle;
        private string noExterior;
        private string noInterior;
        private string colonia;
        private string localidad;
        private string referencia;
        private string municipio;
        private string estado;
        /// <summary>
        /// Kept as a string rather than a number, so leading zeros in a postal code survive.
        /// </summary>
        private string codigoPostal;

        public string Calle
        {
            get
            {
                return calle;
            }
            set
            {
                calle = value;
            }
        }

        public string NoExterior
        {
            get
            {
                return noExterior;
            }
            set
            {
                noExterior = value;
            }
        }

        /// <summary>
        /// No empty default is applied, so an interior number that was never set reads as null, not
        /// as an empty string.
        /// </summary>
        public string NoInterior
        {
            get
            {
                return noInterior;
            }
            set
            {
                noInterior = value;
            }
        }

        public string Colonia
        {
            get
            {
                return colonia;
            }
            set
            {
                colonia = value;
            }
        }

        public string Localidad
        {
            get
            {
                return localidad;
            }
            set
            {
                localidad = value;
            }
        }

        public string Referencia
        {
            get
            {
                return referencia;
            }
            set
            {
                referencia = value;
            }
        }

        public string Municipio
        {
            get
            {
                return municipio;
            }
            set
            {
                municipio = value;
            }
        }

        public string Estado
        {
            get
            {
                return estado;
            }
            set
            {
                estado = value;
            }
        }

        public string CodigoPostal
        {
            get
            {
                return codigoPostal;
            }
            set
            {
                codigoPostal = value;
            }
        }
    }
}
