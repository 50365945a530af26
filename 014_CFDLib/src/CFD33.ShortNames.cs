using System.Collections.Generic;

namespace CFDLib
{
    public partial class CFD33
    {
        // GeneraCadena reaches these members under their short names.

        /// <summary>The list of the original string's fields (lista).</summary>
        private List<string> b
        {
            get { return this.lista; }
            set { this.lista = value; }
        }

        /// <summary>The folio registry client (servicio).</summary>
        private FacturakCFDIService.Service ap
        {
            get { return this.servicio; }
            set { this.servicio = value; }
        }

        /// <summary>Adds a field to the original string (AgregaMensaje).</summary>
        private void a(string valor)
        {
            this.AgregaMensaje(valor);
        }
    }
}
