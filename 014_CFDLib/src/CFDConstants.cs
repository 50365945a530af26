namespace CFDLib
{
    /// <summary>CFDI versions and the amount format of the 3.2 writer.</summary>
    internal static class CFDConstants
    {
        public const string CFDVersion32 = "3.2";
        public const string CFDVersion33 = "3.3";
        /// <summary>Four decimals; the group separator is taken out by the callers.</summary>
        public const string L4GRFormat = "N4";
    }

    /// <summary>Messages of the errors the CFD builders raise.</summary>
    internal static class ErrorMessages
    {
        public const string CertificateExpired = "El Certificado de Sello Digital se encuentra vencido";
    }
}
