namespace CFDLib.Enumerations
{
    /// <summary>Tipo de comprobante (CFD/CFDI 3.2); the names are written into the XML.</summary>
    public enum enumTipoDeComprobante
    {
        ingreso,
        egreso,
        traslado,
        nomina
    }

    /// <summary>Impuesto trasladado; the names are written into the XML.</summary>
    public enum enumImpuestoTraslado
    {
        IVA,
        IEPS
    }

    /// <summary>Impuesto retenido; the names are written into the XML.</summary>
    public enum enumImpuestoRetencion
    {
        ISR,
        IVA
    }

    /// <summary>Currency names that mean the national currency (amounts need no exchange rate).</summary>
    public static class monedas
    {
        public const string MXN = "MXN";
        public const string PESOS = "PESOS";
    }
}
