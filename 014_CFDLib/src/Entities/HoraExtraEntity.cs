/*
 * Records one overtime-style entry: a number of days, a TipoHoras text, an hour count and the
 * amount paid. The constructor zeroes the numbers and empties the text, and each property stores
 * its value directly.
 */
namespace CFDLib.Entities
{
    public class HoraExtraEntity
    {
        public HoraExtraEntity()
        {
            this.dias=0;
            this.horasExtra=0;
            this.importePagado=0;
            this.tipoHoras=string.Empty;
        }

        #region Campos privados
        private int dias;
        private string tipoHoras;
        /// <summary>
        /// The hour count is an int, so it holds whole hours only; ImportePagado, by contrast, is
        /// decimal and keeps fractions.
        /// </summary>
        private int horasExtra;
        private decimal importePagado;
        #endregion

        #region Propiedades de la entidad
        public int Dias
        {
            get
            {
                return this.dias;
            }
            set
            {
                this.dias=value;
            }
        }

        public string TipoHoras
        {
            get
            {
                return this.tipoHoras;
            }
            set
            {
                tipoHoras=value;
            }
        }

        public int HorasExtra
        {
            get
            {
                return this.horasExtra;
            }
            set
            {
                this.horasExtra=value;
            }
        }

        public decimal ImportePagado
        {
            get
            {
                return this.importePagado;
            }
            set
            {
                this.importePagado=value;
            }
        }
        #endregion
    }
}
