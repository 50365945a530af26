namespace CFDLib.Entities.Complementos.PagoTerceros
{
    public class CLS_CuentaPredial
    {
        /// <summary>
        /// Kept as text, not a number, so leading zeros and separators are preserved.
        /// </summary>
        private string _Numero;
        /// <summary>
        /// CuentaPredial: Campo opcional para expresar el número de cuenta predial con el que fue registrado el inmueble, en el sistema catastral de la entidad federativa de que
        /// se trate.
        /// </summary>
        public string Numero { get => _Numero; set => _Numero = value; }
    }
}
