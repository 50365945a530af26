namespace CFDLib.Entities.Complementos.PagoTerceros
{
    public class CLS_Traslado
    {
        /// <summary>
        /// Free text, not the enum used by CLS_Retencion, so any code may be stored.
        /// </summary>
        private string _Impuestos;
        /// <summary>
        /// Campo para expresar el impuesto trasladado.
        /// </summary>
        public string Impuesto { get => _Impuestos; set => _Impuestos = value; }


        private decimal _Tasa;
        /// <summary>
        /// Campo para expresar la tasa del impuesto trasladado.
        /// </summary>

        public decimal Tasa { get => _Tasa; set => _Tasa = value; }

        /// <summary>
        /// Not computed from Tasa here, so callers must keep the two consistent.
        /// </summary>
        private decimal _Importe;
        /// <summary>
        /// Campo para expresar la cantidad que resulta de aplicar la tasa del impuesto trasladado, respecto de la totalidad de los bienes, mercancías, partes, componentes, accesorios o refacciones.
        /// </summary>
        public decimal Importe { get => _Importe; set => _Importe = value; }
    }
}
