using CFDLib.Enumerations;
using System.Collections.Generic;

namespace CFDLib.Entities.Complementos.PagoTerceros
{
    public class CLS_Impuestos
    {
        /// <summary>
        /// Both lists start as null, not empty. Callers must create them before adding items, or
        /// check for null when reading.
        /// </summary>
        private List<CLS_Retencion> _Retenciones;
        /// <summary>
        /// Nodo condicional para expresar los impuestos retenidos aplicables.
        /// </summary>
        public List<CLS_Retencion> Retenciones { get => _Retenciones; set => _Retenciones = value; }
        
        private List<CLS_Traslado> _Traslados;
        /// <summary>
        /// Nodo condicional para expresar los impuestos trasladados aplicables.
        /// </summary>
        public List<CLS_Traslado> Traslados { get => _Traslados; set => _Traslados = value; }
    }
}
