/*
 * Traslados wraps a list of Traslado entries with the same five members as Retencion; the list
 * field is null until a caller assigns a list, so adding to it first throws a
 * NullReferenceException.
 */
using System.Xml.Serialization;

namespace CFDLib.Entities.Cfd33
{
    public class Traslados
    {
        private System.Collections.Generic.List<Traslado> _trasladoField;
        public System.Collections.Generic.List<Traslado> Traslado { get => _trasladoField; set => _trasladoField = value; }
    }

    public class Traslado
    {
        private decimal decBase;
        private string strImpuesto;
        private string strTipoFactor;
        private decimal decTasaOCuota;
        /// <summary>
        /// Importe is kept as supplied and is not recomputed from Base and TasaOCuota.
        /// </summary>
        private decimal decImporte;

        public decimal Base { get => decBase; set => decBase = value; }
        public string Impuesto { get => strImpuesto; set => strImpuesto = value; }
        public string TipoFactor { get => strTipoFactor; set => strTipoFactor = value; }
        public decimal TasaOCuota { get => decTasaOCuota; set => decTasaOCuota = value; }
        public decimal Importe { get => decImporte; set => decImporte = value; }
    }
}
