/*
 * Represents one deduction line: a type, a Clave, a Concepto and two decimal amounts,
 * ImporteGravado and ImporteExento. The constructor sets the strings to empty and the amounts to
 * zero, and every property passes values straight to its field. DeduccionesEntity holds these
 * lines in a list, but its TotalGravado and TotalExento are separate settable values, not sums
 * computed from the lines.
 */
namespace CFDLib.Entities
{
    public class DeduccionEntity
    {
        public DeduccionEntity()
        {
            this.clave=string.Empty;
            this.concepto=string.Empty;
            this.importeExento=0;
            this.importeGravado=0;
            this.tipoDeduccion=string.Empty;
        }

        #region Campos privados
        private string tipoDeduccion;
        private string clave;
        private string concepto;
        /// <summary>
        /// These are decimal rather than double, so amounts keep exact base-ten digits. Any value,
        /// including a negative one, is accepted.
        /// </summary>
        private decimal importeGravado;
        private decimal importeExento;
        #endregion

        #region Propiedades de la Entidad
        public string TipoDeduccion
        {
            get
            {
                return this.tipoDeduccion;
            }
            set
            {
                this.tipoDeduccion = value;
            }
        }

        public string Clave
        {
            get
            {
                return this.clave;
            }
            set
            {
                this.clave=value;
            }
        }

        public string Concepto
        {
            get
            {
                return this.concepto;
            }
            set
            {
                this.concepto=value;
            }
        }

        public decimal ImporteGravado
        {
            get
            {
                return this.importeGravado;
            }
            set
            {
                this.importeGravado=value;
            }
        }

        public decimal ImporteExento
        {
            get
            {
                return this.importeExento;
            }
            set
            {
                this.importeExento=value;
            }
        }
        #endregion
    }
}
