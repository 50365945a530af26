/*
 * Holds customs data for a document: a Numero, a Fecha and an Aduana, all strings that start as
 * string.Empty.
 */
namespace CFDLib.Entities
{
    public class InformacionAduaneraEntity
    {
        public InformacionAduaneraEntity()
        {
            this.numero = string.Empty;
            this.fecha = string.Empty;
            this.aduana = string.Empty;
        }

        #region Campos privados
        private string numero;
        /// <summary>
        /// The date is plain text. No format is checked or parsed here, so callers must supply it
        /// in whatever form later use requires.
        /// </summary>
        private string fecha;
        private string aduana;
        #endregion

        #region Propiedades de la Entidad

        public string Numero
        {
            get
            {
                return this.numero;
            }
            set
            {
                this.numero=value;
            }
        }

        public string Fecha
        {
            get
            {
                return this.fecha;
            }
            set
            {
                this.fecha = value;
            }
        }

        public string Aduana
        {
            get
            {
                return this.aduana;
            }
            set
            {
                this.aduana=value;
            }
        }
        #endregion
    }
}
