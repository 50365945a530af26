/*
 * Holds a company's RFC, Nombre and Domicilio as plain properties. The constructor sets RFC and
 * Nombre to string.Empty, while Domicilio stays null until assigned, so code reading the address
 * must handle null.
 */
namespace CFDLib.Entities
{
    public class EmpresaEntity
    {
        public EmpresaEntity()
        {

            this.rfc=string.Empty;
            this.nombre = string.Empty;
        }

        #region Campos privados
        private string rfc;
        private string nombre;
        /// <summary>
        /// This uses the same UbicacionEntity type as the issuer's addresses.
        /// </summary>
        private UbicacionEntity domicilioEntity;
        #endregion

        #region Propiedades de la entidad
        public string RFC
        {
            get
            {
                return this.rfc;
            }
            set
            {
                this.rfc=value;
            }
        }

        public string Nombre
        {
            get
            {
                return this.nombre;
            }
            set
            {
                this.nombre=value;
            }
        }

        public UbicacionEntity Domicilio
        {
            get
            {
                return this.domicilioEntity;
            }
            set
            {
                this.domicilioEntity=value;
            }
        }
        #endregion
    }
}
