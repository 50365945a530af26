/*
 * Holds one perception line: type, key and concept strings plus taxed and exempt amounts as
 * decimals. Unlike the other entities here, it sets every field in its constructor, so a new
 * instance never returns null from its string properties. After construction, the setters store
 * whatever is passed, including null.
 */
namespace CFDLib.Entities
{
    public class PercepcionEntity
    {
        private string tipoPercepcion;
        private string clave;
        private string concepto;
        private decimal importeGravado;
        private decimal importeExento;

        public PercepcionEntity()
        {
            this.tipoPercepcion = string.Empty;
            this.clave = string.Empty;
            this.concepto = string.Empty;
            // new decimal() is 0m, so a new line has ImporteGravado + ImporteExento = 0. The two
            // amounts are independent, and no total is stored here.
            this.importeGravado = new decimal();
            this.importeExento = new decimal();
        }

        public string TipoPercepcion
        {
            get
            {
                return tipoPercepcion;
            }

            set
            {
                tipoPercepcion = value;
            }
        }

        public string Clave
        {
            get
            {
                return clave;
            }

            set
            {
                clave = value;
            }
        }

        public string Concepto
        {
            get
            {
                return concepto;
            }

            set
            {
                concepto = value;
            }
        }

        public decimal ImporteGravado
        {
            get
            {
                return importeGravado;
            }

            set
            {
                importeGravado = value;
            }
        }

        public decimal ImporteExento
        {
            get
            {
                return importeExento;
            }

            set
            {
                importeExento = value;
            }
        }
    }
}
