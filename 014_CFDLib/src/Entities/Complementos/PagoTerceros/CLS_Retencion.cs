using CFDLib.Enumerations;

namespace CFDLib.Entities.Complementos.PagoTerceros
{
    public class CLS_Retencion
    {
        /// <summary>
        /// Typed as an enum, unlike CLS_Traslado.Impuesto, which is free text. An unset value holds
        /// the enum's zero value.
        /// </summary>
        private enumImpuestoRetencion _Impuesto;
        /// <summary>
        /// Campo para expresar el impuesto retenido:
        /// 001 .- ISR
        /// 002 .- IVA
        /// 003 .- IEPS
        /// </summary>
        public enumImpuestoRetencion Impuesto { get => _Impuesto; set => _Impuesto = value; }

        private decimal _Importe;
        /// <summary>
        /// Campo para expresar la suma total del importe del impuesto retenido.
        /// </summary>
        public decimal Importe { get => _Importe; set => _Importe = value; }
    }
}
