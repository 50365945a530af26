/*
 * Describes an issuer: RFC, Nombre, RegimenFiscal and two UbicacionEntity addresses,
 * DomicilioFiscal and ExpedidoEn. The constructor fills the three strings with string.Empty but
 * leaves both addresses null, so readers must check them before use. Each property reads and
 * writes its field directly.
 */
namespace CFDLib.Entities
{
    public class EmisorEntity
    {
        public EmisorEntity()
        {
            this.rfc = string.Empty;
            this.nombre = string.Empty;
            // This value is assigned through the property rather than the field. The effect is the
            // same, because the setter only stores the value.
            this.RegimenFiscal = string.Empty;
        }
        #region Campos privados
        private UbicacionEntity domicilioFiscalEntity;
        private UbicacionEntity expedidoEnEntity;
        private string rfc;
        private string nombre;
        private string regimenFiscal;
        #endregion

        #region Propiedades de la Entidad
        public UbicacionEntity DomicilioFiscal
        {
            get
            {
                return this.domicilioFiscalEntity;
            }
            set
            {
                this.domicilioFiscalEntity = value;
            }
        }

        public UbicacionEntity ExpedidoEn
        {
            get
            {
                return this.expedidoEnEntity;
            }
            set
            {
                expedidoEnEntity = value;
            }
        }

        public string RFC
        {
            get
            {
                return this.rfc;
            }
            set
            {
                this.rfc = value;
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
                this.nombre = value;
            }
        }

        public string RegimenFiscal
        {
            get
            {
                return this.regimenFiscal;
            }
            set
            {
                this.regimenFiscal = value;
            }
        }
        #endregion  
    }
}
