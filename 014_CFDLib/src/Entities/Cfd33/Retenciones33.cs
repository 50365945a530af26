/*
 * Retenciones wraps a list of Retencion entries, each holding a base, tax, factor type, rate or
 * fee, and amount; the list starts null, so a caller must assign one before adding entries.
 */
namespace CFDLib.Entities.Cfd33
{
    public class Retenciones
    {
        private System.Collections.Generic.List<CFDLib.Entities.Cfd33.Retencion> _retencionField;
        public System.Collections.Generic.List<CFDLib.Entities.Cfd33.Retencion> Retencion { get => _retencionField; set => _retencionField = value; }
    }

    public class Retencion
    {
        private decimal decBase;
        private string strImpuesto;
        private string strTipoFactor;
        private decimal decTasaOCuota;
        /// <summary>
        /// Importe is stored independently; nothing here keeps it equal to Base times TasaOCuota.
        /// </summary>
        private decimal decImporte;

        public decimal Base { get => decBase; set => decBase = value; }
        public string Impuesto { get => strImpuesto; set => strImpuesto = value; }
        public string TipoFactor { get => strTipoFactor; set => strTipoFactor = value; }
        public decimal TasaOCuota { get => decTasaOCuota; set => decTasaOCuota = value; }
        public decimal Importe { get => decImporte; set => decImporte = value; }
    }
}
