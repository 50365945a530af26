/*
 * Records an incapacity entry with a number of days, a type code and a discount amount, all
 * starting at zero. The properties read and write their fields directly.
 */
namespace CFDLib.Entities
{
    public class IncapacidadEntity
    {
        public IncapacidadEntity()
        {
            this.descuento=0;
            this.diasIncapacidad=0;
            this.tipoIncapacidad=0;
        }

        #region Campos privados
        /// <summary>
        /// The days are decimal, so fractional days are allowed. The type is an int code whose
        /// values are not defined in this class.
        /// </summary>
        private decimal diasIncapacidad;
        private int tipoIncapacidad;
        private decimal descuento;
        #endregion

        #region Propiedades de la entidad
        public decimal DiasIncapacidad
        {
            get
            {
                return this.diasIncapacidad;
            }
            set
            {
                this.diasIncapacidad=value;
            }
        }

        public int TipoIncapacidad
        {
            get
            {
                return this.tipoIncapacidad;
            }
            set
            {
                this.tipoIncapacidad=value;
            }
        }

        public decimal Descuento
        {
            get
            {
                return this.descuento;
            }
            set
            {
                this.descuento=value;
            }
        }
        #endregion

    }
}
