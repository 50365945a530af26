namespace CFDLib.Entities
{
    /// <summary>
    /// An address: the issuer's fiscal address, where the invoice was issued, or the receiver's.
    /// </summary>
    public class UbicacionEntity
    {
        public string Calle { get; set; }
        public string NoExterior { get; set; }
        public string NoInterior { get; set; }
        public string Colonia { get; set; }
        public string Localidad { get; set; }
        public string Referencia { get; set; }
        public string Municipio { get; set; }
        public string Estado { get; set; }
        public string Pais { get; set; }
        public string CodigoPostal { get; set; }
        /// <summary>The place of issue as the voucher's header states it (an issuing address's).</summary>
        public string LugarExpedicion { get; set; }
    }
}
